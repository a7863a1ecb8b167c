Imports System.ComponentModel

''' <summary>
''' What the annotation selectors of the external and the internal spline share: one check box
''' per custom property that ProcessCustomProperty writes for both (the property name is the
''' custom name with underscores for spaces).
''' </summary>
Public MustInherit Class AnnotationSpline

#Region " Properties - Browsable"

    ''' <summary>
    ''' Each auto-implemented Boolean starts False, so a property is listed only after the user
    ''' checks it; the derived CreateAnnotationString methods find it by its name alone, so renaming
    ''' it breaks that lookup at run time.
    ''' </summary>
    <Category("a General"), Description("Show ProductType in the annotation.")> Public Property ProductType() As Boolean
    <Category("a General"), Description("Show Units in the annotation.")> Public Property Units() As Boolean
    <Category("a General"), Description("Show Standard in the annotation.")> Public Property Standard() As Boolean
    ''' <summary>
    ''' The name must be the custom name with each space turned into an underscore: "Root and Fit"
    ''' becomes Root_and_Fit, which is the name AppendChecked passes to CallByName.
    ''' </summary>
    <Category("a General"), Description("Show Root and Fit in the annotation.")> Public Property Root_and_Fit() As Boolean
    <Category("b Teeth"), Description("Show Diametral Pitch in the annotation.")> Public Property Diametral_Pitch() As Boolean
    <Category("b Teeth"), Description("Show Diametral Pitch Stub in the annotation.")> Public Property Diametral_Pitch_Stub() As Boolean
    <Category("b Teeth"), Description("Show Pitch Circular in the annotation.")> Public Property Pitch_Circular() As Boolean
    ''' <summary>
    ''' Module is a Visual Basic keyword, so the brackets are needed to declare it; they are not
    ''' part of the name, so the lookup built from "Module" still finds this property.
    ''' </summary>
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
    ''' <summary>
    ''' The letter opening each Category string sets the order in which a sorted property grid shows
    ''' the groups, so Inspection ("f") comes after Tolerances ("e") whatever the declaration order;
    ''' the "d" groups are declared in the derived classes.
    ''' </summary>
    <Category("f Inspection"), Description("Show Pin Diameter in the annotation.")> Public Property Pin_Diameter() As Boolean
    <Category("f Inspection"), Description("Show Chordal Measurement in the annotation.")> Public Property Chordal_Measurement() As Boolean
    <Category("f Inspection"), Description("Show Chordal Measurement Teeth to Gage Over in the annotation.")> Public Property Chordal_Measurement_Teeth_to_Gage_Over() As Boolean
    <Category("f Inspection"), Description("Show Fillet Radius Minimum in the annotation.")> Public Property Fillet_Radius_Minimum() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Class in the annotation.")> Public Property Tolerance_Class() As Boolean
    <Category("e Tolerances"), Description("Show Spline Fit Class in the annotation.")> Public Property Spline_Fit_Class() As Boolean
    ''' <summary>
    ''' Form Clearance sits in "c Diameters" although it is declared among the tolerances; the grid
    ''' groups by Category, and the annotation order comes from the derived strNames, so neither
    ''' depends on where a property is declared here.
    ''' </summary>
    <Category("c Diameters"), Description("Show Form Clearance in the annotation.")> Public Property Form_Clearance() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Grade in the annotation.")> Public Property Tolerance_Grade() As Boolean
    <Category("e Tolerances"), Description("Show Deviation in the annotation.")> Public Property Deviation() As Boolean
    ''' <summary>
    ''' As is also a keyword and needs brackets; the custom name "As" has no spaces, so it maps to
    ''' this property unchanged.
    ''' </summary>
    <Category("e Tolerances"), Description("Show As in the annotation.")> Public Property [As]() As Boolean
    <Category("e Tolerances"), Description("Show Tact in the annotation.")> Public Property Tact() As Boolean
    <Category("e Tolerances"), Description("Show Teff in the annotation.")> Public Property Teff() As Boolean
    <Category("e Tolerances"), Description("Show TG in the annotation.")> Public Property TG() As Boolean
    <Category("e Tolerances"), Description("Show Tolerance Class JIS in the annotation.")> Public Property Tolerance_Class_JIS() As Boolean
    <Category("e Tolerances"), Description("Show Spline Fit Class JIS in the annotation.")> Public Property Spline_Fit_Class_JIS() As Boolean
    <Category("c Diameters"), Description("Show Minor Diameter in the annotation.")> Public Property Minor_Diameter() As Boolean
    ''' <summary>
    ''' InternalID is last here, but its place in the annotation is set by each derived strNames:
    ''' last for the external spline, just before Minor Diameter for the internal one.
    ''' </summary>
    <Category("a General"), Description("Show InternalID in the annotation.")> Public Property InternalID() As Boolean

#End Region

End Class
