' Builds gear geometry and relations through Solid Edge automation. It creates sketch profiles on
' a part's reference planes, adds 2D relations and distance or length dimensions to a profile,
' cuts a lofted cutout through a set of profiles, and links two gear occurrences in an assembly
' with a gear relation. The usual order is to create a profile with InsertNewSketch, draw entities
' on it, and then pass that profile as the sketch argument to the Constraint and dimension
' routines, which read its Relations2d or Dimensions collection. Finished profiles are then
' gathered in a Collection for InsertLoftSE. No module-level state is shared: each routine works
' only on the objects it is given, except the gear mate, which attaches to the running Solid Edge
' application.
Imports System.Math
Imports SolidEdgeFramework
Imports SolidEdgeConstants
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeGeometry
Imports SolidEdgePart
Imports SolidEdgeAssembly
Imports System.Runtime.InteropServices

Imports System.Management
Imports System.Security.Cryptography


Partial Module CadRoutines
	''' <summary>
	''' Returns a new profile in a new sketch of the part. When objPlane is given, the profile goes
	''' on that plane and Plane is ignored. When objPlane is Nothing, Plane selects one of the
	''' part's default reference planes.
	''' </summary>
	Private Function InsertNewSketch(ByVal objPart As Object, ByVal Plane As PartFeaturesALL.PlanesCI, ByVal objPlane As Object) As SolidEdgePart.Profile
		Dim objPartDoc As SolidEdgePart.PartDocument
		objPartDoc = objPart
		If objPlane Is Nothing Then
			Select Case Plane
				Case PartFeaturesALL.PlanesCI.Front
					' Front, Right and Top use reference planes 3, 2 and 1 of the part document,
					' by index into RefPlanes.
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPartDoc.RefPlanes.Item(3))
				Case PartFeaturesALL.PlanesCI.Right
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPartDoc.RefPlanes.Item(2))
				Case PartFeaturesALL.PlanesCI.Top
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPartDoc.RefPlanes.Item(1))
				' VB Select cases do not fall through, so this case runs nothing and the function
				' ends returning Nothing. Any Plane value not listed here does the same.
				Case PartFeaturesALL.PlanesCI.BevelToothInnner
				Case PartFeaturesALL.PlanesCI.BevelToothOuter
				Case PartFeaturesALL.PlanesCI.WormGearTooth
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPlane)
				Case PartFeaturesALL.PlanesCI.HelicalPlane
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPlane)
				Case PartFeaturesALL.PlanesCI.Origin
					Return objPart.Sketches.Add.Profiles.Add(pRefPlaneDisp:=objPlane)
			End Select
		Else
			' objPlane is passed positionally as the reference plane of the new profile, so any
			' plane object the caller already holds can carry the sketch.
			Return objPartDoc.Sketches.Add.Profiles.Add(objPlane)
		End If
	End Function
	Private Function DeactivateSketch(ByVal objCadPart As Object) As Boolean
	End Function
	''' <summary>
	''' Cuts one lofted cutout through every profile in objCol, in collection order, and returns it,
	''' or Nothing if no cutout exists afterwards. OriginArray is passed straight to Solid Edge as
	''' the start point of each section, so it must line up with objCol entry by entry.
	''' </summary>
	Private Function InsertLoftSE(ByVal objCadPart As Object, ByVal objCol As Collection, ByVal OriginArray() As Object, ByVal Name As String, ByVal IsCut As Boolean) As Object
		Dim objLoft As SolidEdgePart.LoftedCutout = Nothing
		Dim objPartDoc As SolidEdgePart.PartDocument
		objPartDoc = objCadPart
		' Each section gets the same section-type code, 48. The array length must equal the
		' section count passed to AddSimple.
		Dim LoftTypes As Long() = New Long(objCol.Count - 1) {}
		For iLoft As Int16 = 0 To objCol.Count - 1
			LoftTypes(iLoft) = 48
		Next
		Dim SEModels As SolidEdgePart.Model
		Dim SELoftedCutouts As SolidEdgePart.LoftedCutouts
		' Both the cutout and the later lookup use the first model of the part, so the part must
		' already hold a body.
		SEModels = objCadPart.Models(1)
		SELoftedCutouts = SEModels.LoftedCutouts
	
		Dim objProfiles(objCol.Count - 1) As SolidEdgePart.Profile

		' The VB Collection is 1-based and the profile array is 0-based, hence iCount + 1. With
		' three profiles, items 1 to 3 fill slots 0 to 2.
		For iCount As Int16 = 0 To objCol.Count - 1
			Dim objProfile As SolidEdgePart.Profile
			objProfile = objCol(iCount + 1)
			objProfiles(iCount) = objProfile
		Next

		Try
			' Side is igLeft and both extents are igNone. A failure here does not propagate;
			' control moves to the manual fallback below.
			objLoft = SELoftedCutouts.AddSimple(objCol.Count, objProfiles, LoftTypes, OriginArray, SolidEdgePart.FeaturePropertyConstants.igLeft, SolidEdgePart.FeaturePropertyConstants.igNone, SolidEdgePart.FeaturePropertyConstants.igNone)

		Catch ex As Exception
			' Execution stops at this modal dialog until the user closes it, which gives time to
			' cut the loft by hand in Solid Edge.
			MessageBox.Show("Please cut the loft manually and then click OK. GearTeq will create a pattern of the tooth cut.", _
							"MANUAL INTERVENTION REQUIRED!", MessageBoxButtons.OK)
			'check again
			SELoftedCutouts = SEModels.LoftedCutouts
			' The cutouts collection is read again so that a loft the user made by hand is seen.
			' If none exists, Nothing is returned and the profiles stay visible.
			If SELoftedCutouts.Count = 0 Then Return Nothing
			' This takes the first lofted cutout in the model. If the model already held one, that
			' earlier cutout is returned rather than the new one.
			objLoft = SELoftedCutouts.Item(1)
		End Try

		If Not objLoft Is Nothing Then
			' Each section profile is hidden once a loft exists, on both the automatic and the
			' manual path.
			For Each objProfilePart As Object In objCol
				objProfilePart.visible = False
            Next
            ' A failed rename is ignored. The loft is still returned under the name Solid Edge
            ' gave it.
            Try
                objLoft.Name = Name
            Catch ex As Exception
            End Try
        End If
        Return objLoft

	End Function
	Private Function GetLastSWFeature(ByVal objPart As Object) As String
	End Function
	''' <summary>
	''' Maps 1, 2 and 3 to Front, Top and Right. Any other index returns Nothing, the default for a
	''' String function. This order differs from InsertNewSketch, where Top is reference plane 1 and
	''' Front is plane 3.
	''' </summary>
	Private Function strPlane(ByVal objPart As Object, ByVal Index As Int16) As String
		Dim SEVersionArray(7) As String
		Select Case Index
			Case 1
				Return "Front"
			Case 2
				Return "Top"
			Case 3
				Return "Right"
		End Select
	End Function
	''' <summary>
	''' Adds a vertical relation to a single line in the given sketch. A Nothing line adds nothing,
	''' and errors from Solid Edge reach the caller.
	''' </summary>
	Private Sub ConstraintVerticalCI(ByVal objPart As Object, ByVal objSketchAISE As Object, ByVal objLine As Object)
		If objLine Is Nothing Then Exit Sub
		Dim SERelations2D As SolidEdgeFrameworkSupport.Relations2d
		SERelations2D = objSketchAISE.Relations2d
		Dim objConstraint As Object
		objConstraint = SERelations2D.AddVertical(objLine)
	End Sub
	''' <summary>
	''' Adds a horizontal relation to one line through the sketch's Relations2d. The new relation is
	''' not returned to the caller.
	''' </summary>
	Private Sub ConstraintHorizontalCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objLine As Object)
		If objLine Is Nothing Then Exit Sub
		Dim mySERelations2d As SolidEdgeFrameworkSupport.Relations2d
		mySERelations2d = objSketchAI.Relations2d
		Dim objConstraint As Object
		objConstraint = mySERelations2d.AddHorizontal(objLine)
	End Sub
	''' <summary>
	''' Fixes the element in place in the sketch, so later relations and dimensions cannot move it.
	''' </summary>
	Public Sub ConstraintFixedCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objLine As Object)
		If objLine Is Nothing Then Exit Sub
		Dim mySERelations2d As SolidEdgeFrameworkSupport.Relations2d
		mySERelations2d = objSketchAI.Relations2d
		Dim objConstraint As Object
		objConstraint = mySERelations2d.AddFix(objLine)
	End Sub
	Public Sub ConstraintMergePointsCI(ByVal objPoint1 As Object, ByVal objPoint2 As Object)
		If objPoint1 Is Nothing Or objPoint2 Is Nothing Then Exit Sub
	End Sub
	Public Sub ConstraintCoincidentCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
	End Sub
	''' <summary>
	''' Makes the two elements collinear. Either one being Nothing makes the call do nothing.
	''' </summary>
	Private Sub ConstraintColinearCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		Dim mySERelations2d As SolidEdgeFrameworkSupport.Relations2d
		mySERelations2d = objSketchAI.Relations2d
		Dim mySEColinear As Object
		mySEColinear = mySERelations2d.AddColinear(objEntity1, objEntity2)
	End Sub
	Private Sub ConstraintEqualCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
	End Sub
	''' <summary>
	''' Adds a parallel relation between the two elements. An exception from Relations2d is not
	''' caught here.
	''' </summary>
	Private Sub ConstraintParallelCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		Dim SERelations2D As SolidEdgeFrameworkSupport.Relations2d
		SERelations2D = objSketchAI.Relations2d
		Dim SEParallel2D As Object
		SEParallel2D = SERelations2D.AddParallel(objEntity1, objEntity2)
	End Sub
	''' <summary>
	''' Adds a tangent relation, for example between an arc and a line. Errors are not caught here,
	''' so the caller sees them.
	''' </summary>
	Private Sub ConstraintTangentCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		Dim SERelations2D As SolidEdgeFrameworkSupport.Relations2d

		SERelations2D = objSketchAI.Relations2d

		Dim objConstraint As Object
		objConstraint = SERelations2D.AddTangent(objEntity1, objEntity2)
	End Sub
	''' <summary>
	''' Makes the two elements share a center. Unlike the other relation routines, a failure from
	''' AddConcentric is swallowed, so the caller cannot tell whether the relation was added.
	''' </summary>
	Public Sub ConstraintConcentricCI(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object, ByVal blnEntity2IsCircle As Boolean)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		Dim SERelations2D As SolidEdgeFrameworkSupport.Relations2d
		SERelations2D = mySketch.Relations2d
		Try
			Dim SEConcentric As Object
			SEConcentric = SERelations2D.AddConcentric(objEntity1, objEntity2)
		Catch ex As Exception

		End Try


	End Sub
	''' <summary>
	''' Adds a perpendicular relation between the two elements. Errors reach the caller.
	''' </summary>
	Private Sub ConstraintPerpendicularCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		Dim SERelations2D As SolidEdgeFrameworkSupport.Relations2d
		SERelations2D = objSketchAI.Relations2d
		Dim objConstraint As Object
		objConstraint = SERelations2D.AddPerpendicular(objEntity1, objEntity2)
	End Sub
	Private Sub ConstraintMiddleCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
	End Sub
	Private Sub ConstraintPierceCI(ByVal objPart As Object, ByVal objSketchAI As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
	End Sub
	Public Sub ciAddDimensionAtAngle(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object, ByVal blnEntity2IsLine As Boolean, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal strName As String)
		If objEntity1 Is Nothing Then Exit Sub
		If objEntity2 Is Nothing Then Exit Sub
	End Sub
	Public Sub ciAddDimensionTwoLineAngle(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal strName As String)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
	End Sub
	Public Sub ciAddDiameterDimension(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal strName As String)

		If objEntity1 Is Nothing Then Exit Sub


	End Sub
	''' <summary>
	''' Adds a distance dimension between objEntity1 and objEntity2 only when the first is a Line2d
	''' and the second is a Line2d or a RefAxis. Every other pair adds nothing, and any exception is
	''' swallowed, so the routine never fails toward its caller.
	''' </summary>
	Public Sub ciAddHorizontalDimension(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object, ByVal blnEntity2IsLine As Boolean, ByVal X As Double, ByVal Y As Double, ByVal z As Double, ByVal strName As String)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		'CHECK TO SEE IF LINE TO LINE OR LINE TO LINE BEVEL GEARS
		Dim SEprofile As SolidEdgePart.Profile
		Dim SEDimensions As SolidEdgeFrameworkSupport.Dimensions
		SEprofile = mySketch
		SEDimensions = SEprofile.Dimensions
		Dim SEDimension As SolidEdgeFrameworkSupport.Dimension
		Try
			If TypeOf objEntity1 Is SolidEdgeFrameworkSupport.Line2d Then
				Dim SELine2D1 As SolidEdgeFrameworkSupport.Line2d
				SELine2D1 = objEntity1
				If TypeOf objEntity2 Is SolidEdgeFrameworkSupport.Line2d Then
					Dim SELine2d2 As SolidEdgeFrameworkSupport.Line2d
					SELine2d2 = objEntity2
					' Both elements are passed with zero key-point coordinates and False flags, so
					' Solid Edge places the dimension between the whole objects.
					SEDimension = SEDimensions.AddDistanceBetweenObjects(objEntity1, 0, 0, 0, False, _
									objEntity2, 0, 0, 0, False)
				ElseIf TypeOf objEntity2 Is SolidEdgePart.RefAxis Then
					SEDimension = SEDimensions.AddDistanceBetweenObjects(objEntity1, 0, 0, 0, False, _
							objEntity2, 0, 0, 0, False)
				End If
			End If
		Catch ex As Exception

		End Try


	End Sub
	''' <summary>
	''' Adds a length dimension to one element and exposes it under strName. Unlike the other
	''' dimension routines, it has no Try, so a failure from AddLength or the rename reaches the
	''' caller.
	''' </summary>
	Public Sub ciAddFreeLengthHorizontalDimension(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity As Object, ByVal X As Double, ByVal Y As Double, ByVal z As Double, ByVal strName As String)
		If objEntity Is Nothing Then Exit Sub
		Dim SEDimension As SolidEdgeFrameworkSupport.Dimension
		Dim SEprofile As SolidEdgePart.Profile
		Dim SEDimensions As SolidEdgeFrameworkSupport.Dimensions
		SEprofile = mySketch
		SEDimensions = SEprofile.Dimensions

		Dim SELine2d As SolidEdgeFrameworkSupport.Line2d
		SEDimension = SEDimensions.AddLength(objEntity)
		' Setting ExposeName publishes the dimension as a named variable in the part, which is how
		' it can be found or driven later.
		SEDimension.ExposeName = strName
	End Sub
	''' <summary>
	''' Adds a distance dimension only when both elements are Line2d objects. Every other pair adds
	''' nothing, and any exception is swallowed.
	''' </summary>
	Public Sub ciAddVerticalDimension(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity1 As Object, ByVal objEntity2 As Object, ByVal blnEntity2IsLine As Boolean, ByVal X As Double, ByVal Y As Double, ByVal z As Double, ByVal strName As String)
		If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
		'CHECK TO SEE IF LINE TO LINE OR LINE TO LINE BEVEL GEARS
		Dim SEprofile As SolidEdgePart.Profile
		Dim SEDimensions As SolidEdgeFrameworkSupport.Dimensions
		SEprofile = mySketch
		SEDimensions = SEprofile.Dimensions
		Dim SEDimension As SolidEdgeFrameworkSupport.Dimension
		Try
			If TypeOf objEntity1 Is SolidEdgeFrameworkSupport.Line2d Then
				Dim SELine2D As SolidEdgeFrameworkSupport.Line2d
				SELine2D = objEntity1
				If TypeOf objEntity2 Is SolidEdgeFrameworkSupport.Line2d Then
					Dim SELine2d2 As SolidEdgeFrameworkSupport.Line2d
					SELine2d2 = objEntity2
					SEDimension = SEDimensions.AddDistanceBetweenObjects(objEntity1, 0, 0, 0, False, _
									objEntity2, 0, 0, 0, False)
				End If
			End If
		Catch ex As Exception
		End Try


	End Sub
	Public Sub ciAddFreeLengthVerticalDimension(ByVal objPart As Object, ByVal mySketch As Object, ByVal objEntity As Object, ByVal X As Double, ByVal Y As Double, ByVal z As Double, ByVal strName As String)
		If objEntity Is Nothing Then Exit Sub
		Dim SEDimension As SolidEdgeFrameworkSupport.Dimension
		Dim SEprofile As SolidEdgePart.Profile
		Dim SEDimensions As SolidEdgeFrameworkSupport.Dimensions
		SEprofile = mySketch
		SEDimensions = SEprofile.Dimensions

		Dim SELine2d As SolidEdgeFrameworkSupport.Line2d
		SELine2d = objEntity

	End Sub
	Public Sub ciChangeDimensionName(ByVal objDimension As Object, ByVal strName As String)

	End Sub
	Public Function MateCoincident(ByVal objPart As Object, ByVal objAssy As Object, ByVal strAssyName As String, ByVal strPlaneName1 As String, ByVal strPlaneName2 As String, ByVal dblDistance As Double, ByRef Pass As Boolean) As Object
		Return Nothing
	End Function
	Public Sub SaveStates(ByVal objCAD As Object, ByVal objCadPart As Object, ByRef Pass As Boolean)
		Pass = True
	End Sub
	Public Sub ReBuildPart(ByVal objCAD As Object, ByVal objCadPart As Object)
	End Sub
	Public Sub RestoreStates(ByVal objCAD As Object, ByVal objCadPart As Object)

	End Sub
	Public Function GetOrigin(ByVal objPart As Object) As Object
		Return Nothing
	End Function
	Private Sub ChangePartColor(ByVal objPart As Object, ByVal mColor As Color)

	End Sub

	Public Sub AddCadBeltOrChainMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal dblXm As Double, ByVal dblYm As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String)

	End Sub
	Public Sub AddCadWormsMates(ByVal objAssy As Object, ByVal intTeeth As Integer, ByVal intThreads As Integer, ByVal enumDirection As WormGearSet.Direction, ByVal CDMeters As Double, ByVal RotateWormRads As Single, ByVal strPart1 As String, ByVal strPart2 As String)
	End Sub
	Public Sub AddCadAcmeNutMates(ByVal objAssy As Object, ByVal ACME As ACMEScrewThreadSet, ByVal strScrew As String, ByVal strNut As String)
	End Sub
	Public Sub CavityCutTheWheelRev1(ByVal objAssy As Object, ByVal dblCDMeters As Double, ByVal dblPitchDiameterMeters As Double, ByVal intNumberOfCuts As Int16, ByVal dblWheelLeadMeters As Double, _
							   ByVal WheelName As String, ByVal CutterName As String, ByVal intTeeth As Int16, ByVal intThreads As Int16, ByVal myTweek As Double, ByVal Direction As WormGearSet.Direction)
	End Sub
	Public Function RenameCavityRev1(ByVal objPart As Object) As Object
		Return Nothing
	End Function
	Public Sub AddCadWormCutterMatesRev1(ByVal objAssy As Object, ByVal dblPitchDiaMeters As Double, ByVal dblCDMeters As Double, ByVal dblBaseLineDistMeters As Double, _
								   ByVal strCutter As String, ByVal intInstance As Int16, ByVal Direction As WormGearSet.Direction)
	End Sub
	Public Sub AddCadWormCutterMates(ByVal objAssy As Object, ByVal dblPitchDia As Double, ByVal dblCDMeters As Double, ByVal dblStartHob As Double, ByVal strWheel As String, ByVal strCutter As String, ByVal Direction As WormGearSet.Direction)
	End Sub
	Public Sub AddCadRackToGearMates(ByVal objAssy As Object, ByVal dblPitchDia As Double, ByVal dblCD As Double, ByVal PlaneDistanceMeters As Double, ByVal dblHalfPitch As Double, ByVal strRack As String, ByVal strPinion As String, ByVal strArcName As String)
	End Sub
	Public Sub AddCadBevelGearMates(ByVal objAssy As Object, ByVal intTeeth1 As Integer, ByVal intTeeth2 As Integer, ByVal dblPitchAngle As Double, ByVal strPart1 As String, ByVal strPart2 As String, ByVal strTrailer1 As String, ByVal strTrailer2 As String)
	End Sub
	Public Sub AddCadMateToOrigin(ByVal objAssy As Object, ByVal objPart As Object, ByVal strGearName As String, ByVal strTrailer1 As String, ByVal PlaneDistanceMeters As Double)

	End Sub
	''' <summary>
	''' Links two gear occurrences with a rotary gear relation in number-of-turns mode: gear 1 turns
	''' dblTeeth2 times while gear 2 turns dblTeeth1 times, the other way round when blnFlipGearDir.
	''' The assembly used is the active document of the running Solid Edge instance, not objAssy.
	''' </summary>
	Public Sub AddCadSimpleGearMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, _
	ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String, ByVal blnFlipGearDir As Boolean)


		' Stays Nothing until GetObject attaches to the running Solid Edge application below.
		Dim objApp As SolidEdgeFramework.Application = Nothing
		Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument
		objAssyDoc = objAssy
		Dim Gear1Occ As SolidEdgeAssembly.Occurrence = Nothing
		Dim Gear2Occ As SolidEdgeAssembly.Occurrence = Nothing
		Dim GearAxis As SolidEdgeFramework.Reference = Nothing
		Dim PinionAxis As SolidEdgeFramework.Reference = Nothing
		Dim GearCylinderFace As SolidEdgeGeometry.Face = Nothing
		Dim PinionCylinderFace As SolidEdgeGeometry.Face = Nothing
		Dim objGearGear As SolidEdgeAssembly.GearRelation3d = Nothing
		' Attaches to an already running Solid Edge instance. This call sits outside the Try, so
		' if Solid Edge is not running the exception reaches the caller instead of the message
		' box.
		objApp = GetObject(, "SolidEdge.Application")
		' The active document replaces the objAssy argument, so the relation goes into whichever
		' assembly is active in Solid Edge.
		objAssyDoc = objApp.ActiveDocument

		Dim iCount As Short
		Dim objOccurence As SolidEdgeAssembly.Occurrence = Nothing
		Dim myOccurrenceCount As Int16 = objAssyDoc.Occurrences.Count
		' Each occurrence whose name contains strPart1 or strPart2 as a substring is assigned in
		' turn, so the last match wins. For example, with occurrences "Gear:1" and "Gear:2" and
		' strPart1 set to "Gear", Gear1Occ ends as "Gear:2".
		For iCount = 1 To myOccurrenceCount
			objOccurence = objAssyDoc.Occurrences.Item(iCount)
			' InStr returns the 1-based match position, or 0 when there is no match. In this If,
			' any nonzero position counts as True.
			If InStr(objOccurence.Name, strPart1) Then Gear1Occ = objAssyDoc.Occurrences.Item(iCount)
			If InStr(objOccurence.Name, strPart2) Then Gear2Occ = objAssyDoc.Occurrences.Item(iCount)
		Next


		' A missing occurrence, or a body with no cylindrical face, raises an exception; no
		' relation is added and the user is told.
		Try
			' Takes the first cylindrical face of the first model's body and uses it as the
			' rotation axis. Which cylinder comes first is decided by Solid Edge's face order.
			GearCylinderFace = Gear1Occ.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryCylinder).Item(1)
			GearAxis = objAssyDoc.CreateReference(Gear1Occ, GearCylinderFace)
			PinionCylinderFace = Gear2Occ.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryCylinder).Item(1)
			PinionAxis = objAssyDoc.CreateReference(Gear2Occ, PinionCylinderFace)
			' The ratio arguments are given as dblTeeth2 then dblTeeth1. With 20 and 40 teeth,
			' gear 1 makes 40 turns while gear 2 makes 20, so the smaller gear spins twice as
			' fast. blnFlipGearDir reverses the turning sense.
			objGearGear = objAssyDoc.Relations3d.AddGear(GearAxis, PinionAxis, SolidEdgeAssembly.Relation3dGearTypeConstants.igRelation3dGearTypeRotaryRotary, SolidEdgeAssembly.Relation3dGearRatioTypeConstants.igRelation3dGearRatioTypeNumberOfTurns, dblTeeth2, dblTeeth1, blnFlipGearDir)
		Catch ex As Exception
			' This one message covers every failure inside the Try, including an occurrence that
			' no name matched.
			MessageBox.Show("The gear relation could not be added.", "GearTeqSE", MessageBoxButtons.OK)
		End Try
	End Sub
	Public Sub AddCadSimpleGearZMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, _
		ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String, ByVal blnFlipGearDir As Boolean)
	End Sub

End Module
