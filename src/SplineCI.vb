''' <summary>
''' A sketch spline through the points in Db: x,y pairs when Is2d, else x,y,z triples.
''' </summary>
Public Class SplineCI

    Public Db() As Double
    Public Is2d As Boolean = True
    Public Construction As Boolean

End Class
