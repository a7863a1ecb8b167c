''' <summary>
''' The enums that the CAD-independent sketch elements and patterns share.
''' </summary>
Public Class EntitiesCI

    Public Enum Restraints
        None
        Fixed
        Horizontal
        Vertical
    End Enum

    Public Enum DimensionOrient
        None
        FreeLengthAngle
        TwoLineAngle
        FreeLengthHorizontal
        FreeLengthVertical
        Diameter
        Horizontal
        Vertical
        Equal
        Parallel
        Symmetrical
        Tangent
        Concentric
        Coincident
        Colinear
        Perpendicular
        Middle
        Pierce
    End Enum

    Public Enum PatternType
        Circular
        Linear
    End Enum

End Class
