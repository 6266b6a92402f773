''' <summary>The SOP speed and input power distribution windows, read over USB as the buttons allow.</summary>
Public Class HistogramTests
    ''' <summary>100 SOPs 0.01 rad apart on the equator, power alternating 500 and 1500 µW.</summary>
    Private Shared Sub SetSteppingLight()
        App.SetLight(Enumerable.Range(0, 100).Select(Function(k) String.Format(Globalization.CultureInfo.InvariantCulture,
            "{0} {1} 0 1 {2}", Math.Cos(0.01 * k), Math.Sin(0.01 * k), If(k Mod 2 = 0, 500, 1500))).ToArray())
    End Sub

    <Fact>
    Public Sub SpeedDistributionShowsTheLightsSopStepsAndSetsItsClock()
        SetSteppingLight()
        App.ConnectUsb()
        App.Run(Sub()
                    App.Handle(App.Forms.Form1, "Button_SOP_Speed_Click")
                    App.Forms.Speed_Distribution_Form.NumBoxHistTau.Value = 10
                    App.Forms.Form1.NumBox_ATE.Value = 20
                End Sub)
        App.Pump(1500)
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1, Speed = App.Forms.Speed_Distribution_Form
                               Dim Result = New With {.Step = Main.HistDataArray(26), .Wrap = Main.HistDataArray(1023), .Total = Main.HistDataArray.Sum(),
                                                      .Drawn = Speed.PictureBoxHist.Image IsNot Nothing, .Warning = Speed.LabelWarningDelay.Text,
                                                      .Warned = Speed.LabelWarningDelay.Visible}
                               Main.NumBox_ATE.Value = 10
                               Speed.Close()
                               Return Result
                           End Function)
        Assert.Equal(99.0, Seen.Step)
        Assert.Equal(1.0, Seen.Wrap)
        Assert.Equal(100.0, Seen.Total)
        Assert.True(Seen.Drawn)
        Assert.True(Seen.Warned)
        Assert.Equal(">>Warning: Delay shorter than sampling period!<<", Seen.Warning)
        Assert.Equal(9, App.Device.Pm.Regs(748) And 63)
        Assert.False(App.Run(Function() App.Forms.Form1.SpeedDistributionIsShown))
    End Sub

    <Fact>
    Public Sub PowerDistributionShowsTheLightsPowers()
        SetSteppingLight()
        App.ConnectUsb()
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Power_Distribution_Click"))
        App.Pump(1500)
        Dim Bins = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               Dim Result() As Double = {Main.PowHistDataArray(256), Main.PowHistDataArray(768), Main.PowHistDataArray.Sum()}
                               App.Forms.Power_Distribution_Form.Close()
                               Return Result
                           End Function)
        Assert.Equal({50.0, 50.0, 100.0}, Bins)
        Assert.False(App.Run(Function() App.Forms.Form1.PowerDistributionIsShown))
    End Sub

    <Fact>
    Public Sub ConnectKeepsTheHistogramClocksAndTheWindowsShowThem()
        App.Run(Sub()
                    ' New windows, as GUI_Initialize makes them at the first connect.
                    If App.Forms.Form1.DevPM.IsConnectedByUSB Then App.Handle(App.Forms.Form1, "DisconnectToolStripMenuItem_Click")
                    App.Forms.Speed_Distribution_Form = Nothing
                    App.Forms.Power_Distribution_Form = Nothing
                    App.Device.Pm.Regs(748) = 5 + 3 * 64
                    App.Device.Pm.Regs(750) = 2 + 1 * 64
                    App.ConnectUsb()
                End Sub)
        Dim Connected() As Integer = {App.Device.Pm.Regs(748), App.Device.Pm.Regs(750)}
        Dim Shown = App.Run(Function()
                                Dim Main = App.Forms.Form1, Speed = App.Forms.Speed_Distribution_Form, Power = App.Forms.Power_Distribution_Form
                                App.Handle(Main, "Button_SOP_Speed_Click")
                                App.Handle(Main, "Button_Power_Distribution_Click")
                                Dim Boxes() As Decimal = {Speed.NumBoxHistTau.Value, Speed.NumBoxHistClkexp.Value, Power.NumBoxHistTau.Value, Power.NumBoxHistClkexp.Value}
                                Power.NumBoxHistClkexp.Value = 2
                                Speed.Close()
                                Power.Close()
                                Return Boxes
                            End Function)
        Assert.Equal({5 + 3 * 64, 2 + 1 * 64}, Connected)
        Assert.Equal({6D, 3D, 3D, 1D}, Shown)
        Assert.Equal(2 + 2 * 64, CInt(App.Device.Pm.Regs(750)))
    End Sub

    <Fact>
    Public Sub LanBurstDecodesEveryWordLikeUsb()
        SetSteppingLight()
        App.ConnectLan()
        Dim Bursts = App.Run(Function()
                                 Dim Main = App.Forms.Form1
                                 Main.ComPortBox1.SelectedItem = "PM1000 STANDIN"
                                 Dim Lan(1023), Usb(1023) As UShort
                                 Main.Comm.ReadRegisterBurstLAN(Main.DevPM, 742, 0, 1023, 743, Lan)
                                 Main.Comm.ReadRegisterBurstUSB(Main.DevPM, 742, 0, 1023, 743, Usb)
                                 Return {Lan, Usb}
                             End Function)
        Assert.Equal(99US, Bursts(0)(26))
        Assert.Equal(Bursts(1), Bursts(0))
    End Sub
End Class
