''' <summary>
''' A sketch revolved about Axis through Degrees, added or cut. Depth is the width that a joined
''' part extrudes instead when there is no revolve axis.
''' </summary>
Public Class RevolveCI

    Public SketchCI As New SketchCI
    Public Axis As New LineCI
    Public Name As String = ""
    Public Degrees As Double = 360
    Public IsCut As Boolean
    Public Depth As Double

End Class
