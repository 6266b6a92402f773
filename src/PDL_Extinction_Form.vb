''' <summary>
''' Dialog that starts and stops a measurement run on Form1 through Form1's PDL_Ext_MeasCancel flag:
''' Start clears the flag and calls PDL_Extinction_messen, Cancel sets it, and Close hands control
''' back to Form1.
''' </summary>
Public Class PDL_Extinction_Form
    Private Sub PDL_Extinction_Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PDL_Extinction_Close_Click(sender As Object, e As EventArgs) Handles PDL_Extinction_Close.Click
        Form1.Enabled = True
        ' Hide keeps this form instance and its control values for the next time it is shown.
        Me.Hide()
        ' Toggling TopMost brings Form1 to the front without leaving it always on top.
        Form1.TopMost = True
        Form1.TopMost = False
    End Sub


    Private Sub PDL_Extinction_Start_Click(sender As Object, e As EventArgs) Handles PDL_Extinction_Start.Click
        ' Resets a true value left by an earlier Cancel before the new run begins.
        Form1.PDL_Ext_MeasCancel = False
        Form1.PDL_Extinction_messen()
    End Sub

    Private Sub PDL_Extinction_Cancel_Click(sender As Object, e As EventArgs) Handles PDL_Extinction_Cancel.Click
        Form1.PDL_Ext_MeasCancel = True
    End Sub

    Private Sub NumBox_Step1_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_Step1.ValueChanged

    End Sub

    Private Sub NumBox_Step2_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_Step2.ValueChanged

    End Sub

    Private Sub NumBox_ATE1_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_ATE1.ValueChanged

    End Sub

    Private Sub NumBox_ATE2_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_ATE2.ValueChanged

    End Sub

    
End Class
