Imports PM1000

''' <summary>Recording to instrument memory, auto-save, save all blocks and the oscilloscope.</summary>
Public Class RecordingTests
    ''' <summary>200 samples: S1 for the first 100, then S2 (the SOP jump), a power dip at 150..159.</summary>
    Private Shared Sub SetJumpLight()
        App.SetLight(Enumerable.Range(0, 200).Select(Function(k) If(k < 100, "1 0 0 1 1000", If(k >= 150 And k < 160, "0 1 0 1 100", "0 1 0 1 1000"))).ToArray())
    End Sub

    ''' <summary>Sets the recording controls and trigger sources as a user would, then lets one tick pass.</summary>
    Private Shared Sub Prepare(ByVal Exponent As Integer, ByVal Events As Boolean, ByVal SopTrigger As Boolean, ByVal PowerTrigger As Boolean, Optional ByVal Multiple As Boolean = False)
        SetJumpLight()
        App.ConnectLan()
        ' The controls are set in one App.Run block, and the App.Pump after it lets them take
        ' effect before any caller starts recording or reads a register.
        App.Run(Sub()
                    Dim Main = App.Forms.Form1
                    ' Both buttons toggle their state, so each one is clicked only when an earlier
                    ' test left it on; this brings auto-save and recording back to idle without
                    ' ever switching them on.
                    If Main.GUI_AutoSave Then App.Handle(Main, "ButtonStartSaving_Click")
                    If Main.GUI_SDRAM_IsActive Then App.Handle(Main, "Button_Activate_Int_Trigger_Click")
                    Main.CheckBoxAutoPowerLeftShift.Checked = False
                    Main.NumBox_PowerLeftShift.Value = 5
                    Main.ComboBoxNormalization.SelectedIndex = 1
                    Main.NumBox_ATE.Value = 10
                    Main.Numbox_Memory_Exponent.Value = Exponent
                    Main.CheckBoxTriggerEvent.Checked = Events
                    Main.CheckBox_MultipleEvents.Checked = Multiple
                    ' Each trigger source is a pair of radio buttons, and both members are set
                    ' explicitly so that exactly one in each pair ends checked whatever the form
                    ' held before; with both sources off, event recording refuses to start (see
                    ' EventRecordingWithoutATriggerSourceWarns).
                    Main.RadioButtonIntGateTrig0.Checked = Not SopTrigger
                    Main.RadioButtonIntGateTrig1.Checked = SopTrigger
                    Main.RadioButtonPowGateTrig0.Checked = Not PowerTrigger
                    Main.RadioButtonPowGateTrig1.Checked = PowerTrigger
                    ' The reference SOP "1;0;0" matches the light's first 100 samples, so with
                    ' threshold 0.5 it is the jump at sample 100 that the SOP trigger reacts to.
                    Main.Numbox_Trigger_Threshold.Value = 0.5D
                    Main.ComboBox_Reference_SOP.Text = "1;0;0"
                    App.Handle(Main, "Button_Set_Reference_SOP_Click")
                    ' The 500 threshold lies between the light's normal 1000 and its 100 dip, so
                    ' the power trigger fires on the dip at 150..159; the recorded source then
                    ' reads "POW 500 uW".
                    Main.RadioButtonPowThresh.Checked = True
                    Main.NumBox_PowTarget.Value = 1000
                    Main.NumBox_PowThreshold.Value = 500
                End Sub)
        App.Pump(300)
    End Sub

    ''' <summary>
    ''' Starts a recording with the toggle button and blocks until the form reports it inactive,
    ''' that is, until the recording has ended by itself; it expects recording to be idle
    ''' beforehand, which Prepare ensures, or the click would stop it instead.
    ''' </summary>
    Private Shared Sub Record()
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.WaitUntil(Function() Not App.Forms.Form1.GUI_SDRAM_IsActive)
    End Sub

    ''' <summary>
    ''' Closing happens only when the oscilloscope is shown, so ShowScope(False) can be called
    ''' whatever state the scope is in.
    ''' </summary>
    Private Shared Sub ShowScope(ByVal Shown As Boolean)
        App.Run(Sub()
                    If Shown Then
                        App.Handle(App.Forms.Form1, "Button_ShowOscilloscope_Click")
                    ElseIf App.Forms.Form1.OscilloscopeIsShown Then
                        App.Forms.Oscilloscope.Close()
                    End If
                End Sub)
    End Sub

    <Fact>
    Public Sub ContinuousRecordingAutoSavesEachCompletedBlockContinuingTheLight()
        ' Events off means continuous recording; exponent 10 gives blocks of 2^10 = 1024 samples,
        ' the figure the continuity check below relies on.
        Prepare(10, False, False, False)
        ' A fresh folder named by a GUID ("N" gives 32 hex digits, no dashes) keeps the file
        ' counts below free of files from other runs.
        Dim Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' The saving handler takes its file name from the next queued answer; the blocks are then
        ' written as cont_Ev000.bin, cont_Ev001.bin and so on.
        App.FileAnswers.Enqueue(IO.Path.Combine(Folder, "cont.bin"))
        App.Run(Sub()
                    ' Recording and auto-save are started in the same App.Run call, one right
                    ' after the other.
                    App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click")
                    App.Handle(App.Forms.Form1, "ButtonStartSaving_Click")
                End Sub)
        ' Half a second of pumping lets several blocks complete; the count is later required to be
        ' at least 2 so the continuity loop has a pair to compare.
        App.Pump(500)
        ' The second toggle stops recording; the wait, with the longer limit of 60, ends when the
        ' saving button has fallen back to "Start Saving" on its own.
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.WaitUntil(Function() App.Forms.Form1.ButtonStartSaving.Text = "Start Saving", 60)
        ' The block count is read from device register 590, and the test expects exactly that many
        ' files.
        Dim Blocks As Integer = App.Device.Pm.Read(590)
        ' Format(k, "_Ev000") pads the index to three digits, e.g. k = 12 gives cont_Ev012.bin;
        ' each file is loaded through the form, and only its first 1023 values per channel are
        ' kept, matching the 1022 DataMaxIndex a loaded file reports.
        Dim Files = Enumerable.Range(0, Blocks).Select(Function(k) App.Run(Function()
                                                                              Dim Main = App.Forms.Form1
                                                                              Main.System_Filename = IO.Path.Combine(Folder, "cont" & Format(k, "_Ev000") & ".bin")
                                                                              Main.Daten_laden_FromFile()
                                                                              Return {Main.CurrentFileParametersFile.Data1.Take(1023).ToArray(), Main.CurrentFileParametersFile.Data2.Take(1023).ToArray()}
                                                                          End Function)).ToList()
        Dim Seen = App.Run(Function() New With {.SaveAll = App.Forms.Form1.SaveDataFullMemoryBlocksToolStripMenuItem.Enabled,
                                                .Button = App.Forms.Form1.Button_Activate_Int_Trigger.Text})
        Assert.InRange(Blocks, 2, 200)
        Assert.Equal(Blocks, IO.Directory.GetFiles(Folder, "cont_Ev*.bin").Length)
        ' A 1024-sample block spans more than one full 200-sample cycle of the light, so both
        ' power levels (32000 and a tenth of it, like 1000 and 100) and both SOP states appear;
        ' OrderBy makes the comparison independent of where the jump falls.
        Assert.Equal({3200US, 32000US}, Files(0)(0).Distinct().OrderBy(Function(v) v))
        Assert.Equal({32768US, 65535US}, Files(0)(1).Distinct().OrderBy(Function(v) v))
        ' Block k + 1 goes on 1024 samples after block k starts, 24 samples on in the light's 200.
        For k As Integer = 0 To Blocks - 2
            ' Skipping 24 leaves 1023 - 24 = 999 values, which must equal the next file's first
            ' 999, because 1024 = 5 * 200 + 24; any sample lost or repeated between blocks would
            ' shift the pattern and fail here.
            Assert.Equal(Files(k)(0).Skip(24), Files(k + 1)(0).Take(999))
            Assert.Equal(Files(k)(1).Skip(24), Files(k + 1)(1).Take(999))
        Next
        Assert.True(Seen.SaveAll)
        Assert.Equal("Start Recording", Seen.Button)
    End Sub

    <Fact>
    Public Sub EventRecordingPutsTheSopJumpOrPowerDipAtThePreTriggerPoint()
        ' Each pass enables exactly one source: the SOP trigger when Sop is True, otherwise the
        ' power trigger.
        For Each Sop As Boolean In {True, False}
            Prepare(10, True, Sop, Not Sop)
            ShowScope(True)
            Record()
            Dim Seen = App.Run(Function()
                                   Dim Main = App.Forms.Form1, Memory = Main.CurrentMemoryParameters
                                   ' With 1024-sample blocks the trigger sits at index 512, so 511
                                   ' is the last sample before the event and 512 the first at it.
                                   Return New With {.Before = {Memory.Data1(511), Memory.Data2(511)}, .At = {Memory.Data1(512), Memory.Data2(512)},
                                                    .Source = Memory.TriggerSourceString, .Label = Main.Label_CurBlock.Text,
                                                    .Delay = (Memory.TimeStamp - New DateTime(PM1000.My.MySettings.Default.LastTriggerTimeStamp)).TotalMilliseconds}
                               End Function)
            ShowScope(False)
            ' The event count is shown with three digits; exactly one event is expected because
            ' recording stopped on its own after the first.
            Assert.Equal("001 Events recorded", Seen.Label)
            If Sop Then
                ' SOP trigger: power stays 32000 while channel 2 falls from 65535 to 32768, so the
                ' jump at light sample 100 lies exactly between indices 511 and 512.
                Assert.Equal({32000US, 65535US}, Seen.Before)
                Assert.Equal({32000US, 32768US}, Seen.At)
                Assert.StartsWith("TriggerSource='SOP", Seen.Source)
            Else
                ' Power trigger: channel 2 already holds the second state, and channel 1 drops
                ' from 32000 to 3200, the dip at light sample 150.
                Assert.Equal({32000US, 32768US}, Seen.Before)
                Assert.Equal({3200US, 32768US}, Seen.At)
                Assert.Equal("TriggerSource='POW 500 uW';", Seen.Source)
            End If
            ' The marker's time stamp: the trigger's distance from the start, 10.24 µs a sample (ATE 10).
            Assert.InRange(Seen.Delay, 0, 200 * 0.01024 + 1)
        Next
    End Sub

    <Fact>
    Public Sub MultipleEventsStopAfterTheSetCountAndStopRecordingStops()
        ' Exponent 24 together with multiple events; the recording stops on its own once four
        ' events have been counted.
        Prepare(24, True, True, False, Multiple:=True)
        ShowScope(False)
        Record()
        Dim Label As String = App.Run(Function() App.Forms.Form1.Label_CurBlock.Text)
        Assert.Equal("004 Events recorded", Label)
        ' The first click starts recording again and the second stops it, so the stop path is
        ' exercised without waiting for another count.
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.WaitUntil(Function() Not App.Forms.Form1.GUI_SDRAM_IsActive)
        ' Exponent 10 is put back, because the other tests that share this form, Prepare among
        ' them, work with 1024-sample blocks.
        App.Run(Sub() App.Forms.Form1.Numbox_Memory_Exponent.Value = 10)
    End Sub

    <Fact>
    Public Sub EventRecordingWithoutATriggerSourceWarns()
        ' Events on with both trigger sources off.
        Prepare(10, True, False, False)
        ' Messages from earlier steps are drained so the assertion below only sees those raised by
        ' this click.
        App.TakeMessages()
        Dim Started = App.Run(Function()
                                  App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click")
                                  ' The state is captured in the same call as the click, so it
                                  ' shows what the handler left behind.
                                  Return New With {.Active = App.Forms.Form1.GUI_SDRAM_IsActive, .Scope = App.Forms.Oscilloscope.GroupBoxScopeControls1.Enabled}
                              End Function)
        App.Pump(300)
        Assert.Contains("Warning: For event recording at least one trigger source must be selected in the 'Triggering/Gating' tab.", App.TakeMessages())
        ' Register 584 must not have been set to 1, so nothing reached the device.
        Assert.False(App.Device.Pm.Read(584) = 1)
        Assert.False(Started.Active)
        Assert.True(Started.Scope)
    End Sub

    <Fact>
    Public Sub AutoSaveWritesEachEventWithHeaderIndexAndSubfolder()
        Dim Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' An empty answer acts like a cancelled dialog: saving must not start, which the next line
        ' checks.
        App.FileAnswers.Enqueue("")
        App.Run(Sub() App.Handle(App.Forms.Form1, "ButtonStartSaving_Click"))
        Assert.False(App.Run(Function() App.Forms.Form1.ButtonStartSaving.Text = "Stop Saving"))
        ' Two passes: .bin with index file and subfolders selected at index 1, and .txt with both
        ' at index 0.
        For Each Extension As String In {".bin", ".txt"}
            Dim Text As Boolean = Extension = ".txt"
            Prepare(10, True, True, False)
            App.Run(Sub()
                        Dim Main = App.Forms.Form1
                        Main.ComboBoxBinary.SelectedIndex = If(Text, 1, 0)
                        Main.ComboBoxSaveIndexFile.SelectedIndex = If(Text, 0, 1)
                        Main.ToolStripComboBoxSubDirs.SelectedIndex = If(Text, 0, 1)
                    End Sub)
            App.FileAnswers.Enqueue(IO.Path.Combine(Folder, "run" & Extension))
            App.Run(Sub() App.Handle(App.Forms.Form1, "ButtonStartSaving_Click"))
            Record()
            App.WaitUntil(Function() App.Forms.Form1.Label_CurFile.Text = "001 Files saved.")
            ' In the binary pass files go into the run000 subfolder; in the text pass Path.Combine
            ' skips the empty segment, giving Folder\run_Ev000.txt.
            Dim Saved As String = IO.Path.Combine(Folder, If(Text, "", "run000"), "run_Ev000" & Extension)
            Dim Seen = App.Run(Function()
                                   Dim Main = App.Forms.Form1
                                   Dim Recorded = Main.CurrentMemoryParameters
                                   Main.System_Filename = Saved
                                   Main.Daten_laden_FromFile()
                                   Dim Read = Main.CurrentFileParametersFile
                                   ' The first 1023 values per channel of the file must match the
                                   ' block still held in memory, and the time stamp must survive
                                   ' the save.
                                   Return New With {.Same = Read.Data1.Take(1023).SequenceEqual(Recorded.Data1.Take(1023)) And
                                                            Read.Data2.Take(1023).SequenceEqual(Recorded.Data2.Take(1023)),
                                                    .Stamp = Read.TimeStampString, .Expected = Recorded.TimeStampString,
                                                    .Saving = Main.ButtonStartSaving.Text}
                               End Function)
            Assert.True(Seen.Same, Extension)
            Assert.Equal(Seen.Expected, Seen.Stamp)
            Assert.Equal("Stop Saving", Seen.Saving)
            ' Saving is stopped before the index file is read, and so that the next pass's click
            ' starts it again.
            App.Run(Sub() App.Handle(App.Forms.Form1, "ButtonStartSaving_Click"))
            ' The index file is checked only in the binary pass, the one with it switched on; the
            ' Replace calls turn "/" into "\" so the expected name matches the backslash form the
            ' file holds.
            If Not Text Then Assert.Contains("FileName:'" & Saved.Replace(Folder & "/", Folder & "\").Replace("run000/", "run000\") & "'", IO.File.ReadAllText(IO.Path.Combine(Folder, "run_index.txt")))
        Next
        ' The three save options go back to index 0 for the later tests on the shared form.
        App.Run(Sub()
                    App.Forms.Form1.ComboBoxBinary.SelectedIndex = 0
                    App.Forms.Form1.ComboBoxSaveIndexFile.SelectedIndex = 0
                    App.Forms.Form1.ToolStripComboBoxSubDirs.SelectedIndex = 0
                End Sub)
    End Sub

    <Fact>
    Public Sub SaveAllBlocksWritesOneFilePerRecordedBlock()
        Prepare(10, True, True, False)
        Record()
        Dim Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        App.FileAnswers.Enqueue(IO.Path.Combine(Folder, "all.bin"))
        App.Run(Sub() App.Handle(App.Forms.Form1, "SaveDataFullMemoryBlocksToolStripMenuItem_Click"))
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "all_Ev000.bin")))
        ' 512 + 8 * 1023 = 8696 bytes, the length of one file holding a block of 1023 samples.
        Assert.Equal(512 + 8 * 1023, New IO.FileInfo(IO.Path.Combine(Folder, "all_Ev000.bin")).Length)
    End Sub
    <Fact>
    Public Sub OscilloscopeShowsBlocksAndFilesZoomsShiftsSwitchesAndSaves()
        ' Multiple events with the scope open; the wait below stops recording once two blocks
        ' exist.
        Prepare(10, True, True, False, Multiple:=True)
        ShowScope(True)
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.WaitUntil(Function() App.Forms.Form1.Label_CurBlock.Text.StartsWith("002"))
        App.Run(Sub() App.Handle(App.Forms.Form1, "Button_Activate_Int_Trigger_Click"))
        App.WaitUntil(Function() Not App.Forms.Form1.GUI_SDRAM_IsActive)
        Dim Saved As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bin")
        Dim Steady As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bin")
        ' Two answers for the same path: the first serves Save Data Grid, the second Load Data.
        App.FileAnswers.Enqueue(Saved)
        App.FileAnswers.Enqueue(Saved)
        Dim Seen = App.Run(Function()
                               Dim Scope = App.Forms.Oscilloscope, Main = App.Forms.Form1
                               ' Selecting block 2 loads it into the scope; its channel 2 jumps
                               ' from 65535 to 32768 between 511 and 512, like block 1.
                               Scope.NumericUpDown_MemoryBlock.Value = 2
                               Dim Block = {Scope.LocalDataParameters.Data2(511), Scope.LocalDataParameters.Data2(512)}
                               ' Zoom in gives 16, one shift right moves the centre from 512 to
                               ' 576, and two zoom-outs give 15, not 14, so zooming out stops at
                               ' 15.
                               App.Handle(Scope, "ButtonZoomIn_Click")
                               Dim ZoomedIn As Integer = Scope.MemoryZoomLevel
                               App.Handle(Scope, "ButtonShiftRight_Click")
                               Dim Shifted As Integer = Scope.MemoryDataCenter
                               App.Handle(Scope, "ButtonZoomOut_Click")
                               App.Handle(Scope, "ButtonZoomOut_Click")
                               Dim ZoomedOut As Integer = Scope.MemoryZoomLevel
                               ' Curve index 1 switches the label to the speed curve; index 0 is
                               ' restored before saving.
                               Scope.ComboBoxBlackCurve.SelectedIndex = 1
                               Dim Curve As String = Scope.LabelPower.Text
                               Scope.ComboBoxBlackCurve.SelectedIndex = 0
                               App.Handle(Scope, "Button_Save_Data_Grid_Click")
                               Dim SavedLabel As String = Main.Label_CurFile.Text
                               App.Handle(Scope, "Button_Load_Data_Click")
                               ' After loading, the scope must be showing the form's file data,
                               ' and that file must equal the recorded block it was saved from.
                               Dim FromFile = Scope.LocalDataParameters Is Main.CurrentFileParametersFile AndAlso
                                              Main.CurrentFileParametersFile.Data2.Take(1023).SequenceEqual(Main.CurrentMemoryParameters.Data2.Take(1023))
                               ' A steady SOP has no speed: the speed curve of such a file.
                               App.SaveSteadyFile(Steady, 65535, 32768, 32768)
                               ' A third answer supplies the steady file to the next load.
                               App.FileAnswers.Enqueue(Steady)
                               App.Handle(Scope, "Button_Load_Data_Click")
                               Scope.ComboBoxBlackCurve.SelectedIndex = 1
                               Dim StillCurve As String = Scope.LabelPower.Text
                               Scope.ComboBoxBlackCurve.SelectedIndex = 0
                               ' Zoom to fit returns level 15 centred at 512 on a steady file.
                               App.Handle(Scope, "ButtonZoomFit_Click")
                               Dim Fit = {Scope.MemoryZoomLevel, Scope.MemoryDataCenter}
                               ' The scope is switched back to memory data before it closes.
                               Scope.RadioButtonMemory.Checked = True
                               Scope.Close()
                               Return New With {Block, ZoomedIn, Shifted, ZoomedOut, Curve, SavedLabel, FromFile, Fit, StillCurve}
                           End Function)
        Assert.Equal({65535US, 32768US}, Seen.Block)
        Assert.Equal(16, Seen.ZoomedIn)
        Assert.Equal(512 + 64, Seen.Shifted)
        Assert.Equal(15, Seen.ZoomedOut)
        Assert.StartsWith("Speed /", Seen.Curve)
        Assert.Equal("001 Files saved.", Seen.SavedLabel)
        Assert.True(Seen.FromFile)
        Assert.Equal({15, 512}, Seen.Fit)
        ' Replacing "," with "." keeps the check independent of the culture's decimal separator.
        Assert.Equal("Speed / 0.00 rad/s", Seen.StillCurve.Replace(",", "."))
    End Sub

    <Fact>
    Public Sub SavedBinaryAndTextFilesReadBackWithTheirHeader()
        ' Only file writing and reading are used, so the app is started without connecting to the
        ' device.
        App.Start()
        For Each Extension As String In {".bin", ".txt"}
            Dim Read = App.Run(Function()
                                   Dim Main = App.Forms.Form1
                                   ' Each header field gets a different small value so that a
                                   ' field written to the wrong place shows up.
                                   Dim Written As New FileParams With {.ATE = 7, .MemoryExponent = 10, .PowerLeftShift = 3, .Data1PowerDOP = 1,
                                                                       .TimeStampString = "2026/12/14 10:00:00.125"}
                                   ' Data1 rises 0..1023 and Data4 falls from 65535, so every
                                   ' index differs and a swapped or shifted channel fails the
                                   ' checks; only the first 1023 values are compared, since
                                   ' DataMaxIndex reads back as 1022.
                                   For i As Integer = 0 To 1023
                                       Written.Data1(i) = CUShort(i)
                                       Written.Data4(i) = CUShort(65535 - i)
                                   Next
                                   Main.System_Filename = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & Extension)
                                   ' A Stop Saving before leaves CancelTransfer set until the next transfer clears it.
                                   Main.CancelTransfer = False
                                   Main.FileIO.SaveData(Written)
                                   Main.Daten_laden_FromFile()
                                   Return Main.CurrentFileParametersFile
                               End Function)
            ' Which format is written and read back follows the extension alone.
            Assert.Equal(Extension = ".bin", Read.IsBinary)
            Assert.Equal({7, 10, 3, 1}, {Read.ATE, Read.MemoryExponent, Read.PowerLeftShift, Read.Data1PowerDOP})
            Assert.Equal("2026/12/14 10:00:00.125", Read.TimeStampString)
            Assert.Equal(1022, Read.DataMaxIndex)
            Assert.Equal(Enumerable.Range(0, 1023).Select(Function(i) CUShort(i)), Read.Data1.Take(1023))
            Assert.Equal(Enumerable.Range(0, 1023).Select(Function(i) CUShort(65535 - i)), Read.Data4.Take(1023))
        Next
    End Sub
End Class
