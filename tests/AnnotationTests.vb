''' <summary>
''' Annotation data picked in a selector and inserted into a drawing that links the
''' saved part, as a text box or a table; and the gear, planet and spline assembly notes.
''' </summary>
Public Class AnnotationTests

    ''' <summary>
    ''' Adds objComponent, builds and saves its part, then plays the user's step in the CAD: a new
    ''' draft, active, that links the saved part. Returns the draft.
    ''' </summary>
    Private Function DraftOfPart(ByVal objComponent As Object) As SolidEdgeDraft.DraftDocument
        ' The returned path is both where BuildPart saves the part and the file the new draft
        ' links, so annotations inserted later belong to that part.
        Dim strPart As String = CadSession.Begin("Annotated.par")
        Startup.objGearTeq.AddComponent(objComponent)
        CadSession.BuildPart(objComponent, strPart)
        Dim objDraft As SolidEdgeDraft.DraftDocument = CadRoutines.GetCAD().Documents.Add("SolidEdge.DraftDocument", Default1.objOptions.strTemplateFilePart)
        objDraft.ModelLinks.Add(strPart)
        Return objDraft
    End Function

    Private Function Listing(ByVal objDraft As SolidEdgeDraft.DraftDocument) As String()
        ' Saving writes the draft's listing, and reading it back lets each test look for what was
        ' inserted; a multi-line text box is one listing line because line breaks are written as "
        ' | ".
        Dim strFile As String = IO.Path.Combine(CadSession.strFolder, "Draft.dft")
        objDraft.SaveAs(strFile)
        Return IO.File.ReadAllLines(strFile)
    End Function

    <Fact> Public Sub SelectedDataIsInsertedAsTextAndAsTable()
        Dim objSpur As New Spur
        objSpur.Number_of_Teeth = "30"
        Dim objDraft As SolidEdgeDraft.DraftDocument = DraftOfPart(objSpur)
        ' Only the two fields checked in the selector should reach the drawing.
        Startup.objGearTeq.grdData.SelectedObject = New AnnotationSpur With {.Number_of_Teeth = True, .Pitch_Diameter = True}
        ' Called once as a text box and once as a table, so the one listing below holds both forms
        ' of the same two fields.
        CadRoutines.InsertAnnotations(True)
        CadRoutines.InsertAnnotations(False)
        Dim strListing() As String = Listing(objDraft)
        ' The label is padded to 46 characters before the value "30", and the next field follows
        ' after " | " because it was the text box's next line.
        Assert.Contains(strListing, Function(l) l.StartsWith("TextBox: Number of Teeth:".PadRight(37 + 9) & "30 | Pitch Diameter:"))
        ' Each checked field gets a table row, with its name in column 1 and its value in column
        ' 2.
        Assert.Contains("Cell(1,1): Number of Teeth", strListing)
        Assert.Contains("Cell(1,2): 30", strListing)
        Assert.Contains("Cell(2,1): Pitch Diameter", strListing)
        Assert.Contains("Title: SPUR DATA", strListing)
    End Sub

    ''' <summary>
    ''' No annotation selector is put in the grid here, so the insert must stop at the check.
    ''' </summary>
    <Fact> Public Sub InsertWithoutSelectorIsRefused()
        Dim objDraft As SolidEdgeDraft.DraftDocument = DraftOfPart(New Spur)
        Using objAnswer As New DialogAnswer
            CadRoutines.InsertAnnotations(True)
            Assert.StartsWith("The 'Annotation Selector' for the GearTeq component must be active.", objAnswer.Messages.Single)
        End Using
        ' A refused insert leaves no text box in the draft.
        Assert.DoesNotContain(Listing(objDraft), Function(l) l.StartsWith("TextBox"))
    End Sub

    <Fact> Public Sub SpurSelectorNamesThePinOrBallMeasurement()
        ' With the measurement field checked, the wording depends on the gear kind and the second
        ' argument.
        Dim objSelector As New AnnotationSpur With {.Measurement_Over_Under_Pin = True}
        Assert.Equal("""Measurement Over Pins - Max""", objSelector.CreateAnnotationString("", False, Spur.ExternalInternalRack.External))
        Assert.Equal("""Measurement Between Balls - Max""", objSelector.CreateAnnotationString("", True, Spur.ExternalInternalRack.Internal))
        ' A rack gives an empty string even though the field is checked.
        Assert.Equal("", objSelector.CreateAnnotationString("", False, Spur.ExternalInternalRack.Rack))
    End Sub

    <Fact> Public Sub GearMeshNoteDescribesBothGears()
        Dim objPinion As New Spur, objGear As New Spur
        objGear.Number_of_Teeth = "48"
        Dim objDraft As SolidEdgeDraft.DraftDocument = DraftOfPart(objPinion)
        Startup.objGearTeq.AddComponent(objGear)
        CadRoutines.InsertAnnotationsGearAssemblyNote(True)
        ' Single also proves that exactly one note was inserted.
        Dim strNote As String = Listing(objDraft).Single(Function(l) l.StartsWith("TextBox"))
        Assert.Contains("Mating Gear: Spur1, 24 teeth", strNote)
        ' The pinion keeps its 24 teeth against the gear's 48, and 24 / 48 gives 0.5000.
        Assert.Contains("Ratio: 0.5000:1", strNote)
        Assert.Contains("Center Distance: 3.0000in", strNote)
    End Sub

    ''' <summary>
    ''' The sun and planet keep 24 teeth and the ring has 72.
    ''' </summary>
    <Fact> Public Sub PlanetNoteNeedsAPlanetModeAndNamesTheSystem()
        Dim objSun As New Spur, objPlanet As New Spur, objRing As New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Internal}
        objRing.Number_of_Teeth = "72"
        Dim objDraft As SolidEdgeDraft.DraftDocument = DraftOfPart(objSun)
        Startup.objGearTeq.AddComponent(objPlanet)
        Startup.objGearTeq.AddComponent(objRing)
        Using objAnswer As New DialogAnswer
            CadRoutines.InsertAnnotationsPlanetAssemblyNote(True)
            Assert.Equal({"The active GearTeq assembly is not a planet system."}, objAnswer.Messages)
        End Using
        ' After a planet mode is set, the same call that was refused above now succeeds.
        Default1.objAssemblyGearTeq.Mode_Planet = Options.PlanetMode.Figure_1
        CadRoutines.InsertAnnotationsPlanetAssemblyNote(True)
        Dim strNote As String = Listing(objDraft).Single(Function(l) l.StartsWith("TextBox"))
        Assert.Contains("Sun Gear: Spur1, 24 teeth | Planet Gears: 1 x Spur2, 24 teeth | Ring Gear: Spur3, 72 teeth", strNote)
        ' With sun 24 and ring 72 teeth, 1 + 72 / 24 = 4.
        Assert.Contains("Ratio: 4.0000:1", strNote)
    End Sub

    <Fact> Public Sub SplineNoteDescribesThePair()
        Dim objDraft As SolidEdgeDraft.DraftDocument = DraftOfPart(New SplineExternal)
        Startup.objGearTeq.AddComponent(New SplineInternal)
        CadRoutines.InsertAnnotationsSplineAssembly(True)
        Dim strNote As String = Listing(objDraft).Single(Function(l) l.StartsWith("TextBox"))
        Assert.Contains("External Spline: SplineExternal1", strNote)
        ' The number is the position in the list, not a count per kind: the internal spline is the
        ' first of its kind but gets 2.
        Assert.Contains("Internal Spline: SplineInternal2", strNote)
    End Sub

End Class
