''' <summary>
''' The tooth pattern: TeethToPattern copies RepeatIncrement apart (radians about the axis for a
''' circular pattern, the part's length units along it for a linear one).
''' </summary>
Public Class PatternCI

    Public Name As String = ""
    Public Plane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Top
    Public PatternType As EntitiesCI.PatternType
    Public RepeatIncrement As Double
    Public TeethToPattern As Short
    Public dblPatternRadius As Double

End Class
