Imports System.ComponentModel

''' <summary>
''' The annotation selector of an external spline: one check box per custom property that
''' ProcessCustomProperty writes on its part (the property name is the custom name with
''' underscores for spaces). CreateAnnotationStringEXT lists the checked names for
''' InsertAnnotations. The check boxes it shares with the internal spline are in
''' AnnotationSpline.
''' </summary>
Public Class AnnotationSplineExternal
    Inherits AnnotationSpline

    ''' <summary>
    ''' The custom property names in the order ProcessCustomProperty writes them.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = {"ProductType", "Units", "Standard", "Root and Fit", _
        "Diametral Pitch", "Diametral Pitch Stub", "Pitch Circular", "Spline Pitch", "Module", _
        "Number of Teeth", "Pressure Angle", "Pitch Diameter", "Base Diameter", _
        "Diameter True Involute Form", "Diameter Major Maximum", "Diameter Major Minimum", _
        "Diameter Minor Maximum", "Diameter Minor Minimum", "Tooth Thickness Actual Minimum", _
        "Tooth Thickness Actual Maximum", "Tooth Thickness Effective Minimum", _
        "Tooth Thickness Effective Maximum", "Tooth Thickness Basic", "Pin Diameter", _
        "Measurement Over Pins Act Max", "Measurement Over Pins Act Min", "Measurement Over Pins Eff Max", _
        "Chordal Measurement", "Chordal Measurement Teeth to Gage Over", "Fillet Radius Minimum", _
        "Tolerance Class", "Spline Fit Class", "Form Clearance", "Clearance Effective Minimum", _
        "Tolerance Grade", "Deviation", "As", "Tact", "Teff", "TG", "Tolerance Class JIS", _
        "Spline Fit Class JIS", "Minor Diameter", "InternalID"}

#Region " Properties - Browsable"

    <Category("b Teeth"), Description("Show Spline Pitch in the annotation.")> Public Property Spline_Pitch() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Actual Minimum in the annotation.")> Public Property Tooth_Thickness_Actual_Minimum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Actual Maximum in the annotation.")> Public Property Tooth_Thickness_Actual_Maximum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Effective Minimum in the annotation.")> Public Property Tooth_Thickness_Effective_Minimum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Effective Maximum in the annotation.")> Public Property Tooth_Thickness_Effective_Maximum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Basic in the annotation.")> Public Property Tooth_Thickness_Basic() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Act Max in the annotation.")> Public Property Measurement_Over_Pins_Act_Max() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Act Min in the annotation.")> Public Property Measurement_Over_Pins_Act_Min() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Eff Max in the annotation.")> Public Property Measurement_Over_Pins_Eff_Max() As Boolean
    <Category("d Tooth Thickness"), Description("Show Clearance Effective Minimum in the annotation.")> Public Property Clearance_Effective_Minimum() As Boolean

#End Region

    ''' <summary>
    ''' Appends the name of every checked property, in double quotes, to strInput and returns
    ''' it, e.g. "Number of Teeth""Pitch Diameter".
    ''' </summary>
    Public Function CreateAnnotationStringEXT(ByRef strInput As String) As String
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
