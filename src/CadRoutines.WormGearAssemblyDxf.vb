' Builds worm-wheel models by placing a wheel part and a cutter part in an interim assembly and
' passing them to a cavity-cut routine, orients parts added to assemblies, lofts bevel-tooth cuts
' from sketch profiles, and writes sketch geometry as DXF text. The worm routines use the shared
' objCAD, objCadAssy and objGearTeq and need a fixed order: create the cutter, start and save the
' interim assembly, add components, cut, then close the interim and cutter documents. The DXF
' writers get a file from a save dialog, write a header, send each line and arc to DrawDxfLine or
' DrawDxfArc, then write the end markers. Option Strict Off permits the late-bound calls and
' implicit casts from Object used throughout.
Option Strict Off
Option Explicit On

Partial Module CadRoutines
    ''' <summary>
    ''' Builds the tooth part and the cutter, places the wheel in a saved interim assembly and cuts
    ''' it. On any early exit the function returns False by default.
    ''' </summary>
    Public Function CreateAdvanceWormGearRev1(objC As WormGearSet, myAP As AssyPosition, strName As String, strPath As String) As Boolean

        ' An empty name falls back to a fixed default, so the wheel file name and the occurrence
        ' names used later are never empty.
        If strName = "" Then strName = "WormWheel"
        '**************************************************************************************
        Dim strWormWheelName As String
        Dim strInterimAssy As String = "InterimAssy"
        Dim strIAfile As String
        Dim strCutter As String = "\Cutter" & Default1.strPartExtension
        Dim strIAAssy As String = "\" & strInterimAssy

        ' Inserts a separator only when the folder lacks one. For example, "C:\Gears\" and
        ' "C:\Gears" both give "C:\Gears\WormWheel" followed by the part extension.
        If Right(strPath, 1) = "\" Then
            strWormWheelName = strPath & strName & Default1.strPartExtension
        Else
            strWormWheelName = strPath & "\" & strName & Default1.strPartExtension
        End If

        '**************************************************************************************
        'This section saves the worm wheel tooth and the cutter in SW so that they can
        'be merged into the interim assy

        CreatePartInCad(objC, myAP, strWormWheelName, 1)  'This creates the worm wheel tooth part and leaves it open in CAD
        '-----------------
        Dim blnCutterSaved As Boolean
        ' Without a saved cutter there is nothing to cut with, so a failure here stops the build
        ' before any assembly is started.
        blnCutterSaved = CreatePartInCad(objC, myAP, strCutter, 3)
        If blnCutterSaved = False Then
            MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTeqSE", MessageBoxButtons.OK)
            ' Clearing this flag tells the rest of the program that no model is being built any
            ' more.
            objGearTeq.blnCreatingModel = False
            Exit Function
        End If
        Dim strIAAssyFile As String = ""
        '-----------------
        'Actually Create the position assembly in open documents and save it

        objCadAssy = StartNewAssembly(objCAD, objC.LengthUnits)
        ' If no assembly document could be started, the function stops. The tooth part created
        ' above stays open.
        If objCadAssy Is Nothing Then
            MsgBox("GearTeq was not able to start the assembly.", MsgBoxStyle.Information)
            Exit Function
        End If
        ' A failed save is ignored, and the build carries on with the unsaved assembly that is
        ' still open.
        Try
            SaveCadAssembly(objCadAssy, strIAAssy) ' Save the assembly
        Catch ex As Exception
            'Do nothing
        End Try

        Dim dblWormScale As Double
        dblWormScale = GetCadScaling(objC)

        Dim objOcc As Object
        ' The wheel is placed at the origin with all rotations zero, so only the fixed quarter
        ' turn about X inside AddToAssemblyComponentSE applies.
        objOcc = AddToAssemblyComponentSE(objCAD, objCadAssy, strWormWheelName, "Default", 0, 0, 0, 0, 0, 0, 0, "Z")
        ' A missing occurrence only raises a message. The cut below still runs.
        If objOcc Is Nothing Then MessageBox.Show(strName & "  add is nothing")

        Dim lngCRet As Long
        ' Brings the interim assembly to the front so that the cut acts on it and not on the tooth
        ' part left open above.
        objCAD.ActivateDoc2("InterimAssy.SLDASM", False, lngCRet)
        Dim dblJogAmount As Double
        With objC
            ' Select Case takes the first branch that matches, so the multiplier on the scaled
            ' lead is 1.25 below 15 teeth, 1.35 for 15 to 36, 1.5 for 37 to 119 and 2 from 120 up.
            ' For example, a lead of 10, a scale of 1 and 25 teeth give 13.5.
            Select Case .intNumberOfTeeth

                Case Is < 15
                    dblJogAmount = .dblGearLead * dblWormScale * 1.25
                Case Is < 20
                    dblJogAmount = .dblGearLead * dblWormScale * 1.35
                Case Is < 30
                    dblJogAmount = .dblGearLead * dblWormScale * 1.35
                Case Is < 37
                    dblJogAmount = .dblGearLead * dblWormScale * 1.35
                Case Is < 45
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 50
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 60
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 70
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 80
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 90
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 120
                    dblJogAmount = .dblGearLead * dblWormScale * 1.5
                Case Is < 180
                    dblJogAmount = .dblGearLead * dblWormScale * 2
                Case Else
                    dblJogAmount = .dblGearLead * dblWormScale * 2
            End Select
            ' Low pressure angles double the jog. In the 25-tooth example, a 14.5 degree angle
            ' raises 13.5 to 27.
            If .dblPressureAngle < 18 Then
                dblJogAmount = dblJogAmount * 2
            End If

            ' The value 15 also stays if the precision option matches none of the four cases.
            Dim intCutterCircumferencePoints As Short = 15

            Select Case Default1.objOptions.Involute_Precision
                Case Options.InvolutePrecision.Very_High
                    intCutterCircumferencePoints = 25
                Case Options.InvolutePrecision.High
                    intCutterCircumferencePoints = 20
                Case Options.InvolutePrecision.Medium
                    intCutterCircumferencePoints = 15
                Case Options.InvolutePrecision.Low
                    intCutterCircumferencePoints = 10
            End Select
            ' Every length is multiplied by the same CAD scale factor, so the distances stay
            ' consistent with the scaled jog.
            CavityCutTheWheelRev1(objCadAssy, .dblCenterDistance * dblWormScale, .dblPitchDiameter * dblWormScale, intCutterCircumferencePoints, dblJogAmount, strName, "Cutter", .intNumberOfTeeth, .intThreads, .dblAdvancedTweek, .Direction_Gear)
        End With
        ' Both documents are closed by name once the cut is done. The wheel part document is not
        ' closed here.
        CloseCadDoc(objCAD, "InterimAssy.SLDASM")
        CloseCadDoc(objCAD, "Cutter" & Default1.strPartExtension)

    End Function

    ''' <summary>
    ''' Does the same job as CreateAdvanceWormGearRev1, but the wheel part is not created here. It
    ''' frees the wheel with a none mate and adds the cutter to the assembly itself before cutting.
    ''' </summary>
    Public Function CreateAdvanceWormGear(objC As WormGearSet, myAP As AssyPosition, strName As String, strPath As String) As Boolean

        If strName = "" Then strName = "WormWheel"
        '**************************************************************************************
        Dim strWormWheelName As String
        Dim strInterimAssy As String = "InterimAssy"
        Dim strIAfile As String
        Dim strCutter As String = "\Cutter" & Default1.strPartExtension
        Dim strIAAssy As String = "\" & strInterimAssy

        ' The separator is always added, so a folder that already ends in a backslash gives a
        ' doubled one.
        strWormWheelName = strPath & "\" & strName & Default1.strPartExtension

        '**************************************************************************************
        'This section saves the worm wheel tooth and the cutter in SW so that they can
        'be merged into the interim assy


        '-----------------
        Dim blnCutterSaved As Boolean
        blnCutterSaved = CreatePartInCad(objC, myAP, strCutter, 3)
        If blnCutterSaved = False Then
            MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTeqSE", MessageBoxButtons.OK)
            objGearTeq.blnCreatingModel = False
            Exit Function
        End If
        Dim strIAAssyFile As String = ""
        '-----------------
        'Actually Create the position assembly in open documents and save it

        objCadAssy = StartNewAssembly(objCAD, objC.LengthUnits)
        If objCadAssy Is Nothing Then
            MsgBox("GearTeq was not able to start the assembly.", MsgBoxStyle.Information)
            Exit Function
        End If
        Try
            SaveCadAssembly(objCadAssy, strIAAssy) ' Save the assembly
        Catch ex As Exception
            'Do nothing
        End Try

        Dim dblWormScale As Double
        dblWormScale = GetCadScaling(objC)

        Dim objOcc As Object
        ' The wheel is loaded from strWormWheelName, so that file must already exist, because this
        ' function never creates it.
        objOcc = AddToAssemblyComponentSE(objCAD, objCadAssy, strWormWheelName, "Default", 0, 0, 0, 0, 0, 0, 0, "Z")
        If objOcc Is Nothing Then MessageBox.Show(strName & "  add is nothing")

        ' Components are addressed as name@assembly. Unfixing comes before the none mate so that
        ' the wheel can move during the cut.
        UnfixPartCad(objCadAssy, strName & "@" & strInterimAssy)

        AddCadNoneMate(objCadAssy, 0, strName, "-1@" & strInterimAssy) ' Set the worm or wheel joint to none

        ' The cutter also goes in at the origin with no extra rotation, the same placement as the
        ' wheel.
        objOcc = AddToAssemblyComponentSE(objCAD, objCadAssy, strCutter, "Default", 0, 0, 0, 0, 0, 0, 0, "Z")
        If objOcc Is Nothing Then MessageBox.Show(strName & "  add is nothing")
        With objC
            ' Unlike Rev1, this call passes the base diameter, a fixed 20 circumference points and
            ' the plain scaled lead as the jog, with no adjustment for tooth count or pressure
            ' angle.
            CavityCutTheWheelRev1(objCadAssy, .dblCenterDistance * dblWormScale, .dblBaseDiameter * dblWormScale, 20, .dblGearLead * dblWormScale, strName, "Cutter", .intNumberOfTeeth, .intThreads, .dblAdvancedTweek, .Direction_Gear)
        End With
        CloseCadDoc(objCAD, "InterimAssy.SLDASM")
        CloseCadDoc(objCAD, "Cutter" & Default1.strPartExtension)

    End Function

    ''' <summary>
    ''' Appends ".asm" to strName, so callers pass the name without an extension. Returns True on
    ''' success and False if deleting or saving throws.
    ''' </summary>
    Public Function SaveCadAssembly(objCadAssy As Object, strName As String) As Boolean
        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument

        ' The implicit cast happens outside the Try, so an object that is not an assembly document
        ' raises an exception to the caller.
        objAssyDoc = objCadAssy
        Try
            ' Any existing file of that name is deleted first so that SaveAs can write over it.
            If System.IO.File.Exists(strName & ".asm") = True Then System.IO.File.Delete(strName & ".asm")
            objAssyDoc.SaveAs(strName & ".asm")
            SaveCadAssembly = True
        Catch ex As Exception
            SaveCadAssembly = False
            Exit Function
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lofts a tooth cut through one profile per sketch and leaves the loft as the only object to
    ''' pattern. The loft is built only when the sweep has a name.
    ''' </summary>
    Public Sub CreateCompleteBevelToothCut(objPartCI As PartFeaturesALL, objCadPart As Object, mUnits As Double, ByRef colObjectsToPattern As Collection)
        If objCadPart Is Nothing Then
            MessageBox.Show("There is not a part document open in SOLIDWORKS to add the tooth cut.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If
        ' An empty sweep name skips everything, and colObjectsToPattern is left as it was.
        If objPartCI.Sweep.Name <> "" Then
            Dim objSketchCI As New SketchCI
            Dim intSketchCounter, I As Short
            Dim colSketches As New Microsoft.VisualBasic.Collection
            ' One slot per sketch. Each slot receives a two-element X,Y array from its profile.
            Dim arySplinePoints(objPartCI.Sweep.intSketches - 1) As Object
            Dim dblStartX, dblStartY As Double
            Dim objPlane As SolidEdgePart.RefPlane

            Dim objProfile As SolidEdgePart.Profile

            Dim objLine As SolidEdgeFrameworkSupport.Line2d
            For intSketchCounter = 0 To objPartCI.Sweep.intSketches - 1
                '*******************************************************************************************************************
                objSketchCI = objPartCI.Sweep.SketchesCI(intSketchCounter)
                ' Planes are named bPlane1, bPlane2 and so on, counting from 1 while the loop
                ' index starts at 0.
                objPlane = CreatePlaneBy3Points(objCadPart, objSketchCI.dblPlanePoints, "bPlane" & (intSketchCounter + 1).ToString, mUnits)
                objProfile = DrawSketch(objCadPart, objSketchCI.Entities, PartFeaturesALL.PlanesCI.RefPlaneNone, objPlane, Nothing,
                                    objSketchCI.SketchName, Nothing, mUnits, 0, False)

                ' Lines2d is indexed from 1, so this takes the first line. Each profile must
                ' contain at least one line.
                objLine = objProfile.Lines2d.Item(1)
                objLine.GetStartPoint(dblStartX, dblStartY)
                Dim arrOnePoint(1) As Double
                arrOnePoint(0) = dblStartX
                arrOnePoint(1) = dblStartY
                arySplinePoints(intSketchCounter) = arrOnePoint
                colSketches.Add(objProfile)

            Next intSketchCounter

            Dim objLoft As Object
            ' The profiles go in the order of the sketches, and each point array at the same index
            ' belongs to its profile.
            objLoft = InsertLoftSE(objCadPart, colSketches, arySplinePoints, objPartCI.Sweep.Name, True)

            ' Clearing first means the caller patterns only the new loft and none of the objects
            ' it held before.
            colObjectsToPattern.Clear()
            colObjectsToPattern.Add(objLoft)

        End If

    End Sub

    Private Sub SetToIsometricView()

    End Sub

    Private Sub SetToHiddenEdgeRendering()

    End Sub

    ''' <summary>
    ''' Adds a bevel part, moves it, then turns it about the global Y axis and then about the global
    ''' X axis.
    ''' </summary>
    Public Function AddToAssemblyBevelSE(myCad As Object, myAssy As Object, strName As String, strText As String, X As Double, Y As Double, Z As Double, sngRotationRAD As Single, sngShaftAngleRAD As Single, sngNotUsedAngleZRAD As Single, chrAxis As Char) As Object
        Dim myOccurrences As SolidEdgeAssembly.Occurrences = Nothing, myOcc As SolidEdgeAssembly.Occurrence
        Dim sngPitchDiameterAngle As Single
        Dim objRef As Object
        Dim dblX1, dblY1, dblZ1 As Double
        Dim dblX2, dblY2, dblZ2 As Double
        Dim dblAngle As Double

        myOccurrences = myAssy.Occurrences
        If myOccurrences Is Nothing Then Return Nothing


        myOcc = myOccurrences.AddByFilename(strName)
        ' The move comes before the rotations, and both axes pass through the global origin, so a
        ' nonzero offset is swung along with the part.
        myOcc.Move(X, Y, Z)


        dblX1 = 0
        dblY1 = 0
        dblZ1 = 0
        dblX2 = 0
        dblY2 = 1
        dblZ2 = 0
        ' The first turn, by sngRotationRAD, is about the Y axis from (0,0,0) to (0,1,0).
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngRotationRAD)


        dblX1 = 0
        dblY1 = 0
        dblZ1 = 0
        dblX2 = 1
        dblY2 = 0
        dblZ2 = 0
        ' The second turn, by the shaft angle, is about the X axis. It comes after the Y turn, and
        ' swapping the two would give a different pose.
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngShaftAngleRAD)

        Return myOcc

    End Function

    ''' <summary>
    ''' Adds a part and orients it. The first two rotations are about the origin before the move,
    ''' and the rest are about axes through the target point (X,Y,Z), so the part turns in place.
    ''' </summary>
    Public Function AddToAssemblyComponentSE(myCad As Object, myAssy As SolidEdgeAssembly.AssemblyDocument, strName As String, strText As String,
                                             X As Double, Y As Double, Z As Double, sngAboutXRotationRAD As Single, sngAboutYRotationRAD As Single, sngAboutZRotationRAD As Single, sngMateCompRotationRAD As Single, chrAxis As Char) As Object
        Dim myOccurrences As SolidEdgeAssembly.Occurrences = Nothing, myOcc As SolidEdgeAssembly.Occurrence
        Dim blnRet As Boolean
        Dim lngCRet As Long
        Dim dblX1, dblY1, dblZ1 As Double
        Dim dblX2, dblY2, dblZ2 As Double

        myOccurrences = myAssy.Occurrences
        If myOccurrences Is Nothing Then Return Nothing


        myOcc = myOccurrences.AddByFilename(strName)

        'Set the worm gear face parallel to XY plane
        dblX1 = 0
        dblY1 = 0
        dblZ1 = 0
        dblX2 = 1
        dblY2 = 0
        dblZ2 = 0 'Edited 11/28/2016
        ' The quarter turn about the X axis happens while the part is still at the origin, so it
        ' only reorients the part.
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, (Math.PI / 2))

        dblX1 = 0
        dblY1 = 0
        dblZ1 = 0
        dblX2 = 0
        dblY2 = 0
        dblZ2 = 1
        ' Also applied before the move, so this spin about Z leaves the part at the origin.
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngMateCompRotationRAD) ' 11/28/2016 This is fine but assumes what is called the top plane is the top   

        ' From here on, each rotation axis passes through the moved position, so the rotations do
        ' not shift the part away from (X,Y,Z).
        myOcc.Move(X, Y, Z)

        dblX1 = X
        dblY1 = 0
        dblZ1 = Z
        dblX2 = X
        dblY2 = 1
        dblZ2 = Z
        ' The axis runs from (X,0,Z) to (X,1,Z), a line parallel to Y through the target point.
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngAboutYRotationRAD)

        dblX1 = 0
        dblY1 = Y
        dblZ1 = Z
        dblX2 = 1
        dblY2 = Y
        dblZ2 = Z
        ' The axis is parallel to X through (X,Y,Z). The order Y, then X, then Z matters, because
        ' changing it changes the final orientation.
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngAboutXRotationRAD)


        dblX1 = X
        dblY1 = Y
        dblZ1 = 0
        dblX2 = X
        dblY2 = Y
        dblZ2 = 1
        ' The axis is parallel to Z through (X,Y,Z).
        myOcc.Rotate(dblX1, dblY1, dblZ1, dblX2, dblY2, dblZ2, sngAboutZRotationRAD)

        Return myOcc

    End Function

    ''' <summary>
    ''' Sets the component name to the full file name, deletes any existing file and saves. Returns
    ''' False if deleting or saving throws.
    ''' </summary>
    Private Function SaveCadPart(objCadPart As Object, strName As String) As Boolean
        Dim myDoc As SolidEdgePart.PartDocument

        myDoc = objCadPart


        myDoc.ComponentName = strName

        Try
            If System.IO.File.Exists(strName) = True Then System.IO.File.Delete(strName)
            myDoc.SaveAs(strName)
            SaveCadPart = True
        Catch ex As Exception
            SaveCadPart = False
            Exit Function
        End Try

        Return True
    End Function    

    ''' <summary>
    ''' Writes one copy of the sketch for each tooth, each copy turned by a further
    ''' 360/intNumberOfTeeth, to a DXF file the user picks. intNumberOfTeeth must be above zero.
    ''' </summary>
    Public Sub DrawTeethDXF(mySketch As SketchCI, intNumberOfTeeth As Short)
        Dim strFileNameDxf As String = ""

        objGearTeq.SaveFileDialog1.FileName = strFileNameDxf
        objGearTeq.SaveFileDialog1.CheckFileExists = False
        objGearTeq.SaveFileDialog1.Filter = "GearTeqSE DXF Files *.DXF|*.DXF"
        objGearTeq.SaveFileDialog1.FilterIndex = 2
        ' If the dialog is cancelled, the sub returns without writing any file.
        If objGearTeq.SaveFileDialog1.ShowDialog = DialogResult.OK Then
            strFileNameDxf = objGearTeq.SaveFileDialog1.FileName
        Else
            Exit Sub
        End If
        Dim swOutput As IO.TextWriter
        Dim intErr As Integer = 0

        swOutput = Nothing
        Try
            ' CreateText replaces any existing file. If it cannot open the file, a message is
            ' shown and nothing is written.
            swOutput = IO.File.CreateText(strFileNameDxf)

        Catch ex As Exception
            MessageBox.Show("The DXF file is not available for writing.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End Try

        ' CRLF line endings are set before any group code is written.
        swOutput.NewLine = ControlChars.CrLf

        ' DXF is written as pairs of a group code line and a value line: 0 starts a SECTION, and 2
        ' names it ENTITIES.
        swOutput.WriteLine(" 0")
        swOutput.WriteLine("SECTION")
        swOutput.WriteLine(" 2")
        swOutput.WriteLine("ENTITIES")
        Dim objID As Object
        Dim colEntities As Collection = mySketch.Entities
        Dim dblXs, dblYs, dblXe, dblYe As Double
        Dim dblXc, dblYc As Double

        Dim s360 As Single = 360.0001 - 360 / intNumberOfTeeth
        For I As Single = 0 To s360 Step 360 / intNumberOfTeeth
            For Each objID In colEntities
                If TypeOf (objID) Is LineCI Then
                    Dim objLineCI As LineCI = objID
                    dblXs = objLineCI.Xs
                    dblYs = objLineCI.Ys
                    dblXe = objLineCI.Xe
                    dblYe = objLineCI.Ye
                    ' Each endpoint is rotated with centre (0,0) by the current angle I. Arcs also
                    ' rotate their centre.
                    Call RotatePointDBL(dblXs, dblYs, 0, 0, I)
                    Call RotatePointDBL(dblXe, dblYe, 0, 0, I)
                    ' Line coordinates are rounded to 6 decimals. Arc values are passed unrounded.
                    DrawDxfLine(Math.Round(dblXs, 6), Math.Round(dblYs, 6), Math.Round(dblXe, 6), Math.Round(dblYe, 6), "Tooth", swOutput)

                ElseIf TypeOf (objID) Is ArcByCSECI Then
                    Dim objArcByCSE As ArcByCSECI = objID
                    dblXs = objArcByCSE.Xs
                    dblYs = objArcByCSE.Ys
                    dblXe = objArcByCSE.Xe
                    dblYe = objArcByCSE.Ye
                    dblXc = objArcByCSE.Xc
                    dblYc = objArcByCSE.Yc
                    Call RotatePointDBL(dblXs, dblYs, 0, 0, I)
                    Call RotatePointDBL(dblXe, dblYe, 0, 0, I)
                    Call RotatePointDBL(dblXc, dblYc, 0, 0, I)
                    ' DXF arcs run counterclockwise from angle 50 to angle 51. For any Direction
                    ' other than 1, start and end are swapped so that the written angles follow
                    ' that rule.
                    If objArcByCSE.Direction = 1 Then
                        DrawDxfArc(dblXc, dblYc, dblXs, dblYs, dblXe, dblYe, "Tooth", swOutput)
                    Else
                        DrawDxfArc(dblXc, dblYc, dblXe, dblYe, dblXs, dblYs, "Tooth", swOutput)
                    End If

                ElseIf TypeOf (objID) Is CircleCI Then


                End If
            Next objID
        Next I

        ' Ends the ENTITIES section and the file. Closing flushes the data to disk before the file
        ' is offered for opening.
        swOutput.WriteLine(" 0")
        swOutput.WriteLine("ENDSEC")
        swOutput.WriteLine(" 0")
        swOutput.WriteLine("EOF")
        swOutput.WriteLine("")
        swOutput.Flush()
        swOutput.Close()

        Dim dlgAnswer As DialogResult = MessageBox.Show(strFileNameDxf & " was created.  Would you like to open the file in the default DXF program?", "GearTeqSE", MessageBoxButtons.YesNo)
        If dlgAnswer = Windows.Forms.DialogResult.Yes Then
            Try
                ' With a file path, Process.Start opens the program registered for DXF files. Any
                ' failure is ignored.
                System.Diagnostics.Process.Start(strFileNameDxf)
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes the sketch once, unrotated, to a DXF file the user picks. Otherwise it follows the
    ''' same steps as DrawTeethDXF.
    ''' </summary>
    Public Sub DrawSketchDXF(mySketch As SketchCI)
        Dim strFileNameDxf As String = ""

        objGearTeq.SaveFileDialog1.FileName = strFileNameDxf
        objGearTeq.SaveFileDialog1.CheckFileExists = False
        objGearTeq.SaveFileDialog1.Filter = "GearTeqSE DXF Files *.DXF|*.DXF"
        objGearTeq.SaveFileDialog1.FilterIndex = 2
        If objGearTeq.SaveFileDialog1.ShowDialog = DialogResult.OK Then
            strFileNameDxf = objGearTeq.SaveFileDialog1.FileName
        Else
            Exit Sub
        End If
        Dim swOutput As IO.TextWriter
        Dim intErr As Integer = 0

        swOutput = Nothing
        Try
            swOutput = IO.File.CreateText(strFileNameDxf)

        Catch ex As Exception
            MessageBox.Show("The DXF file is not available for writing.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End Try

        swOutput.NewLine = ControlChars.CrLf

        swOutput.WriteLine(" 0")
        swOutput.WriteLine("SECTION")
        swOutput.WriteLine(" 2")
        swOutput.WriteLine("ENTITIES")
        Dim objID As Object
        Dim colEntities As Collection = mySketch.Entities
        Dim dblXs, dblYs, dblXe, dblYe As Double
        Dim dblXc, dblYc As Double

        ' Each entity is written as it is stored. Circles and any other entity types produce no
        ' output.
        For Each objID In colEntities
            If TypeOf (objID) Is LineCI Then
                Dim objLineCI As LineCI = objID
                dblXs = objLineCI.Xs
                dblYs = objLineCI.Ys
                dblXe = objLineCI.Xe
                dblYe = objLineCI.Ye
                DrawDxfLine(Math.Round(dblXs, 6), Math.Round(dblYs, 6), Math.Round(dblXe, 6), Math.Round(dblYe, 6), "Tooth", swOutput)

            ElseIf TypeOf (objID) Is ArcByCSECI Then
                Dim objArcByCSE As ArcByCSECI = objID

                dblXc = objArcByCSE.Xc
                dblYc = objArcByCSE.Yc

                If objArcByCSE.Direction = 1 Then
                    DrawDxfArc(dblXc, dblYc, objArcByCSE.Xs, objArcByCSE.Ys, objArcByCSE.Xe, objArcByCSE.Ye, "Tooth", swOutput)
                Else
                    DrawDxfArc(dblXc, dblYc, objArcByCSE.Xe, objArcByCSE.Ye, objArcByCSE.Xs, objArcByCSE.Ys, "Tooth", swOutput)
                End If

            ElseIf TypeOf (objID) Is CircleCI Then


            End If
        Next objID


        swOutput.WriteLine(" 0")
        swOutput.WriteLine("ENDSEC")
        swOutput.WriteLine(" 0")
        swOutput.WriteLine("EOF")
        swOutput.WriteLine("")
        swOutput.Flush()
        swOutput.Close()

        Dim dlgAnswer As DialogResult = MessageBox.Show(strFileNameDxf & " was created.  Would you like to open the file in the default DXF program?", "GearTeqSE", MessageBoxButtons.YesNo)
        If dlgAnswer = Windows.Forms.DialogResult.Yes Then
            Try
                System.Diagnostics.Process.Start(strFileNameDxf)
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes a LINE entity: 8 is the layer, 10 and 20 the start X and Y, 11 and 21 the end X and
    ''' Y.
    ''' </summary>
    Public Sub DrawDxfLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Layer As String, mySW As IO.TextWriter)

        mySW.WriteLine(" 0")
        mySW.WriteLine("LINE")
        mySW.WriteLine("8") 'is for layer
        mySW.WriteLine(Layer)

        mySW.WriteLine("10")
        ' ToString follows the current culture, so a comma decimal separator is replaced by the
        ' period that DXF expects.
        mySW.WriteLine(" " & Replace(X1.ToString, ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Y1.ToString, ",", "."))

        mySW.WriteLine("11")
        mySW.WriteLine(" " & Replace(X2.ToString, ",", "."))
        mySW.WriteLine("21")
        mySW.WriteLine(" " & Replace(Y2.ToString, ",", "."))

    End Sub

    ''' <summary>
    ''' Writes a CIRCLE with centre codes 10 and 20 and radius code 40. Str always writes a period
    ''' decimal separator.
    ''' </summary>
    Public Sub DrawDxfCircle(ByVal X As Double, ByVal Y As Double, ByVal Radius As Double, ByVal Layer As String, mySW As IO.TextWriter)

        mySW.WriteLine(" 0")
        mySW.WriteLine("CIRCLE")

        mySW.WriteLine("8") 'is for layer
        mySW.WriteLine(Layer)

        mySW.WriteLine("10")
        mySW.WriteLine(" " & Replace(Str(X), ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Str(Y), ",", "."))
        mySW.WriteLine("40")
        mySW.WriteLine(" " & Replace(Str(Radius), ",", "."))
    End Sub
    Public Sub DrawDxfArc(Xc As Double, Yc As Double, ByVal Xs As Double, ByVal Ys As Double, ByVal Xe As Double, ByVal Ye As Double, ByVal Layer As String, mySW As IO.TextWriter)
        ' The radius is taken from the centre to the start point only. The end point is used just
        ' for its angle.
        Dim dblRadius As Double = Math.Sqrt((Xc - Xs) ^ 2 + (Yc - Ys) ^ 2)

        mySW.WriteLine(" 0")
        mySW.WriteLine("ARC")

        mySW.WriteLine("8") 'is for layer
        mySW.WriteLine(Layer)

        mySW.WriteLine("10")
        mySW.WriteLine(" " & Replace(Str(Xc), ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Str(Yc), ",", "."))
        mySW.WriteLine("40")
        mySW.WriteLine(" " & Replace(Str(dblRadius), ",", "."))

        ' The subclass marker 100 AcDbArc separates the circle data above from the arc angles
        ' below.
        mySW.WriteLine("100")
        mySW.WriteLine("AcDbArc")

        mySW.WriteLine("50")

        ' Both angles are measured from the centre to each endpoint by CalculateLineAngle and
        ' written as it returns them.
        Dim dblAngleS As Double = CalculateLineAngle(Xc, Yc, Xs, Ys)
        mySW.WriteLine(" " & Replace(Str(dblAngleS), ",", "."))

        mySW.WriteLine("51")
        Dim dblAngleE As Double = CalculateLineAngle(Xc, Yc, Xe, Ye)
        mySW.WriteLine(" " & Replace(Str(dblAngleE), ",", "."))
    End Sub
End Module
