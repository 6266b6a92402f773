Imports PM1000

''' <summary>The Poincaré sphere window as Form1's timer drives it: live, recalibrated, from a file.</summary>
Public Class SphereTests
    ''' <summary>
    ''' Matches only pure red (255, 0, 0), so an anti-aliased or blended trace pixel does not count
    ''' as red.
    ''' </summary>
    Private Shared Function IsRed(ByVal Pixel As Drawing.Color) As Boolean
        Return Pixel.R = 255 And Pixel.G = 0 And Pixel.B = 0
    End Function

    ''' <summary>
    ''' Connects over LAN, then sets the normalization choice and invokes the live-sphere click
    ''' handler inside one App.Run call. It then pumps 1500 ms so the timer can draw frames before
    ''' the caller reads the window.
    ''' </summary>
    Private Shared Sub ShowLiveSphere()
        App.ConnectLan()
        App.Run(Sub()
                    App.Forms.Form1.ComboBoxNormalization.SelectedIndex = 1
                    App.Handle(App.Forms.Form1, "Button_Show_Sphere_Live_Click")
                End Sub)
        App.Pump(1500)
    End Sub

    <Fact>
    Public Sub LiveSphereShowsTheStandInsLightInLabelsAndOnTheSphere()
        ' The expected labels below follow from this light string. 2000 is shown as 2.000 mW, and
        ' 10·log10(2) gives 3.01 dBm. 0.9 is shown as the DOP, and 0.6 and 0.8 times 0.9 give
        ' 0.540 and 0.720.
        App.SetLight("0.6 0 0.8 0.9 2000")
        ShowLiveSphere()
        ' Every label and pixel is copied in the same UI call that closes the window, so all
        ' values come from one frame.
        Dim Seen = App.Run(Function()
                               Dim Sphere = App.Forms.SphereFR
                               Dim Shown = New With {.Power = Sphere.LabelPower_mW.Text, .dBm = Sphere.LabelPower_dB.Text, .Dop = Sphere.LabelDOPValue.Text,
                                                     .S1 = Sphere.LabelStokes1Value.Text.Trim(), .S2 = Sphere.LabelStokes2Value.Text.Trim(),
                                                     .S3 = Sphere.LabelStokes3Value.Text.Trim(), .Point = Sphere.output.GetPixel(500, 321),
                                                     .Centre = Sphere.output.GetPixel(320, 321)}
                               App.Forms.Form1.CloseSphereFr()
                               Return Shown
                           End Function)
        Assert.Equal("2.000 mW", Seen.Power)
        Assert.Equal("3.01 dBm", Seen.dBm)
        Assert.Equal("0.900", Seen.Dop)
        Assert.Equal({"0.540", "0.000", "0.720"}, {Seen.S1, Seen.S2, Seen.S3})
        Assert.True(IsRed(Seen.Point))
        ' The centre must stay unlit, so the red pixel at x 500 is a genuine off-centre point and
        ' not the whole image.
        Assert.False(IsRed(Seen.Centre))
    End Sub

    <Fact>
    Public Sub HorizontalRecalibrationTurnsTheCurrentSopToS1()
        App.SetLight("0.6 0 0.8 1 1000")
        ShowLiveSphere()
        App.Run(Sub() App.Forms.SphereFR.Button_Recal_Horizontal.PerformClick())
        App.Pump(1000)
        Dim S1 As UShort
        ' The device is read under its lock, so no timer read runs at the same moment.
        App.Device.Locked(Sub() S1 = App.Device.Pm.Read(540))
        App.Run(Sub() App.Forms.SphereFR.Button_Recal_Reset.PerformClick())
        App.Pump(1000)
        Dim G00 As UShort
        App.Device.Locked(Sub() G00 = App.Device.Pm.Regs(795))
        App.Run(Sub() App.Forms.Form1.CloseSphereFr())
        ' After horizontal recalibration, the value read at 540 must sit within 135 of the UShort
        ' maximum.
        Assert.InRange(CInt(S1), 65400, 65535)
        ' Reset must bring the value held at 795 back to 49152.
        Assert.Equal(49152US, G00)
    End Sub

    <Fact>
    Public Sub RotateToCentreBringsTheTraceToTheMiddle()
        App.SetLight("0.6 0 0.8 1 1000")
        ShowLiveSphere()
        App.Run(Sub() App.Forms.SphereFR.ButtonToCenter.PerformClick())
        App.Pump(1500)
        Dim Centre = App.Run(Function()
                                 Dim Pixel = App.Forms.SphereFR.output.GetPixel(320, 321)
                                 ' GMat goes back to the 3×3 identity before closing, undoing the
                                 ' rotation that the centre button applied.
                                 App.Forms.SphereFR.GMat = MathNet.Numerics.LinearAlgebra.Single.DenseMatrix.CreateIdentity(3)
                                 App.Forms.Form1.CloseSphereFr()
                                 Return Pixel
                             End Function)
        Assert.True(IsRed(Centre))
    End Sub

    <Fact>
    Public Sub FileViewDrawsTheSamplesOfABinAndATextFile()
        App.Start()
        ' The same file and the same expectations are checked once for each format.
        For Each Extension As String In {".bin", ".txt"}
            Dim Seen = App.Run(Function()
                                   Dim Main = App.Forms.Form1
                                   App.SaveSteadyFile(IO.Path.Combine(IO.Path.GetTempPath(), "sphere" & Extension), 52429, 32768, 58982)
                                   Main.OpenSphereFr()
                                   ' File mode is selected only after the window is open, so the
                                   ' next timer ticks draw the saved samples.
                                   App.Forms.SphereFR.RadioButtonFile.Checked = True
                                   Return Main.System_Filename
                               End Function)
            App.Pump(1500)
            Dim Shown = App.Run(Function()
                                    Dim Sphere = App.Forms.SphereFR
                                    Dim Result = New With {.Power = Sphere.LabelPower_mW.Text, .S1 = Sphere.LabelStokes1Value.Text.Trim(),
                                                           .Point = Sphere.output.GetPixel(500, 320)}
                                    ' Live mode is restored before the window closes.
                                    Sphere.RadioButtonLive.Checked = True
                                    App.Forms.Form1.CloseSphereFr()
                                    Return Result
                                End Function)
            Assert.Equal("1.000 mW", Shown.Power)
            Assert.Equal("0.600", Shown.S1)
            ' The extension is passed as the failure message, so a failure names the file format.
            Assert.True(IsRed(Shown.Point), Extension)
        Next
    End Sub
End Class
