''' <summary>
''' A sketch circle by centre and diameter.
''' </summary>
Public Class CircleCI
    Inherits EntityCI

    Public Xc, Yc, Zc As Double
    Public Diameter As Double

End Class
