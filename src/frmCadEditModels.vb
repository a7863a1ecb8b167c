''' <summary>
''' The form that edits models in the CAD. Only its instance is made so far.
''' </summary>
Public Class frmCadEditModels
    Inherits Form
End Class
