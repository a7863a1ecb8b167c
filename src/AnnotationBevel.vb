Imports System.ComponentModel

''' <summary>
''' The annotation selector of a bevel gear: one switch per custom property that a bevel part
''' carries. The names switched on go into a drawing annotation, as a text box or a table.
''' </summary>
Public Class AnnotationBevel

    ''' <summary>
    ''' The custom property names of a bevel part, in the order ProcessCustomProperty writes them.
    ''' Each has the Boolean property of the same name with underscores for spaces.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = {
        "ProductType",
        "Bevel Type",
        "Manufacturing Method",
        "Units",
        "Number of Teeth",
        "Diametral Pitch",
        "Module",
        "Pressure Angle",
        "Pitch Diameter",
        "Addendum",
        "Dedendum",
        "Whole Depth",
        "Tooth Thickness",
        "Fillet Radius",
        "Circular Pitch",
        "Backlash",
        "CrowntoBack",
        "Addendum Modification",
        "Addendum Modification Coefficient",
        "Spiral Angle",
        "K Factor",
        "Face Angle",
        "Root Angle",
        "Shaft Angle",
        "Web Thickness",
        "AGMA Quality Class",
        "InternalID",
        "Compressive Yeild Strength PSI",
        "Material",
        "Modulus of Elasticity",
        "Poissons Ratio",
        "Safe Bending Strength PSI",
        "Shrinkage Rate",
        "Tensile Strength Ultimate PSI",
        "Lead Crowning Type",
        "Lead Crowning Drop",
        "Lead Crowning Radius",
        "Pitch Angle",
        "Mounting Distance",
        "Pitch Apex to Crown",
        "Outer Cone Distance"}

#Region " Properties - Browsable"

    ''' <summary>
    ''' Every switch starts False, so nothing is listed until one is set. The 41 switches match the
    ''' 41 entries of strNames one to one, but they are declared grouped by category rather than in
    ''' the strNames order.
    ''' </summary>
    <Category("a General"), Description("Show ProductType in the annotation.")> Public Property ProductType() As Boolean
    <Category("a General"), Description("Show Bevel Type in the annotation.")> Public Property Bevel_Type() As Boolean
    <Category("a General"), Description("Show Manufacturing Method in the annotation.")> Public Property Manufacturing_Method() As Boolean
    <Category("a General"), Description("Show Units in the annotation.")> Public Property Units() As Boolean
    <Category("a General"), Description("Show Number of Teeth in the annotation.")> Public Property Number_of_Teeth() As Boolean
    <Category("a General"), Description("Show Diametral Pitch in the annotation.")> Public Property Diametral_Pitch() As Boolean
    ''' <summary>
    ''' The brackets are needed because Module is a Visual Basic keyword; the custom name in
    ''' strNames stays plain "Module".
    ''' </summary>
    <Category("a General"), Description("Show Module in the annotation.")> Public Property [Module]() As Boolean
    <Category("a General"), Description("Show Pressure Angle in the annotation.")> Public Property Pressure_Angle() As Boolean
    ''' <summary>
    ''' Spiral and shaft angle sit with the general data here, while strNames lists them among the
    ''' cone values.
    ''' </summary>
    <Category("a General"), Description("Show Spiral Angle in the annotation.")> Public Property Spiral_Angle() As Boolean
    <Category("a General"), Description("Show Shaft Angle in the annotation.")> Public Property Shaft_Angle() As Boolean
    ''' <summary>
    ''' InternalID closes this group, although strNames lists it after AGMA Quality Class.
    ''' </summary>
    <Category("a General"), Description("Show InternalID in the annotation.")> Public Property InternalID() As Boolean

    <Category("b Tooth"), Description("Show Pitch Diameter in the annotation.")> Public Property Pitch_Diameter() As Boolean
    <Category("b Tooth"), Description("Show Addendum in the annotation.")> Public Property Addendum() As Boolean
    <Category("b Tooth"), Description("Show Dedendum in the annotation.")> Public Property Dedendum() As Boolean
    <Category("b Tooth"), Description("Show Whole Depth in the annotation.")> Public Property Whole_Depth() As Boolean
    <Category("b Tooth"), Description("Show Tooth Thickness in the annotation.")> Public Property Tooth_Thickness() As Boolean
    <Category("b Tooth"), Description("Show Fillet Radius in the annotation.")> Public Property Fillet_Radius() As Boolean
    <Category("b Tooth"), Description("Show Circular Pitch in the annotation.")> Public Property Circular_Pitch() As Boolean
    <Category("b Tooth"), Description("Show Backlash in the annotation.")> Public Property Backlash() As Boolean
    <Category("b Tooth"), Description("Show Addendum Modification in the annotation.")> Public Property Addendum_Modification() As Boolean
    ''' <summary>
    ''' The modification and its coefficient are separate switches, so the length and the ratio can
    ''' be shown independently.
    ''' </summary>
    <Category("b Tooth"), Description("Show Addendum Modification Coefficient in the annotation.")> Public Property Addendum_Modification_Coefficient() As Boolean
    <Category("b Tooth"), Description("Show K Factor in the annotation.")> Public Property K_Factor() As Boolean

    ''' <summary>
    ''' Pitch Angle and the cone distances come last in strNames but are grouped here with the other
    ''' cone values. The letter prefixes on the categories keep the groups in order in an
    ''' alphabetically sorted, categorized property grid.
    ''' </summary>
    <Category("c Cone"), Description("Show Pitch Angle in the annotation.")> Public Property Pitch_Angle() As Boolean
    <Category("c Cone"), Description("Show Face Angle in the annotation.")> Public Property Face_Angle() As Boolean
    <Category("c Cone"), Description("Show Root Angle in the annotation.")> Public Property Root_Angle() As Boolean
    <Category("c Cone"), Description("Show Outer Cone Distance in the annotation.")> Public Property Outer_Cone_Distance() As Boolean
    <Category("c Cone"), Description("Show Pitch Apex to Crown in the annotation.")> Public Property Pitch_Apex_to_Crown() As Boolean
    ''' <summary>
    ''' CrowntoBack is one word in strNames too, so its property name has no underscores.
    ''' </summary>
    <Category("c Cone"), Description("Show CrowntoBack in the annotation.")> Public Property CrowntoBack() As Boolean
    <Category("c Cone"), Description("Show Mounting Distance in the annotation.")> Public Property Mounting_Distance() As Boolean
    <Category("c Cone"), Description("Show Web Thickness in the annotation.")> Public Property Web_Thickness() As Boolean

    ''' <summary>
    ''' The three lead crowning switches are the only ones in their category.
    ''' </summary>
    <Category("d Lead Crowning"), Description("Show Lead Crowning Type in the annotation.")> Public Property Lead_Crowning_Type() As Boolean
    <Category("d Lead Crowning"), Description("Show Lead Crowning Drop in the annotation.")> Public Property Lead_Crowning_Drop() As Boolean
    <Category("d Lead Crowning"), Description("Show Lead Crowning Radius in the annotation.")> Public Property Lead_Crowning_Radius() As Boolean

    ''' <summary>
    ''' Quality class and material data share one category; the three strength switches carry PSI in
    ''' their names just as their custom names do.
    ''' </summary>
    <Category("e Quality and Material"), Description("Show AGMA Quality Class in the annotation.")> Public Property AGMA_Quality_Class() As Boolean
    <Category("e Quality and Material"), Description("Show Material in the annotation.")> Public Property Material() As Boolean
    ''' <summary>
    ''' The property name copies the strNames entry "Compressive Yeild Strength PSI" letter for
    ''' letter, with underscores for spaces, so the two must change together.
    ''' </summary>
    <Category("e Quality and Material"), Description("Show Compressive Yeild Strength PSI in the annotation.")> Public Property Compressive_Yeild_Strength_PSI() As Boolean
    <Category("e Quality and Material"), Description("Show Modulus of Elasticity in the annotation.")> Public Property Modulus_of_Elasticity() As Boolean
    <Category("e Quality and Material"), Description("Show Poissons Ratio in the annotation.")> Public Property Poissons_Ratio() As Boolean
    <Category("e Quality and Material"), Description("Show Safe Bending Strength PSI in the annotation.")> Public Property Safe_Bending_Strength_PSI() As Boolean
    <Category("e Quality and Material"), Description("Show Shrinkage Rate in the annotation.")> Public Property Shrinkage_Rate() As Boolean
    <Category("e Quality and Material"), Description("Show Tensile Strength Ultimate PSI in the annotation.")> Public Property Tensile_Strength_Ultimate_PSI() As Boolean

#End Region

    ''' <summary>
    ''' Appends to strInput the names switched on, each in double quotes, e.g.
    ''' "Number of Teeth""Pitch Diameter", and returns the result.
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        ' The switches and strNames are handed to AppendChecked together with strInput, which is
        ' passed on ByRef, so the caller's string can be changed as well. A new bevel property
        ' needs both a switch here and its name in strNames.
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
