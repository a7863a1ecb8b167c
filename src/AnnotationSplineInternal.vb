Imports System.ComponentModel

''' <summary>
''' The annotation selector of an internal spline: one check box per custom property that
''' ProcessCustomProperty writes on its part (the property name is the custom name with
''' underscores for spaces). CreateAnnotationStringINT lists the checked names for
''' InsertAnnotations. The check boxes it shares with the external spline are in
''' AnnotationSpline.
''' </summary>
Public Class AnnotationSplineInternal
    Inherits AnnotationSpline

    ''' <summary>
    ''' The custom property names in the order ProcessCustomProperty writes them.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = {"ProductType", "Units", "Standard", "Root and Fit", _
        "Diametral Pitch", "Diametral Pitch Stub", "Pitch Circular", "Module", "Number of Teeth", _
        "Pressure Angle", "Pitch Diameter", "Base Diameter", "Diameter True Involute Form", _
        "Diameter Major Maximum", "Diameter Major Minimum", "Diameter Minor Maximum", _
        "Diameter Minor Minimum", "Space Width Actual Minimum", "Space Width Actual Maximum", _
        "Space Width Effective Minimum", "Space Width Effective Maximum", "Space Width Basic", _
        "Pin Diameter", "Measurement Between Pins Act Max", "Measurement Between Pins Act Min", _
        "Measurement Between Pins Eff Min", "Chordal Measurement", "Chordal Measurement Teeth to Gage Over", _
        "Fillet Radius Minimum", "Tolerance Class", "Spline Fit Class", "Form Clearance", "Tolerance Grade", _
        "Deviation", "As", "Tact", "Teff", "TG", "Tolerance Class JIS", "Spline Fit Class JIS", "InternalID", _
        "Minor Diameter"}

#Region " Properties - Browsable"

    <Category("d Space Width"), Description("Show Space Width Actual Minimum in the annotation.")> Public Property Space_Width_Actual_Minimum() As Boolean
    <Category("d Space Width"), Description("Show Space Width Actual Maximum in the annotation.")> Public Property Space_Width_Actual_Maximum() As Boolean
    <Category("d Space Width"), Description("Show Space Width Effective Minimum in the annotation.")> Public Property Space_Width_Effective_Minimum() As Boolean
    <Category("d Space Width"), Description("Show Space Width Effective Maximum in the annotation.")> Public Property Space_Width_Effective_Maximum() As Boolean
    <Category("d Space Width"), Description("Show Space Width Basic in the annotation.")> Public Property Space_Width_Basic() As Boolean
    <Category("f Inspection"), Description("Show Measurement Between Pins Act Max in the annotation.")> Public Property Measurement_Between_Pins_Act_Max() As Boolean
    <Category("f Inspection"), Description("Show Measurement Between Pins Act Min in the annotation.")> Public Property Measurement_Between_Pins_Act_Min() As Boolean
    <Category("f Inspection"), Description("Show Measurement Between Pins Eff Min in the annotation.")> Public Property Measurement_Between_Pins_Eff_Min() As Boolean

#End Region

    ''' <summary>
    ''' Appends the name of every checked property, in double quotes, to strInput and returns
    ''' it, e.g. "Number of Teeth""Pitch Diameter".
    ''' </summary>
    Public Function CreateAnnotationStringINT(ByRef strInput As String) As String
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
