''' <summary>
''' Closes the form from its close button and, on load, places the log caret at the end.
''' </summary>
Public Class Debug

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles GetCloseButton.Click
        Me.Close()
    End Sub

    Private Sub Debug_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtLog.Select(txtLog.TextLength, 0)
    End Sub
End Class
