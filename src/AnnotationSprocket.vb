Imports System.ComponentModel

''' <summary>
''' The annotation selector of a sprocket: one switch for each custom property that
''' ProcessCustomProperty writes on its part. CreateAnnotationString lists the chosen ones.
''' </summary>
Public Class AnnotationSprocket

    ' The custom property names, in the order ProcessCustomProperty writes them.
    Private Shared ReadOnly strNames() As String = {
        "ProductType", "Units", "Number of Teeth", "Chain Pitch", "Pitch Diameter", "Chain Number",
        "Diameter Roller", "Sprocket Width", "Pointed Tooth", "Double Pitch Single Duty",
        "Number of Strands", "Series", "InternalID"}

#Region " Properties - Browsable"

    <Category("a General"), Description("ProductType goes into the annotation when True.")>
    Public Property ProductType() As Boolean
    <Category("a General"), Description("Units goes into the annotation when True.")>
    Public Property Units() As Boolean
    <Category("a General"), Description("InternalID goes into the annotation when True.")>
    Public Property InternalID() As Boolean

    <Category("b Chain"), Description("Chain Number goes into the annotation when True.")>
    Public Property Chain_Number() As Boolean
    <Category("b Chain"), Description("Chain Pitch goes into the annotation when True.")>
    Public Property Chain_Pitch() As Boolean
    <Category("b Chain"), Description("Diameter Roller goes into the annotation when True.")>
    Public Property Diameter_Roller() As Boolean
    <Category("b Chain"), Description("Series goes into the annotation when True.")>
    Public Property Series() As Boolean
    <Category("b Chain"), Description("Number of Strands goes into the annotation when True.")>
    Public Property Number_of_Strands() As Boolean
    <Category("b Chain"), Description("Double Pitch Single Duty goes into the annotation when True.")>
    Public Property Double_Pitch_Single_Duty() As Boolean

    <Category("c Sprocket"), Description("Number of Teeth goes into the annotation when True.")>
    Public Property Number_of_Teeth() As Boolean
    <Category("c Sprocket"), Description("Pitch Diameter goes into the annotation when True.")>
    Public Property Pitch_Diameter() As Boolean
    <Category("c Sprocket"), Description("Sprocket Width goes into the annotation when True.")>
    Public Property Sprocket_Width() As Boolean
    <Category("c Sprocket"), Description("Pointed Tooth goes into the annotation when True.")>
    Public Property Pointed_Tooth() As Boolean

#End Region

    ''' <summary>
    ''' strInput followed by the name of every chosen custom property, each in double quotes,
    ''' e.g. "Number of Teeth""Pitch Diameter", as InsertAnnotations reads them.
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
