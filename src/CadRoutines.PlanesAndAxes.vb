' Builds reference geometry in a CAD part through late-bound and typed calls to the Solid Edge
' object model. It draws axes of revolution as short lines in new profiles, and it creates
' reference planes that are offset, angled or passed through three points, as well as key-point
' curves. The plane and axis routines take the part document as a plain Object and rely on its
' RefPlanes collection, where index 1 and index 3 serve as base planes and index 3 also hosts
' every axis profile. Lengths are multiplied by a scale factor that CadScale derives from the
' component's units, so callers pass that factor into the axis, curve and three-point routines.
' GetOpenSketch and CreatePlaneBy3Points fetch the application themselves and act on its active
' document rather than on a passed part.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module CadRoutines


#Region " CAD Routines "


#Region " Private Routines "

	''' <summary>
	''' Late-bound rename that is applied only when a sketch is given and the name is non-empty;
	''' since VB compares a Nothing string as equal to "", a Nothing name is skipped too.
	''' </summary>
	Private Sub SetName(ByVal objSketch As Object, ByVal strName As String)

		If objSketch IsNot Nothing And strName <> "" Then

			objSketch.name = strName

		End If

	End Sub

#End Region

#Region " Public Routines "

	Public Function CreateCadAxisAtWorm(ByVal objCadPart As Object, ByVal myCenterDist As Double, ByVal Scale As Double) As Object

		Dim objAxis As SolidEdgePart.Profile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(3))
		Dim objOut As Object
		With objAxis
			Dim objLine1 As Object
			objLine1 = .Lines2d.AddBy2Points(0.05, myCenterDist * Scale, -(0.05), myCenterDist * Scale)
			objOut = .SetAxisOfRevolution(objLine1)
		End With
		Return objOut

	End Function

	''' <summary>
	''' Draws an axis through the origin of the third reference plane, choosing its direction from
	''' the plane enum; values that reach no drawing branch return Nothing.
	''' </summary>
	Public Function CreateCadAxisAt00(ByVal objCadPart As Object, ByVal mPlane As PartFeaturesALL.PlanesCI) As Object

		Dim objOut As Object
		If mPlane = PartFeaturesALL.PlanesCI.Front Then

		ElseIf mPlane = PartFeaturesALL.PlanesCI.Top Then

			' Top gives a line along the sketch Y direction from 0.01 to -0.01, unscaled.
			Dim objAxis As SolidEdgePart.Profile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(3))

			With objAxis
				Dim objLine1 As Object
				objLine1 = .Lines2d.AddBy2Points(0.0, 0.01, 0.0, -(0.01))
				objOut = .SetAxisOfRevolution(objLine1)
			End With
			Return objOut

		ElseIf mPlane = PartFeaturesALL.PlanesCI.Right Then

			' Right gives a line along the sketch X direction from -0.1 to 0.1, also unscaled;
			' both branches use the same base plane and differ only in line direction.
			Dim objAxis As SolidEdgePart.Profile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(3))

			With objAxis
				Dim objLine1 As Object
				objLine1 = .Lines2d.AddBy2Points(-0.1, 0.0, 0.1, 0.0)
				objOut = .SetAxisOfRevolution(objLine1)
			End With
			Return objOut

		End If

		Return Nothing

	End Function
	''' <summary>
	''' Creates an angular reference plane in one of two modes, chosen by whether an axis is
	''' supplied.
	''' </summary>
	Public Function CreatePlaneAtAngle(ByVal objCadPart As Object, ByVal objAxis As Object, ByVal mPlane As PartFeaturesALL.PlanesCI, ByVal dblAngle As Double, ByVal DirSE As HelixDirection) As Object

		Dim OutObj As Object = Nothing
		Dim objRP As SolidEdgePart.RefPlane
		Dim objPart As SolidEdgePart.PartDocument = objCadPart

		' With an axis, the plane pivots about it off the third reference plane by the angle's
		' magnitude times Degree, and the sign only picks the side: a negative angle uses the
		' normal side, zero or positive the reverse normal side.
		If objAxis IsNot Nothing Then
			If dblAngle < 0 Then
				objRP = objPart.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(3), Abs(dblAngle * Degree), SolidEdgePart.ReferenceElementConstants.igNormalSide, objAxis, SolidEdgePart.ReferenceElementConstants.igPivotEnd, Reflection.Missing.Value)
			Else
				objRP = objPart.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(3), Abs(dblAngle * Degree), SolidEdgePart.ReferenceElementConstants.igReverseNormalSide, objAxis, SolidEdgePart.ReferenceElementConstants.igPivotEnd, Reflection.Missing.Value)
			End If
		Else
			' Without an axis, the parent is the first reference plane pivoted about the third,
			' and the angle is replaced by its complement, so 20 becomes 70 before scaling by
			' Degree; right-hand helices take the reverse normal side, any other direction the
			' normal side.
			If DirSE = HelixDirection.Right_Hand Then
				objRP = objPart.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(1), (90 - dblAngle) * Degree, SolidEdgePart.ReferenceElementConstants.igReverseNormalSide, objPart.RefPlanes.Item(3), SolidEdgePart.ReferenceElementConstants.igPivotEnd, Reflection.Missing.Value)
			Else
				objRP = objPart.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(1), (90 - dblAngle) * Degree, SolidEdgePart.ReferenceElementConstants.igNormalSide, objPart.RefPlanes.Item(3), SolidEdgePart.ReferenceElementConstants.igPivotEnd, Reflection.Missing.Value)
			End If
		End If
		Return objRP

	End Function

	''' <summary>
	''' Adds a plane parallel to a parent at the given distance.
	''' </summary>
	Public Function CreatePlaneAtOffset(ByVal objCadPart As Object, ByVal objPlane As Object, ByVal PlaneCI As PartFeaturesALL.PlanesCI, ByVal dblDist As Double, ByVal blnFlipDir As Boolean, ByVal strName As String) As Object
		Dim OutObj As Object = New Object
		' With no parent plane, the base is the third reference plane for Front and the first for
		' any other enum value.
		If objPlane Is Nothing Then
			Dim objRP As Object = objCadPart.RefPlanes(2)
			If Not PlaneCI = PartFeaturesALL.PlanesCI.Front Then
				objRP = objCadPart.RefPlanes(1)
			Else
				objRP = objCadPart.RefPlanes(3)
			End If
			If Not blnFlipDir Then
				OutObj = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objRP, Distance:=dblDist, NormalSide:=1)
			Else
				OutObj = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objRP, Distance:=dblDist, NormalSide:=SolidEdgePart.ReferenceElementConstants.igNormalSide)
			End If
		Else

			' With a parent plane, a positive distance is passed as is with normal side 1, while
			' zero or a negative distance is passed as its absolute value with igNormalSide, so -5
			' becomes 5.
			If dblDist > 0 Then
				OutObj = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objPlane, Distance:=dblDist, NormalSide:=1)
			Else
				Dim objPart As SolidEdgePart.PartDocument = objCadPart
				OutObj = objPart.RefPlanes.AddParallelByDistance(objPlane, Abs(dblDist), SolidEdgePart.ReferenceElementConstants.igNormalSide)
			End If
		End If
		Return OutObj

	End Function
	''' <summary>
	''' Adds three key-point curves to the part's Constructions, each through eight points, and
	''' returns the document's whole KeyPointCurves collection rather than only the new curves.
	''' </summary>
	Public Function Create3dCurvesSE(ByVal objCadPart As Object, ByVal objPartCI As PartFeaturesALL, ByVal dblPlanePoints As Array, ByVal strName As String, ByVal Scale As Double) As SolidEdgePart.KeyPointCurves

		Dim ptSE As SolidEdgePart.PartDocument = objCadPart

		Dim i, indexZero, index1, index2, index3, count, lngI, lngJ, lngK, plane1, plane2, j As Short
		Dim splinetype(7) As SolidEdgeConstants.KeyPointType
		Dim curveout(7) As Array
		Dim pointsData(7) As Object
		Dim curves(7) As SolidEdgePart.KeyPointCurve
		Dim objKeyPointCurve As SolidEdgePart.KeyPointCurve
		Dim objKeyPointCurves As SolidEdgePart.KeyPointCurves
		Dim objConstructions As SolidEdgePart.Constructions

		Dim dblY, dblX, dblZ As Double
		Dim rp As Integer
		Dim testPoints(3, 2) As Double
		Dim coordinates(23) As Double

		objConstructions = ptSE.Constructions
		objKeyPointCurves = objConstructions.KeyPointCurves

		For lngI = 0 To 2

			testPoints = objPartCI.Sweep(lngI)

			For lngJ = 0 To 7

				' The first point is marked as the curve start, the last as its end and the six in
				' between as middle points, matching the eight-point count passed to AddEx.
				If lngJ = 0 Then
					splinetype(lngJ) = SolidEdgeConstants.KeyPointType.igKeyPointStart
				ElseIf lngJ = 7 Then
					splinetype(lngJ) = SolidEdgeConstants.KeyPointType.igKeyPointEnd
				Else
					splinetype(lngJ) = SolidEdgeConstants.KeyPointType.igKeyPointMiddle
				End If

				dblY = 0.0#
				dblX = lngI
				dblZ = lngJ

				' Each point fills three consecutive slots of the 24-element array in X, Y, Z
				' order, so point 2 occupies slots 6 to 8.
				coordinates((lngJ * 3) + 0) = dblX * Scale
				coordinates((lngJ * 3) + 1) = dblY * Scale
				coordinates((lngJ * 3) + 2) = dblZ * Scale

			Next

			' If the CAD call fails, the user sees a message and the routine returns Nothing;
			' curves added on earlier passes stay in the document.
			Try
				objKeyPointCurve = objKeyPointCurves.AddEx(8, curveout, pointsData, splinetype, coordinates, SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural, SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural)
			Catch ex As Exception
				MessageBox.Show("Solid Edge is not able to create the curve required for completing the bevel gear tooth.", "GearTeqSE", MessageBoxButtons.OK)
				Return Nothing
			End Try

			curves(rp) = objKeyPointCurve
			rp += 1

		Next

		Return objKeyPointCurves

	End Function
	''' <summary>
	''' Builds a hidden reference plane through three points given as the rows of a 3-by-3 array,
	''' working on the active document of the attached application rather than on the passed part.
	''' </summary>
	Public Function CreatePlaneBy3Points(ByVal objCadPart As Object, ByVal dblPlanePoints As Array, ByVal strName As String, ByVal Scale As Double) As Object

		Dim CoordSystem As SolidEdgePart.CoordinateSystem
		Dim RefPlanes As SolidEdgePart.RefPlanes
		Dim RefPlane As SolidEdgePart.RefPlane
		Dim Application As SolidEdgeFramework.Application
		Dim CoordReturn0(3), CoordReturn1(3), CoordReturn2(3) As Double
		Dim objPlaneSE As SolidEdgePart.PartDocument
		Dim CoordSysReturn0, CoordSysReturn1, CoordSysReturn2 As SolidEdgePart.CoordinateSystem
		Dim Edge(2) As SolidEdgeGeometry.Edge
		Dim Vertices(2) As SolidEdgeGeometry.Vertex

		Try
			' Attaches to the Solid Edge instance that is already running, rather than starting a
			' new one; failing that, to the one this program works with.
			Application = GetObject(, "SolidEdge.Application")
		Catch
			Application = GetCAD()
		End Try

		objPlaneSE = Application.ActiveDocument

		' Axes are remapped while scaling: CAD X takes the first column, CAD Y the third and CAD Z
		' the negated second, so a row (1, 2, 3) with scale 0.001 becomes (0.001, 0.003, -0.002).
		CoordReturn0(0) = dblPlanePoints(0, 0) * Scale
		CoordReturn0(2) = -dblPlanePoints(0, 1) * Scale
		CoordReturn0(1) = dblPlanePoints(0, 2) * Scale

		CoordReturn1(0) = dblPlanePoints(1, 0) * Scale
		CoordReturn1(2) = -dblPlanePoints(1, 1) * Scale
		CoordReturn1(1) = dblPlanePoints(1, 2) * Scale

		CoordReturn2(0) = dblPlanePoints(2, 0) * Scale
		CoordReturn2(2) = -dblPlanePoints(2, 1) * Scale
		CoordReturn2(1) = dblPlanePoints(2, 2) * Scale

		' A coordinate system with zero rotation is placed at each point and hidden, and the start
		' key point of its X-axis edge then stands for that point; each call leaves three more
		' such systems in the document.
		CoordSysReturn0 = objPlaneSE.CoordinateSystems.Add(CoordReturn0(0), CoordReturn0(1), CoordReturn0(2), 0, 0, 0)
		CoordSysReturn1 = objPlaneSE.CoordinateSystems.Add(CoordReturn1(0), CoordReturn1(1), CoordReturn1(2), 0, 0, 0)
		CoordSysReturn2 = objPlaneSE.CoordinateSystems.Add(CoordReturn2(0), CoordReturn2(1), CoordReturn2(2), 0, 0, 0)
		CoordSysReturn0.Visible = False
		CoordSysReturn1.Visible = False
		CoordSysReturn2.Visible = False

		Edge(0) = CoordSysReturn0.Item(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)
		Edge(1) = CoordSysReturn1.Item(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)
		Edge(2) = CoordSysReturn2.Item(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)

		Dim KeyPointTypes(2) As SolidEdgeConstants.KeyPointType

		KeyPointTypes(0) = SolidEdgeConstants.KeyPointType.igKeyPointStart
		KeyPointTypes(1) = SolidEdgeConstants.KeyPointType.igKeyPointStart
		KeyPointTypes(2) = SolidEdgeConstants.KeyPointType.igKeyPointStart

		' AddBy3Points pairs each of the three edges with its start key point to fix the plane.
		RefPlane = objPlaneSE.RefPlanes.AddBy3Points(3, Edge, KeyPointTypes, False)
		RefPlane.Visible = False

		Return RefPlane

	End Function
	''' <summary>
	''' Returns the length factor from the component's own Units property: m0254 when it reports
	''' inches, 0.001 for any other unit.
	''' </summary>
	Public Function CadScale(ByVal objComponent As Object, ByVal Units As CadUnits) As Double

		If objComponent.Units = ciUnits.Inches Then

			Return m0254

		Else

			Return 0.001

		End If

	End Function
	Public Function CreateToothEntitiesOnly(ByVal myAP As AssyPosition, ByVal intOption As Short) As Short

		Return False
	End Function
	''' <summary>
	''' Refreshes the module-level objCAD from GetCAD and returns the active document's open sketch
	''' as a profile.
	''' </summary>
	Public Function GetOpenSketch(ByRef objCadPartRET As Object) As Object

		objCAD = GetCAD()
		Dim doc As SolidEdgeFramework.SolidEdgeDocument = objCAD.ActiveDocument
		Dim objProfile As SolidEdgePart.Profile = doc.ActiveSketch

		Return objProfile

	End Function

#End Region

#Region " Private Routines "
	Private Function InsertHelixCut(ByVal objCadPart As Object, ByVal Sketch As Object, ByVal Helix As Object, ByVal strName As String, ByVal isCut As Boolean) As Collection
		Dim colFeatures As New Collection
		Dim RetFeature As Object = Nothing
		Return colFeatures

	End Function
	Private Function CreateCycloidalHelix(ByVal objCadPart As Object, ByVal DiaWorm As Double, ByVal CenterDistance As Double, ByVal ZDistance As Double,
	   ByVal Threads As Integer, ByVal Teeth As Integer, ByVal dblRevs As Double, ByVal sngStartAngle As Single, ByVal intDirection As Integer, ByVal blnCCW As Boolean, ByVal strHelixName As String, ByVal Scale As Double) As Object


		Dim CoordinateSystem As Object = Nothing
		Return CoordinateSystem
	End Function


#End Region


#End Region
End Module
