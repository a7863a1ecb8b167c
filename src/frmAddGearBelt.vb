''' <summary>
''' The form that adds a gear belt between two pulleys. Only its type is used so far.
''' </summary>
Public Class frmAddGearBelt
    Inherits Form
End Class
