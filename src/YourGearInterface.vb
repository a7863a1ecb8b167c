''' <summary>
''' The program's gear interface object, made once at start. It holds nothing yet.
''' </summary>
Public Class YourGearInterface
End Class
