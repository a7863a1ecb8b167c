''' <summary>
''' The guide curves of a double-enveloping worm's tooth cut. Each curve is a Collection of
''' points, each point a List of X, Y and Z (0-based Item).
''' </summary>
Public Class GuideCurveSetCI

    Public Name As String = ""
    Public GuideCurve1 As New Collection
    Public GuideCurve2 As New Collection
    Public GuideCurve3 As New Collection
    Public GuideCurve4 As New Collection

End Class
