Imports System.ComponentModel

''' <summary>
''' The annotation selector of a timing-belt pulley: one switch for each custom property that
''' ProcessCustomProperty writes on its part. CreateAnnotationString lists the chosen ones.
''' </summary>
Public Class AnnotationGearBelt

    ' The custom property names, in the order ProcessCustomProperty writes them.
    Private Shared ReadOnly strNames() As String = {
        "ProductType", "Units", "Belt Pitch", "Belt Width", "Number of Teeth", "Pitch Diameter",
        "InternalID"}

#Region " Properties - Browsable"

    <Category("a General"), Description("ProductType goes into the annotation when True.")>
    Public Property ProductType() As Boolean
    <Category("a General"), Description("Units goes into the annotation when True.")>
    Public Property Units() As Boolean
    <Category("a General"), Description("InternalID goes into the annotation when True.")>
    Public Property InternalID() As Boolean

    <Category("b Belt"), Description("Belt Pitch goes into the annotation when True.")>
    Public Property Belt_Pitch() As Boolean
    <Category("b Belt"), Description("Belt Width goes into the annotation when True.")>
    Public Property Belt_Width() As Boolean

    <Category("c Pulley"), Description("Number of Teeth goes into the annotation when True.")>
    Public Property Number_of_Teeth() As Boolean
    <Category("c Pulley"), Description("Pitch Diameter goes into the annotation when True.")>
    Public Property Pitch_Diameter() As Boolean

#End Region

    ''' <summary>
    ''' strInput followed by the name of every chosen custom property, each in double quotes,
    ''' e.g. "Number of Teeth""Pitch Diameter", as InsertAnnotations reads them.
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
