Imports System.ComponentModel

''' <summary>
''' The annotation selector of a V-belt pulley: one switch for each custom property that
''' ProcessCustomProperty writes on its part. CreateAnnotationString lists the chosen ones.
''' </summary>
Public Class AnnotationBeltPulley

    ' The custom property names, in the order ProcessCustomProperty writes them.
    Private Shared ReadOnly strNames() As String = {
        "ProductType", "Units", "Pitch Diameter", "Pulley OD", "Number of Grooves", "Belt Section",
        "Deep Groove", "InternalID"}

#Region " Properties - Browsable"

    <Category("a General"), Description("ProductType goes into the annotation when True.")>
    Public Property ProductType() As Boolean
    <Category("a General"), Description("Units goes into the annotation when True.")>
    Public Property Units() As Boolean
    <Category("a General"), Description("InternalID goes into the annotation when True.")>
    Public Property InternalID() As Boolean

    <Category("b Belt"), Description("Belt Section goes into the annotation when True.")>
    Public Property Belt_Section() As Boolean
    <Category("b Belt"), Description("Deep Groove goes into the annotation when True.")>
    Public Property Deep_Groove() As Boolean

    <Category("c Pulley"), Description("Number of Grooves goes into the annotation when True.")>
    Public Property Number_of_Grooves() As Boolean
    <Category("c Pulley"), Description("Pitch Diameter goes into the annotation when True.")>
    Public Property Pitch_Diameter() As Boolean
    <Category("c Pulley"), Description("Pulley OD goes into the annotation when True.")>
    Public Property Pulley_OD() As Boolean

#End Region

    ''' <summary>
    ''' strInput followed by the name of every chosen custom property, each in double quotes,
    ''' e.g. "Number of Teeth""Pitch Diameter", as InsertAnnotations reads them.
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
