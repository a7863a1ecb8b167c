' Builds one Solid Edge part from a gear, spline, worm, hob or screw object by asking that object
' for a PartFeaturesALL description and turning each filled-in section into sketches and features.
' The steps run in a fixed order: base extrude and revolve, then the tooth cut, then the tooth
' pattern, then hubs, taper bore, keyway, auxiliary sketch and custom properties, then joined
' components, an internal spline bore, a bushing and an optional save. tempT is shared across the
' tooth steps: each one that succeeds replaces its contents, so the last tooth step to run decides
' what the pattern step copies. objSketchAxis starts as Nothing and is handed to DrawSketch; the
' later revolves run only once it holds an axis.
Imports SolidEdgeFramework
Imports SolidEdgePart
Imports GearTeqSE.EntitiesCI

Partial Module CadRoutines

    ''' <summary>
    ''' Returns False when no part document can be started, True when strSaveName is empty, and
    ''' otherwise the result of SaveCadPart. S is used late-bound, so it must expose the members
    ''' called for the chosen intWorm code. intWorm selects the feature builder: 0 plain part, 1
    ''' gear, 2 worm, 3 hob, 10 ACME nut, 11 ACME screw. Any other value leaves winParts as Nothing.
    ''' </summary>
    Function CreatePartInCad(ByVal S As Object, ByVal myAP As AssyPosition, ByVal strSaveName As String, ByVal intWorm As Int16) As Boolean
        ' dx and dy receive the start point of each loft profile. They keep their last values
        ' between iterations, so a profile with neither lines nor arcs reuses the previous
        ' profile's point, or (0, 0) for the first profile.
        Dim dx As Double, dy As Double
        Dim dblHubLength_1 As Double, dblHubLength_2 As Double
        Dim strShafttype As String = ""
        ' Holds the single tooth feature that the pattern step copies. Tooth steps clear it and
        ' add their result, and the helix and double-enveloping steps replace it with the
        ' collection they return.
        Dim tempT As New Collection
        Dim winParts As PartFeaturesALL = Nothing
        ' Codes 0 and 1 pass the assembly position to the builder. Codes 10 and 11 cast S, so
        ' those codes need an ACMEScrewThreadSet or the cast throws InvalidCastException.
        Select Case intWorm
            Case 0
                winParts = S.PartCAD(myAP, False)
                strShafttype = ""
            Case 1
                winParts = S.PartCADGear(myAP)
                strShafttype = "Gear"
            ' The hob case leaves strShafttype empty, so its custom properties get the same empty
            ' type label as case 0.
            Case 3
                winParts = S.PartCADhobb
            Case 2
                winParts = S.PartCADworm
                strShafttype = "Worm"
            Case 10
                With CType(S, ACMEScrewThreadSet)
                    winParts = .PartCADNut
                    strShafttype = "Nut"
                End With
            Case 11
                With CType(S, ACMEScrewThreadSet)
                    winParts = .PartCADScrew
                    strShafttype = "Screw"
                End With
        End Select
        Dim Part As PartDocument, objTopPlane As Object
        Dim mySketches As Object, objRevolveModel As Object
        Dim objSketchAxis As Object
        Dim dblScale As Double
        Dim intOriginalUnits As Int16
        Dim intUnits As Integer
        Dim success As Boolean
        ' Every model-unit length below is multiplied by dblScale before it reaches the CAD:
        ' sketch coordinates, plane offsets, pattern radii and linear steps.
        dblScale = CadScale(S, CadUnits.ciM)
        intOriginalUnits = 1
        intUnits = S.Units
        objSketchAxis = Nothing
        ' The part's first protrusion makes its base model.
        objBaseModel = Nothing
        ' objBaseModel and objCAD are module-level and are set afresh on each call, so a second
        ' call does not keep the previous part's base feature.
        objCAD = GetCAD()

        ' Both branches make the same call, so the new document always starts in the source
        ' object's length units.
        Select Case intWorm
            Case 0
                Part = StartNewPart(objCAD, S.LengthUnits)
            Case Else
                Part = StartNewPart(objCAD, S.LengthUnits)
        End Select
        ' Exit Function leaves the Boolean result at its default, so the caller sees False.
        If Part Is Nothing Then
            MessageBox.Show("Cannot start a new part document in CAD. Reducing the number of open CAD documents and try again.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Function
        End If
        SetToIsometricView()
        SetToHiddenEdgeRendering()
        ' This axis on the pattern plane becomes objTopPlane, the reference that both the main and
        ' the joined-component patterns rotate or step along.
        objTopPlane = CreateCadAxisAt00(Part, winParts.Pattern.Plane)
        ' The base extrude runs only when its sketch has an entity collection. Its feature is kept
        ' in objBaseModel, and Depth1, Depth2 and intSideSE set the extent on each side.
        If winParts.SketchExtrudeBase.SketchCI.Entities IsNot Nothing Then
            mySketches = DrawSketch(Part, winParts.SketchExtrudeBase.SketchCI.Entities, winParts.SketchExtrudeBase.SketchCI.Plane, Nothing, objSketchAxis, winParts.SketchRevolveBase.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
            frmCreateModels.txtMessage.Text = "Creating Extrude Sketch " & winParts.PartName
            frmCreateModels.Refresh()
            objBaseModel = ExtrudeSketchCI(Part, mySketches, False, False, winParts.SketchExtrudeBase.Depth1, winParts.SketchExtrudeBase.Depth2, dblScale, winParts.SketchExtrudeBase.Name, winParts.SketchExtrudeBase.intSideSE)
        End If

        ' objSketchAxis is passed in so that the revolve base sketch can supply the axis of
        ' revolution. That same variable then gates the hub, bore, bushing and joined revolves
        ' further down.
        If winParts.SketchRevolveBase.SketchCI.Entities IsNot Nothing Then
            mySketches = DrawSketch(Part, winParts.SketchRevolveBase.SketchCI.Entities, winParts.SketchRevolveBase.SketchCI.Plane, Nothing, objSketchAxis, winParts.SketchRevolveBase.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
            frmCreateModels.txtMessage.Text = "Creating Revolve Sketch " & winParts.PartName
            frmCreateModels.Refresh()
            objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winParts.SketchRevolveBase.Degrees, winParts.SketchRevolveBase.Name, winParts.SketchRevolveBase.IsCut)
        End If

        ' The inner flag is True for an internal spline, or for a Spur whose
        ' External_Internal_Rack is Internal. It is the last DrawSketch argument, so internal
        ' teeth are drawn differently from external ones.
        If winParts.SketchExtrudeTooth IsNot Nothing Then
            Dim inner As Boolean = False
            If TypeOf S Is SplineInternal Then inner = True
            If TypeOf S Is Spur Then
                Dim shaft As Spur = S
                If shaft.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then inner = True
            End If

            frmCreateModels.txtMessage.Text = "Creating Tooth Sketch " & winParts.PartName
            frmCreateModels.Refresh()
            mySketches = DrawSketch(Part, winParts.SketchExtrudeTooth.SketchCI.Entities, winParts.SketchExtrudeTooth.SketchCI.Plane, Nothing, objSketchAxis, winParts.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblScale, 0, inner)

            ' ExtrudeSketchCI's result is stored back into mySketches. Only a non-Nothing feature
            ' replaces tempT, so a failed tooth extrude leaves the pattern collection empty.
            If mySketches IsNot Nothing Then
                frmCreateModels.txtMessage.Text = "Creating Tooth Extrude " & winParts.PartName
                frmCreateModels.Refresh()
                mySketches = ExtrudeSketchCI(Part, mySketches, winParts.SketchExtrudeTooth.IsCut, False, winParts.SketchExtrudeTooth.Depth1, winParts.SketchExtrudeTooth.Depth2, dblScale, winParts.SketchExtrudeTooth.Name, winParts.SketchExtrudeTooth.intSideSE)
                If mySketches IsNot Nothing Then
                    frmCreateModels.txtMessage.Text = "Creating Tooth Pattern " & winParts.PartName
                    frmCreateModels.Refresh()
                    tempT.Clear()
                    tempT.Add(mySketches)
                End If
            End If
        End If

        ' A helical rack tooth is sketched on a plane tilted from the origin plane by
        ' dblHelixAngle. Clockwise selects a right-hand tilt and anything else a left-hand tilt.
        If winParts.HelicalRackTooth.CutName <> "" Then
            Dim sk As HelicalRackCI = winParts.HelicalRackTooth
            Dim objHelicalToothPlane As Object = Nothing

            If sk.Clockwise Then
                objHelicalToothPlane = CreatePlaneAtAngle(Part, Nothing, PartFeaturesALL.PlanesCI.Origin, sk.dblHelixAngle, HelixDirection.Right_Hand)
            Else
                objHelicalToothPlane = CreatePlaneAtAngle(Part, Nothing, PartFeaturesALL.PlanesCI.Origin, sk.dblHelixAngle, HelixDirection.Left_hand)
            End If
            ' Plane code 0 together with an explicit plane object puts the sketch on the tilted
            ' plane rather than on a standard plane.
            Dim objCutSketch As Object = DrawSketch(Part, sk.SketchCI.Entities, 0, objHelicalToothPlane, Nothing, sk.SketchName, Nothing, dblScale, 0, False)
            DeactivateSketch(Part)
            ' dblHelixDepth is passed for both depths with side flag 2, giving the cut the same
            ' extent on both sides of the tilted plane.
            mySketches = ExtrudeSketchCI(Part, objCutSketch, sk.IsCut, False, sk.dblHelixDepth, sk.dblHelixDepth, dblScale, sk.CutName, 2)
            If mySketches IsNot Nothing Then
                frmCreateModels.txtMessage.Text = "Creating Tooth Pattern " & winParts.PartName
                frmCreateModels.Refresh()
                tempT.Clear()
                tempT.Add(mySketches)
            End If
            sk = Nothing
        End If
        'Create the helical short tooth for a taper gerared spline
        If winParts.HelicalGearTooth.CutName <> "" Then
            ' The helical gear tooth for a tapered spline works in three parts: it builds its own
            ' axis, sketches the tooth on an offset plane, and lets CreateHelix sweep it, with the
            ' result replacing tempT.
            Dim sk As HelixCI = winParts.HelicalGearTooth
            Dim objListPlane As Object = Nothing
            Dim objCutPlane As Object
            Dim objPart As Object = Part
            Dim objRefPlane As Object = objPart.RefPlanes(2)
            ' A new profile on the second reference plane gets a line from +dblPlaneOffset to
            ' -dblPlaneOffset along its x axis. For example, an offset of 10 with a scale of 0.001
            ' gives a line from 0.01 to -0.01, and that line is made the axis of revolution.
            objCutPlane = Part.ProfileSets.Add.Profiles.Add(objRefPlane)
            Dim objLine As Object = objCutPlane.Lines2d.AddBy2Points(x1:=sk.dblPlaneOffset * dblScale, Y1:=0, x2:=-sk.dblPlaneOffset * dblScale, Y2:=0.0R)
            Dim objSketchAxis1 As Object = objCutPlane.SetAxisOfRevolution(lineforaxis:=objLine)
            ' The tooth plane sits dblPlaneOffset (scaled) from StartPlane, at the same distance
            ' as the axis line's end.
            Dim objToothPlane As Object = CreatePlaneAtOffset(Part, Nothing, sk.StartPlane, sk.dblPlaneOffset * dblScale, True, sk.ToothPlaneName)
            Dim P1 As New LineCI
            P1.Xs = 0 : P1.Ys = sk.dblPlaneOffset * -2
            P1.Xe = 0 : P1.Ye = sk.dblPlaneOffset * 2
            ' This cast requires S to be a Spur whenever HelicalGearTooth has a cut name.
            Dim objSpur As Spur = S
            ' External gears draw the tooth with the inner flag False, and internal or rack
            ' settings draw it with the flag True.
            If objSpur.External_Internal_Rack = Spur.ExternalInternalRack.External Then
                mySketches = DrawSketch(Part, sk.SketchCI.Entities, sk.SketchCI.Plane, objToothPlane, Nothing, sk.SketchCI.SketchName, Nothing, dblScale, 0, False)
            Else
                mySketches = DrawSketch(Part, sk.SketchCI.Entities, sk.SketchCI.Plane, objToothPlane, Nothing, sk.SketchCI.SketchName, Nothing, dblScale, 0, True)
            End If

            ' The helix runs for twice dblPlaneOffset with one thread around the axis built above,
            ' and its returned collection replaces tempT as the feature to pattern.
            tempT = CreateHelix(Part, mySketches, objSketchAxis1, sk.dblHelixDiameter, sk.dblYc, 1, sk.StartPlane, sk.dblPlaneOffset * 2, sk.HelixPlane, sk.HelixPlaneName, sk.dblWormLead, sk.Reversed, sk.Clockwise, sk.FlipPlaneDirection, sk.SketchName, sk.HelixName, objListPlane, dblScale, 0)
            sk = Nothing
        End If

        'trying bevel gear sketch
        Dim AngTop As Double(,) = New Double(winParts.SketchLoftTooth.intSketches - 1, 2) {}
        ' Sketch(0) must exist, which also means intSketches is at least 1. A worm wheel (code 1)
        ' whose cut method is Cavity skips the loft entirely.
        If winParts.SketchLoftTooth.Sketch(0) IsNot Nothing Then
            If intWorm = 1 And winParts.WormWheelCutMethod = PartFeaturesALL.WormWheelCutType.Cavity Then
            Else
                Dim colCutProfiles As New Collection
                Dim objWormGearAxis As Object = Nothing
                ' oProfiles(i) gets a two-element start point for the profile added to
                ' colCutProfiles in the same iteration. InsertLoftSE therefore receives both lists
                ' in matching order.
                Dim oProfiles(winParts.SketchLoftTooth.intSketches - 1) As Object

                For i As Int16 = 0 To CShort(winParts.SketchLoftTooth.intSketches - 1)
                    ' For a worm wheel cut by the worm axis, the axis is created once at
                    ' dblWormAxisDist, on the first such sketch. Each of these sketches then lies
                    ' on a plane rotated about that axis from the Top plane by its own
                    ' dblPlaneAngle.
                    If winParts.SketchLoftTooth.Sketch(i).Plane = PartFeaturesALL.PlanesCI.WormGearToothByWormAxis Then
                        If objWormGearAxis Is Nothing Then
                            objWormGearAxis = CreateCadAxisAtWorm(Part, winParts.SketchLoftTooth.dblWormAxisDist, dblScale)
                        End If
                        Dim objSketchPlane1 As Object = CreatePlaneAtAngle(Part, objWormGearAxis, PartFeaturesALL.PlanesCI.Top, winParts.SketchLoftTooth.Sketch(i).dblPlaneAngle, HelixDirection.Right_Hand)
                        Dim objTopCutSketch As Profile = DrawSketch(Part, winParts.SketchLoftTooth.Sketch(i).Entities, PartFeaturesALL.PlanesCI.Origin, objSketchPlane1, objSketchAxis, winParts.SketchLoftTooth.Sketch(i).SketchName, Nothing, dblScale, 0, False)
                        Dim rs(1) As Double
                        ' The start point comes from the first line when the profile has lines,
                        ' and otherwise from the first arc.
                        If objTopCutSketch.Lines2d.Count > 0 Then
                            Dim sl As SolidEdgeFrameworkSupport.Line2d
                            sl = objTopCutSketch.Lines2d.Item(1)
                            sl.GetStartPoint(dx, dy)
                        ElseIf objTopCutSketch.Arcs2d.Count > 0 Then
                            Dim sl As SolidEdgeFrameworkSupport.Arc2d
                            sl = objTopCutSketch.Arcs2d.Item(1)
                            sl.GetStartPoint(dx, dy)
                        End If
                        rs(0) = dx : rs(1) = dy
                        oProfiles(i) = rs
                        colCutProfiles.Add(objTopCutSketch)
                        ' Each profile is deactivated before the next one is drawn, so the next
                        ' DrawSketch starts a fresh sketch.
                        DeactivateSketch(Part)
                    Else    'not a bevel gear tooth sketch
                        ' The indexed value is rounded to four decimals, so 0.00004 counts as zero
                        ' and the sketch goes on the Front plane, while 0.0001 gets an offset
                        ' plane.
                        If Math.Round(winParts.SketchLoftTooth(i), 4) = 0 Then 'first sketch at origin
                            Dim objTopCutSketch As Profile = DrawSketch(Part, winParts.SketchLoftTooth.Sketch(i).Entities, PartFeaturesALL.PlanesCI.Front, Nothing, objSketchAxis, winParts.SketchLoftTooth.Sketch(i).SketchName, Nothing, dblScale, 0, False)
                            Dim rs(1) As Double
                            If objTopCutSketch.Lines2d.Count > 0 Then
                                Dim sl As SolidEdgeFrameworkSupport.Line2d
                                sl = objTopCutSketch.Lines2d.Item(1)
                                sl.GetStartPoint(dx, dy)
                            ElseIf objTopCutSketch.Arcs2d.Count > 0 Then
                                Dim sl As SolidEdgeFrameworkSupport.Arc2d
                                sl = objTopCutSketch.Arcs2d.Item(1)
                                sl.GetStartPoint(dx, dy)
                            End If
                            rs(0) = dx : rs(1) = dy
                            oProfiles(i) = rs
                            colCutProfiles.Add(objTopCutSketch)
                        Else 'on another plane
                            ' The offset plane's parent is looked up by the name strPlane returns
                            ' for Offsetplane. Each section gets a plane at its scaled value in
                            ' the direction given by blnPlaneDirection(i), named with its index,
                            ' for example "ToothPlane2".
                            Dim strToothPlane As String = strPlane(Part, winParts.SketchLoftTooth.Offsetplane.GetHashCode)
                            Dim objToothCutPlane As Object = GetPlaneObjectByName(Part, strToothPlane)
                            Dim objTopCutPlane As Object = CreatePlaneAtOffset(Part, objToothCutPlane, PartFeaturesALL.PlanesCI.Origin, winParts.SketchLoftTooth(i) * dblScale, winParts.SketchLoftTooth.blnPlaneDirection(i), "ToothPlane" & i.ToString)
                            Dim objTopCutSketch As Profile = DrawSketch(Part, winParts.SketchLoftTooth.Sketch(i).Entities, PartFeaturesALL.PlanesCI.Origin, objTopCutPlane, objSketchAxis, winParts.SketchLoftTooth.Sketch(i).SketchName, Nothing, dblScale, 0, False)

                            Dim rs(1) As Double
                            If objTopCutSketch.Lines2d.Count > 0 Then
                                Dim sl As SolidEdgeFrameworkSupport.Line2d
                                sl = objTopCutSketch.Lines2d.Item(1)
                                sl.GetStartPoint(dx, dy)
                            ElseIf objTopCutSketch.Arcs2d.Count > 0 Then
                                Dim sl As SolidEdgeFrameworkSupport.Arc2d
                                sl = objTopCutSketch.Arcs2d.Item(1)
                                sl.GetStartPoint(dx, dy)
                            End If
                            rs(0) = dx : rs(1) = dy
                            oProfiles(i) = rs
                            colCutProfiles.Add(objTopCutSketch)
                        End If
                        DeactivateSketch(Part)
                    End If
                Next
                DeactivateSketch(Part)
                tempT.Clear()
                ' The loft is built from all the profiles, and its feature becomes the only member
                ' of tempT.
                Dim objLoftCutModel As Object = InsertLoftSE(Part, colCutProfiles, oProfiles, winParts.SketchLoftTooth.Name, winParts.SketchLoftTooth.IsCut)
                tempT.Clear()
                tempT.Add(objLoftCutModel)
            End If
        End If

        If winParts.Sweep.Name <> "" Then
            ' The bevel tooth sweep receives tempT, the same collection the pattern step reads.
            CreateCompleteBevelToothCut(winParts, Part, dblScale, tempT)
        End If

        ' A worm helix takes priority. The guide-curve double-enveloping cut is used only when
        ' WormHelix has no name, and its returned collection then replaces tempT.
        If winParts.WormHelix.HelixName <> "" Then
            frmCreateModels.txtMessage.Text = "Creating worm helix " & winParts.PartName
            frmCreateModels.Refresh()
            Dim sk As HelixCI = winParts.WormHelix
            Dim objFrontPlane1 As Object = Nothing

            Dim P0 As New LineCI
            ' P0 is a vertical line through the origin spanning four plane offsets. For example,
            ' an offset of 5 with scale 1 runs from (0, -10) to (0, 10).
            P0.Xs = 0 : P0.Ys = sk.dblPlaneOffset * -2 * dblScale
            P0.Xe = 0 : P0.Ye = sk.dblPlaneOffset * 2 * dblScale

            Dim objPart As Object = Part
            Dim objCutPlane As Profile = Part.ProfileSets.Add.Profiles.Add(objPart.RefPlanes(1))
            ' objFrontPlane1 starts as Nothing and is given to DrawSketch, then passed to
            ' CreateHelix in the axis position.
            mySketches = DrawSketch(Part, sk.SketchCI.Entities, sk.SketchCI.Plane, Nothing, objFrontPlane1, sk.SketchCI.SketchName, P0, dblScale, 0, False)

            ' The worm helix repeats intWormThreads times over twice dblPlaneOffset, and its
            ' returned collection replaces tempT.
            tempT = CreateHelix(Part, mySketches, objFrontPlane1, sk.dblHelixDiameter, 0, sk.intWormThreads, sk.StartPlane, sk.dblPlaneOffset * 2, 7, sk.HelixPlaneName, sk.dblWormLead, sk.Reversed, sk.Clockwise, sk.FlipPlaneDirection, sk.SketchName, sk.HelixName, Nothing, dblScale, 2)
            sk = Nothing
        ElseIf winParts.GuideCurveSet.Name <> "" Then
            'create double envelope or worm gear cut if there are no cosumned curves
            'contains sketch, path, and guide curve plane
            tempT = CreateDoubleEnvelopingToothCut(objCAD, Part, winParts.GuideCurveSet, dblScale, 0)

        End If

        ' The worm gear tooth is sketched on a plane offset from StartPlane by dblYc (scaled). A
        ' horizontal line from (0, 0) to (2, 0) is passed with the sketch.
        If winParts.WormGearHelix.HelixName <> "" Then
            frmCreateModels.txtMessage.Text = "Creating worm gear helix" & winParts.PartName
            frmCreateModels.Refresh()
            Dim sk As HelixCI = winParts.WormGearHelix
            Dim objBoolGear As New Object
            Dim objToothPlane As Object = CreatePlaneAtOffset(Part, Nothing, sk.StartPlane, sk.dblYc * dblScale, True, sk.ToothPlaneName)
            Dim objListPlane As Object = Nothing

            Dim P0 As New LineCI
            P0.Xs = 0 : P0.Ys = 0
            P0.Xe = 2 : P0.Ye = 0

            mySketches = DrawSketch(Part, sk.SketchCI.Entities, sk.SketchCI.Plane, objToothPlane, objListPlane, sk.SketchCI.SketchName, P0, dblScale, 0, False)
            If mySketches IsNot Nothing Then
                ' The helix is built only if the sketch was created, so an empty sketch leaves
                ' tempT from the earlier steps.
                tempT = CreateHelix(Part, mySketches, objListPlane, sk.dblHelixDiameter, 0, sk.intWormThreads, sk.StartPlane, sk.dblPlaneOffset * 2, 7, sk.HelixPlaneName, sk.dblWormLead, sk.Reversed, sk.Clockwise, sk.FlipPlaneDirection, sk.SketchName, sk.HelixName, Nothing, dblScale, 1)
            End If
            sk = Nothing
        End If

        ' tempT is a 1-based Collection, so tempT(1) is the tooth feature whose name identifies
        ' what to copy.
        If tempT IsNot Nothing Then
            If tempT.Count > 0 Then
                frmCreateModels.txtMessage.Text = "Creating Tooth Pattern " & winParts.PartName
                frmCreateModels.Refresh()
                Dim objCutModel As Object = New Object
                If winParts.Pattern.PatternType = EntitiesCI.PatternType.Circular Then
                    Try
                        ' RepeatIncrement is compared with π, so it is an angle in radians. A step
                        ' of at most half a turn is patterned; for example, 24 teeth at 2π/24 ≈
                        ' 0.2618 pass. A larger step skips the pattern without a message.
                        If winParts.Pattern.RepeatIncrement <= Math.PI Then
                            objCutModel = PatternCircularCI(objCAD, Part, tempT(1).Name, tempT, "AxisPattern", objTopPlane, winParts.Pattern.TeethToPattern, winParts.Pattern.RepeatIncrement, winParts.Pattern.Name, True, winParts.Pattern.dblPatternRadius * dblScale)
                        End If
                    Catch ex As Exception
                        ' A pattern failure is reported and building continues, so the part still
                        ' gets its hubs, bore and the later features.
                        MessageBox.Show("The circular pattern could not be created.", "GearTeqSE", MessageBoxButtons.OK)
                    End Try
                ElseIf winParts.Pattern.PatternType = EntitiesCI.PatternType.Linear Then
                    Try
                        ' The linear step is in the part's length units, scaled like the sketches.
                        objCutModel = PatternLinearCI(objCAD, Part, tempT(1).Name, tempT, "", objTopPlane, winParts.Pattern.TeethToPattern, winParts.Pattern.RepeatIncrement * dblScale, winParts.Pattern.Name)
                    Catch ex As Exception
                        MessageBox.Show("The linear pattern could not be created.", "GearTeqSE", MessageBoxButtons.OK)
                    End Try
                End If
            End If
        End If

        ' The hub sketches are drawn on the revolve base's axis. They are revolved only when both
        ' the sketch and objSketchAxis exist, so a part with no revolve base gets no hubs.
        mySketches = DrawSketch(Part, winParts.HubRevolve1.SketchCI.Entities, winParts.HubRevolve1.SketchCI.Plane, Nothing, objSketchAxis, winParts.HubRevolve1.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
        If mySketches IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Revolving the Hub1" & winParts.PartName
            frmCreateModels.Refresh()
            If objSketchAxis IsNot Nothing Then
                objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winParts.HubRevolve1.Degrees, winParts.HubRevolve1.Name, winParts.HubRevolve1.IsCut)
            End If
        End If

        ' The second hub follows the same rule as the first. Each revolve overwrites
        ' objRevolveModel, which keeps only the latest feature.
        mySketches = DrawSketch(Part, winParts.HubRevolve2.SketchCI.Entities, winParts.HubRevolve2.SketchCI.Plane, Nothing, objSketchAxis, winParts.HubRevolve2.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
        If mySketches IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Revolving the Hub2" & winParts.PartName
            frmCreateModels.Refresh()
            If objSketchAxis IsNot Nothing Then
                objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winParts.HubRevolve2.Degrees, winParts.HubRevolve2.Name, winParts.HubRevolve2.IsCut)
            End If
        End If

        ' The taper bore needs an entity collection that is not Nothing and has at least one
        ' entity, plus an axis for the revolve.
        If winParts.TaperBoreRevolve.SketchCI.Entities IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Creating the bore" & winParts.PartName
            frmCreateModels.Refresh()
            If winParts.TaperBoreRevolve.SketchCI.Entities.Count > 0 Then
                mySketches = DrawSketch(Part, winParts.TaperBoreRevolve.SketchCI.Entities, winParts.TaperBoreRevolve.SketchCI.Plane, Nothing, objSketchAxis, winParts.TaperBoreRevolve.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
                If mySketches IsNot Nothing Then
                    If objSketchAxis IsNot Nothing Then objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winParts.TaperBoreRevolve.Degrees, winParts.TaperBoreRevolve.Name, winParts.TaperBoreRevolve.IsCut)
                End If
            End If
        End If

        ' The keyway is sketched without an axis and extruded with side flag 1. It is skipped when
        ' its entity collection is Nothing or empty.
        If winParts.Keyway.SketchCI.Entities IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Creating the keyway" & winParts.PartName
            frmCreateModels.Refresh()
            If winParts.Keyway.SketchCI.Entities.Count > 0 Then
                mySketches = DrawSketch(Part, winParts.Keyway.SketchCI.Entities, winParts.Keyway.SketchCI.Plane, Nothing, Nothing, winParts.Keyway.SketchCI.SketchName, Nothing, dblScale, 0, False)
                objRevolveModel = ExtrudeSketchCI(Part, mySketches, winParts.Keyway.IsCut, True, 0, 0, dblScale, winParts.Keyway.Name, 1)
            End If
        End If

        ' The auxiliary sketch is only drawn and closed; no feature is made from it.
        If winParts.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Creating the auxiliary sketch" & winParts.PartName
            frmCreateModels.Refresh()
            mySketches = DrawSketch(Part, winParts.AuxiliarySketch.SketchCI.Entities, winParts.AuxiliarySketch.SketchCI.Plane, Nothing, Nothing, winParts.AuxiliarySketch.SketchCI.SketchName, Nothing, dblScale, 0, False)
            DeactivateSketch(Part)
        End If
        'Take care of custom properties
        ProcessCustomProperty(S, Part, "", strShafttype, "NEW")
        'create joined component
        If winParts.colJoinedObjects IsNot Nothing Then
            frmCreateModels.txtMessage.Text = "Creating the joined component" & winParts.PartName
            frmCreateModels.Refresh()
            ' The ByVal parameter myAP is reused as the loop variable, so after the loop it holds
            ' the last joined entry. The bore step below passes that value to PartCAD.
            For Each myAP In winParts.colJoinedObjects
                Dim objShaft As Object = myAP.objComponent
                ' Each joined component supplies its own feature set. Its base is revolved when
                ' the part has an axis; otherwise it is extruded symmetrically, half the depth
                ' each way, so a Depth of 20 gives 10 on each side.
                Dim winTemp As PartFeaturesALL = objShaft.PartCAD(myAP, False)

                mySketches = DrawSketch(Part, winTemp.SketchRevolveBase.SketchCI.Entities, winTemp.SketchRevolveBase.SketchCI.Plane, Nothing, objSketchAxis, winTemp.SketchRevolveBase.SketchCI.SketchName, winTemp.SketchRevolveBase.Axis, dblScale, 0, False)
                If objSketchAxis Is Nothing Then
                    objBaseModel = ExtrudeSketchCI(Part, mySketches, False, False, winTemp.SketchRevolveBase.Depth / 2, winTemp.SketchRevolveBase.Depth / 2, dblScale, winTemp.SketchRevolveBase.Name, 1)
                Else
                    objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winTemp.SketchRevolveBase.Degrees, winTemp.SketchRevolveBase.Name, winTemp.SketchRevolveBase.IsCut)
                End If

                Dim objToothPlane As Object = Nothing

                ' Clearing tempT for each component makes each joined pattern copy only that
                ' component's tooth.
                tempT.Clear()
                If winTemp.SketchExtrudeTooth IsNot Nothing Then
                    ' A zero Offset sketches the tooth on its own plane. Otherwise a plane is made
                    ' at the scaled Offset from the named plane, with the direction flag True only
                    ' for a positive Offset, so an Offset of -4 gives a distance of -4 × scale
                    ' with the flag False.
                    If winTemp.SketchExtrudeTooth.Offset = 0 Then
                        mySketches = DrawSketch(Part, winTemp.SketchExtrudeTooth.SketchCI.Entities, winTemp.SketchExtrudeTooth.SketchCI.Plane, Nothing, objSketchAxis, winTemp.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblScale, 0, False)
                    Else

                        Dim strToothPlane As String = strPlane(Part, winTemp.SketchExtrudeTooth.SketchCI.Plane.GetHashCode)

                        Dim objToothCutPlane As Object = GetPlaneObjectByName(Part, strToothPlane)
                        objToothPlane = CreatePlaneAtOffset(Part, objToothCutPlane, PartFeaturesALL.PlanesCI.Origin, winTemp.SketchExtrudeTooth.Offset * dblScale, winTemp.SketchExtrudeTooth.Offset > 0, "OffsetPlane" & winTemp.PartName)
                        mySketches = DrawSketch(Part, winTemp.SketchExtrudeTooth.SketchCI.Entities, PartFeaturesALL.PlanesCI.Origin, objToothPlane, objSketchAxis, winTemp.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblScale, 0, False)
                    End If

                    ' A joined tooth is always extruded as a cut with side flag 1, whatever IsCut
                    ' says.
                    tempT.Add(ExtrudeSketchCI(Part, mySketches, True, False, winTemp.SketchExtrudeTooth.Depth1, winTemp.SketchExtrudeTooth.Depth2, dblScale, winTemp.SketchExtrudeTooth.Name, 1))
                End If

                Dim objJoinedCutModel As Object
                If tempT.Count > 0 Then
                    If winTemp.Pattern.PatternType = EntitiesCI.PatternType.Circular Then
                        Try
                            ' Unlike the main pattern, the joined circular pattern has no
                            ' half-turn check. An exception from the linear pattern below
                            ' propagates to the caller.
                            objJoinedCutModel = PatternCircularCI(objCAD, Part, tempT(1).Name, tempT, objTopPlane.Name, objTopPlane, winTemp.Pattern.TeethToPattern, winTemp.Pattern.RepeatIncrement, winTemp.Pattern.Name, True, winTemp.Pattern.dblPatternRadius * dblScale)
                        Catch ex As Exception
                            MessageBox.Show("The circular pattern could not be created.", "GearTeqSE", MessageBoxButtons.OK)
                        End Try
                    ElseIf winTemp.Pattern.PatternType = EntitiesCI.PatternType.Linear Then
                        objJoinedCutModel = PatternLinearCI(objCAD, Part, tempT(1).Name, tempT, objTopPlane.Name, objTopPlane, winTemp.Pattern.TeethToPattern, winTemp.Pattern.RepeatIncrement * dblScale, winTemp.Pattern.Name)
                    End If
                End If
                'if any joined part has offset add together, any joined part Pulley style add together.
                If winTemp.SketchExtrudeTooth IsNot Nothing AndAlso myAP.intMateType = MateType.Joined_Part_Side_1 Then
                    ' The side's hub length is the absolute offset plus half the face width. For
                    ' example, an Offset of -3 and a dblFaceWidth of 10 give 8.
                    dblHubLength_1 = Math.Abs(winTemp.SketchExtrudeTooth.Offset) + objShaft.dblFaceWidth / 2
                ElseIf winTemp.SketchExtrudeTooth IsNot Nothing AndAlso myAP.intMateType = MateType.Joined_Part_Side_2 Then
                    dblHubLength_2 = Math.Abs(winTemp.SketchExtrudeTooth.Offset) + objShaft.dblFaceWidth / 2
                End If

                If winTemp.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
                    ' The auxiliary sketch goes on the offset plane when one was made. When the
                    ' offset is zero or the part has no extruded tooth, objToothPlane is Nothing
                    ' and the sketch goes on its own plane.
                    mySketches = DrawSketch(Part, winTemp.AuxiliarySketch.SketchCI.Entities, If(objToothPlane Is Nothing, winTemp.AuxiliarySketch.SketchCI.Plane, 0), objToothPlane, Nothing, winTemp.AuxiliarySketch.SketchCI.SketchName, Nothing, dblScale, 0, False)
                    DeactivateSketch(Part)
                End If
                ' Each joined component writes its own custom properties into the same part with
                ' an empty type label.
                ProcessCustomProperty(objShaft, Part, "", "", "NEW")
            Next

        End If
        ' Only a SplineInternal bore is cut. Its sketch uses the part's dblScale, but its extrude
        ' depths use dblScale1, taken from the spline's own units.
        If winParts.objBore IsNot Nothing Then
            If TypeOf winParts.objBore Is SplineInternal Then
                Dim objSpline As SplineInternal = winParts.objBore
                Dim objInnerSpline As PartFeaturesALL = objSpline.PartCAD(myAP, False)
                Dim dblScale1 As Double = CadScale(objSpline, CadUnits.ciM)
                If objInnerSpline.SketchExtrudeTooth IsNot Nothing Then
                    mySketches = DrawSketch(Part, objInnerSpline.SketchExtrudeTooth.SketchCI.Entities, objInnerSpline.SketchExtrudeTooth.SketchCI.Plane, Nothing, objSketchAxis, objInnerSpline.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblScale, 0, True)
                    If mySketches IsNot Nothing Then
                        ' The spline tooth is extruded as a cut with side flag 2, and the result
                        ' replaces tempT for the bore pattern.
                        tempT.Clear() : tempT.Add(ExtrudeSketchCI(Part, mySketches, True, True, objInnerSpline.SketchExtrudeTooth.Depth1, objInnerSpline.SketchExtrudeTooth.Depth2, dblScale1, objInnerSpline.SketchExtrudeTooth.Name, 2))
                    End If
                End If
                Dim objBoreCutModel As Object
                If tempT.Count > 0 Then
                    If tempT(1) IsNot Nothing Then
                        ' The bore teeth are patterned about objSketchAxis, the part's revolve
                        ' axis, rather than objTopPlane.
                        objBoreCutModel = PatternCircularCI(objCAD, Part, tempT(1).Name, tempT, "", objSketchAxis, objInnerSpline.Pattern.TeethToPattern, objInnerSpline.Pattern.RepeatIncrement, objInnerSpline.Pattern.Name, True, objInnerSpline.Pattern.dblPatternRadius * dblScale)
                    End If
                End If
                If objInnerSpline.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
                    mySketches = DrawSketch(Part, objInnerSpline.AuxiliarySketch.SketchCI.Entities, objInnerSpline.AuxiliarySketch.SketchCI.Plane, Nothing, Nothing, objInnerSpline.AuxiliarySketch.SketchCI.SketchName, Nothing, dblScale, 0, False)
                    DeactivateSketch(Part)
                End If
            End If
        End If

        If winParts.colJoinedObjects IsNot Nothing Then
            If winParts.colJoinedObjects.Count > 0 Then
            End If
        End If

        ' Splines and planet carriers never get a bushing; every other source type does when its
        ' bushing sketch has entities and an axis exists.
        If TypeOf S Is SplineExternal Or TypeOf S Is SplineInternal Or TypeOf S Is PlanetCarrier Then
        Else
            If winParts.BushingRevolve.SketchCI.Entities IsNot Nothing Then
                If winParts.BushingRevolve.SketchCI.Entities.Count > 0 Then
                    mySketches = DrawSketch(Part, winParts.BushingRevolve.SketchCI.Entities, winParts.BushingRevolve.SketchCI.Plane, Nothing, objSketchAxis, winParts.BushingRevolve.SketchCI.SketchName, winParts.SketchRevolveBase.Axis, dblScale, 0, False)
                    If objSketchAxis IsNot Nothing Then objRevolveModel = RevolveSketchCI(Part, mySketches, objSketchAxis, winParts.BushingRevolve.Degrees, winParts.BushingRevolve.Name, winParts.BushingRevolve.IsCut)
                End If
            End If
        End If

        ' States are restored after every feature has been added and before the document is saved.
        RestoreStates(objCAD, Part)

        ' An empty name leaves the part open and unsaved and still reports success.
        If strSaveName <> "" Then
            success = SaveCadPart(Part, strSaveName)
        Else
            success = True
        End If

        Return success
    End Function

End Module
