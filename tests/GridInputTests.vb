''' <summary>
''' Components added and edited in the grid — lengths with units and arithmetic, angles,
''' numbers, company-standard coefficients, switching units — and what the grid shows.
''' </summary>
Public Class GridInputTests

    ''' <summary>
    ''' Begin clears the assembly, so the first component added has no parent position.
    ''' </summary>
    <Fact> Public Sub AddedComponentBecomesActivePositionAtCenterDistance()
        CadSession.Begin()
        Dim objPinion As New Spur, objGear As New Spur
        objGear.Number_of_Teeth = "48"
        Startup.objGearTeq.AddComponent(objPinion)
        Startup.objGearTeq.AddComponent(objGear)
        ' The grid shows the component added last.
        Assert.Same(objGear, Startup.objGearTeq.grdData.SelectedObject)
        ' The new position hangs from the position of the component added before it.
        Assert.Same(objPinion, Default1.objActivePosition.objParentAssyPosition.objComponent)
        ' 24 and 48 teeth at 12 diametral pitch: (2 + 4) / 2 = 3 in between the centers.
        Assert.Equal(3 * 0.0254, Default1.objActivePosition.dblX, 9)
        ' ComponentActive reports that the grid now holds a gear component.
        Assert.Equal(ComponentActiveType.ComponentActive, Default1.ComponentActive)
    End Sub

    <Fact> Public Sub LengthEntryTakesUnitsAndArithmetic()
        Dim objSpur As New Spur
        ' Units may be mixed in one entry and end in the component's own unit, inches: 1 + 5 /
        ' 25.4 = 1.19685.
        objSpur.Face_Width = "1in+5mm"
        Assert.Equal(1 + 5 / 25.4, objSpur.dblFaceWidth, 9)
        ' Subtraction runs left to right: (10 - 2) - 3 = 5, not 10 - (2 - 3) = 11.
        objSpur.Face_Width = "10-2-3"
        Assert.Equal(5, objSpur.dblFaceWidth, 9)
        ' Multiplication binds first: 2 + 12 = 14, where left-to-right would give 20.
        objSpur.Face_Width = "2+3*4"
        Assert.Equal(14, objSpur.dblFaceWidth, 9)
        ' Text that does not parse leaves the previous value, 14, as it was.
        objSpur.Face_Width = "wide"
        Assert.Equal(14, objSpur.dblFaceWidth, 9)
        objSpur.Units = ciUnits.Millimeters
        ' In millimetres an inch entry is converted: 2 x 25.4 = 50.8.
        objSpur.Face_Width = "2in"
        Assert.Equal(50.8, objSpur.dblFaceWidth, 9)
        ' A negative first operand keeps its sign and is still subtracted from.
        Dim myAP As New AssyPosition
        myAP.Y = "-0.1-0.05"
        Assert.Equal(-0.15, myAP.dblY, 9)
    End Sub

    <Fact> Public Sub AngleAndNumberEntriesParse()
        Dim objSpur As New Spur
        ' A trailing d is read as degrees; "steep" does not parse and leaves 25 in place.
        objSpur.Pressure_Angle_Normal = "25d"
        Assert.Equal(25, objSpur.dblPressureAngle, 9)
        objSpur.Pressure_Angle_Normal = "steep"
        Assert.Equal(25, objSpur.dblPressureAngle, 9)
        objSpur.Number_of_Teeth = "31"
        Assert.Equal(31, objSpur.intNumberOfTeeth)
    End Sub

    <Fact> Public Sub UnitSwitchKeepsGearSizeAndRescalesOptionsAndCarrier()
        CadSession.Begin()
        Dim objSpur As New Spur
        objSpur.Face_Width = "1in"
        ' Changing Units converts stored lengths, so the gear's size stays the same: 1 in becomes
        ' 25.4, and inch becomes 0.
        objSpur.Units = ciUnits.Millimeters
        Assert.Equal(25.4, objSpur.dblFaceWidth, 9)
        Assert.Equal("mm", objSpur.LengthUnits)
        Assert.Equal(0, objSpur.inch)
        Dim dblBore As Double = Default1.objOptions.dblDefaultBoreSize
        ' Options rescale their default bore when their units change, and a planet carrier
        ' rescales its outside diameter.
        Default1.objOptions.Units = ciUnits.Millimeters
        Assert.Equal(dblBore * 25.4, Default1.objOptions.dblDefaultBoreSize, 4)
        Dim objCarrier As New PlanetCarrier
        Dim dblOD As Double = objCarrier.dblCarrierOD
        objCarrier.Units = ciUnits.Millimeters
        Assert.Equal(dblOD * 25.4, objCarrier.dblCarrierOD, 4)
    End Sub

    <Fact> Public Sub CompanyStandardFillsTheGearsCoefficients()
        ' The setters on standard 3 store its values, and a Spur set to Company_Standard_3 takes
        ' its addendum coefficient and pressure angle from them.
        Dim objStandard As New CompanyStandard With {.intIndex = 3}
        objStandard.Coefficient_Addendum = "1.2"
        objStandard.Pressure_Angle_Normal = "22.5"
        Dim objSpur As New Spur With {.Gear_Standard = Spur.GearStandard.Company_Standard_3}
        Assert.Equal(1.2, objSpur.dblAddendumCoef, 9)
        Assert.Equal(22.5, objSpur.dblPressureAngle, 9)
    End Sub

    <Fact> Public Sub ComponentActiveNamesWhatTheGridShows()
        CadSession.Begin()
        ' The dictionary is keyed by reference, so each new object is a separate case. A
        ' CompanyStandard matches none of the named kinds and is reported as Other.
        Dim colCases As New Dictionary(Of Object, ComponentActiveType) From {
            {New Bevel, ComponentActiveType.ComponentActive}, {New ACMEScrewThreadSet, ComponentActiveType.ComponentActive},
            {New Options, ComponentActiveType.Options}, {New Registration, ComponentActiveType.Registration},
            {New AnnotationWorm, ComponentActiveType.AnnotationSelectorActive}, {New AssyPosition, ComponentActiveType.AssyPosition},
            {New AssemblyGTQ, ComponentActiveType.Assembly}, {New CompanyStandard, ComponentActiveType.Other}}
        For Each objCase In colCases
            Startup.objGearTeq.grdData.SelectedObject = objCase.Key
            Assert.Equal(objCase.Value, Default1.ComponentActive)
        Next
    End Sub

End Class
