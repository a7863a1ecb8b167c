''' <summary>
''' A sketch extruded Depth1 and Depth2 on its two sides, added or cut. Offset moves a joined
''' tooth sketch off its plane.
''' </summary>
Public Class ExtrudeCI

    Public SketchCI As New SketchCI
    Public Name As String = ""
    Public Depth1 As Double
    Public Depth2 As Double
    Public intSideSE As Short = 1
    Public IsCut As Boolean
    Public Offset As Double

End Class
