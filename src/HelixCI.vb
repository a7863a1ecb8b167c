''' <summary>
''' A tooth or thread swept along a helix: a helical gear tooth, a worm thread or a worm wheel
''' tooth. An empty CutName or HelixName means the step is not used.
''' </summary>
Public Class HelixCI

    Public CutName As String = ""
    Public HelixName As String = ""
    Public ToothPlaneName As String = ""
    Public HelixPlaneName As String = ""
    Public SketchName As String = ""
    Public dblPlaneOffset As Double
    Public dblHelixDiameter As Double
    Public dblYc As Double
    Public dblWormLead As Double
    Public StartPlane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public HelixPlane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public Reversed As Boolean
    Public Clockwise As Boolean
    Public FlipPlaneDirection As Boolean
    Public SketchCI As New SketchCI
    Public intWormThreads As Integer = 1

End Class
