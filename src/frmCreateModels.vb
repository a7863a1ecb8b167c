''' <summary>
''' Shows what the CAD work is doing while a part or an assembly is built.
''' </summary>
Public Class frmCreateModels
    Inherits Form

    Friend WithEvents txtMessage As TextBox

    Public Sub New()
        txtMessage = New TextBox
        txtMessage.Dock = DockStyle.Fill
        txtMessage.ReadOnly = True
        Text = "GearTeqSE - Creating Models"
        ClientSize = New Size(400, 24)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(txtMessage)
    End Sub

End Class
