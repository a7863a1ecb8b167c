''' <summary>
''' A sketch arc by centre, start and end. Direction 1 runs counter-clockwise from start to end.
''' </summary>
Public Class ArcByCSECI
    Inherits EntityCI

    Public Xc, Yc, Zc As Double
    Public Xs, Ys, Zs As Double
    Public Xe, Ye, Ze As Double
    Public Direction As Short = 1

End Class
