''' <summary>
''' Shows the result of a Mueller matrix measurement that Form1 writes into RichTextBox1.
''' </summary>
Public Class ResultForm
    Private Sub ResultForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
