''' <summary>
''' A component's part built in the CAD by CreatePartInCad, read back from the saved
''' listing: its features in order, the tooth pattern's count and the custom properties.
''' </summary>
Public Class PartTests

    ''' <summary>
    ''' Builds objComponent's part and returns its features in order, after checking that every
    ''' sketch of more than one element closed and that its custom properties were written.
    ''' </summary>
    Private Function Features(ByVal objComponent As Object, Optional ByVal intWorm As Short = 0) As String()
        ' Begin runs after objComponent is built, so it resets the session but not the component's
        ' inputs. The file is named from the type and intWorm, for example Spur0.par or
        ' ACMEScrewThreadSet10.par, so each build writes its own listing.
        Dim strListing() As String = CadSession.BuildPart(objComponent, CadSession.Begin(TypeName(objComponent) & intWorm & ".par"), intWorm)
        ' An open sketch fails the test only when it has two or more elements. The space in
        ' "elements=1 " keeps a count such as elements=12 from being excused.
        Assert.DoesNotContain(strListing, Function(l) l.StartsWith("Sketch:") And l.EndsWith("closed=False") And Not l.Contains("elements=0") And Not l.Contains("elements=1 "))
        Assert.Contains("Property: GearTeq Version = 1.114.0.0", strListing)
        Return CadSession.Lines(strListing, "Feature:").ToArray
    End Function

    <Fact> Public Sub SpurGearIsRevolvedCutAndPatternedOncePerTooth()
        Dim objSpur As New Spur
        objSpur.Number_of_Teeth = "24"
        ' BuildPart is called directly, without the Features check, because this part contains a
        ' single-element PitchCircle sketch that is open by design.
        Dim strListing() As String = CadSession.BuildPart(objSpur, CadSession.Begin("Spur.par"))
        ' The order is fixed: the revolved blank, then one tooth cut, then a pattern whose count
        ' equals the number of teeth.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=24"}, CadSession.Lines(strListing, "Feature:").Take(3).ToArray)
        Assert.Contains("Property: Number of Teeth = 24", strListing)
        Assert.Contains("Property: ProductType = Spur/Helical", strListing)
        Assert.Contains("Sketch: PitchCircle elements=1 closed=False", strListing)
    End Sub

    <Fact> Public Sub InternalSpurRackAndHelicalTeethTakeTheirOwnCuts()
        Dim objSpur As New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Internal}
        objSpur.Number_of_Teeth = "60"
        ' An internal ring is built with the same three features as an external gear, with a count
        ' of 60.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=60"}, Features(objSpur).Take(3).ToArray)
        objSpur = New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Rack}
        objSpur.Number_of_Teeth = "12"
        ' A metric rack's teeth are one circular pitch apart: pi / 12 in (6.65 mm) at 12 diametral pitch.
        objSpur.Units = ciUnits.Millimeters
        Dim strFeatures() As String = Features(objSpur)
        ' A rack starts from an extruded bar instead of a revolved blank.
        Assert.Equal({"Feature: ExtrudedProtrusion ExtrudedProtrusion1", "Feature: ExtrudedCutout Tooth"}, strFeatures.Take(2).ToArray)
        Assert.StartsWith("Feature: Pattern ToothPattern count=12 step=", strFeatures(2))
        ' The text after the last = is the pattern step. It is in metres, 0.0066497, even though
        ' the rack's units are millimetres.
        Assert.Equal(Math.PI / 12 * 0.0254, Val(strFeatures(2).Split("="c).Last), 9)
        objSpur.Helix_Angle = "15"
        ' A helical rack changes only its cut, to HelicalTooth; the stepped pattern stays.
        strFeatures = Features(objSpur)
        Assert.Equal("Feature: ExtrudedCutout HelicalTooth", strFeatures(1))
        Assert.StartsWith("Feature: Pattern ToothPattern count=12 step=", strFeatures(2))
        objSpur = New Spur
        objSpur.Helix_Angle = "20"
        ' A new default Spur has 24 teeth. A helix angle turns its tooth cut into a right-hand
        ' HelixCutout that is still patterned once per tooth.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout Helix hand=igRight", "Feature: Pattern ToothPattern count=24"}, Features(objSpur).Take(3).ToArray)
    End Sub

    <Fact> Public Sub BevelGearIsLoftedStraightOrSweptSpiral()
        Dim objBevel As New Bevel
        ' The count comes from the bevel's own tooth number, so the expected value follows its
        ' default.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: LoftedCutout ToothLoft", "Feature: Pattern ToothPattern count=" & objBevel.intNumberOfTeeth}, Features(objBevel).Take(3).ToArray)
        objBevel.Bevel_Type = Bevel.BevelType.Spiral
        ' Switching to Spiral renames the tooth cut to SpiralTooth, and it is still a
        ' LoftedCutout.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: LoftedCutout SpiralTooth", "Feature: Pattern ToothPattern count=" & objBevel.intNumberOfTeeth}, Features(objBevel).Take(3).ToArray)
    End Sub

    <Fact> Public Sub ChainAndBeltWheelsCarryTheirTeethOrGrooves()
        Dim objSprocket As New Sprocket
        objSprocket.Number_of_Teeth = "17"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=17"}, Features(objSprocket).Take(3).ToArray)
        Dim objPulley As New GearBelt
        objPulley.Number_of_Teeth = "30"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=30"}, Features(objPulley).Take(3).ToArray)
        ' For a plain belt pulley only the blank is checked, as its first feature.
        Assert.Equal("Feature: RevolvedProtrusion Blank", Features(New BeltPulley).First)
    End Sub

    <Fact> Public Sub PlanetCarrierIsAnExtrudedPlateWithPatternedPinHoles()
        Dim objCarrier As New PlanetCarrier
        objCarrier.Number_of_Planets = "4"
        ' Skip(1) passes over the plate. Each planet gets one pin hole through the pattern, so 4
        ' planets give count=4.
        Assert.Equal({"Feature: ExtrudedCutout PinHole", "Feature: Pattern PinHolePattern count=4"}, Features(objCarrier).Skip(1).Take(2).ToArray)
    End Sub

    <Fact> Public Sub SplinesAreCutOutsideOrInside()
        ' External and internal splines give the same three features, with 12 teeth by default.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=12"}, Features(New SplineExternal).Take(3).ToArray)
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=12"}, Features(New SplineInternal).Take(3).ToArray)
    End Sub

    <Fact> Public Sub AcmeSetGivesAThreadedNutAndScrew()
        Dim objSet As New ACMEScrewThreadSet
        ' intWorm 10 and 11 each build a part of the set. The whole feature list is compared, so
        ' each part has only a blank and one right-hand thread helix.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout ThreadHelix hand=igRight"}, Features(objSet, 10))
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout ThreadHelix hand=igRight"}, Features(objSet, 11))
    End Sub

    <Fact> Public Sub HubBoreKeywayBushingAndSplineBoreAreCutFromTheHub()
        Dim objSpur As New Spur
        With objSpur.Hub_and_Bore
            .Hub_Projection = "0.5" : .Hub_Diameter = "1.25" : .Bore = "0.5" : .Chamfer = "0.02"
            .Keyway_Width = "0.125" : .Keyway_Depth = "0.0625" : .Mounting_Bushing_Side = HubBore.BushingSide.Side_1
        End With
        ' Skip(3) passes the blank, tooth and pattern. The hub follows as two revolved sides, then
        ' the bore, the keyway and the bushing cut, in that order.
        Assert.Equal({"Feature: RevolvedProtrusion Hub1", "Feature: RevolvedProtrusion Hub2", "Feature: RevolvedCutout Bore", "Feature: ExtrudedCutout Keyway", "Feature: RevolvedCutout Bushing"}, Features(objSpur).Skip(3).Take(5).ToArray)
        objSpur = New Spur With {.Bore_Type = Spur.BoreType.Spline}
        ' With a spline bore, the fifth and sixth features are another tooth cut and its pattern,
        ' counted by objSplineBore's teeth.
        Assert.Equal({"Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=" & objSpur.objSplineBore.intNumberOfTeeth}, Features(objSpur).Skip(4).Take(2).ToArray)
    End Sub

    <Fact> Public Sub JoinedGearIsCutIntoAHelicalParent()
        Dim strPath As String = CadSession.Begin("Joined.par")
        Dim objHelical As New Spur, objJoined As New Spur
        objHelical.Helix_Angle = "20"
        objJoined.Number_of_Teeth = "16"
        Startup.objGearTeq.AddComponent(objHelical)
        ' The helical gear's position is kept here, because adding the next component moves
        ' objActivePosition to the new one.
        Dim myAP As AssyPosition = Default1.objActivePosition
        Startup.objGearTeq.AddComponent(objJoined)
        ' This mate type makes the 16-tooth gear part of the helical gear's part, so both tooth
        ' patterns appear in one listing, the parent's first.
        Default1.objActivePosition.intMateType = MateType.Joined_Part_Side_2
        Dim strListing() As String = CadSession.BuildPart(objHelical, strPath, 0, myAP)
        Assert.Equal({"Feature: Pattern ToothPattern count=24", "Feature: Pattern ToothPattern count=16"}, CadSession.Lines(strListing, "Feature: Pattern"))
        ' A helical gear joined to a spur has no extruded tooth: the spur's teeth are not
        ' patterned a second time for it, and the part is still built.
        strPath = CadSession.Begin("JoinedHelical.par")
        Dim objSpur As New Spur
        Startup.objGearTeq.AddComponent(objSpur)
        myAP = Default1.objActivePosition
        Startup.objGearTeq.AddComponent(objHelical)
        ' In the reversed case the helical gear is the joined one, on side 1, and the spur is the
        ' parent.
        Default1.objActivePosition.intMateType = MateType.Joined_Part_Side_1
        strListing = CadSession.BuildPart(objSpur, strPath, 0, myAP)
        Assert.Equal({"Feature: Pattern ToothPattern count=24"}, CadSession.Lines(strListing, "Feature: Pattern"))
    End Sub

    <Fact> Public Sub PartWithoutATemplateIsNotStarted()
        Dim strPath As String = CadSession.Begin()
        ' A template path that names no file.
        Default1.objOptions.Template_File_for_Component = IO.Path.Combine(CadSession.strFolder, "Missing.par")
        Using objAnswer As New DialogAnswer
            ' CreatePartInCad returns False, shows a single message, and saves nothing to strPath.
            Assert.False(CadRoutines.CreatePartInCad(New Spur, Nothing, strPath, 0))
            Assert.Equal({"Cannot start a new part document in CAD. Reducing the number of open CAD documents and try again."}, objAnswer.Messages)
        End Using
        Assert.False(IO.File.Exists(strPath))
    End Sub

    ''' <summary>
    ''' A component whose blank outline is left open, as a mistaken part description would be.
    ''' </summary>
    Public Class OpenOutline
        ''' <summary>
        ''' CreatePartInCad takes an Object, so a class only needs Units, LengthUnits and PartCAD,
        ''' found by late binding, to be built as a component.
        ''' </summary>
        Public Units As ciUnits = ciUnits.Inches
        Public LengthUnits As String = "in"
        Public Function PartCAD(ByVal myAP As AssyPosition, ByVal blnFlag As Boolean) As PartFeaturesALL
            Dim objPart As New PartFeaturesALL
            objPart.SketchRevolveBase.SketchCI = GearGeometry.RevolveSketch("Blank", -0.5, 0.5, 0.25, 1)
            ' Removing the fourth entity of the outline leaves the profile open.
            objPart.SketchRevolveBase.SketchCI.Entities.Remove(4)
            objPart.SketchRevolveBase.Axis = GearGeometry.RevolveAxis(1)
            Return objPart
        End Function
    End Class

    <Fact> Public Sub OpenProfileIsReportedAndNotRevolved()
        Dim strPath As String = CadSession.Begin()
        Using objAnswer As New DialogAnswer
            ' The part is still started and saved, so the call returns True, but the open profile
            ' is reported.
            Assert.True(CadRoutines.CreatePartInCad(New OpenOutline, Nothing, strPath, 0))
            Assert.Equal({"Profile for the revolved feature is not closed."}, objAnswer.Messages)
        End Using
        ' The saved listing has no feature at all, because nothing is revolved from an open
        ' profile.
        Assert.Empty(CadSession.Lines(IO.File.ReadAllLines(strPath), "Feature:"))
    End Sub

End Class
