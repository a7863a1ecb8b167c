Imports System.ComponentModel

''' <summary>
''' The annotation selector of an external spline: one check box per custom property that
''' ProcessCustomProperty writes on its part (the property name is the custom name with
''' underscores for spaces). CreateAnnotationStringEXT lists the checked names for
''' InsertAnnotations.
''' </summary>
Public Class AnnotationSplineExternal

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

    <Category("a General"), Description("Show ProductType in the annotation.")> Public Property ProductType() As Boolean
    <Category("a General"), Description("Show Units in the annotation.")> Public Property Units() As Boolean
    <Category("a General"), Description("Show Standard in the annotation.")> Public Property Standard() As Boolean
    <Category("a General"), Description("Show Root and Fit in the annotation.")> Public Property Root_and_Fit() As Boolean
    <Category("b Teeth"), Description("Show Diametral Pitch in the annotation.")> Public Property Diametral_Pitch() As Boolean
    <Category("b Teeth"), Description("Show Diametral Pitch Stub in the annotation.")> Public Property Diametral_Pitch_Stub() As Boolean
    <Category("b Teeth"), Description("Show Pitch Circular in the annotation.")> Public Property Pitch_Circular() As Boolean
    <Category("b Teeth"), Description("Show Spline Pitch in the annotation.")> Public Property Spline_Pitch() As Boolean
    <Category("b Teeth"), Description("Show Module in the annotation.")> Public Property [Module]() As Boolean
    <Category("b Teeth"), Description("Show Number of Teeth in the annotation.")> Public Property Number_of_Teeth() As Boolean
    <Category("b Teeth"), Description("Show Pressure Angle in the annotation.")> Public Property Pressure_Angle() As Boolean
    <Category("c Diameters"), Description("Show Pitch Diameter in the annotation.")> Public Property Pitch_Diameter() As Boolean
    <Category("c Diameters"), Description("Show Base Diameter in the annotation.")> Public Property Base_Diameter() As Boolean
    <Category("c Diameters"), Description("Show Diameter True Involute Form in the annotation.")> Public Property Diameter_True_Involute_Form() As Boolean
    <Category("c Diameters"), Description("Show Diameter Major Maximum in the annotation.")> Public Property Diameter_Major_Maximum() As Boolean
    <Category("c Diameters"), Description("Show Diameter Major Minimum in the annotation.")> Public Property Diameter_Major_Minimum() As Boolean
    <Category("c Diameters"), Description("Show Diameter Minor Maximum in the annotation.")> Public Property Diameter_Minor_Maximum() As Boolean
    <Category("c Diameters"), Description("Show Diameter Minor Minimum in the annotation.")> Public Property Diameter_Minor_Minimum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Actual Minimum in the annotation.")> Public Property Tooth_Thickness_Actual_Minimum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Actual Maximum in the annotation.")> Public Property Tooth_Thickness_Actual_Maximum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Effective Minimum in the annotation.")> Public Property Tooth_Thickness_Effective_Minimum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Effective Maximum in the annotation.")> Public Property Tooth_Thickness_Effective_Maximum() As Boolean
    <Category("d Tooth Thickness"), Description("Show Tooth Thickness Basic in the annotation.")> Public Property Tooth_Thickness_Basic() As Boolean
    <Category("f Inspection"), Description("Show Pin Diameter in the annotation.")> Public Property Pin_Diameter() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Act Max in the annotation.")> Public Property Measurement_Over_Pins_Act_Max() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Act Min in the annotation.")> Public Property Measurement_Over_Pins_Act_Min() As Boolean
    <Category("f Inspection"), Description("Show Measurement Over Pins Eff Max in the annotation.")> Public Property Measurement_Over_Pins_Eff_Max() As Boolean
    <Category("f Inspection"), Description("Show Chordal Measurement in the annotation.")> Public Property Chordal_Measurement() As Boolean
    <Category("f Inspection"), Description("Show Chordal Measurement Teeth to Gage Over in the annotation.")> Public Property Chordal_Measurement_Teeth_to_Gage_Over() As Boolean
    <Category("f Inspection"), Description("Show Fillet Radius Minimum in the annotation.")> Public Property Fillet_Radius_Minimum() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Class in the annotation.")> Public Property Tolerance_Class() As Boolean
    <Category("e Tolerances"), Description("Show Spline Fit Class in the annotation.")> Public Property Spline_Fit_Class() As Boolean
    <Category("c Diameters"), Description("Show Form Clearance in the annotation.")> Public Property Form_Clearance() As Boolean
    <Category("d Tooth Thickness"), Description("Show Clearance Effective Minimum in the annotation.")> Public Property Clearance_Effective_Minimum() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Grade in the annotation.")> Public Property Tolerance_Grade() As Boolean
    <Category("e Tolerances"), Description("Show Deviation in the annotation.")> Public Property Deviation() As Boolean
    <Category("e Tolerances"), Description("Show As in the annotation.")> Public Property [As]() As Boolean
    <Category("e Tolerances"), Description("Show Tact in the annotation.")> Public Property Tact() As Boolean
    <Category("e Tolerances"), Description("Show Teff in the annotation.")> Public Property Teff() As Boolean
    <Category("e Tolerances"), Description("Show TG in the annotation.")> Public Property TG() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Class JIS in the annotation.")> Public Property Tolerance_Class_JIS() As Boolean
    <Category("e Tolerances"), Description("Show Spline Fit Class JIS in the annotation.")> Public Property Spline_Fit_Class_JIS() As Boolean
    <Category("c Diameters"), Description("Show Minor Diameter in the annotation.")> Public Property Minor_Diameter() As Boolean
    <Category("a General"), Description("Show InternalID in the annotation.")> Public Property InternalID() As Boolean

#End Region

    ''' <summary>
    ''' Appends the name of every checked property, in double quotes, to strInput and returns
    ''' it, e.g. "Number of Teeth""Pitch Diameter".
    ''' </summary>
    Public Function CreateAnnotationStringEXT(ByRef strInput As String) As String
        For Each strName As String In strNames
            If CBool(CallByName(Me, strName.Replace(" ", "_"), CallType.Get)) Then strInput &= Chr(34) & strName & Chr(34)
        Next
        Return strInput
    End Function

End Class
