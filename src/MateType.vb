''' <summary>
''' How a position meets its parent: meshing with it, or joined to one side of it as one part.
''' </summary>
Public Enum MateType
    Mesh
    Joined_Part_Side_1
    Joined_Part_Side_2
End Enum
