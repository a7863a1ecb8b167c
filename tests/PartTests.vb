''' <summary>
''' Job 5: a component's part built in the CAD by CreatePartInCad, read back from the saved listing.
''' </summary>
Public Class PartTests

    <Fact> Public Sub SpurPartHasBlankToothCutPatternAndProperties()
        Dim strPath As String = CadSession.Begin("Spur.par")
        Dim objSpur As New Spur
        objSpur.Number_of_Teeth = "24"
        Dim strListing() As String = CadSession.BuildPart(objSpur, strPath)
        Dim colFeatures As List(Of String) = CadSession.Lines(strListing, "Feature:")
        Assert.Equal({"Feature: RevolvedProtrusion Blank", "Feature: ExtrudedCutout Tooth", "Feature: Pattern ToothPattern count=24"}, colFeatures.Take(3).ToArray)
        Assert.Contains("Property: Number of Teeth = 24", strListing)
        Assert.Contains("Property: ProductType = Spur/Helical", strListing)
    End Sub

End Class
