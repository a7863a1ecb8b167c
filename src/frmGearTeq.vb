''' <summary>
''' The main window: the property grid that edits the active object, and the menus that start
''' the jobs.
''' </summary>
Public Class frmGearTeq
    Inherits Form

    ''' <summary>
    ''' Set to True while CreateParts or the advanced worm gear menu builds parts in the CAD, and
    ''' back to False when the build ends, so other code can tell a model is being made.
    ''' </summary>
    Public blnCreatingModel As Boolean
    Friend WithEvents grdData As PropertyGrid
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents mnuMain As MenuStrip
    Friend mnuPositions As ToolStripMenuItem
    ''' <summary>
    ''' Holds the hub values between Copy Hub and Paste Hub for the life of the window; its IsEmpty
    ''' flag stays set until the first copy.
    ''' </summary>
    Private objCopyHub As New CopyHub

    Public Sub New()
        grdData = New PropertyGrid
        grdData.Dock = DockStyle.Fill
        SaveFileDialog1 = New SaveFileDialog
        mnuMain = New MenuStrip

        Dim mnuFile As ToolStripMenuItem = AddMenu(mnuMain.Items, "&File")
        AddMenu(mnuFile.DropDownItems, "Export Tooth DXF...", AddressOf mnuExportToothDXF_Click)
        AddMenu(mnuFile.DropDownItems, "Export Teeth DXF...", AddressOf mnuExportTeethDXF_Click)
        AddMenu(mnuFile.DropDownItems, "Convert File...", AddressOf mnuConvertFile_Click)
        AddMenu(mnuFile.DropDownItems, "E&xit", Sub() Close())

        Dim mnuEdit As ToolStripMenuItem = AddMenu(mnuMain.Items, "&Edit")
        AddMenu(mnuEdit.DropDownItems, "Copy Hub", AddressOf mnuCopyHub_Click)
        AddMenu(mnuEdit.DropDownItems, "Paste Hub", AddressOf mnuPasteHub_Click)

        Dim mnuComponent As ToolStripMenuItem = AddMenu(mnuMain.Items, "&Component")
        AddMenu(mnuComponent.DropDownItems, "Spur / Helical Gear", Sub() AddComponent(New Spur))
        AddMenu(mnuComponent.DropDownItems, "Bevel Gear", Sub() AddComponent(New Bevel))
        AddMenu(mnuComponent.DropDownItems, "Worm Gear Set", Sub() AddComponent(New WormGearSet))
        AddMenu(mnuComponent.DropDownItems, "Sprocket", Sub() AddComponent(New Sprocket))
        AddMenu(mnuComponent.DropDownItems, "V-Belt Pulley", Sub() AddComponent(New BeltPulley))
        AddMenu(mnuComponent.DropDownItems, "Timing Belt Pulley", Sub() AddComponent(New GearBelt))
        AddMenu(mnuComponent.DropDownItems, "External Spline", Sub() AddComponent(New SplineExternal))
        AddMenu(mnuComponent.DropDownItems, "Internal Spline", Sub() AddComponent(New SplineInternal))
        AddMenu(mnuComponent.DropDownItems, "Planet Carrier", Sub() AddComponent(New PlanetCarrier))
        AddMenu(mnuComponent.DropDownItems, "ACME Screw Set", Sub() AddComponent(New ACMEScrewThreadSet))
        mnuComponent.DropDownItems.Add(New ToolStripSeparator)
        mnuPositions = AddMenu(mnuComponent.DropDownItems, "Positions")
        AddHandler mnuPositions.DropDownOpening, AddressOf mnuPositions_DropDownOpening
        ' The lambda reads objActivePosition when the item is clicked, not when the menu is built,
        ' so it always shows the position that is active at that moment.
        AddMenu(mnuComponent.DropDownItems, "Active Position", Sub() grdData.SelectedObject = objActivePosition)
        AddMenu(mnuComponent.DropDownItems, "Assembly", Sub() grdData.SelectedObject = objAssemblyGearTeq)

        Dim mnuCAD As ToolStripMenuItem = AddMenu(mnuMain.Items, "C&AD")
        AddMenu(mnuCAD.DropDownItems, "Create Part...", AddressOf mnuCreatePart_Click)
        AddMenu(mnuCAD.DropDownItems, "Create Advanced Worm Gear...", AddressOf mnuCreateAdvancedWormGear_Click)
        AddMenu(mnuCAD.DropDownItems, "Create Assembly...", AddressOf mnuCreateAssembly_Click)
        mnuCAD.DropDownItems.Add(New ToolStripSeparator)
        AddMenu(mnuCAD.DropDownItems, "Part template file...", Sub() ChooseTemplate(False))
        AddMenu(mnuCAD.DropDownItems, "Assembly template file...", Sub() ChooseTemplate(True))
        mnuCAD.DropDownItems.Add(New ToolStripSeparator)
        AddMenu(mnuCAD.DropDownItems, "Annotation Selector", AddressOf mnuAnnotationSelector_Click)
        AddMenu(mnuCAD.DropDownItems, "Insert Annotation as Text", Sub() InsertAnnotations(True))
        AddMenu(mnuCAD.DropDownItems, "Insert Annotation as Table", Sub() InsertAnnotations(False))
        AddMenu(mnuCAD.DropDownItems, "Gear Assembly Note", Sub() InsertAnnotationsGearAssemblyNote(True))
        AddMenu(mnuCAD.DropDownItems, "Planet Assembly Note", Sub() InsertAnnotationsPlanetAssemblyNote(True))
        AddMenu(mnuCAD.DropDownItems, "Spline Assembly Note", Sub() InsertAnnotationsSplineAssembly(True))

        Dim mnuOptions As ToolStripMenuItem = AddMenu(mnuMain.Items, "&Options")
        AddMenu(mnuOptions.DropDownItems, "Options", Sub() grdData.SelectedObject = objOptions)
        Dim mnuStandard As ToolStripMenuItem = AddMenu(mnuOptions.DropDownItems, "Company Standard")
        ' The loop value is copied into intIndex on each pass, so each of the five lambdas keeps
        ' its own number (1 to 5) rather than sharing the loop variable, which VB reuses across
        ' iterations.
        For i As Short = 1 To 5
            Dim intIndex As Short = i
            AddMenu(mnuStandard.DropDownItems, "Company Standard " & i, Sub() ShowCompanyStandard(intIndex))
        Next

        Controls.Add(grdData)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain
        ClientSize = New Size(480, 640)
        Text = Trim("GearTeqSE " & CadRoutines.GetSEversion())
    End Sub

    ''' <summary>
    ''' Makes a menu item, adds it to colItems and returns it so callers can hang sub-items or a
    ''' DropDownOpening handler on it; the Click handler is wired only when one is given.
    ''' </summary>
    Private Function AddMenu(ByVal colItems As ToolStripItemCollection, ByVal strText As String, Optional ByVal objClick As EventHandler = Nothing) As ToolStripMenuItem
        Dim mnuItem As New ToolStripMenuItem(strText)
        If objClick IsNot Nothing Then AddHandler mnuItem.Click, objClick
        colItems.Add(mnuItem)
        Return mnuItem
    End Function

    ''' <summary>
    ''' True when the grid shows a component; otherwise the user is told to pick one.
    ''' </summary>
    Private Function CheckComponentActive() As Boolean
        ' On success the grid's selected object is copied into objActiveComponent, so every menu
        ' action that calls this works on the object the grid shows, even after the user has
        ' reselected it there.
        If ComponentActive() = ComponentActiveType.ComponentActive Then
            objActiveComponent = grdData.SelectedObject
            Return True
        End If
        MessageBox.Show("No component is active. Add or select one from the Component menu.", "GearTeqSE", MessageBoxButtons.OK)
        Return False
    End Function

#Region "Components"

    ''' <summary>
    ''' Makes objComponent the active component and a new position of the assembly, a child of the
    ''' position that was active, placed at the center distance from it along X.
    ''' </summary>
    Public Sub AddComponent(ByVal objComponent As Object)
        ' The component is added to colGears before it is named, so the count includes it: a Spur
        ' added as the third component is named "Spur3".
        Dim myAP As New AssyPosition
        colGears.Add(objComponent)
        objComponent.strName = TypeName(objComponent) & colGears.Count
        myAP.objComponent = objComponent
        myAP.objParentAssyPosition = objActivePosition
        ' With no active position, the new position has no parent and keeps whatever coordinates
        ' New AssyPosition gives it; otherwise it takes the parent's Y and Z and an X offset.
        If objActivePosition IsNot Nothing Then
            Dim r1 As Double = PitchRadiusMeters(objActivePosition.objComponent)
            Dim r2 As Double = PitchRadiusMeters(objComponent)
            myAP.dblX = objActivePosition.dblX + r1 + r2
            ' An internal gear or spline on either side puts the pair at the radius difference,
            ' not the sum: with r1 = 0.05 and r2 = 0.02, X grows by 0.07 for an external pair but
            ' by 0.03 when one is internal.
            If IsInternal(objActivePosition.objComponent) Or IsInternal(objComponent) Then myAP.dblX = objActivePosition.dblX + Math.Abs(r1 - r2)
            myAP.dblY = objActivePosition.dblY
            myAP.dblZ = objActivePosition.dblZ
        End If
        objAssemblyGearTeq.colAssyPositions.Add(myAP)
        objActiveComponent = objComponent
        objActivePosition = myAP
        grdData.SelectedObject = objComponent
    End Sub

    Private Function IsInternal(ByVal objComponent As Object) As Boolean
        If TypeOf objComponent Is SplineInternal Then Return True
        Return TypeOf objComponent Is Spur AndAlso objComponent.External_Internal_Rack = Spur.ExternalInternalRack.Internal
    End Function

    ''' <summary>
    ''' Half the pitch diameter in metres; 0 for a component that meshes on no pitch circle.
    ''' </summary>
    Private Function PitchRadiusMeters(ByVal objComponent As Object) As Double
        ' A zero radius for these types means a neighbour is placed at just the other component's
        ' own pitch radius from it.
        If TypeOf objComponent Is WormGearSet Or TypeOf objComponent Is ACMEScrewThreadSet Or TypeOf objComponent Is PlanetCarrier Then Return 0
        ' A belt pulley's Diameter_Pitch is its grid entry; the value behind it is dblPitchDiameter.
        If TypeOf objComponent Is BeltPulley Then Return objComponent.dblPitchDiameter / 2 * CadScale(objComponent, CadUnits.ciM)
        Return objComponent.Diameter_Pitch / 2 * CadScale(objComponent, CadUnits.ciM)
    End Function

    Private Sub mnuPositions_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
        ' The list is rebuilt each time it opens, so it always matches colAssyPositions and the
        ' active position.
        mnuPositions.DropDownItems.Clear()
        For Each myAP As AssyPosition In objAssemblyGearTeq.colAssyPositions
            ' Each item's lambda captures that pass's position, so clicking an item selects the
            ' position it names, and the check mark goes on the active one.
            Dim mnuItem As ToolStripMenuItem = AddMenu(mnuPositions.DropDownItems, myAP.Component, Sub() SelectPosition(myAP))
            mnuItem.Checked = myAP Is objActivePosition
        Next
    End Sub

    Private Sub SelectPosition(ByVal myAP As AssyPosition)
        objActivePosition = myAP
        objActiveComponent = myAP.objComponent
        grdData.SelectedObject = objActiveComponent
    End Sub

#End Region

#Region "CAD"

    ''' <summary>
    ''' Builds objComponent's part(s) at myAP and saves them as strFile; a worm gear set gives its
    ''' wheel and worm, an ACME set its nut and screw. Returns the files saved, Nothing on failure.
    ''' </summary>
    Public Function CreateParts(ByVal objComponent As Object, ByVal myAP As AssyPosition, ByVal strFile As String) As String()
        ' strBase is the chosen folder plus the bare file name, so "Parts\Gear1.par" gives
        ' "Parts\Gear1_Wheel" and "Parts\Gear1_Worm", each followed by strPartExtension.
        Dim strBase As String = IO.Path.Combine(IO.Path.GetDirectoryName(strFile), IO.Path.GetFileNameWithoutExtension(strFile))
        Dim strFiles() As String = {strFile}
        ' intWorms pairs with strFiles index for index; a single part is built with 0 and each
        ' two-part set passes its own pair of values.
        Dim intWorms() As Short = {0}
        If TypeOf objComponent Is WormGearSet Then
            strFiles = {strBase & "_Wheel" & strPartExtension, strBase & "_Worm" & strPartExtension}
            intWorms = {1, 2}
        ElseIf TypeOf objComponent Is ACMEScrewThreadSet Then
            strFiles = {strBase & "_Nut" & strPartExtension, strBase & "_Screw" & strPartExtension}
            intWorms = {10, 11}
        End If
        blnCreatingModel = True
        frmCreateModels.Show()
        Try
            For i As Integer = 0 To strFiles.Length - 1
                ' The first part that fails stops the loop and the method returns Nothing, so the
                ' rest of a set is not built.
                If Not CreatePartInCad(objComponent, myAP, strFiles(i), intWorms(i)) Then Return Nothing
            Next
        Finally
            ' Finally runs on the early Return and on an exception as well, so the progress form
            ' is always hidden and the flag cleared.
            frmCreateModels.Hide()
            blnCreatingModel = False
        End Try
        Return strFiles
    End Function

    Private Function AskSaveFile(ByVal strFilter As String, ByVal strName As String) As String
        SaveFileDialog1.FileName = strName
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.Filter = strFilter
        SaveFileDialog1.FilterIndex = 1
        ' Cancelling returns "", which every caller checks for before building anything.
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then Return SaveFileDialog1.FileName
        Return ""
    End Function

    Private Sub mnuCreatePart_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not CheckComponentActive() Then Exit Sub
        ' The suggested file name is the component's generated name plus the part extension.
        Dim strFile As String = AskSaveFile("Part *.par|*.par", objActiveComponent.strName & strPartExtension)
        If strFile <> "" Then CreateParts(objActiveComponent, objActivePosition, strFile)
    End Sub

    Private Sub mnuCreateAdvancedWormGear_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not CheckComponentActive() Then Exit Sub
        If Not TypeOf objActiveComponent Is WormGearSet Then
            MessageBox.Show("The active component must be a worm gear set.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If
        Dim strFile As String = AskSaveFile("Part *.par|*.par", objActiveComponent.strName & strPartExtension)
        If strFile = "" Then Exit Sub
        ' This path sets the flag and shows the progress form around CreateAdvanceWormGearRev1,
        ' which gets the file name without extension and its folder as separate arguments.
        blnCreatingModel = True
        frmCreateModels.Show()
        CreateAdvanceWormGearRev1(objActiveComponent, objActivePosition, IO.Path.GetFileNameWithoutExtension(strFile), IO.Path.GetDirectoryName(strFile))
        frmCreateModels.Hide()
        blnCreatingModel = False
    End Sub

    Private Sub mnuCreateAssembly_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Checked before the save dialog, so an empty assembly never prompts for a file.
        If objAssemblyGearTeq.colAssyPositions.Count = 0 Then
            MessageBox.Show("The assembly has no components. Add them from the Component menu.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If
        Dim strFile As String = AskSaveFile("Assembly *.asm|*.asm", "GearTeqAssembly" & strAssemblyExtension)
        If strFile <> "" Then CreateAssembly(strFile)
    End Sub

    ''' <summary>
    ''' Builds every position's part(s) beside strFile, places them in a new assembly at their
    ''' positions, relates each child to its parent and saves the assembly as strFile.
    ''' </summary>
    Public Function CreateAssembly(ByVal strFile As String) As Boolean
        Dim strFolder As String = IO.Path.GetDirectoryName(strFile)
        ' Only positions that are actually built get a key here, so later parent lookups skip
        ' joined positions.
        Dim colFiles As New Dictionary(Of AssyPosition, String())
        For Each Pos As AssyPosition In objAssemblyGearTeq.colAssyPositions
            ' A joined position is built into its parent's part.
            If Pos.intMateType <> MateType.Mesh Then Continue For
            ' Each part file is named after the position's Component text and saved in the folder
            ' chosen for the assembly.
            Dim strFiles() As String = CreateParts(Pos.objComponent, Pos, IO.Path.Combine(strFolder, Pos.Component & strPartExtension))
            ' One failed part abandons the whole assembly before any CAD assembly is started.
            If strFiles Is Nothing Then Return False
            colFiles.Add(Pos, strFiles)
        Next
        Dim objCadApp As Object = GetCAD()
        ' The assembly's length units come from the component at index 1 of colAssyPositions,
        ' whatever its mate type.
        Dim objFirst As Object = CType(objAssemblyGearTeq.colAssyPositions(1), AssyPosition).objComponent
        ' The mate routines find the assembly in objCadAssy.
        objCadAssy = StartNewAssembly(objCadApp, objFirst.LengthUnits)
        If objCadAssy Is Nothing Then Return False
        Dim objBevel1 As Bevel = Nothing, objBevel2 As Bevel = Nothing
        ' Bevel gears other than the pair returned here fall through to the general placement
        ' below.
        GetBevelGearSet(objBevel1, objBevel2)
        For Each Pos As AssyPosition In colFiles.Keys
            Dim objComponent As Object = Pos.objComponent
            For Each strPart As String In colFiles(Pos)
                If TypeOf objComponent Is PlanetCarrier Then
                    AddCarrierPlate(objCadApp, objCadAssy, Pos, objComponent, 1, 1, strPart)
                ElseIf objComponent Is objBevel1 Or objComponent Is objBevel2 Then
                    ' The pair's shafts meet at the pitch angles' sum; the child turns by it.
                    Dim sngShaft As Single = If(objComponent Is objBevel1, CSng(objBevel1.dblPitchAngle + objBevel2.dblPitchAngle), 0)
                    ' Only the first gear of the pair is turned by the shaft angle; the second is
                    ' placed with 0.
                    AddToAssemblyBevelSE(objCadApp, objCadAssy, strPart, "Default", Pos.dblX, Pos.dblY, Pos.dblZ, 0, sngShaft, 0, "Z"c)
                Else
                    ' Every other part is placed at its position's X, Y and Z with no rotation.
                    AddToAssemblyComponentSE(objCadApp, objCadAssy, strPart, "Default", Pos.dblX, Pos.dblY, Pos.dblZ, 0, 0, 0, 0, "Z"c)
                End If
            Next
        Next
        ' Relations are made in a second loop after every part is placed, so a parent's part is
        ' already in the assembly whatever order the keys come in.
        For Each Pos As AssyPosition In colFiles.Keys
            RelatePosition(objCadAssy, Pos, colFiles)
        Next
        ' The assembly is saved under the folder plus the bare file name, and the save result is
        ' what this method returns.
        Return SaveCadAssembly(objCadAssy, IO.Path.Combine(strFolder, IO.Path.GetFileNameWithoutExtension(strFile)))
    End Function

    ''' <summary>
    ''' Relates Pos to its parent (or a set's two parts to each other) with the routine for that
    ''' pair of component types.
    ''' </summary>
    Private Sub RelatePosition(ByVal objAssy As Object, ByVal Pos As AssyPosition, ByVal colFiles As Dictionary(Of AssyPosition, String()))
        Dim objComponent As Object = Pos.objComponent
        ' For a worm or ACME set this is the first file, the wheel or the nut.
        Dim strName As String = IO.Path.GetFileName(colFiles(Pos)(0))
        If TypeOf objComponent Is WormGearSet Then
            Dim objSet As WormGearSet = objComponent
            ' This routine matches the parts by file name without the extension.
            AddCadHelicalToWormMates(objAssy, objSet.intNumberOfTeeth, objSet.intThreads, objSet.dblCenterDistance * CadScale(objSet, CadUnits.ciM), 0, IO.Path.GetFileNameWithoutExtension(strName), 1, IO.Path.GetFileNameWithoutExtension(colFiles(Pos)(1)), 1, "", "", False)
        ElseIf TypeOf objComponent Is ACMEScrewThreadSet Then
            ' The screw's file is passed before the nut's.
            AddCadAcmeNutMates(objAssy, objComponent, IO.Path.GetFileName(colFiles(Pos)(1)), strName)
        End If
        Dim PPos As AssyPosition = Pos.objParentAssyPosition
        ' A root position, or one whose parent was never built, gets no parent relation, though a
        ' set's own two parts were related above.
        If PPos Is Nothing OrElse Not colFiles.ContainsKey(PPos) Then Exit Sub
        Dim objParent As Object = PPos.objComponent
        Dim strParent As String = IO.Path.GetFileName(colFiles(PPos)(0))
        If TypeOf objComponent Is Spur And TypeOf objParent Is Spur Then
            ' The offsets are child minus parent: a parent at X = 0 and a child at X = 0.07 give
            ' an X offset of 0.07.
            AddCadGearMates(objAssy, objParent.intNumberOfTeeth, objComponent.intNumberOfTeeth, Pos.dblX - PPos.dblX, Pos.dblY - PPos.dblY, Pos.dblZ - PPos.dblZ, 0, strParent, 1, strName, 1, "", "")
        ElseIf TypeOf objComponent Is Bevel And TypeOf objParent Is Bevel Then
            AddCadBevelGearMates(objAssy, objParent.intNumberOfTeeth, objComponent.intNumberOfTeeth, objComponent.dblPitchAngle, strParent, strName, "", "")
        ElseIf TypeOf objComponent Is PlanetCarrier Or TypeOf objParent Is PlanetCarrier Then
            AddCadPlanet1ToCarrierMate(objAssy, Pos.dblZ - PPos.dblZ, Pos, "", PPos, "")
        ElseIf TypeOf objComponent Is Sprocket Or TypeOf objComponent Is BeltPulley Or TypeOf objComponent Is GearBelt Then
            AddCadBeltOrChainMates(objAssy, PartTeeth(objParent), PartTeeth(objComponent), Pos.dblX - PPos.dblX, Pos.dblY - PPos.dblY, Pos.dblZ - PPos.dblZ, strParent, "", strName, "")
        Else
            ' Any other pair gets only the Z offset between the two positions.
            AddCadNoneMate(objAssy, Pos.dblZ - PPos.dblZ, strName, "")
        End If
    End Sub

    ''' <summary>
    ''' Gives a V-belt pulley's groove count, or the tooth count of a sprocket, timing belt pulley
    ''' or spur gear, and 0 for anything else.
    ''' </summary>
    Private Function PartTeeth(ByVal objComponent As Object) As Double
        If TypeOf objComponent Is BeltPulley Then Return objComponent.intNumberOfGrooves
        If TypeOf objComponent Is Sprocket Or TypeOf objComponent Is GearBelt Or TypeOf objComponent Is Spur Then Return objComponent.intNumberOfTeeth
        Return 0
    End Function

    Private Sub ChooseTemplate(ByVal blnAssembly As Boolean)
        Using dlgOpen As New OpenFileDialog
            dlgOpen.Filter = If(blnAssembly, "Assembly template *.asm|*.asm|All files|*.*", "Part template *.par|*.par|All files|*.*")
            ' Cancelling leaves the stored template unchanged.
            If dlgOpen.ShowDialog <> DialogResult.OK Then Exit Sub
            If blnAssembly Then
                objOptions.Template_File_for_Assembly = dlgOpen.FileName
            Else
                objOptions.Template_File_for_Component = dlgOpen.FileName
            End If
        End Using
    End Sub

    Private Sub mnuAnnotationSelector_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not CheckComponentActive() Then Exit Sub
        ' The first Case whose TypeOf test is true picks the annotation object, which replaces the
        ' component in the grid.
        Select Case True
            Case TypeOf objActiveComponent Is Spur : grdData.SelectedObject = New AnnotationSpur
            Case TypeOf objActiveComponent Is Bevel : grdData.SelectedObject = New AnnotationBevel
            Case TypeOf objActiveComponent Is WormGearSet : grdData.SelectedObject = New AnnotationWorm
            Case TypeOf objActiveComponent Is Sprocket : grdData.SelectedObject = New AnnotationSprocket
            Case TypeOf objActiveComponent Is BeltPulley : grdData.SelectedObject = New AnnotationBeltPulley
            Case TypeOf objActiveComponent Is GearBelt : grdData.SelectedObject = New AnnotationGearBelt
            Case TypeOf objActiveComponent Is SplineExternal : grdData.SelectedObject = New AnnotationSplineExternal
            Case TypeOf objActiveComponent Is SplineInternal : grdData.SelectedObject = New AnnotationSplineInternal
            Case TypeOf objActiveComponent Is ACMEScrewThreadSet : grdData.SelectedObject = New AnnotationACME
            Case Else
                MessageBox.Show("The active component has no annotations.", "GearTeqSE", MessageBoxButtons.OK)
        End Select
    End Sub

#End Region

#Region "File and Edit"

    ''' <summary>
    ''' The tooth sketch of the active component's part, or Nothing (and a message) when it has none.
    ''' </summary>
    Private Function ToothSketch(ByRef intTeeth As Short) As SketchCI
        If Not CheckComponentActive() Then Return Nothing
        ' The part's features are asked for at the active position, and the tooth sketch and
        ' pattern count are read from them.
        Dim objPart As PartFeaturesALL = objActiveComponent.PartCAD(objActivePosition, False)
        If objPart.SketchExtrudeTooth Is Nothing Then
            MessageBox.Show("The active component has no tooth sketch to export.", "GearTeqSE", MessageBoxButtons.OK)
            Return Nothing
        End If
        ' The tooth count is passed back through the ByRef argument for the teeth export.
        intTeeth = objPart.Pattern.TeethToPattern
        Return objPart.SketchExtrudeTooth.SketchCI
    End Function

    Private Sub mnuExportToothDXF_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A single tooth needs no count, so a literal 0 is passed and whatever is written back is
        ' dropped.
        Dim objSketch As SketchCI = ToothSketch(0)
        If objSketch IsNot Nothing Then DrawSketchDXF(objSketch)
    End Sub

    Private Sub mnuExportTeethDXF_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTeeth As Short
        Dim objSketch As SketchCI = ToothSketch(intTeeth)
        If objSketch IsNot Nothing Then DrawTeethDXF(objSketch, intTeeth)
    End Sub

    Private Sub mnuConvertFile_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlgOpen As New OpenFileDialog
            dlgOpen.Filter = "All files|*.*"
            If dlgOpen.ShowDialog = DialogResult.OK Then ConvertFile(dlgOpen.FileName)
        End Using
    End Sub

    Friend Sub mnuCopyHub_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not CheckComponentActive() Then Exit Sub
        ' Exactly four hub values are copied; IsEmpty is cleared so Paste Hub will accept them.
        Dim objHub As HubBore = objActiveComponent.Hub_and_Bore
        objCopyHub.dblProjection = objHub.dblProjection
        objCopyHub.dblHubDiameter = objHub.dblHubDiameter
        objCopyHub.dblChamfer = objHub.dblChamfer
        objCopyHub.Mounting_Bushing_Side = objHub.Mounting_Bushing_Side
        objCopyHub.IsEmpty = False
    End Sub

    Friend Sub mnuPasteHub_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not CheckComponentActive() Then Exit Sub
        ' Without a prior copy the target hub is left untouched.
        If objCopyHub.IsEmpty Then
            MessageBox.Show("No hub has been copied. Use Edit>Copy Hub first.", "GearTeqSE", MessageBoxButtons.OK)
            Exit Sub
        End If
        Dim objHub As HubBore = objActiveComponent.Hub_and_Bore
        objHub.dblProjection = objCopyHub.dblProjection
        objHub.dblHubDiameter = objCopyHub.dblHubDiameter
        objHub.dblChamfer = objCopyHub.dblChamfer
        objHub.Mounting_Bushing_Side = objCopyHub.Mounting_Bushing_Side
        ' The hub is changed behind the grid, so the grid is refreshed to show the pasted values.
        grdData.Refresh()
    End Sub

    Private Sub ShowCompanyStandard(ByVal intIndex As Short)
        ' A fresh standard is made on each click and its index is set before ReadCoefficients,
        ' which reads the coefficients for that index.
        Dim objStandard As New CompanyStandard
        objStandard.intIndex = intIndex
        objStandard.ReadCoefficients()
        grdData.SelectedObject = objStandard
    End Sub

#End Region

End Class
