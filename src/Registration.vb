''' <summary>
''' The program's registration, shown in the property grid. It holds nothing yet.
''' </summary>
Public Class Registration
End Class
