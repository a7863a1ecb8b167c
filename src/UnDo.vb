''' <summary>
''' Keeps values in a Collection used as an undo stack: Store appends each value, and CanUndo
''' becomes true after the first one.
''' </summary>
Public Class UnDo

    Private redoStack As New Microsoft.VisualBasic.Collection
    Private undoStack As New Microsoft.VisualBasic.Collection
    Private objParent As Object

#Region "Properties"

#Region "Readonly"
    Public ReadOnly Property CanUndo As Boolean
        Get
            If undoStack.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#End Region

    Public Sub Store(propName As String, propVal As Object)

        ' Added without a key, so each new value goes at the end and the newest is the last item.
        undoStack.Add(propVal)

    End Sub
    Public Sub Undo()
    End Sub
End Class
