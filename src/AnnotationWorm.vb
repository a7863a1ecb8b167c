Imports System.ComponentModel

''' <summary>
''' The annotation selector of a worm gear set: one Boolean per custom property that
''' ProcessCustomProperty writes for the set (spaces in the name become underscores). The ticked
''' names are inserted into a drawing as text or a table.
''' </summary>
Public Class AnnotationWorm

    ''' <summary>
    ''' The custom property names in the order ProcessCustomProperty writes them.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = {
        "ProductType", "Units", "Number of Teeth", "Number of Threads", "Diametral Pitch", "Diametral Pitch Normal",
        "Module", "Module Normal", "Pressure Angle", "Pressure Angle Normal", "Pitch Diameter Gear", "Pitch Diameter Worm",
        "Lead Gear", "Lead Worm", "Lead Worm Angle", "Addendum Gear", "Dedendum Gear", "Addendum Worm", "Dedendum Worm",
        "Whole Depth", "Addendum Modification Wheel", "Addendum Modification Coefficient Wheel", "Addendum Modification Worm",
        "Addendum Modification Coefficient Worm", "Fillet Radius", "Direction Gear", "Worm Gear Lead", "Worm Lead Angle",
        "Worm Outside Diameter", "Length Worm", "Face Width Gear", "Gear Outside Diameter", "Contact Ratio", "Center Distance",
        "Backlash Gear", "Backlash Worm", "Crowning Drop", "Tooth Thickness Gear", "Tooth Thickness Worm", "InternalID",
        "Compressive Yeild Strength PSI", "Material", "Modulus of Elasticity", "Poissons Ratio", "Safe Bending Strength PSI",
        "Shrinkage Rate", "Tensile Strength Ultimate PSI"}

#Region " Properties - Browsable"

    ''' <summary>
    ''' Each flag is an auto-implemented Boolean, so every one starts False. Its name must equal an
    ''' entry of strNames letter for letter once that entry's spaces become underscores: the 47
    ''' flags here pair with the 47 names. The letter before each category, "a General" to "e
    ''' Material", makes an alphabetically sorted property grid show the groups in this order.
    ''' </summary>
    <Category("a General")> Public Property ProductType() As Boolean
    <Category("a General")> Public Property Units() As Boolean
    <Category("a General")> Public Property Number_of_Teeth() As Boolean
    <Category("a General")> Public Property Number_of_Threads() As Boolean
    ''' <summary>
    ''' Direction_Gear and InternalID are grouped under General, although strNames lists them among
    ''' the tooth and size values. Grouping in the grid does not reorder strNames.
    ''' </summary>
    <Category("a General")> Public Property Direction_Gear() As Boolean
    <Category("a General")> Public Property InternalID() As Boolean

    ''' <summary>
    ''' A flag has no effect on another flag: Diametral_Pitch and Module can both be ticked, and
    ''' each adds its own name.
    ''' </summary>
    <Category("b Pitch")> Public Property Diametral_Pitch() As Boolean
    <Category("b Pitch")> Public Property Diametral_Pitch_Normal() As Boolean
    ''' <summary>
    ''' Module is a reserved word in Visual Basic, so the brackets are needed. The property is still
    ''' named Module and so pairs with the "Module" entry.
    ''' </summary>
    <Category("b Pitch")> Public Property [Module]() As Boolean
    <Category("b Pitch")> Public Property Module_Normal() As Boolean
    <Category("b Pitch")> Public Property Pressure_Angle() As Boolean
    <Category("b Pitch")> Public Property Pressure_Angle_Normal() As Boolean
    <Category("b Pitch")> Public Property Lead_Gear() As Boolean
    <Category("b Pitch")> Public Property Lead_Worm() As Boolean
    <Category("b Pitch")> Public Property Lead_Worm_Angle() As Boolean
    ''' <summary>
    ''' Worm_Gear_Lead and Worm_Lead_Angle are separate flags from Lead_Gear and Lead_Worm_Angle.
    ''' Each pairs with its own entry of strNames.
    ''' </summary>
    <Category("b Pitch")> Public Property Worm_Gear_Lead() As Boolean
    <Category("b Pitch")> Public Property Worm_Lead_Angle() As Boolean

    <Category("c Size")> Public Property Pitch_Diameter_Gear() As Boolean
    <Category("c Size")> Public Property Pitch_Diameter_Worm() As Boolean
    <Category("c Size")> Public Property Worm_Outside_Diameter() As Boolean
    <Category("c Size")> Public Property Gear_Outside_Diameter() As Boolean
    <Category("c Size")> Public Property Center_Distance() As Boolean
    <Category("c Size")> Public Property Face_Width_Gear() As Boolean
    <Category("c Size")> Public Property Length_Worm() As Boolean

    <Category("d Tooth")> Public Property Addendum_Gear() As Boolean
    <Category("d Tooth")> Public Property Dedendum_Gear() As Boolean
    <Category("d Tooth")> Public Property Addendum_Worm() As Boolean
    <Category("d Tooth")> Public Property Dedendum_Worm() As Boolean
    <Category("d Tooth")> Public Property Whole_Depth() As Boolean
    ''' <summary>
    ''' The Wheel and Worm addendum modification values and their coefficients are four separate
    ''' entries, so each needs its own flag.
    ''' </summary>
    <Category("d Tooth")> Public Property Addendum_Modification_Wheel() As Boolean
    <Category("d Tooth")> Public Property Addendum_Modification_Coefficient_Wheel() As Boolean
    <Category("d Tooth")> Public Property Addendum_Modification_Worm() As Boolean
    <Category("d Tooth")> Public Property Addendum_Modification_Coefficient_Worm() As Boolean
    <Category("d Tooth")> Public Property Fillet_Radius() As Boolean
    <Category("d Tooth")> Public Property Contact_Ratio() As Boolean
    <Category("d Tooth")> Public Property Backlash_Gear() As Boolean
    <Category("d Tooth")> Public Property Backlash_Worm() As Boolean
    <Category("d Tooth")> Public Property Crowning_Drop() As Boolean
    <Category("d Tooth")> Public Property Tooth_Thickness_Gear() As Boolean
    <Category("d Tooth")> Public Property Tooth_Thickness_Worm() As Boolean

    ''' <summary>
    ''' The spelling Yeild matches the strNames entry "Compressive Yeild Strength PSI". If only one
    ''' of the two is renamed, the flag no longer pairs with its name.
    ''' </summary>
    <Category("e Material")> Public Property Compressive_Yeild_Strength_PSI() As Boolean
    <Category("e Material")> Public Property Material() As Boolean
    <Category("e Material")> Public Property Modulus_of_Elasticity() As Boolean
    <Category("e Material")> Public Property Poissons_Ratio() As Boolean
    <Category("e Material")> Public Property Safe_Bending_Strength_PSI() As Boolean
    <Category("e Material")> Public Property Shrinkage_Rate() As Boolean
    ''' <summary>
    ''' Adding a property here also needs a matching entry in strNames, or the new flag pairs with
    ''' no name.
    ''' </summary>
    <Category("e Material")> Public Property Tensile_Strength_Ultimate_PSI() As Boolean

#End Region

    ''' <summary>
    ''' Appends each ticked name, in double quotes, to strInput and returns it, e.g.
    ''' "Number of Teeth""Center Distance".
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String) As String
        ' Me is passed as the set of flags to read and strNames as the names they pair with.
        ' Because the result is strInput with names added after it, one call's result can be fed
        ' into the next call to gather names from several selectors.
        Return AnnotationNames.AppendChecked(Me, strNames, strInput)
    End Function

End Class
