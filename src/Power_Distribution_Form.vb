''' <summary>
''' Input power distribution: the histogram of the sample power (register 741). Bin b starts at
''' b*MaxPower/1024 µW.
''' </summary>
Public Class Power_Distribution_Form
    Inherits HistogramForm

    Public Sub New()
        MyBase.New()
        Me.Text = "Input Power Distribution"
    End Sub

    ''' <summary>
    ''' 750 is the clock register number for this histogram. The speed histogram uses 748.
    ''' </summary>
    Protected Overrides ReadOnly Property ClockRegister As Integer
        Get
            Return 750
        End Get
    End Property

    ''' <summary>
    ''' Tau and ClockExponent read and write Form1.PowHistTau and PowHistClkdiv. These are kept
    ''' apart from the HistTau and HistClkdiv that the speed histogram uses.
    ''' </summary>
    Protected Overrides Property Tau As Integer
        Get
            Return Form1.PowHistTau
        End Get
        Set(value As Integer)
            Form1.PowHistTau = value
        End Set
    End Property

    Protected Overrides Property ClockExponent As Integer
        Get
            Return Form1.PowHistClkdiv
        End Get
        Set(value As Integer)
            Form1.PowHistClkdiv = value
        End Set
    End Property

    Protected Overrides Function Bins() As Double()
        Return Form1.PowHistDataArray
    End Function

    ''' <summary>
    ''' VB's / divides in floating point, so no bin value is rounded. With DevMaxPower 2000, bin 512
    ''' gives 512*2000/1024 = 1000 µW, and bin 1 gives about 1.95 µW.
    ''' </summary>
    Protected Overrides Function BinValue(ByVal Bin As Integer) As Double
        Return Bin * Form1.DevMaxPower / 1024
    End Function

    Protected Overrides ReadOnly Property AxisUnit As String
        Get
            Return "µW"
        End Get
    End Property

    Protected Overrides Sub Hidden()
        Form1.PowerDistributionIsShown = False
    End Sub
End Class
