''' <summary>
''' The arithmetic that a length entry may hold, as SimpleMathAdd splits it.
''' </summary>
Public Enum MathType
    Plus
    Minus
    Multiply
    Divide
End Enum
