Imports System.ComponentModel

''' <summary>
''' The annotation selector of a spur, helical or internal gear or a rack: one Boolean for each
''' custom property the part carries. CreateAnnotationString lists the chosen names for
''' InsertAnnotations.
''' </summary>
Public Class AnnotationSpur

    ''' <summary>
    ''' The custom property names in the order the part writes them, each read from the property
    ''' of the same name with spaces (and " - ") as underscores. The two measurement selectors
    ''' and Pin Diameter are named by the kind of gear in CreateAnnotationString.
    ''' </summary>
    Private Shared ReadOnly strNames() As String = { _
        "ProductType", "Gear Standard", "Gear Type", "Units", "Number of Teeth", "Diametral Pitch", _
        "Normal Diametral Pitch", "Module", "Normal Module", "Pressure Angle", "Normal Pressure Angle", _
        "Pitch Diameter", "Base Diameter", "Form Diameter", "Minor Diameter", "Major Diameter", "Addendum", _
        "Dedendum", "Whole Depth", "Tooth Thickness", "Tooth Thickness Normal", "Fillet Radius", "Hob Protuberance", _
        "Circular Pitch", "Backlash", "Addendum Modification", "Addendum Modification Coefficient", "Helix Angle", _
        "Helix Direction", "Lead", "Topping Adjustment", "Full Fillet Radius", "AGMA Quality Class", _
        "Code Tooth Thickness", "Radial Runout", "Pitch Variation", "Profile", "Tooth Alignment", "Total Composite", _
        "Tooth to Tooth Composite", "Tolerance Tooth Thickness", "Cumulative Pitch Deviation Tolerance", _
        "Diameter Tolerance", "Helix Form Tolerance", "Helix Slope Tolerance", "Helix Tolerance Total", _
        "Profile Form Tolerance", "Profile Slope Tolerance", "Profile Tolerance Total", _
        "Single Flank Composite Tolerance T2T", "Single Flank Composite Tolerance Total", _
        "Single Pitch Deviation Tolerance", "Gear Tooth Quality", "Series Allowance", "Series Tolerance", _
        "Tooth Thickness Tolerance", "Upper Tooth Thickness Allowance", "Measurement Over Under Pin Minimum", _
        "Measurement Over Under Pin", "Pin Diameter", "Helical Angle - Ref", "Hand of Helix", "Pitch Diameter - Ref", _
        "Base Diameter - Ref", "Actl Circ Tooth THK - Norm at Pitch Dia", "Span Measurement", _
        "Span Measurement Minimum", "Span Measurement Teeth to Gage Over", "Chordal Tooth Height", _
        "Chordal Tooth Reference Circle", "Chordal Tooth Thickness", "Test Master Gear Pitch Diameter", _
        "Test Radius Max Tooth Thickness", "Test Radius Min Tooth Thickness", "InternalID", _
        "Compressive Yeild Strength PSI", "Material", "Modulus of Elasticity", "Poissons Ratio", _
        "Safe Bending Strength PSI", "Shrinkage Rate", "Tensile Strength Ultimate PSI", _
        "Modification Profile APL Amount", "Modification Profile APL Diameter", "Modification Profile APL Length", _
        "Modification Profile APL Type", "Modification Profile BPL Amount", "Modification Profile BPL Diameter", _
        "Modification Profile BPL Length", "Modification Profile BPL Type" _
    }

#Region " Properties - Browsable"

    ''' <summary>
    ''' Each Boolean is auto-implemented and starts False, so nothing is annotated until checked;
    ''' CreateAnnotationString finds a property only by a name built from its strNames entry, so a
    ''' property and its entry must be renamed together or the lookup fails at run time.
    ''' </summary>
    <Category("a General"), Description("Annotate ProductType.")> Public Property ProductType() As Boolean
    <Category("a General"), Description("Annotate Gear Standard.")> Public Property Gear_Standard() As Boolean
    <Category("a General"), Description("Annotate Gear Type.")> Public Property Gear_Type() As Boolean
    <Category("a General"), Description("Annotate Units.")> Public Property Units() As Boolean
    <Category("a General"), Description("Annotate Number of Teeth.")> Public Property Number_of_Teeth() As Boolean
    <Category("b Gear Data"), Description("Annotate Diametral Pitch.")> Public Property Diametral_Pitch() As Boolean
    <Category("b Gear Data"), Description("Annotate Normal Diametral Pitch.")> Public Property Normal_Diametral_Pitch() As Boolean
    ''' <summary>
    ''' The brackets let the keyword Module be a property name; they are not part of the name, so
    ''' the lookup built from "Module" still finds it.
    ''' </summary>
    <Category("b Gear Data"), Description("Annotate Module.")> Public Property [Module]() As Boolean
    <Category("b Gear Data"), Description("Annotate Normal Module.")> Public Property Normal_Module() As Boolean
    <Category("b Gear Data"), Description("Annotate Pressure Angle.")> Public Property Pressure_Angle() As Boolean
    <Category("b Gear Data"), Description("Annotate Normal Pressure Angle.")> Public Property Normal_Pressure_Angle() As Boolean
    <Category("b Gear Data"), Description("Annotate Pitch Diameter.")> Public Property Pitch_Diameter() As Boolean
    <Category("b Gear Data"), Description("Annotate Base Diameter.")> Public Property Base_Diameter() As Boolean
    <Category("b Gear Data"), Description("Annotate Form Diameter.")> Public Property Form_Diameter() As Boolean
    <Category("b Gear Data"), Description("Annotate Minor Diameter.")> Public Property Minor_Diameter() As Boolean
    <Category("b Gear Data"), Description("Annotate Major Diameter.")> Public Property Major_Diameter() As Boolean
    <Category("b Gear Data"), Description("Annotate Addendum.")> Public Property Addendum() As Boolean
    <Category("b Gear Data"), Description("Annotate Dedendum.")> Public Property Dedendum() As Boolean
    <Category("b Gear Data"), Description("Annotate Whole Depth.")> Public Property Whole_Depth() As Boolean
    <Category("b Gear Data"), Description("Annotate Tooth Thickness.")> Public Property Tooth_Thickness() As Boolean
    <Category("b Gear Data"), Description("Annotate Tooth Thickness Normal.")> Public Property Tooth_Thickness_Normal() As Boolean
    <Category("b Gear Data"), Description("Annotate Fillet Radius.")> Public Property Fillet_Radius() As Boolean
    <Category("b Gear Data"), Description("Annotate Hob Protuberance.")> Public Property Hob_Protuberance() As Boolean
    <Category("b Gear Data"), Description("Annotate Circular Pitch.")> Public Property Circular_Pitch() As Boolean
    <Category("b Gear Data"), Description("Annotate Backlash.")> Public Property Backlash() As Boolean
    <Category("b Gear Data"), Description("Annotate Addendum Modification.")> Public Property Addendum_Modification() As Boolean
    <Category("b Gear Data"), Description("Annotate Addendum Modification Coefficient.")> Public Property Addendum_Modification_Coefficient() As Boolean
    <Category("b Gear Data"), Description("Annotate Helix Angle.")> Public Property Helix_Angle() As Boolean
    <Category("b Gear Data"), Description("Annotate Helix Direction.")> Public Property Helix_Direction() As Boolean
    <Category("b Gear Data"), Description("Annotate Lead.")> Public Property Lead() As Boolean
    <Category("b Gear Data"), Description("Annotate Topping Adjustment.")> Public Property Topping_Adjustment() As Boolean
    <Category("b Gear Data"), Description("Annotate Full Fillet Radius.")> Public Property Full_Fillet_Radius() As Boolean
    ''' <summary>
    ''' Only spaces change in the mapping: "AGMA Quality Class" becomes AGMA_Quality_Class, with the
    ''' capitals as written in strNames.
    ''' </summary>
    <Category("c Quality"), Description("Annotate AGMA Quality Class.")> Public Property AGMA_Quality_Class() As Boolean
    <Category("c Quality"), Description("Annotate Code Tooth Thickness.")> Public Property Code_Tooth_Thickness() As Boolean
    <Category("c Quality"), Description("Annotate Radial Runout.")> Public Property Radial_Runout() As Boolean
    <Category("c Quality"), Description("Annotate Pitch Variation.")> Public Property Pitch_Variation() As Boolean
    <Category("c Quality"), Description("Annotate Profile.")> Public Property Profile() As Boolean
    <Category("c Quality"), Description("Annotate Tooth Alignment.")> Public Property Tooth_Alignment() As Boolean
    <Category("c Quality"), Description("Annotate Total Composite.")> Public Property Total_Composite() As Boolean
    <Category("c Quality"), Description("Annotate Tooth to Tooth Composite.")> Public Property Tooth_to_Tooth_Composite() As Boolean
    <Category("c Quality"), Description("Annotate Tolerance Tooth Thickness.")> Public Property Tolerance_Tooth_Thickness() As Boolean
    <Category("c Quality"), Description("Annotate Cumulative Pitch Deviation Tolerance.")> Public Property Cumulative_Pitch_Deviation_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Diameter Tolerance.")> Public Property Diameter_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Helix Form Tolerance.")> Public Property Helix_Form_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Helix Slope Tolerance.")> Public Property Helix_Slope_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Helix Tolerance Total.")> Public Property Helix_Tolerance_Total() As Boolean
    <Category("c Quality"), Description("Annotate Profile Form Tolerance.")> Public Property Profile_Form_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Profile Slope Tolerance.")> Public Property Profile_Slope_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Profile Tolerance Total.")> Public Property Profile_Tolerance_Total() As Boolean
    <Category("c Quality"), Description("Annotate Single Flank Composite Tolerance T2T.")> Public Property Single_Flank_Composite_Tolerance_T2T() As Boolean
    <Category("c Quality"), Description("Annotate Single Flank Composite Tolerance Total.")> Public Property Single_Flank_Composite_Tolerance_Total() As Boolean
    <Category("c Quality"), Description("Annotate Single Pitch Deviation Tolerance.")> Public Property Single_Pitch_Deviation_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Gear Tooth Quality.")> Public Property Gear_Tooth_Quality() As Boolean
    <Category("c Quality"), Description("Annotate Series Allowance.")> Public Property Series_Allowance() As Boolean
    <Category("c Quality"), Description("Annotate Series Tolerance.")> Public Property Series_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Tooth Thickness Tolerance.")> Public Property Tooth_Thickness_Tolerance() As Boolean
    <Category("c Quality"), Description("Annotate Upper Tooth Thickness Allowance.")> Public Property Upper_Tooth_Thickness_Allowance() As Boolean
    ''' <summary>
    ''' The property is keyed by the strNames entry "Measurement Over Under Pin Minimum", not by the
    ''' text written; for an external straight gear a check here writes "Measurement Over Pins -
    ''' Min", for an internal helical one "Measurement Between Balls - Min".
    ''' </summary>
    <Category("d Inspection"), Description("Annotate the smallest measurement: Over Pins, Between Pins, Over Balls or Between Balls - Min, as the gear is external or internal, straight or helical (none for a rack).")> Public Property Measurement_Over_Under_Pin_Minimum() As Boolean
    ''' <summary>
    ''' Its strNames entry "Measurement Over Under Pin" does not end with "Minimum", so this one
    ''' gets " - Max": an internal straight gear writes "Measurement Between Pins - Max".
    ''' </summary>
    <Category("d Inspection"), Description("Annotate the largest measurement: Over Pins, Between Pins, Over Balls or Between Balls - Max, as the gear is external or internal, straight or helical (none for a rack).")> Public Property Measurement_Over_Under_Pin() As Boolean
    ''' <summary>
    ''' The written name changes to "Ball Diameter" whenever blnHelical is True; only blnHelical
    ''' decides, whatever eType is.
    ''' </summary>
    <Category("d Inspection"), Description("Annotate Pin Diameter, or Ball Diameter for a helical gear.")> Public Property Pin_Diameter() As Boolean
    ''' <summary>
    ''' Its strNames entry "Helical Angle - Ref" contains " - ", which the lookup turns into one
    ''' underscore before the other spaces: "Helical Angle_Ref", then Helical_Angle_Ref; the written
    ''' text keeps the dash.
    ''' </summary>
    <Category("d Inspection"), Description("Annotate Helical Angle - Ref (helical gears only).")> Public Property Helical_Angle_Ref() As Boolean
    <Category("d Inspection"), Description("Annotate Hand of Helix (helical gears only).")> Public Property Hand_of_Helix() As Boolean
    <Category("d Inspection"), Description("Annotate Pitch Diameter - Ref (helical gears only).")> Public Property Pitch_Diameter_Ref() As Boolean
    <Category("d Inspection"), Description("Annotate Base Diameter - Ref (helical gears only).")> Public Property Base_Diameter_Ref() As Boolean
    ''' <summary>
    ''' "Actl Circ Tooth THK - Norm at Pitch Dia" maps the same way: "Actl Circ Tooth THK_Norm at
    ''' Pitch Dia", then this name with every space an underscore.
    ''' </summary>
    <Category("d Inspection"), Description("Annotate Actl Circ Tooth THK - Norm at Pitch Dia (helical gears only).")> Public Property Actl_Circ_Tooth_THK_Norm_at_Pitch_Dia() As Boolean
    <Category("d Inspection"), Description("Annotate Span Measurement.")> Public Property Span_Measurement() As Boolean
    ''' <summary>
    ''' Unlike the pin measurements, the span entries are written under their own names for every
    ''' kind of gear, rack included, because no Case in CreateAnnotationString handles them.
    ''' </summary>
    <Category("d Inspection"), Description("Annotate Span Measurement Minimum.")> Public Property Span_Measurement_Minimum() As Boolean
    <Category("d Inspection"), Description("Annotate Span Measurement Teeth to Gage Over.")> Public Property Span_Measurement_Teeth_to_Gage_Over() As Boolean
    <Category("d Inspection"), Description("Annotate Chordal Tooth Height.")> Public Property Chordal_Tooth_Height() As Boolean
    <Category("d Inspection"), Description("Annotate Chordal Tooth Reference Circle.")> Public Property Chordal_Tooth_Reference_Circle() As Boolean
    <Category("d Inspection"), Description("Annotate Chordal Tooth Thickness.")> Public Property Chordal_Tooth_Thickness() As Boolean
    <Category("d Inspection"), Description("Annotate Test Master Gear Pitch Diameter.")> Public Property Test_Master_Gear_Pitch_Diameter() As Boolean
    <Category("d Inspection"), Description("Annotate Test Radius Max Tooth Thickness.")> Public Property Test_Radius_Max_Tooth_Thickness() As Boolean
    <Category("d Inspection"), Description("Annotate Test Radius Min Tooth Thickness.")> Public Property Test_Radius_Min_Tooth_Thickness() As Boolean
    ''' <summary>
    ''' Grouped under "a General" for the grid, but written where strNames places it, after Test
    ''' Radius Min Tooth Thickness and before the material entries.
    ''' </summary>
    <Category("a General"), Description("Annotate InternalID.")> Public Property InternalID() As Boolean
    ''' <summary>
    ''' The name is matched letter by letter against "Compressive Yeild Strength PSI" in strNames,
    ''' so its spelling must stay the same in both places.
    ''' </summary>
    <Category("e Material"), Description("Annotate Compressive Yeild Strength PSI.")> Public Property Compressive_Yeild_Strength_PSI() As Boolean
    <Category("e Material"), Description("Annotate Material.")> Public Property Material() As Boolean
    <Category("e Material"), Description("Annotate Modulus of Elasticity.")> Public Property Modulus_of_Elasticity() As Boolean
    <Category("e Material"), Description("Annotate Poissons Ratio.")> Public Property Poissons_Ratio() As Boolean
    <Category("e Material"), Description("Annotate Safe Bending Strength PSI.")> Public Property Safe_Bending_Strength_PSI() As Boolean
    <Category("e Material"), Description("Annotate Shrinkage Rate.")> Public Property Shrinkage_Rate() As Boolean
    <Category("e Material"), Description("Annotate Tensile Strength Ultimate PSI.")> Public Property Tensile_Strength_Ultimate_PSI() As Boolean
    ''' <summary>
    ''' APL and BPL are used as they stand; the eight profile-modification entries come last in
    ''' strNames, so they are appended after everything else that is checked.
    ''' </summary>
    <Category("f Profile Modification"), Description("Annotate Modification Profile APL Amount.")> Public Property Modification_Profile_APL_Amount() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile APL Diameter.")> Public Property Modification_Profile_APL_Diameter() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile APL Length.")> Public Property Modification_Profile_APL_Length() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile APL Type.")> Public Property Modification_Profile_APL_Type() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile BPL Amount.")> Public Property Modification_Profile_BPL_Amount() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile BPL Diameter.")> Public Property Modification_Profile_BPL_Diameter() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile BPL Length.")> Public Property Modification_Profile_BPL_Length() As Boolean
    <Category("f Profile Modification"), Description("Annotate Modification Profile BPL Type.")> Public Property Modification_Profile_BPL_Type() As Boolean

#End Region

    ''' <summary>
    ''' Appends to strInput the chosen names, each in double quotes, e.g. "Number of Teeth""Pitch
    ''' Diameter", and returns it. The measurement selectors give Over (external) or Between
    ''' (internal) Pins (straight) or Balls (helical), with " - Min" or " - Max", and nothing for a
    ''' rack; Pin Diameter gives Ball Diameter for a helical gear; the " - Ref" entries and
    ''' "Actl Circ Tooth THK - Norm at Pitch Dia" are written for helical gears only.
    ''' </summary>
    Public Function CreateAnnotationString(ByRef strInput As String, ByVal blnHelical As Boolean, ByVal eType As Spur.ExternalInternalRack) As String
        ' Built once before the loop since it depends only on the arguments; Internal gives
        ' "Between ", any other eType "Over ", so an external helical gear gets "Measurement Over
        ' Balls"; for a rack the text is built but never used, as both measurement entries are
        ' skipped.
        Dim strMeasurement As String = "Measurement " & If(eType = Spur.ExternalInternalRack.Internal, "Between ", "Over ") & If(blnHelical, "Balls", "Pins")
        ' Looping over strNames, not over the properties, makes the order of the written names the
        ' order of strNames, whatever order the grid shows.
        For Each strName As String In strNames
            ' CallByName reads the Boolean by late binding and CBool turns the returned Object
            ' back into a Boolean; the " - " replacement must run first, since replacing spaces
            ' first would give "Helical_Angle_-_Ref", which matches no property, and an entry with
            ' no matching property fails at run time rather than being skipped.
            If CBool(CallByName(Me, strName.Replace(" - ", "_").Replace(" ", "_"), CallType.Get)) Then
                ' The written text defaults to the strNames entry; only the three Case groups
                ' below change it or skip it, and every other checked name is written as it is.
                Dim strOut As String = strName
                ' Select Case compares the strNames entry, not the property name, so each Case
                ' must use the spaced text, dashes included.
                Select Case strName
                    ' The two measurement entries share one branch and differ only in the suffix
                    ' chosen below.
                    Case "Measurement Over Under Pin Minimum", "Measurement Over Under Pin"
                        ' Continue For leaves strInput untouched for this entry, so a rack gets no
                        ' measurement text even when both boxes are checked.
                        If eType = Spur.ExternalInternalRack.Rack Then Continue For
                        ' EndsWith("Minimum") tells the two entries apart: "Measurement Over Under
                        ' Pin Minimum" gives " - Min", the other " - Max"; with strMeasurement
                        ' "Measurement Over Balls" the result is "Measurement Over Balls - Max"
                        ' for the second.
                        strOut = strMeasurement & If(strName.EndsWith("Minimum"), " - Min", " - Max")
                    Case "Pin Diameter"
                        ' Only the written text changes; the check box consulted is still
                        ' Pin_Diameter, so checking it on a helical gear writes "Ball Diameter".
                        If blnHelical Then strOut = "Ball Diameter"
                    ' The Case lists the strNames text with its " - "; writing Helical_Angle_Ref
                    ' here would never match.
                    Case "Helical Angle - Ref", "Hand of Helix", "Pitch Diameter - Ref", "Base Diameter - Ref", "Actl Circ Tooth THK - Norm at Pitch Dia"
                        ' For a straight gear these five entries are skipped before anything is
                        ' appended, so they never appear whatever their boxes say.
                        If Not blnHelical Then Continue For
                End Select
                ' Chr(34) is the double quote; names are joined with no separator, so two checked
                ' names give "Pitch Diameter""Base Diameter", added after whatever strInput
                ' already held.
                strInput &= Chr(34) & strOut & Chr(34)
            End If
        Next
        ' strInput is ByRef, so the caller's variable holds the same appended text as the return
        ' value; with nothing checked it comes back unchanged, and an empty input yields just the
        ' quoted names.
        Return strInput
    End Function

End Class
