''' <summary>
''' A sketch line from (Xs, Ys, Zs) to (Xe, Ye, Ze) in the component's length units.
''' </summary>
Public Class LineCI
    Inherits EntityCI

    Public Xs, Ys, Zs As Double
    Public Xe, Ye, Ze As Double

End Class
