''' <summary>
''' The options — templates, involute precision, decimals, upper-case annotations.
''' </summary>
Public Class OptionsTests

    <Fact> Public Sub TemplatesDecimalsAndCaseAreOneSettingEach()
        CadSession.Begin()
        Dim objOptions As Options = Default1.objOptions
        objOptions.Template_File_for_Component = "part.par"
        objOptions.Template_File_for_Assembly = "assembly.asm"
        Assert.Equal("part.par", objOptions.strTemplateFilePart)
        Assert.Equal("assembly.asm", objOptions.strTemplateFileAssembly)
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Coarse
        Assert.Equal("0.00", New Spur().strDecimals)
        Assert.Equal("Gear", Default1.CadCase("Gear"))
        objOptions.Display_Annotations_in_Upper_Case = True
        Assert.Equal("GEAR", Default1.CadCase("Gear"))
    End Sub

    <Fact> Public Sub InvolutePrecisionSetsTheFlankPoints()
        CadSession.Begin()
        Dim colPoints As New List(Of Integer)
        For Each ePrecision As Options.InvolutePrecision In {Options.InvolutePrecision.Low, Options.InvolutePrecision.Very_High}
            Default1.objOptions.Involute_Precision = ePrecision
            Dim objSpline As SplineCI = New Spur().PartCAD(Nothing, False).SketchExtrudeTooth.SketchCI.Entities(1)
            colPoints.Add(objSpline.Db.Length)
        Next
        ' Each flank has the precision's points, and three more cross the space: 2 x 10 + 3 and
        ' 2 x 25 + 3 points of x and y.
        Assert.Equal({46, 106}, colPoints)
    End Sub

End Class
