''' <summary>
''' Company gear standards edited in the grid, kept in CompanyStandardN.xml, with their
''' range rules.
''' </summary>
Public Class CompanyStandardTests

    ''' <summary>
    ''' Each setter stores an accepted value in the standard's file and ignores any other. Addendum
    ''' keeps 1.25 and drops 2 and 0. Clearance keeps 0 and drops 1.5. Fillet drops 0 and keeps 1.
    ''' The additional clearance takes the negative -0.002.
    ''' </summary>
    <Fact> Public Sub AcceptedValuesAreKeptInTheFileAndOthersDropped()
        Dim objStandard As New CompanyStandard With {.intIndex = 4}
        objStandard.Coefficient_Addendum = "1.25"
        objStandard.Coefficient_Addendum = "2"
        objStandard.Coefficient_Addendum = "0"
        objStandard.Coefficient_Clearance = "0"
        objStandard.Coefficient_Clearance = "1.5"
        objStandard.Coefficient_Fillet = "0"
        objStandard.Coefficient_Fillet = "1"
        objStandard.Coefficient_Clearance_Additional = "-0.002"
        ' A second object with the same index holds nothing until ReadCoefficients loads it, so
        ' these values can only come from CompanyStandard4.xml as the setters left it.
        Dim objRead As New CompanyStandard With {.intIndex = 4}
        objRead.ReadCoefficients()
        Assert.Equal(1.25, objRead.dblAddendumCoefficient, 9)
        Assert.Equal(0, objRead.dblClearanceCoefficient, 9)
        Assert.Equal(1, objRead.dblFilletCoefficient, 9)
        Assert.Equal(-0.002, objRead.dblClearanceAdditional, 9)
        Assert.EndsWith("CompanyStandard4.xml", objRead.strFileNameLocation)
    End Sub

End Class
