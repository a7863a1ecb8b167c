''' <summary>
''' Answers the dialogs a routine under test opens, so no test waits for a person: a message box
''' is closed (its text kept in Messages) and a file dialog gets FileName and its OK button.
''' Create it on the test's thread before the call; the dialog's own message loop runs the timer.
''' </summary>
Public Class DialogAnswer
    Implements IDisposable

    Private WithEvents tmrAnswer As New Windows.Forms.Timer With {.Interval = 100}
    Public FileName As String = ""
    Public Messages As New List(Of String)

    Public Sub New(Optional ByVal strFileName As String = "")
        FileName = strFileName
        tmrAnswer.Start()
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        For Each frmOpen As Form In Application.OpenForms
            If frmOpen.GetType.Name = "DialogForm" Then
                Dim objName As Control = Find(frmOpen, Function(c) c.GetType Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
                Dim objOK As Control = Find(frmOpen, Function(c) TypeOf c Is Button AndAlso (c.Text.Replace("&", "") = "Save" Or c.Text.Replace("&", "") = "Open"))
                objName.Text = FileName
                CType(objOK, Button).PerformClick()
                Exit Sub
            ElseIf frmOpen.GetType.Name = "MessageBoxForm" Then
                Messages.Add(frmOpen.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmOpen))
                frmOpen.Close()
                Exit Sub
            End If
        Next
    End Sub

    Private Function Find(ByVal objParent As Control, ByVal match As Func(Of Control, Boolean)) As Control
        If match(objParent) Then Return objParent
        For Each objChild As Control In objParent.Controls
            Dim objFound As Control = Find(objChild, match)
            If objFound IsNot Nothing Then Return objFound
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Stop()
        tmrAnswer.Dispose()
    End Sub

End Class
