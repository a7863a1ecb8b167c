''' <summary>
''' One sketch: its elements, the plane it lies on and its name. dblPlaneAngle turns a worm-axis
''' plane, and dblPlanePoints holds three points (rows) of x, y, z for a plane by three points.
''' </summary>
Public Class SketchCI

    Public Entities As Collection
    Public Plane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public SketchName As String = ""
    Public dblPlaneAngle As Double
    Public dblPlanePoints(2, 2) As Double

End Class
