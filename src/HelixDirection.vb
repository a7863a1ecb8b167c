''' <summary>
''' The hand of a helix or a helical tooth.
''' </summary>
Public Enum HelixDirection
    Right_Hand
    Left_hand
End Enum
