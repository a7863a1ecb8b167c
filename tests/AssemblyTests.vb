''' <summary>
''' The assembly of all positions, each part placed at its position and related to its
''' parent.
''' </summary>
Public Class AssemblyTests

    <Fact> Public Sub MeshingGearsArePlacedAndGeared()
        Dim strFile As String = CadSession.Begin("Gears.asm")
        Dim objPinion As New Spur, objGear As New Spur, objJoined As New Spur
        objGear.Number_of_Teeth = "48"
        Startup.objGearTeq.AddComponent(objPinion)
        Startup.objGearTeq.AddComponent(objGear)
        Startup.objGearTeq.AddComponent(objJoined)
        ' The mate type goes to the active position; the listings below show that this is the
        ' third gear.
        Default1.objActivePosition.intMateType = MateType.Joined_Part_Side_1
        Dim blnSaved As Boolean
        ' Any message shown while the assembly is built is collected in objAnswer rather than
        ' waiting for the user.
        Using objAnswer As New DialogAnswer
            blnSaved = Startup.objGearTeq.CreateAssembly(strFile)
        End Using
        Assert.True(blnSaved)
        Dim strListing() As String = IO.File.ReadAllLines(strFile)
        Dim colPlaced As List(Of String) = CadSession.Lines(strListing, "Occurrence:")
        ' Only two parts are placed for the three gears.
        Assert.Equal(2, colPlaced.Count)
        Assert.StartsWith("Occurrence: Spur1.par:1 ", colPlaced(0))
        ' The first part sits at the origin and is grounded, and it gets the Ground relation
        ' checked below.
        Assert.EndsWith("at=(0,0,0) grounded=True", colPlaced(0))
        Assert.StartsWith("Occurrence: Spur2.par:1 ", colPlaced(1))
        ' The centre distance is 3 in, and 3 × 0.0254 = 0.0762 m, since positions are in metres.
        Assert.Contains("at=(0.0762,0,0)", colPlaced(1))
        ' The 24-tooth pinion turns twice for each turn of the 48-tooth gear.
        Assert.Equal({"Relation: Ground", "Relation: Gear turns=48:24"}, CadSession.Lines(strListing, "Relation:"))
        ' The joined gear is cut into its parent's part, not placed on its own.
        Assert.Equal({"Feature: Pattern ToothPattern count=48", "Feature: Pattern ToothPattern count=24"}, CadSession.Lines(IO.File.ReadAllLines(IO.Path.Combine(CadSession.strFolder, "Spur2.par")), "Feature: Pattern"))
    End Sub

    <Fact> Public Sub EveryKindOfComponentIsPlacedAndRelated()
        Dim strFile As String = CadSession.Begin("All.asm")
        ' There are eleven components, and two of them place two parts each, so the assembly holds
        ' 13 occurrences.
        For Each objComponent As Object In {New Spur, New Bevel, New Bevel, New WormGearSet, New Sprocket, New BeltPulley, New GearBelt, New SplineExternal, New SplineInternal, New PlanetCarrier, New ACMEScrewThreadSet}
            Startup.objGearTeq.AddComponent(objComponent)
        Next
        Using objAnswer As New DialogAnswer
            Assert.True(Startup.objGearTeq.CreateAssembly(strFile))
        End Using
        Dim strListing() As String = IO.File.ReadAllLines(strFile)
        ' The worm gear set and the ACME set place two parts each.
        Assert.Equal(13, CadSession.Lines(strListing, "Occurrence:").Count)
        ' At least one component is tied by a planar relation.
        Assert.Contains("Relation: Planar", strListing)
    End Sub

    <Fact> Public Sub PartsNotInTheAssemblyGetNoRelation()
        CadSession.Begin()
        ' A new, empty assembly holds no occurrence named "Wheel" or "Worm".
        Default1.objCadAssy = CadRoutines.StartNewAssembly(CadRoutines.GetCAD(), "in")
        CadRoutines.AddCadFaceGearMates(Default1.objCadAssy, 40, 1, 0, 0, 0, 0, "Wheel", 1, "Worm", 1, "")
        CadRoutines.AddCadHelicalToWormMates(Default1.objCadAssy, 40, 1, 0, 0, "Wheel", 1, "Worm", 1, "", "", False)
        ' Neither call may add a relation when the named parts are not in the assembly.
        Assert.Equal(0, Default1.objCadAssy.Relations3d.Count)
    End Sub

    <Fact> Public Sub AssemblyNeedsItsTemplate()
        Dim strFile As String = CadSession.Begin("NoTemplate.asm")
        Startup.objGearTeq.AddComponent(New Spur)
        ' An empty assembly template must stop the build before anything is saved.
        Default1.objOptions.Template_File_for_Assembly = ""
        Using objAnswer As New DialogAnswer
            Assert.False(Startup.objGearTeq.CreateAssembly(strFile))
            ' Exactly one message is shown, and it tells the user where to set the template.
            Assert.Equal({"Template for the assembly is empty. Specify a template in the GearTeq menu item CAD>Assembly template file..."}, objAnswer.Messages)
        End Using
    End Sub

End Class
