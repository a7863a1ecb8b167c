''' <summary>
''' A component's length units. The value is the component's inch flag: 1 for inches.
''' </summary>
Public Enum ciUnits
    Millimeters = 0
    Inches = 1
End Enum
