''' <summary>
''' A helical rack tooth: its sketch extruded dblHelixDepth each side on a plane tilted by the
''' helix angle. An empty CutName means the step is not used.
''' </summary>
Public Class HelicalRackCI

    Public CutName As String = ""
    Public Clockwise As Boolean
    Public dblHelixAngle As Double
    Public SketchCI As New SketchCI
    Public SketchName As String = ""
    Public IsCut As Boolean = True
    Public dblHelixDepth As Double

End Class
