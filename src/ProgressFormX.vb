''' <summary>
''' Progress of a long measurement or transfer; Form1 and SweepLU1000 set ProgressBar1 and Text.
''' Cancel sets Form1.CancelTransfer, which their loops check.
''' </summary>
Public Class ProgressFormX
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Form1.CancelTransfer = True
    End Sub
End Class
