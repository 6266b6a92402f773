''' <summary>Settings that Form1's handlers and timer write to the PM: each checked in the stand-in's registers.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' Register 645 is read only as a barrier and its value is thrown away; the wanted register is
    ''' then copied from App.Device inside App.Device.Locked, the same wrapper used for every direct
    ''' register access.
    ''' </summary>
    Private Shared Function Reg(ByVal Address As Integer) As Integer
        ' Writes need no answer; a read through the program's own link returns only after the
        ' stand-in has handled every write sent before it.
        App.Run(Sub()
                    Dim Serial As Integer
                    App.Forms.Form1.Comm.ReadRegister(App.Forms.Form1.DevPM, 645, Serial)
                End Sub)
        Dim Value As Integer
        App.Device.Locked(Sub() Value = App.Device.Pm.Regs(Address))
        Return Value
    End Function

    <Fact>
    Public Sub BasicSettingsReachTheInstrument()
        App.ConnectLan()
        Dim Rate As String = App.Run(Function()
                                         Dim Main = App.Forms.Form1
                                         ' ATE 12 must appear in register 513, and the rate label
                                         ' is read at once, before the form is pumped.
                                         Main.NumBox_ATE.Value = 12
                                         Main.ComboBoxNormalization.SelectedIndex = 2
                                         Main.ComboBoxOptBand.SelectedIndex = 1
                                         Return Main.LabelSamplingRate.Text
                                     End Function)
        ' A band change makes the timer read the frequency back from the device.
        App.Pump(2500)
        ' The frequency reaches register 581 scaled by 100: 192.5 gives 19250.
        App.Run(Sub() App.Forms.Form1.NumBox_Frequency.Value = 192.5D)
        App.Pump(500)
        ' Only the low two bits of register 578 carry the band, so And 3 isolates band index 1.
        Dim Seen = {Reg(513), Reg(581), Reg(558), Reg(578) And 3}
        ' ATE 10, normalization 1 and band 0 are restored, the values Prepare also uses; the long
        ' pump lets the band change be read back before the next test.
        App.Run(Sub()
                    App.Forms.Form1.NumBox_ATE.Value = 10
                    App.Forms.Form1.ComboBoxNormalization.SelectedIndex = 1
                    App.Forms.Form1.ComboBoxOptBand.SelectedIndex = 0
                End Sub)
        App.Pump(2500)
        Assert.Equal({12, 19250, 2, 1}, Seen)
        Assert.Equal("(24.4 kS/s)", Rate)
    End Sub

    <Fact>
    Public Sub SettingsMenuWritesTheInstrumentAndKeepsTheChoices()
        App.ConnectLan()
        Dim Reset As String = App.Run(Function()
                                          Dim Main = App.Forms.Form1
                                          Main.ToolStripComboBoxHighSensitivityMode.SelectedIndex = 1
                                          Main.ToolStripComboBoxS3Orientation.SelectedIndex = 1
                                          Main.ComboBoxAutoAveraging.SelectedIndex = 1
                                          Main.ToolStripPowerReference.Text = "2000"
                                          ' Reg is called inside App.Run here, so the Tag records
                                          ' register 550 right after the text "2000" was entered.
                                          Main.Tag = Reg(550)
                                          Main.ComboBoxBinary.SelectedIndex = 1
                                          Main.ToolStripTimestamp.SelectedIndex = 1
                                          Main.ComboBoxSaveIndexFile.SelectedIndex = 2
                                          Main.ToolStripComboBoxSubDirs.SelectedIndex = 1
                                          ' A non-numeric text is replaced by "1000", and that
                                          ' value is written to register 550 and saved as well.
                                          Main.ToolStripPowerReference.Text = "abc"
                                          Return Main.ToolStripPowerReference.Text
                                      End Function)
        ' High sensitivity, S3 orientation and auto-averaging, set to index 1 above, must read
        ' back 0, 1 and 3.
        Dim Seen = {Reg(708), Reg(557), Reg(732)}
        ' A new settings instance reads what was persisted, so Kept shows that each choice was
        ' saved and not just shown: {1, 1, 2, 1, 1}.
        Dim Saved As New PM1000.My.MySettings()
        Dim Kept = {Saved.UseBinaryFiles, Saved.TimestampIsUTC, Saved.SaveIndexFile, Saved.SubDirs, Saved.AutoAverage}
        ' The orientation and file-format choices are restored to index 0 for later tests.
        App.Run(Sub()
                    Dim Main = App.Forms.Form1
                    Main.ToolStripComboBoxS3Orientation.SelectedIndex = 0
                    Main.ComboBoxBinary.SelectedIndex = 0
                    Main.ToolStripTimestamp.SelectedIndex = 0
                    Main.ComboBoxSaveIndexFile.SelectedIndex = 0
                    Main.ToolStripComboBoxSubDirs.SelectedIndex = 0
                End Sub)
        Assert.Equal({0, 1, 3}, Seen)
        Assert.Equal({1, 1, 2, 1, 1}, Kept)
        Assert.Equal(2000, App.Run(Function() CInt(App.Forms.Form1.Tag)))
        ' A non-numeric reference is reset to 1000, which is written and kept in its turn.
        Assert.Equal("1000", Reset)
        Assert.Equal(1000, Reg(550))
        Assert.Equal(1000, Saved.PowerReference)
    End Sub

    <Fact>
    Public Sub TriggerSourcesArePackedIntoRegister604()
        App.ConnectLan()
        App.Run(Sub()
                    Dim Main = App.Forms.Form1
                    ' Every group is set away from its default so each bit below is set: 32768 +
                    ' 64 + 32 + 8 + 4 + 2 = 32878.
                    Main.RadioButtonIntGateTrig2.Checked = True
                    Main.RadioButtonIntGateTrigActLow1.Checked = True
                    Main.RadioButtonExtGateTrig1.Checked = True
                    Main.RadioButtonExtGateTrigActLow1.Checked = True
                    Main.RadioButtonPowGateTrig1.Checked = True
                    Main.CheckBoxExclDispFromGating.Checked = False
                End Sub)
        App.Pump(300)
        Dim Packed As Integer = Reg(604)
        App.Run(Sub()
                    Dim Main = App.Forms.Form1
                    Main.RadioButtonIntGateTrig1.Checked = True
                    Main.RadioButtonIntGateTrigActLow0.Checked = True
                    Main.RadioButtonExtGateTrig0.Checked = True
                    Main.RadioButtonExtGateTrigActLow0.Checked = True
                    Main.RadioButtonPowGateTrig0.Checked = True
                    ' Back to defaults, with display excluded from gating: bit 15 clears and only
                    ' internal enable 1 at bit 0 remains, giving 1.
                    Main.CheckBoxExclDispFromGating.Checked = True
                End Sub)
        App.Pump(300)
        ' Display-in-gating bit 15, power enable 1 at bit 6, external active-low bit 5 and enable 1
        ' at bit 3, internal active-low bit 2 and enable 2 (gating) at bit 0.
        Assert.Equal(&H8000 + 64 + 32 + 8 + 4 + 2, Packed)
        Assert.Equal(1, Reg(604))
    End Sub

    <Fact>
    Public Sub SopAndPowerTriggerSettingsReachTheirRegisters()
        ' The light holds the third SOP state at power 750; both values are picked up later by the
        ' Set Current buttons.
        App.SetLight("0 0 1 1 750")
        App.ConnectLan()
        App.TakeMessages()
        Dim Level As String = App.Run(Function()
                                          Dim Main = App.Forms.Form1
                                          ' The 0.25 threshold must appear as 4096 in register
                                          ' 603.
                                          Main.Numbox_Trigger_Threshold.Value = 0.25D
                                          Main.RadioButton_Delayed_Reference.Checked = True
                                          ' Register 598 packs these as ClkExp * 128 + (Tau - 1) *
                                          ' 2 + 1 for the delayed reference: 3 * 128 + 4 * 2 + 1 =
                                          ' 393.
                                          Main.NumBox_Reference_Tau.Value = 5
                                          Main.NumBox_Reference_ClkExp.Value = 3
                                          ' Components map as 0 to 32768 and 1 to 65535, giving
                                          ' {32768, 65535, 32768} in registers 599..601.
                                          Main.ComboBox_Reference_SOP.Text = "0;1;0"
                                          App.Handle(Main, "Button_Set_Reference_SOP_Click")
                                          ' The trigger-signal label is read after the tab at
                                          ' index 2 has been shown for one pump.
                                          Main.TabControl1.SelectedIndex = 2
                                          Return Nothing
                                      End Function)
        App.Pump(300)
        Dim Sop = New With {.Threshold = Reg(603), .Delayed = Reg(598), .Reference = {Reg(599), Reg(600), Reg(601)},
                            .Bar = App.Run(Function() App.Forms.Form1.Label_Current_Trigger_Signal.Text)}
        App.Run(Sub()
                    Dim Main = App.Forms.Form1
                    ' "1;2" has two parts and "1;;0" an empty one, so both are rejected with the
                    ' same message (counted as 2 below) and the reference stays at 0;1;0.
                    Main.ComboBox_Reference_SOP.Text = "1;2"
                    App.Handle(Main, "Button_Set_Reference_SOP_Click")
                    Main.ComboBox_Reference_SOP.Text = "1;;0"
                    App.Handle(Main, "Button_Set_Reference_SOP_Click")
                    ' Set Current SOP takes the light's state 0;0;1, so registers 599..601 become
                    ' {32768, 32768, 65535}.
                    App.Handle(Main, "Button_Set_Current_SOP_Click")
                    Main.RadioButton_External_Reference.Checked = True
                    Main.NumBox_PowThreshold.Value = 300
                    ' The threshold 300 goes to register 596, and Set Current Pow copies the
                    ' present power, 750, to register 597.
                    App.Handle(Main, "Button_Set_Current_Pow_Click")
                    Main.RadioButtonPowTrans.Checked = True
                    ' Transition factor 3 gives 32768 + CInt(1024 * 10 ^ 0.3) = 32768 + 2043 =
                    ' 34811 in register 595.
                    Main.NumericUpDown_PowTransFact.Value = 3
                    Main.TabControl1.SelectedIndex = 0
                End Sub)
        Assert.Equal(4096, Sop.Threshold)
        Assert.Equal(3 * 128 + 4 * 2 + 1, Sop.Delayed)
        Assert.Equal({32768, 65535, 32768}, Sop.Reference)
        ' |S3 - S2|/2 = 0.707 of full scale.
        Assert.Equal("70.7 %", Sop.Bar.Replace(",", "."))
        Assert.Equal(2, App.TakeMessages().Where(Function(m) m = "Please insert SOP in Format '0.00; 0.00; 0.00' or select from list.").Count())
        Assert.Equal({32768, 32768, 65535}, {Reg(599), Reg(600), Reg(601)})
        Assert.Equal({300, 750}, {Reg(596), Reg(597)})
        Assert.Equal(32768 + CInt(1024 * 10 ^ 0.3), Reg(595))
    End Sub

    <Fact>
    Public Sub UserCalibrationSavesLoadsAndWritesFlash()
        App.ConnectLan()
        ' Seventeen distinct values, 30000 to 31600 in steps of 100, go into registers 560..576.
        Dim Values = Enumerable.Range(0, 17).Select(Function(i) 30000 + 100 * i).ToArray()
        App.Device.Locked(Sub()
                              For i As Integer = 0 To 16
                                  App.Device.Pm.Regs(560 + i) = CUShort(Values(i))
                              Next
                          End Sub)
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        App.FileAnswers.Enqueue(File)
        App.Run(Sub()
                    App.Forms.Form1.RadioButtonExtCalibration.Checked = True
                    App.Handle(App.Forms.Form1, "ButtonSaveCalToFile_Click")
                End Sub)
        ' The registers are zeroed so that only loading the file can bring the values back.
        App.Device.Locked(Sub() Array.Clear(App.Device.Pm.Regs, 560, 17))
        App.FileAnswers.Enqueue(File)
        App.TakeMessages()
        App.Run(Sub()
                    App.Handle(App.Forms.Form1, "ButtonLoadCalFromFile_Click")
                    App.Handle(App.Forms.Form1, "ButtonWriteCalToFlash_Click")
                End Sub)
        Assert.Equal(Values, Enumerable.Range(560, 17).Select(Function(a) Reg(a)).ToArray())
        ' With external calibration selected, register 577 is 1; choosing factory calibration
        ' turns it back to 0.
        Assert.Equal(1, Reg(577))
        Assert.Contains("User configuration has been stored in PM1000 Flash memory", App.TakeMessages())
        App.Run(Sub()
                    App.Forms.Form1.RadioButtonExtCalibration.Checked = False
                    App.Forms.Form1.RadioButtonFactoryCalibration.Checked = True
                End Sub)
        Assert.Equal(0, Reg(577))
        ' The GUID folder is never created, so writing there fails and the handler reports it
        ' instead of throwing.
        App.FileAnswers.Enqueue(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "cal.txt"))
        App.Run(Sub() App.Handle(App.Forms.Form1, "ButtonSaveCalToFile_Click"))
        Assert.Contains(App.TakeMessages(), Function(m) m.StartsWith("The file could not be written:"))
    End Sub

    <Fact>
    Public Sub ResetDarkCurrentCopiesTheDarkReadingsAndWarnsWithLight()
        ' One pass with the power 5 and one with 1000: only the brighter light adds a warning
        ' before the final notice.
        For Each Power As Integer In {5, 1000}
            App.SetLight("0 0 1 1 " & Power)
            App.ConnectLan()
            App.Device.Locked(Sub()
                                  For i As Integer = 0 To 3
                                      ' The readings 130..133 in 672..675 must be copied both to
                                      ' 676..679 and to 776..779.
                                      App.Device.Pm.Regs(672 + i) = CUShort(130 + i)
                                  Next
                              End Sub)
            App.TakeMessages()
            App.Run(Sub() App.Handle(App.Forms.Form1, "ButtonResetDarkCurrent_Click"))
            Dim Shown = App.TakeMessages()
            Assert.Equal({130, 131, 132, 133}, {Reg(676), Reg(677), Reg(678), Reg(679)})
            Assert.Equal({130, 131, 132, 133}, {Reg(776), Reg(777), Reg(778), Reg(779)})
            Assert.Equal(If(Power > 10, 2, 1), Shown.Count)
            ' The stored notice is always the last message, so any warning comes first.
            Assert.StartsWith("New dark current values stored in PM1000 registers.", Shown.Last())
        Next
    End Sub

    <Fact>
    Public Sub ModulationSettingsAndDepthBar()
        App.ConnectLan()
        Dim Depth As String = App.Run(Function()
                                          Dim Main = App.Forms.Form1
                                          ' Register 611 packs bit 15 for differential
                                          ' measurement, the depth times 1024 and the period:
                                          ' 32768 + 3072 + 5 = 35845.
                                          Main.NumericUpDownModulationPeriod.Value = 5
                                          Main.NumericUpDownModulationDepth.Value = 3
                                          Main.CheckBoxDifferentialMeas.Checked = True
                                          Main.NumericUpDownMeasDelay.Value = 200
                                          Main.TabControl1.SelectedIndex = 5
                                          Return Nothing
                                      End Function)
        App.Pump(300)
        Dim Bar As String = App.Run(Function()
                                        ' The tab at index 5 is shown for one pump before the
                                        ' depth label is read back on the first tab.
                                        App.Forms.Form1.TabControl1.SelectedIndex = 0
                                        Return App.Forms.Form1.LabelCurrentModulationDepth.Text
                                    End Function)
        Assert.Equal(&H8000 + 3 * 1024 + 5, Reg(611))
        Assert.Equal(200, Reg(610))
        ' The stand-in's light is not modulated: minimum and maximum power are the same.
        Assert.Equal("00.0 %", Bar.Replace(",", "."))
    End Sub

    <Fact>
    Public Sub OpticalSwitchesSetRegister942()
        App.ConnectLan()
        Dim Seen As New List(Of Integer)
        ' Switch 1 sets bit 0 and switch 2 bit 1, giving 1, 3, 2, 0; the last setting leaves both
        ' off.
        For Each Setting In {(True, False), (True, True), (False, True), (False, False)}
            App.Run(Sub()
                        App.Forms.Form1.CheckBoxSwitch1.Checked = Setting.Item1
                        App.Forms.Form1.CheckBoxSwitch2.Checked = Setting.Item2
                    End Sub)
            Seen.Add(Reg(942))
        Next
        Assert.Equal({1, 3, 2, 0}, Seen)
    End Sub

    <Fact>
    Public Sub LogFileFolderClearOpenAndAbout()
        App.ConnectLan()
        App.TakeMessages()
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               ' Directory index 1 puts the log into the current directory, under
                               ' a fixed file name.
                               Main.ToolStripLogFileDirectory.SelectedIndex = 1
                               Dim Path As String = IO.Path.GetFullPath(Main.LOGFILE_FULLPATHNAME)
                               App.Handle(Main, "ClearLogFileToolStripMenuItem_Click")
                               Dim Cleared As String = IO.File.ReadAllText(Path)
                               ' The file is deleted before opening it, so the open handler must
                               ' report that it does not exist.
                               IO.File.Delete(Path)
                               App.Handle(Main, "LogFileToolStripMenuItem_Click")
                               App.Handle(Main, "AboutToolStripMenuItem_Click")
                               Return New With {Path, Cleared, .About = App.Forms.InfoBox.LabelInfo.Text}
                           End Function)
        Assert.Equal(IO.Path.Combine(Environment.CurrentDirectory, "pm_gui_log_PM1000_04242.txt"), Seen.Path)
        Assert.StartsWith("Privaren PM_GUI" & vbCr & "Software Version", Seen.Cleared)
        Assert.Contains("Log File Does Not Exist", App.TakeMessages())
        Assert.Contains("Software Version 1.1.0.8", Seen.About)
    End Sub
End Class
