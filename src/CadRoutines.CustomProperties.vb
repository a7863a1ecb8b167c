Imports System.Math

Imports SolidEdgeFramework

Partial Module CadRoutines
    ''' <summary>
    ''' Writes one custom property per design value of objComponent onto objCadPart. PreString is
    ''' put in front of every property name, and Action is passed unchanged to every SetCustomInfo
    ''' call. The runtime type of the component decides which set of names is written.
    ''' </summary>
    Public Sub ProcessCustomProperty(objComponent As Object, objCadPart As Object, PreString As String, strPostString As String, Action As String)
        ' Holds the session's decimal setting from entry until it is restored on the last line of
        ' the method.
        Dim eDecimals As Options.enmDecimalPlaces
        ' obj is typed Object, so the Properties read and the "Custom" lookup below are bound
        ' late, at run time, against whatever object objCadPart turns out to be.
        Dim obj As Object


        ' The session's decimal setting is saved and then forced to Normal for the whole write.
        ' Every value below is therefore produced under one known setting, whatever the user
        ' chose.
        eDecimals = objOptions.Decimal_Places
        ' The read into eDecimals on the line above has to come before this assignment. Swapped,
        ' the method would save Normal instead of the user's choice, and the final restore would
        ' put back Normal.
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal

        ' The flag on the main form is cleared before any property is written, and this method
        ' does not set it back.
        frmGearTeq.blnCreatingModel = False

        ' UCase makes the test case-insensitive, so "save", "Save" and "SAVE" all skip the lookup.
        ' Any other text, including an empty Action, runs it. An object with no Properties member
        ' then raises a run-time error after Decimal_Places has already been forced to Normal.
        If UCase(Action) <> "SAVE" Then
            ' Properties is read from the part through late binding, and the result is then
            ' indexed with "Custom". obj ends up holding that inner collection rather than the
            ' outer one.
            obj = objCadPart.Properties
            obj = obj("Custom")
        End If
        ' The version entry is written before the type tests. When objComponent matches none of
        ' the types below, it is the only entry written.
        SetCustomInfo(objCadPart, PreString + "GearTeq Version", "", My.Application.Info.Version.ToString, 0, Action)
        ' The TypeOf tests run in order and the first match wins. If one of these classes ever
        ' inherits from another, the earlier test takes it and the later branch is never reached.
        If TypeOf (objComponent) Is Spur Then 'Spur / Helical
            ' Each branch declares a typed local and assigns objComponent to it. The many property
            ' reads that follow then bind to the class's members at compile time instead of going
            ' through late binding.
            Dim Spur_Gear As Spur

            ' Assigning the Object parameter straight to a typed variable compiles only with
            ' Option Strict Off. The TypeOf test above makes the conversion succeed at run time.
            Spur_Gear = objComponent

            ' ProductType is the first entry in every branch and holds fixed text naming the
            ' branch. Spur and helical gears share "Spur/Helical"; the rounded dblHelicalAngle
            ' test further down decides which measurement labels follow.
            SetCustomInfo(objCadPart, PreString + "ProductType", "", "Spur/Helical", 0, Action)
            ' ToString gives the text form of each value. For an Enum that is the member name. For
            ' a Double it follows the current thread culture, so 2.5 may be stored as "2,5" on a
            ' machine using a comma as decimal separator.
            SetCustomInfo(objCadPart, PreString + "Gear Standard", "", Spur_Gear.Gear_Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Gear Type", "", Spur_Gear.External_Internal_Rack.ToString, 0, Action)
            ' LengthUnits and intNumberOfTeeth go in as they are, without ToString. Any conversion
            ' to SetCustomInfo's parameter type happens at the call, which Option Strict Off
            ' permits.
            SetCustomInfo(objCadPart, PreString + "Units", "", Spur_Gear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", Spur_Gear.intNumberOfTeeth, 0, Action)
            ' Diametral pitch and normal diametral pitch are written for every spur, whatever
            ' LengthUnits holds, so the same part also carries Module and Normal Module next to
            ' them.
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch", "", Spur_Gear.Pitch_Diametral.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Normal Diametral Pitch", "", Spur_Gear.Pitch_Diametral_Normal.ToString, 0, Action)
            ' In this branch only Module goes through Format with the gear's strDecimals pattern.
            ' The other numeric entries use ToString and keep full precision.
            SetCustomInfo(objCadPart, PreString + "Module", "", Format(Spur_Gear.dblModule, Spur_Gear.strDecimals), 0, Action)
            ' Normal Module comes from Normal_Module through plain ToString, while Module above
            ' comes from dblModule through Format. The two entries therefore come from different
            ' members and can show different numbers of decimals.
            SetCustomInfo(objCadPart, PreString + "Normal Module", "", Spur_Gear.Normal_Module.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle", "", Spur_Gear.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Normal Pressure Angle", "", Spur_Gear.Pressure_Angle_Normal.ToString, 0, Action)
            ' The five diameters are written in the order pitch, base, true involute form, minor,
            ' major. Pitch and base diameter are written again under "- Ref" names inside the
            ' helical branch below.
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", Spur_Gear.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Base Diameter", "", Spur_Gear.Diameter_Base.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Form Diameter", "", Spur_Gear.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Minor Diameter", "", Spur_Gear.Diameter_Minor.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Major Diameter", "", Spur_Gear.Diameter_Major.ToString, 0, Action)
            ' Addendum, Dedendum and Whole Depth each come from their own property. Nothing in
            ' this method checks that the stored depth equals the sum of the other two.
            SetCustomInfo(objCadPart, PreString + "Addendum", "", Spur_Gear.Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Dedendum", "", Spur_Gear.Dedendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Whole Depth", "", Spur_Gear.Whole_Depth.ToString, 0, Action)
            ' The helical branch below writes Tooth Thickness again from the same property. It
            ' also repeats Tooth Thickness Normal as "Actl Circ Tooth THK - Norm at Pitch Dia".
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness", "", Spur_Gear.Tooth_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Normal", "", Spur_Gear.Tooth_Thickness_Normal.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Fillet Radius", "", Spur_Gear.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Hob Protuberance", "", Spur_Gear.Hob_Protuberance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Circular Pitch", "", Spur_Gear.Circular_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Backlash", "", Spur_Gear.Backlash.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification", "", Spur_Gear.Addendum_Modification.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Coefficient", "", Spur_Gear.Addendum_Modification_Coefficient.ToString, 0, Action)
            ' Helix Angle is written from Helix_Angle, while the spur/helical test further down
            ' reads dblHelicalAngle. These are separate members, so the stored angle and the
            ' pin-or-ball label choice rest on different properties.
            SetCustomInfo(objCadPart, PreString + "Helix Angle", "", Spur_Gear.Helix_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Helix Direction", "", Spur_Gear.Helix_Direction.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead", "", Spur_Gear.Lead.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Topping Adjustment", "", Spur_Gear.Topping_Adjustment.ToString, 0, Action)

            ' The manufacturing method is reduced to a True/False text here. Unlike the sprocket
            ' and pulley flags, it passes an empty second argument, so it reaches SetCustomInfo as
            ' an ordinary text value.
            If Spur_Gear.Manufacturing_Method = Spur.ManufacturingMethod.Full_Fillet_Radius Then
                ' The literal text "True" is passed, not a Boolean, with an empty second argument.
                ' Any Manufacturing_Method other than Full_Fillet_Radius lands in the Else and
                ' writes "False".
                SetCustomInfo(objCadPart, PreString + "Full Fillet Radius", "", "True", 0, Action)
            Else
                SetCustomInfo(objCadPart, PreString + "Full Fillet Radius", "", "False", 0, Action)
            End If

            ' AGMA Quality Class is written for every spur, and the gear tooth quality entries
            ' follow. No test on Gear_Standard chooses between the two quality systems, so both
            ' are stored side by side.
            SetCustomInfo(objCadPart, PreString + "AGMA Quality Class", "", Spur_Gear.AGMA_Class.ToString, 0, Action)

            SetCustomInfo(objCadPart, PreString + "Code Tooth Thickness", "", Spur_Gear.Code_Tooth_Thickness.ToString, 0, Action)

            ' From here to Single Pitch Deviation Tolerance the values reach SetCustomInfo without
            ' ToString. Their stored text comes from the conversion at the call, not from each
            ' property's own ToString.
            SetCustomInfo(objCadPart, PreString + "Radial Runout", "", Spur_Gear.Radial_Runout, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Variation", "", Spur_Gear.Pitch_Variation, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Profile", "", Spur_Gear.Profile, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Alignment", "", Spur_Gear.Tooth_Alignment, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Total Composite", "", Spur_Gear.Total_Composite, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth to Tooth Composite", "", Spur_Gear.Tooth_to_Tooth_Composite, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Tooth Thickness", "", Spur_Gear.Tolerance_Tooth_Thickness, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Cumulative Pitch Deviation Tolerance", "", Spur_Gear.Cumulative_Pitch_Deviation_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Tolerance", "", Spur_Gear.Diameter_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Helix Form Tolerance", "", Spur_Gear.Helix_Form_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Helix Slope Tolerance", "", Spur_Gear.Helix_Slope_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Helix Tolerance Total", "", Spur_Gear.Helix_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Profile Form Tolerance", "", Spur_Gear.Profile_Form_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Profile Slope Tolerance", "", Spur_Gear.Profile_Slope_Tolerance, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Profile Tolerance Total", "", Spur_Gear.Profile_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Single Flank Composite Tolerance T2T", "", Spur_Gear.Single_Flank_Composite_Tolerance_T2T, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Single Flank Composite Tolerance Total", "", Spur_Gear.Single_Flank_Composite_Tolerance_Total, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Single Pitch Deviation Tolerance", "", Spur_Gear.Single_Pitch_Deviation_Tolerance, 0, Action)

            ' Gear Tooth Quality is taken here from intDINGearToothQuality. This name and the four
            ' that follow are written again after the modification entries further down.
            SetCustomInfo(objCadPart, PreString + "Gear Tooth Quality", "", Spur_Gear.intDINGearToothQuality.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Series Allowance", "", Spur_Gear.Series_Allowance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Series Tolerance", "", Spur_Gear.Series_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Tolerance", "", Spur_Gear.Tooth_Thickness_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Upper Tooth Thickness Allowance", "", Spur_Gear.Upper_Tooth_Thickness_Allowance.ToString, 0, Action)

            ' The helix angle is rounded to four decimal places before the zero test. A residual
            ' angle such as 0.00004 still counts as spur and gets the pin labels. A value of
            ' 0.0002 switches to the ball labels and the extra reference entries below.
            If Round(Spur_Gear.dblHelicalAngle, 4) = 0 Then

                ' Only External and Internal produce a min/max measurement pair. Any other value
                ' of External_Internal_Rack writes no pair, but the pin or ball diameter after the
                ' inner If is still written.
                If Spur_Gear.External_Internal_Rack = Spur.ExternalInternalRack.External Then
                    ' All four label pairs draw on the same two properties. The _Minimum property
                    ' feeds "Min" and the unsuffixed one feeds "Max"; only the stored names change
                    ' between over/between and pins/balls.
                    SetCustomInfo(objCadPart, PreString + "Measurement Over Pins - Min", "", Spur_Gear.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    ' For an External gear whose helix angle rounds to 0, the pair is stored under
                    ' "Measurement Over Pins - Min" and "- Max". With PreString "G1 " the first
                    ' key becomes "G1 Measurement Over Pins - Min".
                    SetCustomInfo(objCadPart, PreString + "Measurement Over Pins - Max", "", Spur_Gear.Measurement_Over_Under_Pin.ToString, 0, Action)
                ElseIf Spur_Gear.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    SetCustomInfo(objCadPart, PreString + "Measurement Between Pins - Min", "", Spur_Gear.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString + "Measurement Between Pins - Max", "", Spur_Gear.Measurement_Over_Under_Pin.ToString, 0, Action)
                End If
                SetCustomInfo(objCadPart, PreString + "Pin Diameter", "", Spur_Gear.Pin_Diameter.ToString, 0, Action)

            Else

                ' The helical side mirrors the spur side: the same External/Internal test and the
                ' same two source properties, then Ball Diameter in place of Pin Diameter, then
                ' the reference entries.
                If Spur_Gear.External_Internal_Rack = Spur.ExternalInternalRack.External Then
                    SetCustomInfo(objCadPart, PreString + "Measurement Over Balls - Min", "", Spur_Gear.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString + "Measurement Over Balls - Max", "", Spur_Gear.Measurement_Over_Under_Pin.ToString, 0, Action)
                ElseIf Spur_Gear.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    SetCustomInfo(objCadPart, PreString + "Measurement Between Balls - Min", "", Spur_Gear.Measurement_Over_Under_Pin_Minimum.ToString, 0, Action)
                    SetCustomInfo(objCadPart, PreString + "Measurement Between Balls - Max", "", Spur_Gear.Measurement_Over_Under_Pin.ToString, 0, Action)
                End If
                ' Ball Diameter reads Pin_Diameter, the same property that feeds Pin Diameter in
                ' the spur case. Only the stored name changes.
                SetCustomInfo(objCadPart, PreString + "Ball Diameter", "", Spur_Gear.Pin_Diameter.ToString, 0, Action)
                ' Tooth Thickness was already written earlier in this branch from the same
                ' property. A helical gear therefore sends this name to SetCustomInfo twice, with
                ' the same text both times.
                SetCustomInfo(objCadPart, PreString + "Tooth Thickness", "", Spur_Gear.Tooth_Thickness.ToString, 0, Action)
                ' These reference entries carry the same values already written as Helix Angle,
                ' Helix Direction, Pitch Diameter, Base Diameter and Tooth Thickness Normal.
                ' Changing a source here and not there makes the two names disagree.
                SetCustomInfo(objCadPart, PreString + "Helical Angle - Ref", "", Spur_Gear.Helix_Angle.ToString, 0, Action)
                ' Hand of Helix carries no "- Ref" suffix, unlike the entries around it, although
                ' it repeats the Helix Direction value.
                SetCustomInfo(objCadPart, PreString + "Hand of Helix", "", Spur_Gear.Helix_Direction.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString + "Pitch Diameter - Ref", "", Spur_Gear.Diameter_Pitch.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString + "Base Diameter - Ref", "", Spur_Gear.Diameter_Base.ToString, 0, Action)
                SetCustomInfo(objCadPart, PreString + "Actl Circ Tooth THK - Norm at Pitch Dia", "", Spur_Gear.Tooth_Thickness_Normal.ToString, 0, Action)
            End If

            ' The span and chordal entries come after the End If, so spur and helical gears both
            ' get them with the same names.
            SetCustomInfo(objCadPart, PreString + "Span Measurement", "", Spur_Gear.Span_Measurement.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Span Measurement Minimum", "", Spur_Gear.Span_Measurement_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Span Measurement Teeth to Gage Over", "", Spur_Gear.Span_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)

            SetCustomInfo(objCadPart, PreString + "Chordal Tooth Height", "", Spur_Gear.Chordal_Tooth_Height.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Tooth Reference Circle", "", Spur_Gear.Chordal_Tooth_Reference_Circle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Tooth Thickness", "", Spur_Gear.Chordal_Tooth_Thickness.ToString, 0, Action)

            ' The three test-gear values go in without ToString, like the tolerance block above.
            SetCustomInfo(objCadPart, PreString + "Test Master Gear Pitch Diameter", "", Spur_Gear.Test_Master_Gear_Pitch_Diameter, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Test Radius Max Tooth Thickness", "", Spur_Gear.Test_Radius_Max, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Test Radius Min Tooth Thickness", "", Spur_Gear.Test_Radius_Min, 0, Action)
            ' InternalID, taken from each class's strInternalID, is written by every branch except
            ' the ACME set. Its place in the write order differs from branch to branch.
            SetCustomInfo(objCadPart, PreString + "InternalID", "", Spur_Gear.strInternalID, 0, Action)
            ' The name strings are the keys under which values land in the part's custom
            ' properties, spelled exactly as given, for example "Compressive Yeild Strength PSI"
            ' and "CrowntoBack". Anything that looks them up by name needs the same text.
            SetCustomInfo(objCadPart, PreString + "Compressive Yeild Strength PSI", "", Spur_Gear.Compressive_Yield_Strength_PSI, 0, Action)
            ' The material block, from Compressive Yeild Strength PSI to Tensile Strength Ultimate
            ' PSI, is written with the same names by the spur, bevel and worm set branches. In all
            ' three only Material goes through ToString; the others are passed as they are.
            SetCustomInfo(objCadPart, PreString + "Material", "", Spur_Gear.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modulus of Elasticity", "", Spur_Gear.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Poissons Ratio", "", Spur_Gear.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Safe Bending Strength PSI", "", Spur_Gear.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Shrinkage Rate", "", Spur_Gear.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tensile Strength Ultimate PSI", "", Spur_Gear.Tensile_Strength_Ultimate_PSI, 0, Action)

            ' APL and BPL each write the same four fields in the same order: Amount, Diameter,
            ' Length, Type. A field added to one side keeps the pattern only if the other side
            ' gets it too.
            SetCustomInfo(objCadPart, PreString + "Modification Profile APL Amount", "", Spur_Gear.Modification_Profile_APL_Amount.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile APL Diameter", "", Spur_Gear.Modification_Profile_APL_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile APL Length", "", Spur_Gear.Modification_Profile_APL_Length.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile APL Type", "", Spur_Gear.Modification_Profile_APL_Type.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile BPL Amount", "", Spur_Gear.Modification_Profile_BPL_Amount.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile BPL Diameter", "", Spur_Gear.Modification_Profile_BPL_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile BPL Length", "", Spur_Gear.Modification_Profile_BPL_Length.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modification Profile BPL Type", "", Spur_Gear.Modification_Profile_BPL_Type.ToString, 0, Action)

            ' The five quality and allowance names from after the tolerance block are written
            ' again here. Gear Tooth Quality now comes from Gear_Tooth_Quality instead of
            ' intDINGearToothQuality, while the other four use the same properties as before.
            ' Which value a part keeps for a repeated name depends on how SetCustomInfo handles a
            ' name it has already written.
            SetCustomInfo(objCadPart, PreString + "Gear Tooth Quality", "", Spur_Gear.Gear_Tooth_Quality.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Series Allowance", "", Spur_Gear.Series_Allowance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Series Tolerance", "", Spur_Gear.Series_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Tolerance", "", Spur_Gear.Tooth_Thickness_Tolerance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Upper Tooth Thickness Allowance", "", Spur_Gear.Upper_Tooth_Thickness_Allowance.ToString, 0, Action)

        ElseIf TypeOf objComponent Is Bevel Then 'Bevel
            ' The bevel branch fills several shared names from differently named members.
            ' Diametral_Pitch, Modular and Coefficient_Addendum_Modification feed names that the
            ' spur branch fills from Pitch_Diametral, dblModule and
            ' Addendum_Modification_Coefficient.
            Dim Bevel_Gear As Bevel

            Bevel_Gear = objComponent

            ' ProductType holds only "Bevel"; the bevel kind goes into its own Bevel Type entry on
            ' the next line.
            SetCustomInfo(objCadPart, PreString + "ProductType", "", "Bevel", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Bevel Type", "", Bevel_Gear.Bevel_Type.ToString, 0, Action)
            ' Here Manufacturing Method is stored as its ToString text. The spur branch instead
            ' reduces its method to the Full Fillet Radius True/False entry.
            SetCustomInfo(objCadPart, PreString + "Manufacturing Method", "", Bevel_Gear.Manufacturing_Method.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", Bevel_Gear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", Bevel_Gear.intNumberOfTeeth, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch", "", Bevel_Gear.Diametral_Pitch.ToString, 0, Action)
            ' Module here is plain ToString of Modular. The strDecimals formatting used for the
            ' spur module is not applied in this branch.
            SetCustomInfo(objCadPart, PreString + "Module", "", Bevel_Gear.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle", "", Bevel_Gear.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", Bevel_Gear.Diameter_Pitch.ToString, 0, Action)

            SetCustomInfo(objCadPart, PreString + "Addendum", "", Bevel_Gear.Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Dedendum", "", Bevel_Gear.Dedendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Whole Depth", "", Bevel_Gear.Whole_Depth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness", "", Bevel_Gear.Tooth_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Fillet Radius", "", Bevel_Gear.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Circular Pitch", "", Bevel_Gear.Circular_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Backlash", "", Bevel_Gear.Backlash.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "CrowntoBack", "", Bevel_Gear.Crown_To_Back.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification", "", Bevel_Gear.Addendum_Modification.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Coefficient", "", Bevel_Gear.Coefficient_Addendum_Modification.ToString, 0, Action)
            ' Spiral Angle and K Factor are written for every bevel, whatever Bevel_Type holds; no
            ' test in this branch looks at Bevel_Type.
            SetCustomInfo(objCadPart, PreString + "Spiral Angle", "", Bevel_Gear.Spiral_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "K Factor", "", Bevel_Gear.K_Factor.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Face Angle", "", Bevel_Gear.Angle_Face.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Root Angle", "", Bevel_Gear.Angle_Root.ToString, 0, Action)
            ' The value stored as Shaft Angle comes from Angles_Sum_of_Pitch. For a bevel pair,
            ' the shaft angle is the sum of the two pitch angles; for example, 26.57° + 63.43° =
            ' 90° for a 1:2 pair.
            SetCustomInfo(objCadPart, PreString + "Shaft Angle", "", Bevel_Gear.Angles_Sum_of_Pitch, 0, Action)
            ' Web Thickness, like Shaft Angle above it, is passed without ToString, unlike the
            ' angle entries before them.
            SetCustomInfo(objCadPart, PreString + "Web Thickness", "", Bevel_Gear.Web_Thickness, 0, Action)
            SetCustomInfo(objCadPart, PreString + "AGMA Quality Class", "", Bevel_Gear.AGMA_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "InternalID", "", Bevel_Gear.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Compressive Yeild Strength PSI", "", Bevel_Gear.Compressive_Yield_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Material", "", Bevel_Gear.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modulus of Elasticity", "", Bevel_Gear.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Poissons Ratio", "", Bevel_Gear.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Safe Bending Strength PSI", "", Bevel_Gear.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Shrinkage Rate", "", Bevel_Gear.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tensile Strength Ultimate PSI", "", Bevel_Gear.Tensile_Strength_Ultimate_PSI, 0, Action)

            ' Lead Crowning Type is stored as ToString text. Drop and Radius are written whatever
            ' value the type holds.
            SetCustomInfo(objCadPart, PreString + "Lead Crowning Type", "", Bevel_Gear.Lead_Crowning_Type.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead Crowning Drop", "", Bevel_Gear.Lead_Crowning_Drop.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead Crowning Radius", "", Bevel_Gear.Lead_Crowning_Radius.ToString, 0, Action)

            ' Pitch Angle comes from Angle_Pitch, a member separate from Angles_Sum_of_Pitch. The
            ' Pitch Angle and Shaft Angle entries are therefore read independently of each other.
            SetCustomInfo(objCadPart, PreString + "Pitch Angle", "", Bevel_Gear.Angle_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Mounting Distance", "", Bevel_Gear.Mounting_Distance.ToString, 0, Action)
            ' The stored name reads "Pitch Apex to Crown" while the source is Crown_To_Apex. It is
            ' the only apex-to-crown value this branch writes.
            SetCustomInfo(objCadPart, PreString + "Pitch Apex to Crown", "", Bevel_Gear.Crown_To_Apex.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Outer Cone Distance", "", Bevel_Gear.Outer_Cone_Distance.ToString, 0, Action)

        ElseIf TypeOf objComponent Is Sprocket Then 'Sprocket
            ' The sprocket branch writes no material or tolerance block. It has twelve entries
            ' after ProductType, ending with InternalID.
            Dim Sprocket_Gear As Sprocket

            Sprocket_Gear = objComponent

            SetCustomInfo(objCadPart, PreString + "ProductType", "", "Sprocket", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", Sprocket_Gear.LengthUnits, 0, Action)
            ' intNumberofTeeth differs only in letter case from the intNumberOfTeeth used in other
            ' branches. Visual Basic identifiers ignore case, so the casing here has no effect on
            ' which member is read.
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", Sprocket_Gear.intNumberofTeeth.ToString, 0, Action)
            ' Chain Pitch is passed as it is, while Chain Number two lines down goes through
            ' ToString.
            SetCustomInfo(objCadPart, PreString + "Chain Pitch", "", Sprocket_Gear.Chain_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", Sprocket_Gear.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chain Number", "", Sprocket_Gear.Chain_Number.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Roller", "", Sprocket_Gear.Roller_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Sprocket Width", "", Sprocket_Gear.Sprocket_Width.ToString, 0, Action)
            ' Only the boolean entries pass "bln" as the second argument: Pointed Tooth, Double
            ' Pitch Single Duty, and Deep Groove in the pulley branch. Every other entry passes an
            ' empty string.
            SetCustomInfo(objCadPart, PreString + "Pointed Tooth", "bln", Sprocket_Gear.Pointed_Tooth.ToString, 0, Action)
            ' If Double_Pitch_Single_Duty is a Boolean, ToString gives "True" or "False". That is
            ' the same spelling the spur branch writes as literals for Full Fillet Radius, though
            ' there the second argument is empty instead of "bln".
            SetCustomInfo(objCadPart, PreString + "Double Pitch Single Duty", "bln", Sprocket_Gear.Double_Pitch_Single_Duty.ToString, 0, Action)
            ' Number of Strands is stored as integer text, so a single-strand chain gives "1".
            SetCustomInfo(objCadPart, PreString + "Number of Strands", "", Sprocket_Gear.intNumberOfStrands.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Series", "", Sprocket_Gear.Chain_Series.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "InternalID", "", Sprocket_Gear.strInternalID, 0, Action)

        ElseIf TypeOf objComponent Is BeltPulley Then 'Belt Pulley
            ' A belt pulley has grooves rather than teeth, so this branch writes Number of Grooves
            ' and no Number of Teeth entry. Pulley OD follows Pitch Diameter.
            Dim BeltPulley_Gear As BeltPulley

            BeltPulley_Gear = objComponent

            SetCustomInfo(objCadPart, PreString + "ProductType", "", "Belt Pulley", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", BeltPulley_Gear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", BeltPulley_Gear.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pulley OD", "", BeltPulley_Gear.Pulley_OD.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Grooves", "", BeltPulley_Gear.intNumberOfGrooves.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Belt Section", "", BeltPulley_Gear.Belt_Section.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Deep Groove", "bln", BeltPulley_Gear.Deep_Groove.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "InternalID", "", BeltPulley_Gear.strInternalID, 0, Action)
        ElseIf TypeOf objComponent Is GearBelt Then 'GearBelt
            Dim GearBelt_Gear As GearBelt

            GearBelt_Gear = objComponent

            ' The class is GearBelt, but the stored ProductType is "Gear Belt Pulley". Anything
            ' matching on ProductType must use this text, not the class name.
            SetCustomInfo(objCadPart, PreString + "ProductType", "", "Gear Belt Pulley", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", GearBelt_Gear.LengthUnits, 0, Action)
            ' CStr is used here where other entries use ToString. For an Enum value the two
            ' differ: CStr gives the underlying number, ToString the member name.
            SetCustomInfo(objCadPart, PreString + "Belt Pitch", "", CStr(GearBelt_Gear.Belt_Pitch), 0, Action)
            ' Belt Width is passed as it is, between the CStr and ToString conversions around it.
            SetCustomInfo(objCadPart, PreString + "Belt Width", "", GearBelt_Gear.Belt_Width, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", GearBelt_Gear.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", GearBelt_Gear.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "InternalID", "", GearBelt_Gear.strInternalID, 0, Action)
        ElseIf TypeOf objComponent Is WormGearSet Then 'WormGearSet

            ' The worm set stores the values of both the wheel and the worm on one part, told
            ' apart by Gear, Wheel or Worm in the names rather than by PreString. With
            ' strPostString "_A", ProductType reads "WormGearSet_A"; an empty strPostString leaves
            ' plain "WormGearSet".
            Dim WormGearSet_WormGear As WormGearSet

            ' strPostString is used only in this branch and the ACME branch, where it is appended
            ' to the ProductType text. All other branches ignore it.
            WormGearSet_WormGear = objComponent

            'Worm Gear
            SetCustomInfo(objCadPart, PreString + "ProductType", "", "WormGearSet" + strPostString, 0, Action)

            SetCustomInfo(objCadPart, PreString + "Units", "", WormGearSet_WormGear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", WormGearSet_WormGear.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Threads", "", WormGearSet_WormGear.intThreads.ToString, 0, Action)
            ' Both diametral pitches go in without ToString, while the two module values that
            ' follow use it.
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch", "", WormGearSet_WormGear.Diametral_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch Normal", "", WormGearSet_WormGear.Diametral_Pitch_Normal, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Module", "", WormGearSet_WormGear.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Module Normal", "", WormGearSet_WormGear.Module_Normal.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle", "", WormGearSet_WormGear.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle Normal", "", WormGearSet_WormGear.Pressure_Angle_Normal.ToString, 0, Action)
            ' Gear and worm pitch diameters are separate entries. Center Distance further down
            ' comes from its own property and is not summed from these.
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Gear", "", WormGearSet_WormGear.Diameter_Pitch_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Worm", "", WormGearSet_WormGear.Diameter_Pitch_Worm.ToString, 0, Action)
            ' Lead Gear, Lead Worm and Lead Worm Angle are written here and again further down as
            ' Worm Gear Lead, Lead Worm and Worm Lead Angle, from the same properties. Lead Worm
            ' is sent under the same name both times.
            SetCustomInfo(objCadPart, PreString + "Lead Gear", "", WormGearSet_WormGear.Lead_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead Worm", "", WormGearSet_WormGear.Lead_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead Worm Angle", "", WormGearSet_WormGear.Lead_Worm_Angle.ToString, 0, Action)
            ' Addendum and dedendum come as a Gear/Worm pair, but Whole Depth is a single entry
            ' for the set.
            SetCustomInfo(objCadPart, PreString + "Addendum Gear", "", WormGearSet_WormGear.Addendum_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Dedendum Gear", "", WormGearSet_WormGear.Dedendum_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Worm", "", WormGearSet_WormGear.Addendum_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Dedendum Worm", "", WormGearSet_WormGear.Dedendum_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Whole Depth", "", WormGearSet_WormGear.Whole_Depth.ToString, 0, Action)

            ' Each coefficient property feeds two names. Addendum Modification Wheel and Addendum
            ' Modification Coefficient Wheel carry the same text, and so do the two Worm names.
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Wheel", "", WormGearSet_WormGear.Addendum_Modification_Coefficient_Wheel.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Coefficient Wheel", "", WormGearSet_WormGear.Addendum_Modification_Coefficient_Wheel.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Worm", "", WormGearSet_WormGear.Addendum_Modification_Coefficient_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum Modification Coefficient Worm", "", WormGearSet_WormGear.Addendum_Modification_Coefficient_Worm.ToString, 0, Action)


            ' Fillet Radius and Direction Gear are single entries for the set; no worm-side
            ' counterpart is written for either.
            SetCustomInfo(objCadPart, PreString + "Fillet Radius", "", WormGearSet_WormGear.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Direction Gear", "", WormGearSet_WormGear.Direction_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Worm Gear Lead", "", WormGearSet_WormGear.Lead_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Lead Worm", "", WormGearSet_WormGear.Lead_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Worm Lead Angle", "", WormGearSet_WormGear.Lead_Worm_Angle.ToString, 0, Action)
            ' The worm outside diameter is formatted with the set's strDecimals pattern, unlike
            ' the surrounding ToString entries.
            SetCustomInfo(objCadPart, PreString + "Worm Outside Diameter", "", Format(WormGearSet_WormGear.dblWormOD, WormGearSet_WormGear.strDecimals), 0, Action)
            ' Length Worm and Face Width Gear give the axial sizes of the two members. Gear
            ' Outside Diameter pairs with the formatted Worm Outside Diameter but uses plain
            ' ToString.
            SetCustomInfo(objCadPart, PreString + "Length Worm", "", WormGearSet_WormGear.Length_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Face Width Gear", "", WormGearSet_WormGear.Face_Width.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Gear Outside Diameter", "", WormGearSet_WormGear.Gear_Outside_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Contact Ratio", "", WormGearSet_WormGear.Contact_Ratio.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Center Distance", "", WormGearSet_WormGear.Center_Distance.ToString, 0, Action)
            ' Backlash and tooth thickness each come as a Gear/Worm pair from separate properties.
            SetCustomInfo(objCadPart, PreString + "Backlash Gear", "", WormGearSet_WormGear.Backlash_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Backlash Worm", "", WormGearSet_WormGear.Backlash_Worm.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Crowning Drop", "", WormGearSet_WormGear.Crowning_Drop.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Gear", "", WormGearSet_WormGear.Tooth_Thickness_Gear.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Worm", "", WormGearSet_WormGear.Tooth_Thickness_Worm.ToString, 0, Action)

            ' InternalID and then the material block close this branch. The material names and
            ' their conversions match the spur and bevel branches.
            SetCustomInfo(objCadPart, PreString + "InternalID", "", WormGearSet_WormGear.strInternalID, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Compressive Yeild Strength PSI", "", WormGearSet_WormGear.Compressive_Yield_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Material", "", WormGearSet_WormGear.Material.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Modulus of Elasticity", "", WormGearSet_WormGear.Modulus_of_Elasticity_KSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Poissons Ratio", "", WormGearSet_WormGear.Poissons_Ratio, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Safe Bending Strength PSI", "", WormGearSet_WormGear.Safe_Bending_Strength_PSI, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Shrinkage Rate", "", WormGearSet_WormGear.Shrinkage_Rate, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tensile Strength Ultimate PSI", "", WormGearSet_WormGear.Tensile_Strength_Ultimate_PSI, 0, Action)

        ElseIf TypeOf objComponent Is SplineExternal Then 'Splined Shaft
            ' The external and internal spline branches write largely the same names in the same
            ' order. External writes tooth thickness and over-pin values, internal writes space
            ' width and between-pin values, and the value conversions differ in places.
            Dim SplineExternal_Gear As SplineExternal

            SplineExternal_Gear = objComponent

            SetCustomInfo(objCadPart, PreString + "ProductType", "", "SplineExternal", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", SplineExternal_Gear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Standard", "", SplineExternal_Gear.Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Root and Fit", "", SplineExternal_Gear.Root_and_Fit.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch", "", SplineExternal_Gear.Pitch_Diametral.ToString, 0, Action)
            ' Diametral Pitch Stub is passed as it is here, while the internal spline branch calls
            ' ToString on the member of the same name.
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch Stub", "", SplineExternal_Gear.Pitch_Diametral_Stub, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Circular", "", SplineExternal_Gear.Pitch_Circular.ToString, 0, Action)
            ' Spline Pitch combines the diametral and stub pitches into one "DP/stub" text. Each
            ' value is formatted to strDecimals and passed through CDbl, so trailing zeros drop.
            ' With a pattern such as "0.000", the values 12 and 24 give "12/24", not
            ' "12.000/24.000".
            SetCustomInfo(objCadPart, PreString + "Spline Pitch", "", CDbl(Format(SplineExternal_Gear.dblDiametralPitch, SplineExternal_Gear.strDecimals)).ToString + "/" + CDbl(Format(SplineExternal_Gear.dblStubPitch, SplineExternal_Gear.strDecimals)).ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Module", "", SplineExternal_Gear.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", SplineExternal_Gear.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle", "", SplineExternal_Gear.Pressure_Angle.ToString, 0, Action)
            ' Pitch Diameter, Base Diameter and the four major/minor limits are passed without
            ' ToString in this branch. The internal branch converts each of them with ToString.
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", SplineExternal_Gear.Diameter_Pitch, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Base Diameter", "", SplineExternal_Gear.Diameter_Base, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter True Involute Form", "", SplineExternal_Gear.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Major Maximum", "", SplineExternal_Gear.Diameter_Major_Maximum, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Major Minimum", "", SplineExternal_Gear.Diameter_Major_Minimum, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Minor Maximum", "", SplineExternal_Gear.Diameter_Minor_Maximum, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Minor Minimum", "", SplineExternal_Gear.Diameter_Minor_Minimum, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Actual Minimum", "", SplineExternal_Gear.Tooth_Thickness_Actual_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Actual Maximum", "", SplineExternal_Gear.Tooth_Thickness_Actual_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Effective Minimum", "", SplineExternal_Gear.Tooth_Thickness_Effective_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Effective Maximum", "", SplineExternal_Gear.Tooth_Thickness_Effective_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tooth Thickness Basic", "", SplineExternal_Gear.Tooth_Thickness_Basic.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pin Diameter", "", SplineExternal_Gear.Pin_Diameter.ToString, 0, Action)
            ' The external spline writes three over-pin values: actual maximum, actual minimum and
            ' effective maximum. The internal branch writes an effective minimum instead of an
            ' effective maximum.
            SetCustomInfo(objCadPart, PreString + "Measurement Over Pins Act Max", "", SplineExternal_Gear.Measurement_Over_Pins_Act_Max.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Measurement Over Pins Act Min", "", SplineExternal_Gear.Measurement_Over_Pins_Act_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Measurement Over Pins Eff Max", "", SplineExternal_Gear.Measurement_Over_Pins_Eff_Max.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Measurement", "", SplineExternal_Gear.Chordal_Measurement.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Measurement Teeth to Gage Over", "", SplineExternal_Gear.Chordal_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)
            ' The stored name is Fillet Radius Minimum, but the value comes from Fillet_Radius.
            SetCustomInfo(objCadPart, PreString + "Fillet Radius Minimum", "", SplineExternal_Gear.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Class", "", SplineExternal_Gear.Tolerance_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Spline Fit Class", "", SplineExternal_Gear.Spline_Fit_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Form Clearance", "", SplineExternal_Gear.Form_Clearance.ToString, 0, Action)
            ' Clearance Effective Minimum is written only for the external spline; the internal
            ' branch has no such entry.
            SetCustomInfo(objCadPart, PreString + "Clearance Effective Minimum", "", SplineExternal_Gear.Clearance_Effective_Minimum.ToString, 0, Action)
            ' The tolerance grade, deviation, As, Tact, Teff, TG and JIS entries are all written
            ' for each spline, whatever Standard holds. No test here chooses between standard
            ' systems.
            SetCustomInfo(objCadPart, PreString + "Tolerance Grade", "", SplineExternal_Gear.Tolerance_Grade.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Deviation", "", SplineExternal_Gear.Deviation.ToString, 0, Action)
            ' As_ carries a trailing underscore because As is a reserved word in Visual Basic. The
            ' stored property name is plain "As".
            SetCustomInfo(objCadPart, PreString + "As", "", SplineExternal_Gear.As_.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tact", "", SplineExternal_Gear.Tact.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Teff", "", SplineExternal_Gear.Teff.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "TG", "", SplineExternal_Gear.TG.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Class JIS", "", SplineExternal_Gear.Tolerance_Class_JIS.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Spline Fit Class JIS", "", SplineExternal_Gear.Spline_Fit_Class_JIS.ToString, 0, Action)
            ' Minor Diameter is formatted to the spline's strDecimals pattern, unlike the ToString
            ' entries above it.
            SetCustomInfo(objCadPart, PreString + "Minor Diameter", "", Format(SplineExternal_Gear.dblMinorDiameter, SplineExternal_Gear.strDecimals), 0, Action)
            ' InternalID comes after Minor Diameter here; the internal branch writes the two in
            ' the reverse order.
            SetCustomInfo(objCadPart, PreString + "InternalID", "", SplineExternal_Gear.strInternalID, 0, Action)

        ElseIf TypeOf objComponent Is SplineInternal Then 'Splined Shaft
            Dim SplineInternal_Gear As SplineInternal

            SplineInternal_Gear = objComponent

            SetCustomInfo(objCadPart, PreString + "ProductType", "", "SplineInternal", 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", SplineInternal_Gear.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Standard", "", SplineInternal_Gear.Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Root and Fit", "", SplineInternal_Gear.Root_and_Fit.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch", "", SplineInternal_Gear.Pitch_Diametral.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diametral Pitch Stub", "", SplineInternal_Gear.Pitch_Diametral_Stub.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Circular", "", SplineInternal_Gear.Pitch_Circular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Module", "", SplineInternal_Gear.Modular.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Number of Teeth", "", SplineInternal_Gear.intNumberOfTeeth.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pressure Angle", "", SplineInternal_Gear.Pressure_Angle.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", SplineInternal_Gear.Diameter_Pitch.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Base Diameter", "", SplineInternal_Gear.Diameter_Base.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter True Involute Form", "", SplineInternal_Gear.Diameter_True_Involute_Form.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Major Maximum", "", SplineInternal_Gear.Diameter_Major_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Major Minimum", "", SplineInternal_Gear.Diameter_Major_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Minor Maximum", "", SplineInternal_Gear.Diameter_Minor_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Minor Minimum", "", SplineInternal_Gear.Diameter_Minor_Minimum.ToString, 0, Action)
            ' Space Width names take the place of the external branch's Tooth Thickness names,
            ' with the same Actual Minimum, Actual Maximum, Effective Minimum, Effective Maximum
            ' and Basic pattern.
            SetCustomInfo(objCadPart, PreString + "Space Width Actual Minimum", "", SplineInternal_Gear.Space_Width_Actual_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Space Width Actual Maximum", "", SplineInternal_Gear.Space_Width_Actual_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Space Width Effective Minimum", "", SplineInternal_Gear.Space_Width_Effective_Minimum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Space Width Effective Maximum", "", SplineInternal_Gear.Space_Width_Effective_Maximum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Space Width Basic", "", SplineInternal_Gear.Space_Width_Basic.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pin Diameter", "", SplineInternal_Gear.Pin_Diameter.ToString, 0, Action)
            ' The between-pin values are actual maximum, actual minimum and effective minimum.
            SetCustomInfo(objCadPart, PreString + "Measurement Between Pins Act Max", "", SplineInternal_Gear.Measurement_Between_Pins_Act_Max.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Measurement Between Pins Act Min", "", SplineInternal_Gear.Measurement_Between_Pins_Act_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Measurement Between Pins Eff Min", "", SplineInternal_Gear.Measurement_Between_Pins_Eff_Min.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Measurement", "", SplineInternal_Gear.Chordal_Measurement.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Chordal Measurement Teeth to Gage Over", "", SplineInternal_Gear.Chordal_Measurement_Teeth_to_Gage_Over.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Fillet Radius Minimum", "", SplineInternal_Gear.Fillet_Radius.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Class", "", SplineInternal_Gear.Tolerance_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Spline Fit Class", "", SplineInternal_Gear.Spline_Fit_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Form Clearance", "", SplineInternal_Gear.Form_Clearance.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Grade", "", SplineInternal_Gear.Tolerance_Grade.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Deviation", "", SplineInternal_Gear.Deviation.ToString, 0, Action)
            ' The stored name "As" is shared with the external branch but is filled here from Ae.
            ' A part shows an "As" entry for either kind of spline.
            SetCustomInfo(objCadPart, PreString + "As", "", SplineInternal_Gear.Ae.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tact", "", SplineInternal_Gear.Tact.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Teff", "", SplineInternal_Gear.Teff.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "TG", "", SplineInternal_Gear.TG.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Tolerance Class JIS", "", SplineInternal_Gear.Tolerance_Class_JIS.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Spline Fit Class JIS", "", SplineInternal_Gear.Spline_Fit_Class_JIS.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "InternalID", "", SplineInternal_Gear.strInternalID, 0, Action)
            ' Minor Diameter is formatted with strDecimals, as in the external branch, and is the
            ' last entry written for an internal spline.
            SetCustomInfo(objCadPart, PreString + "Minor Diameter", "", Format(SplineInternal_Gear.dblMinorDiameter, SplineInternal_Gear.strDecimals), 0, Action)

        ElseIf TypeOf objComponent Is ACMEScrewThreadSet Then 'ACME Set
            ' The ACME set writes standard and class first, then screw and nut sizes, allowances,
            ' addendum and dedendum, and finally six external and six internal diameter limits.
            Dim ACME_Set As ACMEScrewThreadSet

            ACME_Set = objComponent

            ' As in the worm set branch, strPostString is appended to the ProductType text.
            SetCustomInfo(objCadPart, PreString + "ProductType", "", "ACME" + strPostString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Units", "", ACME_Set.LengthUnits, 0, Action)
            SetCustomInfo(objCadPart, PreString + "ACME Standard", "", ACME_Set.ACME_Standard.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "ACME Class", "", ACME_Set.ACME_Class.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Coefficient Addendum", "", ACME_Set.Coefficient_Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Hand Direction", "", ACME_Set.Hand_Direction.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch", "", ACME_Set.Pitch.ToString, 0, Action)
            ' Pitch and Number of Starts are separate entries; no lead value is written for the
            ' ACME set.
            SetCustomInfo(objCadPart, PreString + "Number of Starts", "", ACME_Set.Number_of_Starts.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Length Screw", "", ACME_Set.Length_Screw.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter", "", ACME_Set.Pitch_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Screw Outside Diameter", "", ACME_Set.Screw_Outside_Diameter.ToString, 0, Action)
            ' Basic Thread Height and Basic Tooth Height further down are separate names taken
            ' from separate properties.
            SetCustomInfo(objCadPart, PreString + "Basic Thread Height", "", ACME_Set.Basic_Thread_Height.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Basic Thread Thickness", "", ACME_Set.Basic_Thread_Thickness.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Nut Inside Diameter", "", ACME_Set.Nut_Inside_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Length Nut", "", ACME_Set.Length_Nut.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Diameter Nut Blank", "", ACME_Set.Diameter_Nut_Blank.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Angle of Thread", "", ACME_Set.Angle_of_Thread.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Allowance on Pitch Diameter", "", ACME_Set.Allowance_on_Pitch_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Allowance on Minor Diameter", "", ACME_Set.Allowance_on_Minor_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Allowance on Major Diameter", "", ACME_Set.Allowance_on_Major_Diameter.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Addendum", "", ACME_Set.Addendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Dedendum", "", ACME_Set.Dedendum.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Basic Tooth Height", "", ACME_Set.Basic_Tooth_Height.ToString, 0, Action)
            ' For each of major, pitch and minor diameter, the external limits are written Max
            ' first, then Min.
            SetCustomInfo(objCadPart, PreString + "Major Diameter Max Ext", "", ACME_Set.Major_Diameter_Max_Ext.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Major Diameter Min Ext", "", ACME_Set.Major_Diameter_Min_Ext.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Max Ext", "", ACME_Set.Pitch_Diameter_Max_Ext.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Min Ext", "", ACME_Set.Pitch_Diameter_Min_Ext.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Minor Diameter Max Ext", "", ACME_Set.Minor_Diameter_Max_Ext.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Minor Diameter Min Ext", "", ACME_Set.Minor_Diameter_Min_Ext.ToString, 0, Action)
            ' The internal limits reverse that order, Min first, then Max. The entries follow a
            ' different pattern on the two sides, so anything reading them by position instead of
            ' by name will see the difference.
            SetCustomInfo(objCadPart, PreString + "Major Diameter Min Int", "", ACME_Set.Major_Diameter_Min_Int.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Major Diameter Max Int", "", ACME_Set.Major_Diameter_Max_Int.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Min Int", "", ACME_Set.Pitch_Diameter_Min_Int.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Pitch Diameter Max Int", "", ACME_Set.Pitch_Diameter_Max_Int.ToString, 0, Action)
            SetCustomInfo(objCadPart, PreString + "Minor Diameter Min Int", "", ACME_Set.Minor_Diameter_Min_Int.ToString, 0, Action)
            ' This is the last entry of the last branch. Control then falls through to the restore
            ' of eDecimals.
            SetCustomInfo(objCadPart, PreString + "Minor Diameter Max Int", "", ACME_Set.Minor_Diameter_Max_Int.ToString, 0, Action)

        End If

        ' The saved setting is put back only when control reaches this line, because there is no
        ' Try/Finally. An exception from any SetCustomInfo call above leaves the session on
        ' Normal, and any early exit added above must restore eDecimals as well.
        objOptions.Decimal_Places = eDecimals

    End Sub

End Module
