''' <summary>
''' What the SOP speed and the input power distribution windows share: the tau and clock-exponent
''' boxes that set the histogram clock register, the update switch that Form1's timer reads as
''' Enable_Update, and HistUpdate, which draws the 1024 bins that the timer has read.
''' </summary>
Public Class HistogramForm
    Public Enable_Update As Boolean = True
    Private ShowingValues As Boolean

    ''' <summary>Histogram clock register: bits 0-5 tau - 1, bits 6 and up the clock exponent.</summary>
    Protected Overridable ReadOnly Property ClockRegister As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overridable Property Tau As Integer
    Protected Overridable Property ClockExponent As Integer

    Protected Overridable Function Bins() As Double()
        Return New Double(1023) {}
    End Function

    ''' <summary>The physical value at the start of a bin, for the axis.</summary>
    Protected Overridable Function BinValue(ByVal Bin As Integer) As Double
        Return Bin
    End Function

    Protected Overridable ReadOnly Property AxisUnit As String
        Get
            Return ""
        End Get
    End Property

    Protected Overridable Sub ShowDeviceValues()
        NumBoxHistTau.Value = Math.Max(NumBoxHistTau.Minimum, Math.Min(NumBoxHistTau.Maximum, Tau))
        NumBoxHistClkexp.Value = Math.Max(NumBoxHistClkexp.Minimum, Math.Min(NumBoxHistClkexp.Maximum, ClockExponent))
    End Sub

    Protected Function DeviceConnected() As Boolean
        Return Form1.DevPM.IsConnectedByLAN Or Form1.DevPM.IsConnectedByUSB
    End Function

    ''' <summary>Only the user's change in a shown window writes; building or filling it does not.</summary>
    Protected Function SettingByUser() As Boolean
        Return Visible And Not ShowingValues And DeviceConnected()
    End Function

    Private Sub HistogramForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            ShowingValues = True
            ShowDeviceValues()
            ShowingValues = False
        End If
    End Sub

    Private Sub NumBoxHist_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxHistTau.ValueChanged, NumBoxHistClkexp.ValueChanged
        If SettingByUser() Then
            Tau = NumBoxHistTau.Value
            ClockExponent = NumBoxHistClkexp.Value
            Form1.Comm.WriteRegister(Form1.DevPM, ClockRegister, (Tau - 1) + ClockExponent * 64)
        End If
    End Sub

    Private Sub CheckBoxUpdate_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUpdate.CheckedChanged
        Enable_Update = CheckBoxUpdate.Checked
    End Sub

    ''' <summary>Draws the bins as bars, counts against the physical value of each bin.</summary>
    Public Sub HistUpdate()
        Dim Data() As Double = Bins()
        Dim Plot As New Bitmap(Math.Max(1, PictureBoxHist.Width), Math.Max(1, PictureBoxHist.Height))
        Dim Left As Integer = 60, Bottom As Integer = Plot.Height - 30
        Dim Width As Integer = Plot.Width - Left - 10, Height As Integer = Bottom - 10
        Dim MaxCount As Double = Math.Max(1, Data.Max())
        Using g As Graphics = Graphics.FromImage(Plot)
            g.Clear(Color.White)
            For Bin As Integer = 0 To Data.Length - 1
                Dim x As Integer = Left + Bin * Width \ Data.Length
                Dim h As Integer = CInt(Data(Bin) / MaxCount * Height)
                If h > 0 Then g.FillRectangle(Brushes.Blue, x, Bottom - h, Math.Max(1, Width \ Data.Length), h)
            Next
            g.DrawRectangle(Pens.Black, Left, 10, Width, Height)
            For Tick As Integer = 0 To 4
                Dim Bin As Integer = Tick * Data.Length \ 4
                Dim x As Integer = Left + Tick * Width \ 4
                g.DrawLine(Pens.Black, x, Bottom, x, Bottom + 4)
                g.DrawString(Format(BinValue(Bin), "0.###E+0"), Font, Brushes.Black, x - 20, Bottom + 6)
            Next
            g.DrawString(AxisUnit, Font, Brushes.Black, Left + Width - 40, Bottom + 16)
            g.DrawString(Format(MaxCount, "0"), Font, Brushes.Black, 2, 10)
            g.DrawString("0", Font, Brushes.Black, 2, Bottom - 12)
        End Using
        Dim Old As Image = PictureBoxHist.Image
        PictureBoxHist.Image = Plot
        If Old IsNot Nothing Then Old.Dispose()
    End Sub

    Protected Overridable Sub Hidden()
    End Sub

    Private Sub HistogramForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Hidden, not closed, so that Form1 keeps the same window and its settings.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            Hidden()
        End If
    End Sub
End Class
