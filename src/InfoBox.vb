''' <summary>
''' Shows the device information or the about text that Form1 puts into LabelInfo.
''' </summary>
Public Class InfoBox
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Me.Hide()
    End Sub

    Private Sub InfoBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Hidden, not closed, like the other windows that Form1 reuses.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
