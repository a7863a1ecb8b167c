''' <summary>
''' A sketch rectangle by two corners. DrawSketch passes over it.
''' </summary>
Public Class RectangleCI
    Inherits EntityCI

    Public Xs, Ys, Xe, Ye As Double

End Class
