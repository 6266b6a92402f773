''' <summary>
''' SOP speed distribution: the histogram of the angle between successive SOPs (register 743).
''' Bin b is b*pi/(1024*2^shift) rad per tau*2^clkexp*10 ns.
''' </summary>
Public Class Speed_Distribution_Form
    Inherits HistogramForm

    Friend WithEvents NumBoxShiftBits As NumericUpDown
    Friend WithEvents LabelShiftBits As Label

    Public Sub New()
        MyBase.New()
        ' A Maximum of 15, with the default Minimum of 0, limits the shift the user can choose to
        ' 0..15.
        Me.NumBoxShiftBits = New NumericUpDown With {.Location = New Point(410, 12), .Size = New Size(60, 20), .Maximum = 15, .Name = "NumBoxShiftBits"}
        Me.LabelShiftBits = New Label With {.Location = New Point(345, 15), .AutoSize = True, .Text = "Shift bits", .Name = "LabelShiftBits"}
        Me.Controls.Add(Me.NumBoxShiftBits)
        Me.Controls.Add(Me.LabelShiftBits)
        Me.Text = "SOP Speed Distribution"
    End Sub

    Protected Overrides ReadOnly Property ClockRegister As Integer
        Get
            Return 748
        End Get
    End Property

    ''' <summary>
    ''' Tau and ClockExponent use Form1.HistTau and HistClkdiv, the same fields BinValue reads, so
    ''' the next BinValue call uses a changed setting.
    ''' </summary>
    Protected Overrides Property Tau As Integer
        Get
            Return Form1.HistTau
        End Get
        Set(value As Integer)
            Form1.HistTau = value
        End Set
    End Property

    Protected Overrides Property ClockExponent As Integer
        Get
            Return Form1.HistClkdiv
        End Get
        Set(value As Integer)
            Form1.HistClkdiv = value
        End Set
    End Property

    Protected Overrides Function Bins() As Double()
        Return Form1.HistDataArray
    End Function

    Protected Overrides Function BinValue(ByVal Bin As Integer) As Double
        ' The value is the angle b*pi/(1024*2^shift) over the time tau*2^clkexp*10 ns. For
        ' example, bin 512, shift 1, tau 100 and clkexp 2 give (pi/4 rad)/(4 µs), about 196350
        ' rad/s. A tau of 0 makes the divisor 0.0, which gives Infinity rather than an exception.
        Return Bin * Math.PI / (1024 * 2 ^ Form1.HistVexp) / (Form1.HistTau * 2 ^ Form1.HistClkdiv * 0.00000001)
    End Function

    Protected Overrides ReadOnly Property AxisUnit As String
        Get
            Return "rad/s"
        End Get
    End Property

    Protected Overrides Sub ShowDeviceValues()
        MyBase.ShowDeviceValues()
        ' The value is clamped to the box's Maximum because NumericUpDown throws when Value is set
        ' above it. A device shift above 15 shows as 15, while Form1.HistVexp keeps the device
        ' value.
        NumBoxShiftBits.Value = Math.Min(NumBoxShiftBits.Maximum, Form1.HistVexp)
    End Sub

    Private Sub NumBoxShiftBits_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxShiftBits.ValueChanged
        If SettingByUser() Then
            ' Form1.HistVexp, which BinValue reads, and register 746 are both updated only when
            ' SettingByUser() is true.
            Form1.HistVexp = NumBoxShiftBits.Value
            Form1.Comm.WriteRegister(Form1.DevPM, 746, Form1.HistVexp)
        End If
    End Sub

    Protected Overrides Sub Hidden()
        Form1.SpeedDistributionIsShown = False
    End Sub
End Class
