''' <summary>
''' The textbook values the components compute from their inputs, against hand-worked numbers,
''' and the bevel pair that the assembly places.
''' </summary>
Public Class GearValueTests

    <Fact> Public Sub ComputedValuesMatchHandWorkedNumbers()
        CadSession.Begin()
        ' 24 teeth, 12 diametral pitch, 20 degrees: d = 2, db = 2 cos 20, da = 2 + 2/12.
        Dim objSpur As New Spur
        Assert.Equal(2, objSpur.Diameter_Pitch, 9)
        Assert.Equal(2 * Math.Cos(20 * Math.PI / 180), objSpur.Diameter_Base, 9)
        Assert.Equal(2 + 2 / 12, objSpur.Diameter_Major, 9)
        Assert.Equal(Math.PI / 12, objSpur.Circular_Pitch, 9)
        objSpur.Helix_Angle = "30"
        Assert.Equal(Math.PI * 2 / Math.Tan(30 * Math.PI / 180), objSpur.Lead, 9)
        ' 20 against 40 teeth on square shafts: tan(pitch angle) = 20 / 40.
        Dim objBevel As New Bevel
        objBevel.Number_of_Teeth = "20"
        objBevel.Mating_Teeth = "40"
        Assert.Equal(Math.Atan(0.5) * 180 / Math.PI, objBevel.Angle_Pitch, 6)
        ' One thread at 8 diametral pitch on a 1.25 in worm: lead pi/8, tan(lead angle) = 0.1,
        ' 40 teeth make a 5 in wheel, 3.125 in from the worm.
        Dim objSet As New WormGearSet
        Assert.Equal(Math.PI / 8, objSet.Lead_Worm, 9)
        Assert.Equal(Math.Atan(0.1) * 180 / Math.PI, objSet.Lead_Worm_Angle, 6)
        Assert.Equal(3.125, objSet.Center_Distance, 9)
        ' ANSI 40 chain (1/2 in) on 17 teeth: d = p / sin(180 / 17).
        Dim objSprocket As New Sprocket
        objSprocket.Number_of_Teeth = "17"
        Assert.Equal(0.5 / Math.Sin(Math.PI / 17), objSprocket.Diameter_Pitch, 9)
        ' 12 teeth 16/32: d = 12/16, external major (12 + 1)/16.
        Dim objSpline As New SplineExternal
        Assert.Equal(0.75, objSpline.Diameter_Pitch, 9)
        Assert.Equal(13 / 16, objSpline.Diameter_Major_Maximum, 9)
        ' A 1 in ACME screw of 5 threads an inch: basic pitch diameter 1 - 0.2/2.
        Assert.Equal(0.9, New ACMEScrewThreadSet().Pitch_Diameter, 9)
    End Sub

    <Fact> Public Sub BevelPairIsTheChildAndItsBevelParent()
        CadSession.Begin()
        Dim objPinion As New Bevel, objGear As New Bevel
        Dim objBevel1 As Bevel = Nothing, objBevel2 As Bevel = Nothing
        Startup.objGearTeq.AddComponent(New Spur)
        Startup.objGearTeq.AddComponent(objPinion)
        Default1.GetBevelGearSet(objBevel1, objBevel2)
        Assert.Null(objBevel1)
        Startup.objGearTeq.AddComponent(objGear)
        Default1.GetBevelGearSet(objBevel1, objBevel2)
        Assert.Same(objGear, objBevel1)
        Assert.Same(objPinion, objBevel2)
    End Sub

End Class
