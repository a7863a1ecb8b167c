' Builds a single swept cut-out tooth in a Solid Edge part. Three keypoint guide curves are made
' from point collections, and a four-sided profile is sketched on a plane through the first points
' of curves 1 to 3. The profile is then swept along those three curves to remove material.
' CreateGuideCurveCI scales each point by mUnits and writes it with its second and third
' coordinates swapped, and the profile corners are converted with the same swap so the sketch
' meets the curves. Both functions read edges or models of the part's first model, so a revolved
' protrusion must already exist. If the sweep call throws, the user is asked to cut it by hand,
' and the first swept cutout in the model is used instead.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Math

Partial Module CadRoutines
    ''' <summary>
    ''' Returns a Collection with one entry, the swept cutout found by either the automatic or the
    ''' manual path.
    ''' </summary>
    Public Function CreateDoubleEnvelopingToothCut( _
                    ByVal myCAD As Object, _
                    ByVal objCadPart As Object, _
                    ByVal colGuideCurves As GuideCurveSetCI, _
                    ByVal mUnits As Double, _
                    ByVal RotateRad As Single) As Collection

        Dim objResultCuts As New Collection, objGuideCurves(4) As SolidEdgePart.KeyPointCurve
        Dim oTmpPlane As SolidEdgePart.RefPlane
        Dim objProfile As SolidEdgePart.Profile
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
        Dim x3 As Double, y3 As Double, x4 As Double, y4 As Double, vDirect(,) As Double
        Dim aCrossSections() As Object

        '----------------------------- GUIDE CURVE 1 ------------------------------
        objGuideCurves(1) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve1, "Curve01", mUnits)

        '----------------------------- GUIDE CURVE 2 ------------------------------
        objGuideCurves(2) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve2, "Curve02", mUnits)

        '----------------------------- GUIDE CURVE 3 ------------------------------
        objGuideCurves(3) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve3, "Curve03", mUnits)

        '------------------------------ SWEEP PROFILE 1 -----------------------------
        ReDim vDirect(2, 2)

        ' Each vDirect row is the first point of guide curves 1, 2 and 3, with the second
        ' coordinate negated; these three points fix the sketch plane. For example, a first point
        ' (5, 2, 1) gives the row (5, -2, 1).
        vDirect(0, 0) = colGuideCurves.GuideCurve1(1).Item(0)
        vDirect(0, 1) = -colGuideCurves.GuideCurve1(1).Item(1)
        vDirect(0, 2) = colGuideCurves.GuideCurve1(1).Item(2)

        vDirect(1, 0) = colGuideCurves.GuideCurve2(1).Item(0)
        vDirect(1, 1) = -colGuideCurves.GuideCurve2(1).Item(1)
        vDirect(1, 2) = colGuideCurves.GuideCurve2(1).Item(2)

        vDirect(2, 0) = colGuideCurves.GuideCurve3(1).Item(0)
        vDirect(2, 1) = -colGuideCurves.GuideCurve3(1).Item(1)
        vDirect(2, 2) = colGuideCurves.GuideCurve3(1).Item(2)

        '-------- CREATE REFPLANE FOR SWEEP PROFILE ----------

        oTmpPlane = CreatePlaneBy3Points(objCadPart, vDirect, "SketchPlane", mUnits)
        ' The profile sketch is created on the plane just built, so its 2D coordinates are local
        ' to that plane.
        objProfile = InsertNewSketch(objCadPart, PartFeaturesALL.PlanesCI.Origin, oTmpPlane)

        ' Convert3DCoordinate maps a scaled model point into sketch coordinates. Arguments go in
        ' X, Z, Y order, the same swap CreateGuideCurveCI uses, so each corner sits on a curve's
        ' start point.
        With colGuideCurves.GuideCurve1(1)
            objProfile.Convert3DCoordinate(.Item(0) * mUnits, .Item(2) * mUnits, .Item(1) * mUnits, x1, y1)
        End With

        With colGuideCurves.GuideCurve2(1)
            objProfile.Convert3DCoordinate(.Item(0) * mUnits, .Item(2) * mUnits, .Item(1) * mUnits, x2, y2)
        End With

        ' The third corner comes from GuideCurve4, which gets no 3D curve of its own and only
        ' shapes the profile, so the lines run 1, 2, 4, 3 and back to 1.
        With colGuideCurves.GuideCurve4(1)
            objProfile.Convert3DCoordinate(.Item(0) * mUnits, .Item(2) * mUnits, .Item(1) * mUnits, x3, y3)
        End With

        With colGuideCurves.GuideCurve3(1)
            objProfile.Convert3DCoordinate(.Item(0) * mUnits, .Item(2) * mUnits, .Item(1) * mUnits, x4, y4)
        End With

        ' Four lines, each starting where the previous one ends, give a closed quadrilateral in
        ' the sketch plane.
        ReDim aCrossSections(3)
        aCrossSections(0) = CreateLineCI(objCadPart, objProfile, x1, y1, 0, Nothing, x2, y2, 0, Nothing, 1, False)
        aCrossSections(1) = CreateLineCI(objCadPart, objProfile, x2, y2, 0, Nothing, x3, y3, 0, Nothing, 1, False)
        aCrossSections(2) = CreateLineCI(objCadPart, objProfile, x3, y3, 0, Nothing, x4, y4, 0, Nothing, 1, False)
        aCrossSections(3) = CreateLineCI(objCadPart, objProfile, x4, y4, 0, Nothing, x1, y1, 0, Nothing, 1, False)

        Dim oRelations2d As SolidEdgeFrameworkSupport.Relations2d = objProfile.Relations2d
        ' Each line's end (keypoint 1) is joined to the next line's start (keypoint 0), so the
        ' profile stays a closed loop and keeps its corners together.
        oRelations2d.AddKeypoint(aCrossSections(0), 1, aCrossSections(1), 0)
        oRelations2d.AddKeypoint(aCrossSections(1), 1, aCrossSections(2), 0)
        oRelations2d.AddKeypoint(aCrossSections(2), 1, aCrossSections(3), 0)
        oRelations2d.AddKeypoint(aCrossSections(3), 1, aCrossSections(0), 0)

        ' The cutout is added to the first model of the part, the same model CreateGuideCurveCI
        ' reads edges from.
        Dim oModel As SolidEdgePart.Model = objCadPart.Models.Item(1)

        '-------------------------------- Create the Tooth Cuts -------------------------

        Dim oSweptcutout As SolidEdgePart.SweptCutout = Nothing

        ' There is one cross section, the sketch, and three paths, the guide curves; all tapers
        ' are zero.
        Dim oProfile1(0) As SolidEdgePart.Profile, oProfilePlaneLocation1(0)
        Dim oCrossSectionTypes(2) As Object, oToTaper(2), oCrossSections(2) As Object

        oProfile1(0) = objProfile
        oProfilePlaneLocation1(0) = SolidEdgePart.FeaturePropertyConstants.igProfileBasedCrossSection
        oCrossSections(0) = objGuideCurves(1)
        oCrossSections(1) = objGuideCurves(2)
        oCrossSections(2) = objGuideCurves(3)

        oCrossSectionTypes(0) = SolidEdgePart.FeaturePropertyConstants.igEdgeBasedCrossSection
        oCrossSectionTypes(1) = SolidEdgePart.FeaturePropertyConstants.igEdgeBasedCrossSection
        oCrossSectionTypes(2) = SolidEdgePart.FeaturePropertyConstants.igEdgeBasedCrossSection

        oToTaper(0) = 0
        oToTaper(1) = 0
        oToTaper(2) = 0

        Try

            ' Any exception from this call sends control to the manual fallback below.
            oSweptcutout = oModel.SweptCutouts.Add(3, oCrossSections, _
            oCrossSectionTypes, 1, oProfile1, oProfilePlaneLocation1, oToTaper, _
            0, SolidEdgePart.FeaturePropertyConstants.igOutside, _
            SolidEdgePart.FeaturePropertyConstants.igNone, 0, oTmpPlane, _
            SolidEdgePart.FeaturePropertyConstants.igNone, 0)
        Catch exc As Exception
            ' The message box blocks until OK, which gives the user time to make the sweep
            ' interactively before the code looks for it.
            MessageBox.Show("Please cut the sweep manually and then click OK. " + _
                            "If needed, GearTeq will create a pattern of the tooth cut.", _
                            "MANUAL INTERVENTION REQUIRED!", MessageBoxButtons.OK)

            With oModel.SweptCutouts
                Try
                    ' Item(1) throws when the model has no swept cutout; the empty Catch then
                    ' leaves oSweptcutout as Nothing.
                    oSweptcutout = .Item(1)
                Catch exc2 As Exception
                End Try

                ' The guide curves and the profile are hidden only in this fallback branch and
                ' only when a cutout was found.
                If oSweptcutout IsNot Nothing Then
                    objGuideCurves(1).Visible = False
                    objGuideCurves(2).Visible = False
                    objGuideCurves(3).Visible = False
                    objProfile.Visible = False
                End If
            End With
        End Try

        Try
            ' oSweptcutout can still be Nothing here, in which case reading Name throws, and the
            ' empty Catch ignores it.
            oSweptcutout.Name = "SweptCutTooth"
        Catch exc As Exception

        End Try

        objResultCuts.Add(oSweptcutout)
        Return objResultCuts
    End Function

    ''' <summary>
    ''' Returns the new KeyPointCurve as an untyped Object. It is named myName when AddEx creates
    ''' it.
    ''' </summary>
    Public Function CreateGuideCurveCI(ByVal myCAD As Object, _
                                         ByVal objCadPart As Object, _
                                         ByVal colPoints As Collection, _
                                         ByVal myName As String, _
                                         ByVal mUnits As Double)

        Dim item As Object, Y As Short
        ' CShort overflows if the collection holds more than 32767 points.
        Dim lNumPoints As Short = CShort(colPoints.Count)
        Dim objPartDoc As SolidEdgePart.PartDocument = CType(objCadPart, SolidEdgePart.PartDocument)
        Dim vKPCurve As SolidEdgePart.KeyPointCurve
        Dim vKPCurves As SolidEdgePart.KeyPointCurves = objPartDoc.Constructions.KeyPointCurves
        ' Three slots per point, so four points fill indices 0 to 11.
        Dim pointArray(0 To lNumPoints * 3 - 1) As Double, n As Short
        Dim keyPointArray() As SolidEdgeConstants.KeyPointType
        Dim pointTypeArray() As SolidEdgeConstants.PointTypeConstants
        Dim contextArray()
        Dim vEdges As SolidEdgeGeometry.Edges = Nothing
        Dim oEdge As SolidEdgeGeometry.Edge

        ' Fill the point array

        For Each item In colPoints
            ' Item(1) goes to slot n+2 and Item(2) to slot n+1. With mUnits 0.001, the point (1,
            ' 2, 3) is stored as 0.001, 0.003, 0.002.
            pointArray((n + 0)) = item.Item(0) * mUnits
            pointArray((n + 2)) = item.Item(1) * mUnits
            pointArray((n + 1)) = item.Item(2) * mUnits
            n = n + 3
        Next

        ReDim keyPointArray(0 To lNumPoints - 1)
        ReDim pointTypeArray(0 To lNumPoints - 1)
        ReDim contextArray(0 To lNumPoints - 1)

        'Get the edges of the Cylinder:
        'Use the Cylinder edges for the 'begin' and 'end context'

        vEdges = CType(objPartDoc.Models.Item(1). _
            RevolvedProtrusions.Item(1)(SolidEdgeGeometry.FeatureTopologyQueryTypeConstants.igQueryAll), SolidEdgeGeometry.Edges)

        oEdge = vEdges.Item(3)

        ' Every point is a start keypoint and a space point; only the context differs. The first
        ' point is tied to edge 1, the last to edge 3, and the inner points to nothing. With a
        ' single point, only the first branch runs.
        For Y = 0 To lNumPoints - 1
            If Y = 0 Then
                keyPointArray(Y) = SolidEdgeConstants.KeyPointType.igKeyPointStart
                pointTypeArray(Y) = SolidEdgeConstants.PointTypeConstants.igSpacePoint
                contextArray(Y) = vEdges.Item(1)
            ElseIf Y = lNumPoints - 1 Then
                keyPointArray(Y) = SolidEdgeConstants.KeyPointType.igKeyPointStart
                pointTypeArray(Y) = SolidEdgeConstants.PointTypeConstants.igSpacePoint
                contextArray(Y) = vEdges.Item(3)
            Else
                keyPointArray(Y) = SolidEdgeConstants.KeyPointType.igKeyPointStart
                pointTypeArray(Y) = SolidEdgeConstants.PointTypeConstants.igSpacePoint
                contextArray(Y) = Nothing
            End If
        Next

        ' Both ends use the natural end condition, so no tangency is imposed beyond the edge
        ' contexts.
        vKPCurve = vKPCurves.AddEx( _
                lNumPoints, _
                 pointTypeArray, _
                 contextArray, _
                 keyPointArray, _
                 pointArray, _
                 SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural, _
                 SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural)

        ' The name is set only when AddEx returned a curve; otherwise Nothing is returned
        ' unchanged.
        If vKPCurve IsNot Nothing Then _
            vKPCurve.Name = myName

        Return vKPCurve
    End Function

End Module
