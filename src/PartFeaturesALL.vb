''' <summary>
''' Everything a part is built from, as CreatePartInCad reads it. A new one holds every member
''' empty (blank names, no entities), so a step that a component does not use is skipped.
''' </summary>
Public Class PartFeaturesALL

    ''' <summary>
    ''' The planes a sketch can lie on. Front, Top and Right are 1, 2 and 3, as strPlane reads them.
    ''' </summary>
    Public Enum PlanesCI
        Origin = 0
        Front = 1
        Top = 2
        Right = 3
        WormGearToothByWormAxis
        ActiveSketch
        RefPlaneNone
        BevelToothInnner
        BevelToothOuter
        WormGearTooth
        HelicalPlane
    End Enum

    ''' <summary>
    ''' How a worm wheel's teeth are cut: by loft or helix in the part, or as a cavity by the hob
    ''' cutter in the advanced method.
    ''' </summary>
    Public Enum WormWheelCutType
        Loft
        Helix
        Cavity
    End Enum

    Public PartName As String = ""
    Public Pattern As New PatternCI
    Public SketchExtrudeBase As New ExtrudeCI
    Public SketchExtrudeTooth As ExtrudeCI
    Public Keyway As New ExtrudeCI
    Public AuxiliarySketch As New ExtrudeCI
    Public SketchRevolveBase As New RevolveCI
    Public HubRevolve1 As New RevolveCI
    Public HubRevolve2 As New RevolveCI
    Public TaperBoreRevolve As New RevolveCI
    Public BushingRevolve As New RevolveCI
    Public SketchLoftTooth As New LoftCI
    Public Sweep As New SweepCI
    Public HelicalRackTooth As New HelicalRackCI
    Public HelicalGearTooth As New HelixCI
    Public WormHelix As New HelixCI
    Public WormGearHelix As New HelixCI
    Public GuideCurveSet As New GuideCurveSetCI
    Public WormWheelCutMethod As WormWheelCutType = WormWheelCutType.Loft
    Public colJoinedObjects As Collection
    Public objBore As Object

End Class
