''' <summary>
''' Job 5: a component's part built in the CAD by CreatePartInCad, read back from the saved
''' listing: its features in order, the tooth pattern's count and the custom properties.
''' </summary>
Public Class PartTests

    Private Function Features(ByVal objComponent As Object, Optional ByVal intWorm As Short = 0, Optional ByVal myAP As AssyPosition = Nothing) As String()
        Dim strListing() As String = CadSession.BuildPart(objComponent, CadSession.Begin(TypeName(objComponent) & intWorm & ".par"), intWorm, myAP)
        Assert.NotEmpty(strListing)
        Assert.DoesNotContain(strListing, Function(l) l.StartsWith("Sketch:") And l.Contains("elements=") And Not l.EndsWith("closed=True") And Not l.Contains("elements=0") And Not l.Contains("elements=1 "))
        Return CadSession.Lines(strListing, "Feature:").Concat(CadSession.Lines(strListing, "Property: ProductType")).ToArray
    End Function

    <Fact> Public Sub SpurGearIsRevolvedCutAndPatternedOncePerTooth()
        Dim objSpur As New Spur
        objSpur.Number_of_Teeth = "24"
        Dim strListing() As String = CadSession.BuildPart(objSpur, CadSession.Begin("Spur.par"))
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=24"}, CadSession.Lines(strListing, "Feature:").Take(3).ToArray)
        Assert.Contains("Property: Number of Teeth = 24", strListing)
        Assert.Contains("Property: ProductType = Spur/Helical", strListing)
    End Sub

    <Fact> Public Sub InternalSpurRackAndHelicalTeethTakeTheirOwnCuts()
        Dim objSpur As New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Internal}
        objSpur.Number_of_Teeth = "60"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=60"}, Features(objSpur).Take(3).ToArray)
        objSpur = New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Rack}
        objSpur.Number_of_Teeth = "12"
        Assert.Equal({"Feature: ExtrudedProtrusion ExtrudedProtrusion1", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=12"}, Features(objSpur).Take(3).ToArray)
        objSpur.Helix_Angle = "15"
        Assert.Equal({"Feature: ExtrudedCutout HelicalTooth", "Feature: Pattern ToothPattern count=12"}, Features(objSpur).Skip(1).Take(2).ToArray)
        objSpur = New Spur
        objSpur.Helix_Angle = "20"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout Helix", "Feature: Pattern ToothPattern count=24"}, Features(objSpur).Take(3).ToArray)
    End Sub

    <Fact> Public Sub BevelGearIsLoftedStraightOrSweptSpiral()
        Dim objBevel As New Bevel
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: LoftedCutout ToothLoft", "Feature: Pattern ToothPattern count=" & objBevel.intNumberOfTeeth}, Features(objBevel).Take(3).ToArray)
        objBevel.Bevel_Type = Bevel.BevelType.Spiral
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: LoftedCutout SpiralTooth", "Feature: Pattern ToothPattern count=" & objBevel.intNumberOfTeeth}, Features(objBevel).Take(3).ToArray)
    End Sub

    <Fact> Public Sub ChainAndBeltWheelsCarryTheirTeethOrGrooves()
        Dim objSprocket As New Sprocket
        objSprocket.Number_of_Teeth = "17"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=17"}, Features(objSprocket).Take(3).ToArray)
        Dim objPulley As New GearBelt
        objPulley.Number_of_Teeth = "30"
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=30"}, Features(objPulley).Take(3).ToArray)
        Assert.Equal("Feature: RevolvedProtrusion Blank", Features(New BeltPulley).First)
    End Sub

    <Fact> Public Sub PlanetCarrierIsAnExtrudedPlateWithPatternedPinHoles()
        Dim objCarrier As New PlanetCarrier
        objCarrier.Number_of_Planets = "4"
        Assert.Equal({"Feature: ExtrudedCutout PinHole", "Feature: Pattern PinHolePattern count=4"}, Features(objCarrier).Skip(1).Take(2).ToArray)
    End Sub

End Class
