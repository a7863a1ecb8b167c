' Builds Solid Edge part features from sketch profiles: revolved and extruded protrusions and
' cutouts, helical cutouts, and circular or linear patterns of an existing feature, plus reference
' plane lookup and sketch line creation. Most lengths arrive in caller units and are multiplied by
' an mUnits factor before they reach the API. The module-level objBaseModel is shared state:
' protrusion routines set it, and the revolve and extrude cuts depend on it, so a base protrusion
' has to be built before those cuts. Revolve and extrude end their profile with a closed-profile
' check and hide it once the feature exists. The pattern routines sketch their own pattern layout
' on the third reference plane and pattern the first feature of the collection they are given.
Option Strict Off
Option Explicit On

Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgePart
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module CadRoutines

    ''' <summary>
    ''' Sweeps objSketch along a helix about an axis and cuts it from the first model. Returns
    ''' Nothing when objSketch is Nothing. Otherwise it returns a collection that holds the named
    ''' helix cutout, or an empty collection when AddFinite gives back Nothing.
    ''' </summary>
    Private Function CreateHelix(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal AxisOfRevolution As Object, ByVal dblDiameter As Double, ByVal Yc As Double, ByVal intThreads As Single, ByVal RefPlane As PartFeaturesALL.PlanesCI, ByVal dblOffset As Double, ByVal HelixPlane As PartFeaturesALL.PlanesCI, ByVal strHelixPlaneName As String, ByVal dblWormLead As Double, ByVal blnReversed As Boolean, ByVal blnClockwised As Boolean, ByVal blnFlipDir As Boolean, ByVal strSketchName As String, ByVal strHelixName As String, ByRef objHelixPlane As Object, ByVal mUnits As Double, ByVal intType As Integer) As Collection
        Dim colFeatures As New Collection
        If objSketch Is Nothing Then Return Nothing
        Dim iSide As Integer
        Dim AxisLine As SolidEdgePart.RefAxis
        Dim tempDoc As PartDocument
        Dim objHelixCutouts As HelixCutouts
        Dim oTempHelixCutouts() As SolidEdgePart.Profile
        Dim oMidProfile As SolidEdgePart.Profile
        Dim objHelix As HelixCutout
        ' With intType 1 or 2, the sketch turns AxisOfRevolution into its own revolution axis. Any
        ' other value uses AxisOfRevolution directly as a RefAxis. iSide is then passed unchanged
        ' as the second argument of AddFinite.
        If intType = 1 Then 'X axis
            'This is the X axis
            AxisLine = objSketch.SetAxisOfRevolution(LineForAxis:=AxisOfRevolution)
            If blnClockwised Then
                iSide = 29
            Else
                iSide = 30
            End If
        ElseIf intType = 2 Then 'Y axis
            'This is the Y axis
            AxisLine = objSketch.SetAxisOfRevolution(LineForAxis:=AxisOfRevolution)
            If Not blnClockwised Then
                iSide = 29
            Else
                iSide = 29
            End If
        Else
            'This is the RefAxis object
            AxisLine = AxisOfRevolution
            iSide = 30
        End If

        tempDoc = objCadPart
        ' Reads the helix cutouts of the first model, so the part must already hold a model, such
        ' as one built by ExtrudeSketchCI or RevolveSketchCI.
        objHelixCutouts = (tempDoc.Models.Item(1).HelixCutouts)
        ' Two slots are allocated, but only slot 0 is filled, with the sketch itself cast to a
        ' Profile.
        ReDim oTempHelixCutouts(1)
        oMidProfile = objSketch
        oTempHelixCutouts(0) = oMidProfile

        ' Both calls are identical except for the last argument: igRight when blnClockwised,
        ' igLeft otherwise. The lead is scaled by mUnits, e.g. 5 with mUnits 0.001 gives 0.005,
        ' while dblOffset * 2 / dblWormLead is a unitless ratio, e.g. 10 * 2 / 5 = 4. A
        ' dblWormLead of zero makes that Double division yield Infinity or NaN rather than throw.
        If blnClockwised Then
            objHelix = objHelixCutouts.AddFinite(
                AxisLine,
                iSide,
                1,
                oTempHelixCutouts,
                FeaturePropertyConstants.igRight,
                0.05,
                dblWormLead * mUnits,
                dblOffset * 2 / dblWormLead,
                FeaturePropertyConstants.igRight)
        Else
            objHelix = objHelixCutouts.AddFinite(
                AxisLine,
                iSide,
                1,
                oTempHelixCutouts,
                FeaturePropertyConstants.igRight,
                0.05,
                dblWormLead * mUnits,
                dblOffset * 2 / dblWormLead,
                FeaturePropertyConstants.igLeft)
        End If
        ' The profile is hidden only after the cutout has been created from it.
        oMidProfile.Visible = False

        If Not objHelix Is Nothing Then
            objHelix.Name = strHelixName
            colFeatures.Add(objHelix)
        End If
        ' The axis is hidden whether it came from the sketch or was passed in as a RefAxis.
        If AxisLine IsNot Nothing Then AxisLine.Visible = False
        'Return the helix
        Return colFeatures
    End Function

    ''' <summary>
    ''' Maps a plane name to a fixed RefPlanes index: Front is 3, Top is 1, Right is 2. The
    ''' comparison is an exact string match against the enum names, so any other spelling returns
    ''' Nothing.
    ''' </summary>
    Public Function GetPlaneObjectByName(objCadPart As Object, strName As String) As Object
        Dim doc As SolidEdgePart.PartDocument = objCadPart
        Select Case strName
            Case PartFeaturesALL.PlanesCI.Front.ToString
                Return doc.RefPlanes.Item(3)
            Case PartFeaturesALL.PlanesCI.Top.ToString
                Return doc.RefPlanes.Item(1)
            Case PartFeaturesALL.PlanesCI.Right.ToString
                Return doc.RefPlanes.Item(2)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Revolves objSketch a full turn (PI2) about Axis, either as a cutout or as a protrusion, and
    ''' returns the new feature. It returns Nothing for an open profile, or for a cut when no base
    ''' model exists yet. The Degrees argument does not affect the sweep angle.
    ''' </summary>
    Private Function RevolveSketchCI(
                                            ByVal objPartCAD As Object,
                                            ByVal objSketch As Object,
                                            ByVal Axis As Object,
                                            ByVal Degrees As Double,
                                            ByVal strName As String,
                                            ByVal mIsCut As Boolean
                                        ) As Object
        Dim oRevolve As Object = Nothing
        Dim oProfiles(1) As Object
        oProfiles(0) = objSketch
        Dim myAxis As RefAxis = objSketch.SetAxisOfRevolution(lineforaxis:=Axis)
        ' Ending with igClosed validates the profile. Any nonzero result is treated as open, and
        ' no feature is built.
        Dim lngError As Long = objSketch.End(ValidationCriteria:=SEconst.igClosed)
        Dim tempDocument As PartDocument
        If Not lngError = 0 Then
            MessageBox.Show("Profile for the revolved feature is not closed.", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        Else
            tempDocument = objPartCAD
            If mIsCut Then
                ' A cut needs an existing solid, so when no protrusion has set objBaseModel the
                ' function returns before the model is touched.
                If objBaseModel Is Nothing Then Return Nothing
                ' The cut is added through the first model of the document, on the igLeft side,
                ' ending at igLineEnd.
                Dim oNewCut As Object = tempDocument.Models.Item(1).RevolvedCutouts.AddFinite(
                                objSketch,
                                myAxis,
                                SolidEdgePart.FeaturePropertyConstants.igLeft,
                                SEconst.igLineEnd,
                                PI2)
                oRevolve = oNewCut
                ' A failure while naming is ignored, so the cut is still returned.
                Try
                    oNewCut.Name = strName
                    oNewCut = Nothing
                Catch ex As Exception

                End Try
            Else
                ' Each revolved protrusion replaces objBaseModel with the model returned here,
                ' which later cuts and protrusions then build on.
                objBaseModel = tempDocument.Models.AddFiniteRevolvedProtrusion(
                    1,
                    oProfiles,
                    myAxis,
                    FeaturePropertyConstants.igLeft,
                    PI2)
                ' The newest revolved protrusion is taken as the last item by Count; that one is
                ' named and returned.
                Dim oNewProtrusion As RevolvedProtrusion = objBaseModel.RevolvedProtrusions.Item(objBaseModel.RevolvedProtrusions.Count)
                oRevolve = oNewProtrusion
                Try
                    oNewProtrusion.Name = strName
                    oNewProtrusion = Nothing
                Catch ex As Exception

                End Try

            End If

            ' Hiding the sketch is best effort: an error here does not stop the feature from being
            ' returned.
            Try
                objSketch.Visible = False
            Catch ex As Exception

            End Try

            Return oRevolve

        End If

    End Function
    ''' <summary>
    ''' Ends the sketch, then cuts from objBaseModel or adds a symmetric protrusion to it (the first
    ''' protrusion makes objBaseModel and returns it). When the cut fails the user is told and
    ''' Nothing is returned.
    ''' </summary>
    Private Function ExtrudeSketchCI(
                                        ByVal objPart As Object,
                                        ByVal objSketch As Object,
                                        ByVal mIsCut As Boolean,
                                        ByVal blnThroughAll As Boolean,
                                        ByVal dblDepth1 As Double,
                                        ByVal dblDepth2 As Double,
                                        ByVal mUnits As Double,
                                        ByVal strName As String,
                                        ByVal intSESide As Short
                                    ) As Object
        Dim oExtrude As Object = Nothing
        If Not objSketch Is Nothing Then
            ' The closed check runs before both cuts and protrusions, and an open profile stops
            ' both.
            Dim lngError As Long = objSketch.End(ValidationCriteria:=SEconst.igClosed)
            If Not lngError = 0 Then
                MessageBox.Show("Profile for the extruded protrusion feature is not closed.", "GearTeqSE", MessageBoxButtons.OK)
                Return Nothing
            End If

            Dim objProfile As SolidEdgePart.Profile = objSketch
            If mIsCut Then
                If Not blnThroughAll Then
                    Try
                        ' Both depths are summed and scaled, then a tiny margin is added, e.g. (10
                        ' + 5) * 0.001 + 0.000001 = 0.015001. Even a zero sum still gives a
                        ' positive symmetric depth. If objBaseModel is Nothing, the call throws
                        ' inside the Try and the message is shown.
                        Dim dblDept As Double = (dblDepth1 + dblDepth2) * mUnits + 0.000001
                        oExtrude = objBaseModel.ExtrudedCutouts.AddFinite(
                            objProfile,
                            intSESide,
                            FeaturePropertyConstants.igSymmetric,
                            dblDept)
                    Catch ex As Exception
                        MessageBox.Show("The extruded cut could not be created.", "GearTeqSE", MessageBoxButtons.OK)
                    End Try
                Else
                    Try
                        ' Through-all cuts ignore both depths and extend in both directions
                        ' (igBoth) from the profile plane.
                        oExtrude = objBaseModel.ExtrudedCutouts.AddThroughAll(
                            objProfile,
                            intSESide,
                            FeaturePropertyConstants.igBoth)
                    Catch ex As Exception
                        MessageBox.Show("The extruded cut could not be created.", "GearTeqSE", MessageBoxButtons.OK)
                    End Try
                End If
            Else
                Dim dblDept As Double = (dblDepth1 + dblDepth2) * mUnits + 0.000001
                ' The first protrusion makes the base model; later ones are added to it.
                If objBaseModel Is Nothing Then
                    Dim tempDocument1 As PartDocument = objPart
                    Dim oProfiles(1) As Object
                    oProfiles(0) = objSketch
                    objBaseModel = tempDocument1.Models.AddFiniteExtrudedProtrusion(
                                 1,
                                 oProfiles,
                                 FeaturePropertyConstants.igSymmetric,
                                 dblDept)
                Else
                    ' A later protrusion goes on intSESide with the same symmetric depth. Its
                    ' feature object is not kept, so the model is what gets returned.
                    objBaseModel.ExtrudedProtrusions.AddFinite(objProfile, intSESide, FeaturePropertyConstants.igSymmetric, dblDept)
                End If
                ' For protrusions the model, not a single feature, is returned, so strName below
                ' is applied to objBaseModel.
                oExtrude = objBaseModel
            End If
            ' The name is set and the profile hidden together. A failure in either is ignored and
            ' oExtrude is still returned.
            If Not oExtrude Is Nothing Then
                Try
                    oExtrude.Name = strName
                    objProfile.Visible = False
                Catch ex As Exception
                End Try
            End If
        End If
        Return oExtrude
    End Function

    Private Function PatternCircularCI(ByVal objCAD As Object, ByVal objPart As Object, ByVal strFeature As String, ByVal colFeatures As Collection, ByVal strAxis As String, ByVal objAxis As Object, ByVal intTeeth As Short, ByVal dblSpacing As Double, ByVal strName As String, ByVal blnGeoPattern As Boolean, ByVal PDforSEinUnits As Double) As Object
        'Need to add a feature by New profile or default planes of the part
        Dim oProfile As Profile = objPart.ProfileSets.Add.Profiles.Add(objPart.RefPlanes(3))
        ' Draws a circular pattern of intTeeth occurrences, centred at the sketch origin, with
        ' radius PDforSEinUnits and dblSpacing passed unscaled. This drawing is the layout that
        ' Patterns.Add reproduces.
        oProfile.CircularPatterns2d.AddByArc(
            0, 0,
            0,
            PDforSEinUnits, 'Radius
            dblSpacing,
            SolidEdgeFrameworkSupport.Geom2dOrientationConstants.igGeom2dOrientClockwise,
            SolidEdgeFrameworkSupport.PatternOffsetTypeConstants.sePatternFixedOffset,
            intTeeth,
            dblSpacing)

        'The iGearTooth is added to the model sketch
        Dim insertFeatures(1) As Object
        ' Only the first feature of colFeatures is patterned. An empty collection throws here,
        ' before the Try.
        insertFeatures(0) = colFeatures.Item(1)
        Dim oModel As SolidEdgePart.Model = objPart.Models(1)
        Try
            ' A pattern error is caught and turned into a Nothing result, so callers must check
            ' the return value.
            Dim insertedPattern As SolidEdgePart.Pattern = oModel.Patterns.Add(1, insertFeatures, oProfile, SolidEdgePart.PatternTypeConstants.seSmartPattern)

            insertedPattern.Name = strName
            Return insertedPattern
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Patterns the first feature of colFeatures along a rectangular layout drawn on a new profile
    ''' on the third reference plane, then names the result when one is created.
    ''' </summary>
    Private Function PatternLinearCI(
                                ByVal objCAD As Object,
                                ByVal objPart As Object,
                                ByVal strFeature As String,
                                ByVal colFeatures As Collection,
                                ByVal strAxis As String,
                                ByVal objAxis As Object,
                                ByVal intTeeth As Short,
                                ByVal dblSpacing As Double,
                                ByVal strName As String
                                ) As Object

        Dim objSketchProfile As SolidEdgePart.Profile = objPart.ProfileSets.Add.Profiles.Add(objPart.RefPlanes(3))
        ' The layout spans dblSpacing * intTeeth, e.g. 0.005 * 12 = 0.06, with 1 and intTeeth as
        ' the counts and dblSpacing as the last spacing argument.
        objSketchProfile.RectangularPatterns2d.Add(0.0R, 0.0R, 0.01R, dblSpacing * intTeeth, Math.PI,
                                     SolidEdgeFrameworkSupport.PatternOffsetTypeConstants.sePatternFillOffset, 1,
                                     intTeeth, 0, dblSpacing)

        Dim insertFeatures(1) As Object
        insertFeatures(0) = colFeatures.Item(1)
        Dim oModel As SolidEdgePart.Model = objPart.Models(1)
        ' Unlike the circular routine, this call has no Try, so an API error propagates to the
        ' caller.
        Dim insertedPattern As SolidEdgePart.Pattern = oModel.Patterns.Add(1, insertFeatures, objSketchProfile, SolidEdgePart.PatternTypeConstants.seSmartPattern)
        If Not insertedPattern Is Nothing Then
            insertedPattern.Name = strName
        End If
        Return insertedPattern
    End Function

    Private Function CreateLineCI(
                                    ByVal Part As Object,
                                    ByVal objBaseSketch As Object,
                                    ByVal Xs As Double,
                                    ByVal Ys As Double,
                                    ByVal Zs As Double,
                                    ByVal objStartPoint As Object,
                                    ByVal Xe As Double,
                                    ByVal Ye As Double,
                                    ByVal Ze As Double,
                                    ByVal objEndPoint As Object,
                                    ByVal mUnits As Double,
                                    ByVal Construction As Boolean
                                    ) As Object
        If objBaseSketch Is Nothing Then Return Nothing
        ' Only the X and Y values are used, each multiplied by mUnits, e.g. Xs 20 with mUnits
        ' 0.001 places the start at 0.02. A Nothing sketch returns Nothing before any drawing.
        Dim oLine2d As Object = objBaseSketch.Lines2d.AddBy2Points(Xs * mUnits, Ys * mUnits, Xe * mUnits, Ye * mUnits)

        ' The Construction flag is handed to ConstructionCI for the new line before the line is
        ' returned.
        ConstructionCI(oLine2d, Construction)

        Return oLine2d
    End Function

    Public Function CreateSeriesofLines(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal myArray() As Double, ByVal mUnits As Double, ByVal Construction As Boolean, ByVal Fixed As Boolean, RotateRad As Single) As Object
        Return Nothing
    End Function

    Public Function CreateSeriesofArcs(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal myArray() As Double, ByVal mUnits As Double, ByVal Construction As Boolean, ByVal Fixed As Boolean, RotateRad As Single) As Object
        Return Nothing
    End Function

End Module
