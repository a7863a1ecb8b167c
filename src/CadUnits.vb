''' <summary>
''' The unit CadScale converts a component's lengths to: metres.
''' </summary>
Public Enum CadUnits
    ciM
End Enum
