' Builds assembly relations between part occurrences in a Solid Edge assembly, and also places a
' part and removes a ground relation. AddCadFaceGearMates and AddCadHelicalToWormMates find each
' occurrence by counting occurrences whose file name equals the part name plus ".par". They then
' join the third reference plane of each part with a planar relation and look up the first
' cylindrical side face of each part's first revolved protrusion. AddCadGearMates matches
' occurrence names of the form name:instance, takes the first cylindrical face of each body and
' adds a rotary gear relation whose ratio comes from the two teeth counts. AddCarrierPlate passes
' a scaled position, with Y and Z negated, to AddToAssemblyComponentSE. UnfixPartCad deletes the
' assembly's last relation when that relation is a ground relation.
Partial Module CadRoutines
    ''' <summary>
    ''' Finds the two requested part occurrences, joins one reference plane of each with a planar
    ''' relation, makes occurrence-level references to each part's first reference axis, and looks
    ''' up a cylindrical side face on each part.
    ''' </summary>
    Public Sub AddCadFaceGearMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal XDistanceMeters As Double, ByVal YDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal sngRotationRAD As Single, ByVal strPart1 As String, ByVal intInstance1 As Short, ByVal strPart2 As String, ByVal intInstance2 As Short, ByVal strAssyName As String)
        'Get the top-level object in the assembly
        Dim objCadAssembly As SolidEdgeAssembly.AssemblyDocument = objCadAssy

        Dim relationsAssy As SolidEdgeAssembly.Relations3d = objCadAssembly.Relations3d
        Dim OccurrencesAssy1 As SolidEdgeAssembly.Occurrences = objCadAssembly.Occurrences
        Dim objPartOcc11 As SolidEdgeAssembly.Occurrence = Nothing
        Dim objPartOcc12 As SolidEdgeAssembly.Occurrence = Nothing
        Dim blnFoundFile1, blnFoundFile2 As Boolean
        ' intInstance counts how many occurrences of the requested file have been seen so far,
        ' starting at 1, so intInstance1 selects the nth match in collection order; a value of 0
        ' or below can never match.
        Dim intInstance As Short = 1


        ' Each array holds six zeros and is passed unchanged to AddPlanar as one of its two point
        ' arguments.
        Dim dblPoint1(0 To 5) As Double
        Dim dblPoint2(0 To 5) As Double
        Dim objPart11 As SolidEdgePart.PartDocument
        Dim objPlaneRef1 As Object
        Dim objPart12 As SolidEdgePart.PartDocument
        Dim objPlaneRef2 As Object
        Dim objPlanar As SolidEdgeAssembly.PlanarRelation3d
        Dim objModels11 As SolidEdgePart.Models
        Dim objModel11 As SolidEdgePart.Model
        Dim objRevolvedProtrusions11 As SolidEdgePart.RevolvedProtrusions
        Dim objRevolvedProtrusion11 As SolidEdgePart.RevolvedProtrusion
        Dim objFaces11 As SolidEdgeGeometry.Faces
        Dim face As SolidEdgeGeometry.Face
        Dim faceCyl As SolidEdgeGeometry.Face
        Dim objGeometry As Object
        Dim refAxes1 As SolidEdgePart.RefAxes
        Dim refAxis1 As SolidEdgePart.RefAxis
        Dim refAxisRef1 As Object
        Dim refAxes2 As SolidEdgePart.RefAxes
        Dim refAxis2 As SolidEdgePart.RefAxis
        Dim refAxisRef2 As Object
        Dim objModels12 As SolidEdgePart.Models
        Dim objModel12 As SolidEdgePart.Model
        Dim objRevolvedProtrusions12 As SolidEdgePart.RevolvedProtrusions
        Dim objRevolvedProtrusion12 As SolidEdgePart.RevolvedProtrusion

        Dim faceCyl2 As SolidEdgeGeometry.Face
        'Loop through the occurrences in the Assembly
        For Each objPartOcc11 In OccurrencesAssy1
            'Get the proxy for each occurrence
            Dim occOccurrenceProxy As SolidEdgeAssembly.Occurrence = objPartOcc11

            ' Get the filename (full path)
            Dim occFileName As String = occOccurrenceProxy.OccurrenceFileName

            ' Extract the part name from the full path
            Dim fiFileInfo As New System.IO.FileInfo(occFileName)
            ' Only the file name with its extension is compared, so occurrences of one file from
            ' different folders are counted together. With intInstance1 = 2 and occurrences
            ' Gear.par, Shaft.par, Gear.par, the first Gear.par raises the counter to 2, and the
            ' second Gear.par then matches.
            If fiFileInfo.Name = strPart1 & ".par" Then
                If intInstance = intInstance1 Then
                    blnFoundFile1 = True
                    ' Exit For leaves objPartOcc11 on the matched occurrence, and later steps use
                    ' that variable. If the loop runs out instead, blnFoundFile1 stays False and
                    ' every relation step below is skipped.
                    Exit For
                Else
                    intInstance = intInstance + 1
                End If
            End If

        Next
        ' The counter restarts so the second search counts its own matches. When strPart2 and
        ' intInstance2 equal the first pair, both searches land on the same occurrence.
        intInstance = 1
        'Loop through the occurrences in the Assembly
        For Each objPartOcc12 In OccurrencesAssy1
            'Get the proxy for each occurrence
            Dim occOccurrenceProxy As SolidEdgeAssembly.Occurrence = objPartOcc12

            ' Get the filename (full path)
            Dim occFileName As String = occOccurrenceProxy.OccurrenceFileName

            ' Extract the part name from the full path
            Dim fiFileInfo As New System.IO.FileInfo(occFileName)
            If fiFileInfo.Name = strPart2 & ".par" Then
                If intInstance = intInstance2 Then
                    blnFoundFile2 = True
                    Exit For
                Else
                    intInstance = intInstance + 1
                End If
            End If


        Next

        ' Both occurrences must be found; otherwise the sub ends without changing the assembly.
        If blnFoundFile1 = True And blnFoundFile2 = True Then
            'Get the parts within the occurrence
            objPart11 = objPartOcc11.OccurrenceDocument
            objPart12 = objPartOcc12.OccurrenceDocument

            ' CreateReference puts the third reference plane of each part document into the
            ' context of its occurrence, so the planar relation addresses that plane as it is
            ' placed in the assembly.
            objPlaneRef1 = objCadAssembly.CreateReference(objPartOcc11, objPart11.RefPlanes.Item(3))
            objPlaneRef2 = objCadAssembly.CreateReference(objPartOcc12, objPart12.RefPlanes.Item(3))

            'Add a Planar Relation
            objPlanar = objCadAssembly.Relations3d.AddPlanar(objPlaneRef1, objPlaneRef2, False, dblPoint1, dblPoint2)

            'Get reference to existing part (Mounted Part)
            objModels11 = objPart11.Models
            ' Item(1) picks the first model and then its first revolved protrusion. A part with no
            ' revolved protrusion makes Item(1) fail, and with no handler the error leaves the sub
            ' after the planar relation has already been added.
            objModel11 = objModels11.Item(1)
            objRevolvedProtrusions11 = objModel11.RevolvedProtrusions
            objRevolvedProtrusion11 = objRevolvedProtrusions11.Item(1)

            objFaces11 = objRevolvedProtrusion11.SideFaces
            faceCyl = Nothing
            refAxes1 = objPart11.RefAxes
            refAxis1 = refAxes1.Item(1)
            ' The first reference axis of each part is likewise placed in its occurrence's
            ' context.
            refAxisRef1 = objCadAssembly.CreateReference(objPartOcc11, refAxis1)


            refAxes2 = objPart12.RefAxes
            refAxis2 = refAxes2.Item(1)
            refAxisRef2 = objCadAssembly.CreateReference(objPartOcc12, refAxis2)


            ' Takes the first side face whose geometry reports the cylinder type. Geometry is read
            ' late-bound through an Object, and faceCyl stays Nothing when no side face is
            ' cylindrical.
            For Each face In objFaces11
                objGeometry = face.Geometry
                If objGeometry.Type = SolidEdgeConstants.GNTTypePropertyConstants.igCylinder Then
                    faceCyl = (face)
                    Exit For
                End If


            Next

            objModels12 = objPart12.Models
            objModel12 = objModels12.Item(1)
            objRevolvedProtrusions12 = objModel12.RevolvedProtrusions
            objRevolvedProtrusion12 = objRevolvedProtrusions12.Item(1)

            faceCyl2 = Nothing
            ' objFaces11 is reused here to hold the second part's side faces.
            objFaces11 = objRevolvedProtrusion12.SideFaces
            For Each face In objFaces11

                objGeometry = face.Geometry
                If objGeometry.Type = SolidEdgeConstants.GNTTypePropertyConstants.igCylinder Then
                    faceCyl2 = (face)
                    Exit For
                End If
            Next

            If Not (faceCyl Is Nothing) And Not (faceCyl2 Is Nothing) Then

            End If

        End If
    End Sub
    ''' <summary>
    ''' Runs the same steps as AddCadFaceGearMates. It locates two occurrences by file name and
    ''' instance count, joins their third reference planes with a planar relation, makes references
    ''' to each part's first reference axis and looks up a cylindrical side face on each part.
    ''' </summary>
    Public Sub AddCadHelicalToWormMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double, ByVal sngRotationRAD As Single,
                                       ByVal strPart1 As String, ByVal intInstance1 As Short, ByVal strPart2 As String, ByVal intInstance2 As Short, ByVal strJoinedPart As String, ByVal strAssyName As String, ByVal blnFlipGearMate As Boolean)
        'Get the top-level object in the assembly
        Dim objCadAssembly As SolidEdgeAssembly.AssemblyDocument = objCadAssy

        Dim relationsAssy As SolidEdgeAssembly.Relations3d = objCadAssembly.Relations3d
        Dim OccurrencesAssy1 As SolidEdgeAssembly.Occurrences = objCadAssembly.Occurrences
        Dim objPartOcc11 As SolidEdgeAssembly.Occurrence = Nothing
        Dim objPartOcc12 As SolidEdgeAssembly.Occurrence = Nothing
        Dim blnFoundFile1, blnFoundFile2 As Boolean
        Dim intInstance As Short = 1


        Dim dblPoint1(0 To 5) As Double
        Dim dblPoint2(0 To 5) As Double
        Dim objPart11 As SolidEdgePart.PartDocument
        Dim objPlaneRef1 As Object
        Dim objPart12 As SolidEdgePart.PartDocument
        Dim objPlaneRef2 As Object
        Dim objPlanar As SolidEdgeAssembly.PlanarRelation3d
        Dim objModels11 As SolidEdgePart.Models
        Dim objModel11 As SolidEdgePart.Model
        Dim objRevolvedProtrusions11 As SolidEdgePart.RevolvedProtrusions
        Dim objRevolvedProtrusion11 As SolidEdgePart.RevolvedProtrusion
        Dim objFaces11 As SolidEdgeGeometry.Faces
        Dim face As SolidEdgeGeometry.Face
        Dim faceCyl As SolidEdgeGeometry.Face
        Dim objGeometry As Object
        Dim refAxes1 As SolidEdgePart.RefAxes
        Dim refAxis1 As SolidEdgePart.RefAxis
        Dim refAxisRef1 As Object
        Dim refAxes2 As SolidEdgePart.RefAxes
        Dim refAxis2 As SolidEdgePart.RefAxis
        Dim refAxisRef2 As Object
        Dim objModels12 As SolidEdgePart.Models
        Dim objModel12 As SolidEdgePart.Model
        Dim objRevolvedProtrusions12 As SolidEdgePart.RevolvedProtrusions
        Dim objRevolvedProtrusion12 As SolidEdgePart.RevolvedProtrusion

        Dim faceCyl2 As SolidEdgeGeometry.Face
        'Loop through the occurrences in the Assembly
        For Each objPartOcc11 In OccurrencesAssy1
            'Get the proxy for each occurrence
            Dim occOccurrenceProxy As SolidEdgeAssembly.Occurrence = objPartOcc11

            ' Get the filename (full path)
            Dim occFileName As String = occOccurrenceProxy.OccurrenceFileName

            ' Extract the part name from the full path
            Dim fiFileInfo As New System.IO.FileInfo(occFileName)
            ' As in the sub above, the nth occurrence whose file name is strPart1 plus ".par" is
            ' chosen, counting from 1 in collection order.
            If fiFileInfo.Name = strPart1 & ".par" Then
                If intInstance = intInstance1 Then
                    blnFoundFile1 = True
                    Exit For
                Else
                    intInstance = intInstance + 1
                End If
            End If

        Next
        ' The counter is reset so the search for strPart2 counts from 1 again.
        intInstance = 1
        'Loop through the occurrences in the Assembly
        For Each objPartOcc12 In OccurrencesAssy1
            'Get the proxy for each occurrence
            Dim occOccurrenceProxy As SolidEdgeAssembly.Occurrence = objPartOcc12

            ' Get the filename (full path)
            Dim occFileName As String = occOccurrenceProxy.OccurrenceFileName

            ' Extract the part name from the full path
            Dim fiFileInfo As New System.IO.FileInfo(occFileName)
            If fiFileInfo.Name = strPart2 & ".par" Then
                If intInstance = intInstance2 Then
                    blnFoundFile2 = True
                    Exit For
                Else
                    intInstance = intInstance + 1
                End If
            End If


        Next

        ' Nothing below runs unless both occurrences were found.
        If blnFoundFile1 = True And blnFoundFile2 = True Then
            'Get the parts within the occurrence
            objPart11 = objPartOcc11.OccurrenceDocument
            objPart12 = objPartOcc12.OccurrenceDocument

            ' The third reference plane of each part is referenced through its occurrence before
            ' the planar relation joins them.
            objPlaneRef1 = objCadAssembly.CreateReference(objPartOcc11, objPart11.RefPlanes.Item(3))
            objPlaneRef2 = objCadAssembly.CreateReference(objPartOcc12, objPart12.RefPlanes.Item(3))

            'Add a Planar Relation
            objPlanar = objCadAssembly.Relations3d.AddPlanar(objPlaneRef1, objPlaneRef2, False, dblPoint1, dblPoint2)

            'Get reference to existing part (Mounted Part)
            objModels11 = objPart11.Models
            objModel11 = objModels11.Item(1)
            objRevolvedProtrusions11 = objModel11.RevolvedProtrusions
            ' A missing model or revolved protrusion makes Item(1) fail here, after the planar
            ' relation already exists.
            objRevolvedProtrusion11 = objRevolvedProtrusions11.Item(1)

            objFaces11 = objRevolvedProtrusion11.SideFaces
            faceCyl = Nothing
            refAxes1 = objPart11.RefAxes
            refAxis1 = refAxes1.Item(1)
            refAxisRef1 = objCadAssembly.CreateReference(objPartOcc11, refAxis1)


            refAxes2 = objPart12.RefAxes
            refAxis2 = refAxes2.Item(1)
            refAxisRef2 = objCadAssembly.CreateReference(objPartOcc12, refAxis2)


            ' faceCyl ends as the first cylindrical side face, or Nothing when there is none; the
            ' same search is then repeated on the second part.
            For Each face In objFaces11
                objGeometry = face.Geometry
                If objGeometry.Type = SolidEdgeConstants.GNTTypePropertyConstants.igCylinder Then
                    faceCyl = (face)
                    Exit For
                End If


            Next

            objModels12 = objPart12.Models
            objModel12 = objModels12.Item(1)
            objRevolvedProtrusions12 = objModel12.RevolvedProtrusions
            objRevolvedProtrusion12 = objRevolvedProtrusions12.Item(1)

            faceCyl2 = Nothing
            objFaces11 = objRevolvedProtrusion12.SideFaces
            For Each face In objFaces11

                objGeometry = face.Geometry
                If objGeometry.Type = SolidEdgeConstants.GNTTypePropertyConstants.igCylinder Then
                    faceCyl2 = (face)
                    Exit For
                End If
            Next

            If Not (faceCyl Is Nothing) And Not (faceCyl2 Is Nothing) Then

            End If

        End If
    End Sub
    ''' <summary>
    ''' Adds a rotary-rotary gear relation between the cylindrical faces of two occurrences chosen
    ''' by part file name and instance number. Distances and rotation are not read.
    ''' </summary>
    Public Sub AddCadGearMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double,
                            ByVal XDistanceMeters As Double, ByVal YDistanceMeters As Double,
                            ByVal PlaneDistanceMeters As Double, ByVal sngRotationRAD As Single, ByVal strPart1 As String, ByVal intInstance1 As Short,
                            ByVal strPart2 As String, ByVal intInstance2 As Short, ByVal strJoinedPart As String, ByVal strAssyName As String)
        Dim app As SolidEdgeFramework.Application = Nothing
        Dim asm As SolidEdgeAssembly.AssemblyDocument = objAssy
        Dim part1 As SolidEdgeAssembly.Occurrence = Nothing
        Dim part2 As SolidEdgeAssembly.Occurrence = Nothing
        Dim ref1 As SolidEdgeFramework.Reference = Nothing
        Dim ref2 As SolidEdgeFramework.Reference = Nothing
        Dim cylinderPart1 As SolidEdgeGeometry.Face = Nothing
        Dim cylinderPart2 As SolidEdgeGeometry.Face = Nothing
        Dim relation As SolidEdgeAssembly.GearRelation3d = Nothing


        ' GetObject with only a class name attaches to a running Solid Edge instance and raises an
        ' error when none is running, even if objAssy is supplied.
        app = DirectCast(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
        ' The relation goes into objAssy; the active document stands in only when none is passed.
        asm = DirectCast(If(objAssy, app.ActiveDocument), SolidEdgeAssembly.AssemblyDocument)
        Dim partTest As SolidEdgeAssembly.Occurrence = Nothing
        ' Occurrences is 1-based, so the loop runs from 1 to Count, which is held in a Short.
        Dim intOccurs As Short = asm.Occurrences.Count
        For i As Short = 1 To intOccurs
            partTest = asm.Occurrences.Item(i)
            ' An occurrence is named by its file and instance, such as "Gear.par:2", so two
            ' instances of one part file are told apart.
            If partTest.Name = strPart1 & ":" & intInstance1 Then
                ' Both name checks run for every occurrence. When several occurrences match a
                ' name, the last one in the collection is kept.
                part1 = asm.Occurrences.Item(i)
            End If
            If partTest.Name = strPart2 & ":" & intInstance2 Then
                part2 = asm.Occurrences.Item(i)
            End If
        Next i

        ' Either occurrence missing ends the sub before any reference or relation is made.
        If part1 Is Nothing Or part2 Is Nothing Then
            Exit Sub
        End If

        ' Find a cylindrical face on each part and create a reference to them in the assembly.
        ' In this example it is assumed that the part was created by an interoperability application
        ' which defines a revolved protrusion that creates a cylinder.

        cylinderPart1 = DirectCast(part1.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryCylinder).Item(1), SolidEdgeGeometry.Face)
        ' cylinderPart1 is the first face that the cylinder query returns on the body of the first
        ' model, and Item(1) fails when the body has none. The reference puts that face in part1's
        ' occurrence context so AddGear can relate it within the assembly.
        ref1 = asm.CreateReference(part1, cylinderPart1)

        ' The same query picks the first cylindrical face of part2's body, with the same failure
        ' when there is none.
        cylinderPart2 = DirectCast(part2.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryCylinder).Item(1), SolidEdgeGeometry.Face)
        ' The two teeth counts give the two values of a number-of-turns gear ratio, each gear
        ' turning the other's teeth count: 20 and 40 teeth turn 40:20, with False as the last
        ' AddGear argument.
        ref2 = asm.CreateReference(part2, cylinderPart2)

        ' Add an axis gear relation in the assembly.
        relation = asm.Relations3d.AddGear(ref1, ref2, SolidEdgeAssembly.Relation3dGearTypeConstants.igRelation3dGearTypeRotaryRotary, SolidEdgeAssembly.Relation3dGearRatioTypeConstants.igRelation3dGearRatioTypeNumberOfTurns, dblTeeth2, dblTeeth1, False)
        Return

    End Sub

    Public Sub AddCadCycloidMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                 ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strCarrier As String, ByVal strTrailer2 As String)
        Return

    End Sub

    ''' <summary>
    ''' Places the part file named by strPathNameExt into the assembly at a position taken from myAP
    ''' and returns the object that AddToAssemblyComponentSE gives back.
    ''' </summary>
    Public Function AddCarrierPlate(ByVal objCad As Object, ByVal objCadAssy As Object, ByVal myAP As AssyPosition, ByVal objPC As PlanetCarrier,
                                   ByVal myInstance As Integer, ByVal dblCadScaling As Double, ByRef strPathNameExt As String) As Object
        Dim objCadPart As Object = Nothing

        ' Each coordinate is multiplied by dblCadScaling, and Y and Z are negated. With dblX =
        ' 0.1, dblY = 0.2, dblZ = 0.05 and a scaling of 1000, the values passed are 100, -200 and
        ' -50.
        objCadPart = AddToAssemblyComponentSE(objCad, objCadAssy, strPathNameExt, "Default",
        myAP.dblX * dblCadScaling, -myAP.dblY * dblCadScaling, -myAP.dblZ * dblCadScaling, 0.0!, 0.0!, 0.0!, 0.0!, "Z"c)
        Return objCadPart
    End Function

    Public Sub AddCadPlanet1ToCarrierMate(ByVal objAssy As Object, ByVal PlaneDistanceMeters As Double, ByVal apPlanet1 As AssyPosition, ByVal strTrailer1 As String, ByVal apCarrier As AssyPosition, ByVal strTrailer3 As String)
        Return
    End Sub
    Public Sub AddCadPlanetToCarrierGearMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal intPlanet As Integer, ByVal intNumOfPlanets As Integer,
                                            ByVal sngPreRotate As Single, ByVal XDistanceMeters As Double, ByVal YDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String,
                                            ByVal strSun As String, ByVal strTrailer2 As String, ByVal strCarrier As String, ByVal strTrailer3 As String, ByRef sngReturnAngle As Single, ByVal isRing As Boolean)
        Return
    End Sub

    Public Sub AddCadPlanetToCarrierPlanetShaftMate(ByVal objAssy As Object, ByVal intPlanet As Integer, ByVal PlaneDistanceMeters As Double,
                                                   ByVal strPlanetNew As String, ByVal strTrailer1 As String, ByVal strPlanet As String, ByVal strTrailer2 As String, ByVal strCarrier As String)
        Return
    End Sub

    Public Sub AddCadGearFixedMates(ByVal objAssy As Object, ByVal strPart1 As String, ByVal strTrailer1 As String)
        Return
    End Sub


    Public Sub AddCadRingGearFixedMatesFig10(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal blnRotateHalfTooth As Boolean, ByVal CenterDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strPart2 As String)
        Return
    End Sub


    Public Sub AddCadSunFixedMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String)
        Return
    End Sub

    Public Sub AddCadRingGearFollowerMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String, ByVal sngPlanetAngle As Single)
        Return
    End Sub

    Public Sub AddCadShaftMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String, ByVal blnRotateHalfTooth As Boolean)
        Return
    End Sub


    Public Sub AddCadNoneMate(ByVal objAssy As Object, ByVal PlaneDistanceMeters As Double, ByVal strPart As String, ByVal strTrailer As String)

        Return
    End Sub

    ''' <summary>
    ''' Removes the assembly's most recently added relation, but only when it is a ground relation.
    ''' </summary>
    Public Sub UnfixPartCad(ByVal objCadAssy As Object, ByVal strPart As String)
        ' Relations3d is read late-bound because objCadAssy is typed as Object.
        Dim relationsAssy As SolidEdgeAssembly.Relations3d = objCadAssy.Relations3d
        Try

            ' Relations3d is 1-based, so Item(Count) is the last relation. If that relation is not
            ' a GroundRelation3d, or the collection is empty, the cast or the lookup throws. The
            ' error is caught and ignored, so the call returns with no relation removed.
            Dim lastGroundRelation As SolidEdgeAssembly.GroundRelation3d = DirectCast(relationsAssy.Item(relationsAssy.Count), SolidEdgeAssembly.GroundRelation3d)
            lastGroundRelation.Delete()
        Catch ex As Exception

        End Try

    End Sub
End Module
