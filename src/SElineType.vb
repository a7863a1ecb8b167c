''' <summary>
''' The kind of element in a DrawSketch slot. The default 0 is Line.
''' </summary>
Public Enum SElineType
    Line
    Arc
    Spline
End Enum
