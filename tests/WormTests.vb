''' <summary>
''' The worm gear set's parts: the wheel cut by loft, helix or as a cavity, the
''' cylindrical or double-enveloping worm, and the advanced cavity method's wheel, hob cutter and
''' interim assembly.
''' </summary>
Public Class WormTests

    Private Function Features(ByVal objSet As WormGearSet, ByVal intWorm As Short) As String()
        Dim strListing() As String = CadSession.BuildPart(objSet, CadSession.Begin("Worm" & intWorm & ".par"), intWorm)
        Return CadSession.Lines(strListing, "Feature:").Concat(CadSession.Lines(strListing, "KeyPointCurve:")).ToArray
    End Function

    <Fact> Public Sub WheelIsCutByLoftHelixOrNotAtAll()
        Dim objSet As New WormGearSet
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: LoftedCutout ToothLoft", "Feature: Pattern ToothPattern count=40"}, Features(objSet, 1).Take(3).ToArray)
        objSet.Wheel_Cut_Method = PartFeaturesALL.WormWheelCutType.Helix
        ' A right-hand set's wheel is cut by a right-hand helix.
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout WormGearHelix hand=igRight", "Feature: Pattern ToothPattern count=40"}, Features(objSet, 1).Take(3).ToArray)
        objSet.Wheel_Cut_Method = PartFeaturesALL.WormWheelCutType.Cavity
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: RevolvedCutout Bore"}, Features(objSet, 1))
    End Sub

    <Fact> Public Sub WormIsThreadedByHelixOrAlongGuideCurves()
        Dim objSet As New WormGearSet
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: HelixCutout WormHelix hand=igRight"}, Features(objSet, 2))
        objSet.Worm_Type = WormGearSet.WormType.Double_Enveloping
        Dim strFeatures() As String = Features(objSet, 2)
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: SweptCutout SweptCutTooth"}, strFeatures.Take(2).ToArray)
        Assert.Equal(3, strFeatures.Count(Function(l) l.StartsWith("KeyPointCurve: Curve0")))
    End Sub

    <Fact> Public Sub AdvancedMethodSavesWheelCutterAndInterimAssembly()
        Dim strWheel As String = CadSession.Begin("Wheel.par")
        Dim objSet As New WormGearSet With {.Wheel_Cut_Method = PartFeaturesALL.WormWheelCutType.Cavity}
        For Each strFile As String In {"/Cutter.par", "/InterimAssy.asm"}
            IO.File.Delete(strFile)
        Next
        Using objAnswer As New DialogAnswer
            CadRoutines.CreateAdvanceWormGearRev1(objSet, Nothing, "Wheel", CadSession.strFolder)
        End Using
        Assert.Equal("Feature: RevolvedProtrusion Blank", CadSession.Lines(IO.File.ReadAllLines(strWheel), "Feature:").First)
        Assert.Contains("Property: Pitch Diameter Gear = 5", IO.File.ReadAllLines(strWheel))
        Assert.Contains("Feature: HelixCutout WormHelix hand=igRight", IO.File.ReadAllLines("/Cutter.par"))
        ' The cutter and the interim assembly go to the root of the drive, as the routine names them.
        Assert.Contains("Document: Assembly", IO.File.ReadAllLines("/InterimAssy.asm"))
    End Sub

End Class
