' Polls a device over USB or LAN on each timer tick, through Comm register reads and writes on
' DevPM. User settings held in GUI_ fields are written to the device when they differ from the PM_
' copies of what was last written, and changes reported by the device are copied back into both.
' The tick then refreshes the histogram windows, the trigger and modulation-depth gauges, the
' memory-block counters and the recording button, and saves recorded blocks to disk through
' Daten_laden_ts and FileIO.SaveData. A separately guarded section drives the sphere window
' SphereFr. It rewrites the 4x4 matrix held in registers 790 to 805 when Recal_Rotation asks for
' it, sends the sphere's 3x3 matrix and radius when SphereFr.NewG is set, and otherwise paints new
' points from live tiles, device memory or a file. Flags such as UpdateActive, Recal_Rotation,
' GUI_SDRAM_IsActive and NewG carry state from one tick to the next.
Imports D2XX_Unit_NET
Imports System.Runtime.InteropServices
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics
Imports System.IO
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings follow one pattern throughout: a GUI_ value that differs from its PM_ twin is
    ''' written to the device, and the PM_ twin is then set so that later ticks see no difference.
    ''' </summary>
    Private Sub UpdateTimer_Tick(sender As Object, e As EventArgs) Handles UpdateTimer.Tick
        ' Device work is skipped while a register transfer, a Mueller measurement or an earlier
        ' update is running. The sphere section further down sits outside this test and still runs
        ' on such ticks.
        ' A tick that runs inside a message box of an earlier tick leaves that tick's flag alone.
        Dim OwnsUpdate As Boolean = Not UpdateActive
        ' Either connection is enough, but all three activity flags must be clear. The And
        ' operator here evaluates every operand.
        If (DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN) And RegTransferActive = False And UpdateActive = False And MeasMuellerActive = False Then
            UpdateActive = True
            ' The timer is stopped here and started again at the end of the handler, so the next
            ' interval is counted from the end of this tick's register traffic and sleeps.
            UpdateTimer.Stop()
            Dim Word As UShort
            Dim HistClock_tmp As Integer
            Dim PowHistClock_tmp As Integer
            Dim CurrentBlock As Integer
            Dim CurrentBlockfull As Integer
            Dim CurBlock_tmp As Integer

            'Update Frequencyband
            Comm.ReadRegister(DevPM, 708, Word)
            ' In VB the shift binds tighter than And, so this tests bit 2 alone. A set bit hides
            ' the label and clears SensitivityModeEnabled, which the modulation-depth block uses
            ' later to pick its offset registers.
            If (Word >> 2 And 1) > 0 Then
                LabelSensitiveModeEn.Visible = False
                SensitivityModeEnabled = False
            Else
                LabelSensitiveModeEn.Visible = True
                SensitivityModeEnabled = True
            End If

            Comm.ReadRegister(DevPM, 578, Word)
            ' A pending GUI choice takes priority over what the device reports. It is written,
            ' recorded in PM_BandSel, and followed by a frequency refresh.
            If GUI_BandSel <> PM_BandSel Then
                Comm.WriteRegister(DevPM, 578, GUI_BandSel)
                PM_BandSel = GUI_BandSel
                ' Sleep blocks the UI thread for one second before UpdateFreq runs. The same pause
                ' is taken on both branches.
                Sleep(1000)
                UpdateFreq()
            ElseIf (Word And &H3) <> GUI_BandSel Then
                GUI_BandSel = Word And &H3
                PM_BandSel = GUI_BandSel
                Sleep(1000)
                UpdateFreq()
            End If
            'Update Frequency Modulation
            Comm.ReadRegister(DevPM, RegOptFrequency, Word)
            ' Same pattern as the band: a pending GUI frequency is written. If none is pending, a
            ' device value that differs from the GUI is copied into GUI_FreqSel and PM_FreqSel.
            If GUI_FreqSel <> PM_FreqSel Then
                Comm.WriteRegister(DevPM, RegOptFrequency, GUI_FreqSel)
                UpdateFreq()
            ElseIf Word <> GUI_FreqSel Then
                GUI_FreqSel = Word
                PM_FreqSel = Word
                UpdateFreq()
            End If

            If SpeedDistributionIsShown Then
                ' The histogram is refreshed at most once per second, and only while its form
                ' allows updates. SpeedLastUpdate moves only when a read actually happens.
                If System.TimeSpan.FromTicks(DateAndTime.Now.Ticks - SpeedLastUpdate.Ticks).TotalMilliseconds >= 1000 And Speed_Distribution_Form.Enable_Update = True Then
                    SpeedLastUpdate = DateAndTime.Now
                    Comm.ReadRegister(DevPM, 748, HistClock_tmp)
                    ' The low six bits give HistTau in the range 1 to 64, and the rest give the
                    ' divider. For example, 200 gives 200 mod 64 = 8, so tau is 9 and clkdiv is 3.
                    HistTau = ((HistClock_tmp Mod 64) + 1)
                    HistClkdiv = HistClock_tmp >> 6
                    Comm.ReadRegister(DevPM, 746, HistVexp)

                    Dim array_count As UInt16
                    Dim Array_value1 As Double
                    Dim Array_value2 As Double

                    ' VB array bounds are upper indices, so 1023 yields 1024 elements per array,
                    ' one per histogram bin.
                    array_count = 1023

                    Dim array_h(array_count) As UInt16
                    Dim array_m(array_count) As UInt16
                    Dim array_l(array_count) As UInt16
                    Dim array_h1(array_count) As UInt16
                    Dim array_m1(array_count) As UInt16
                    Dim array_l1(array_count) As UInt16

                    ' Each burst sets an address window through register 742 and reads 1024 words
                    ' from register 743. The three windows, starting at 0x8000, 0x4000 and 0x0,
                    ' deliver the high, middle and low 16 bits of every bin.
                    Comm.ReadRegisterBurst(DevPM, 742, &H8000, &H83FF, 743, array_h)
                    Comm.ReadRegisterBurst(DevPM, 742, &H4000, &H43FF, 743, array_m)
                    Comm.ReadRegisterBurst(DevPM, 742, &H0, &H3FF, 743, array_l)
                    ' The same three windows are read a second time into the *1 arrays, so each
                    ' bin has two independent samples.
                    Comm.ReadRegisterBurst(DevPM, 742, &H8000, &H83FF, 743, array_h1)
                    Comm.ReadRegisterBurst(DevPM, 742, &H4000, &H43FF, 743, array_m1)
                    Comm.ReadRegisterBurst(DevPM, 742, &H0, &H3FF, 743, array_l1)

                    For array_count = 0 To 1023
                        ' Three 16-bit words are combined into one 48-bit count as high*2^32 +
                        ' mid*2^16 + low. For example, words 1, 2 and 3 give 4294967296 + 131072 +
                        ' 3 = 4295098371.
                        Array_value1 = CDbl(array_h(array_count)) * 4294967296.0 + CDbl(array_m(array_count)) * 65536 + CDbl(array_l(array_count))
                        Array_value2 = CDbl(array_h1(array_count)) * 4294967296.0 + CDbl(array_m1(array_count)) * 65536 + CDbl(array_l1(array_count))
                        ' The larger of the two reads is kept per bin, so a bin that reads lower
                        ' in one pass does not lower the value shown.
                        HistDataArray(array_count) = Math.Max(Array_value1, Array_value2)
                    Next
                    ' HistUpdate is called only after all 1024 bins are stored in HistDataArray.
                    Speed_Distribution_Form.HistUpdate()
                End If
            End If

            If PowerDistributionIsShown Then
                If System.TimeSpan.FromTicks(DateAndTime.Now.Ticks - PowHistLastUpdate.Ticks).TotalMilliseconds >= 1000 And Power_Distribution_Form.Enable_Update = True Then
                    PowHistLastUpdate = DateAndTime.Now
                    Comm.ReadRegister(DevPM, 750, PowHistClock_tmp)
                    ' The same six-bit split as the speed histogram is applied, here to register
                    ' 750.
                    PowHistTau = PowHistClock_tmp Mod 64 + 1
                    PowHistClkdiv = PowHistClock_tmp >> 6
                    Comm.ReadRegister(DevPM, 749, PowHistClock_tmp)
                    ' Values of 60000 or more leave PowHistSel and PowHistSr unchanged. Otherwise
                    ' the low three bits give Sel (0 to 7) and the rest give Sr; for example, 43
                    ' gives Sel 3 and Sr 5.
                    If (PowHistClock_tmp < 60000) Then
                        PowHistSel = PowHistClock_tmp Mod 8
                        PowHistSr = PowHistClock_tmp >> 3
                    End If

                    Dim array_count As UInt16
                    Dim Array_value1 As Double
                    Dim Array_value2 As Double

                    array_count = 1023

                    Dim array_h(array_count) As UInt16
                    Dim array_m(array_count) As UInt16
                    Dim array_l(array_count) As UInt16
                    Dim array_h1(array_count) As UInt16
                    Dim array_m1(array_count) As UInt16
                    Dim array_l1(array_count) As UInt16

                    ' The power histogram uses the same address windows but reads through register
                    ' 741. Because the two passes are merged with Max, the order of the passes
                    ' does not change the result.
                    Comm.ReadRegisterBurst(DevPM, 742, &H8000, &H83FF, 741, array_h1)
                    Comm.ReadRegisterBurst(DevPM, 742, &H4000, &H43FF, 741, array_m1)
                    Comm.ReadRegisterBurst(DevPM, 742, &H0, &H3FF, 741, array_l1)

                    Comm.ReadRegisterBurst(DevPM, 742, &H8000, &H83FF, 741, array_h)
                    Comm.ReadRegisterBurst(DevPM, 742, &H4000, &H43FF, 741, array_m)
                    Comm.ReadRegisterBurst(DevPM, 742, &H0, &H3FF, 741, array_l)

                    For array_count = 0 To 1023
                        Array_value1 = CDbl(array_h1(array_count)) * 4294967296.0 + CDbl(array_m1(array_count)) * 65536 + CDbl(array_l1(array_count))
                        Array_value2 = CDbl(array_h(array_count)) * 4294967296.0 + CDbl(array_m(array_count)) * 65536 + CDbl(array_l(array_count))
                        PowHistDataArray(array_count) = Math.Max(Array_value1, Array_value2)
                    Next

                    Power_Distribution_Form.HistUpdate()
                End If
            End If

            'Update gating
            If Not (PM_IntGateTrigEnable = GUI_IntGateTrigEnable) Or Not (PM_IntGateTrigActiveLow = GUI_IntGateTrigActiveLow) Or Not (PM_PowGateTrigEnable = GUI_PowGateTrigEnable) Or Not (PM_PowGateTrigActiveLow = GUI_PowGateTrigActiveLow) Or Not (PM_ExtGateTrigEnable = GUI_ExtGateTrigEnable) Or Not (PM_ExtGateTrigActiveLow = GUI_ExtGateTrigActiveLow) Or Not (PM_InclDispToGating = GUI_InclDispToGating) Then
                ' Each flag is weighted by a power of two: bit 15 for including the display, bits
                ' 8 and 6 for power gating, bits 5 and 3 for external gating, and bits 2 and 0 for
                ' internal gating. All seven are written together in one register write.
                Comm.WriteRegister(DevPM, RegGateTrigIntExt, CUShort(GUI_InclDispToGating * 2 ^ 15 + GUI_PowGateTrigActiveLow * 2 ^ 8 + GUI_PowGateTrigEnable * 2 ^ 6 + GUI_ExtGateTrigActiveLow * 2 ^ 5 + GUI_ExtGateTrigEnable * 2 ^ 3 + GUI_IntGateTrigActiveLow * 2 ^ 2 + GUI_IntGateTrigEnable))
                ' All seven mirrors are updated after the single write, so a change to any one
                ' flag rewrites the whole register once.
                PM_IntGateTrigEnable = GUI_IntGateTrigEnable
                PM_IntGateTrigActiveLow = GUI_IntGateTrigActiveLow
                PM_PowGateTrigEnable = GUI_PowGateTrigEnable
                PM_PowGateTrigActiveLow = GUI_PowGateTrigActiveLow
                PM_ExtGateTrigEnable = GUI_ExtGateTrigEnable
                PM_ExtGateTrigActiveLow = GUI_ExtGateTrigActiveLow
                PM_InclDispToGating = GUI_InclDispToGating
            End If

            'Update normalization
            If PM_Normierung <> GUI_Normierung Then
                ' After the write, UpdateNormalizationLabel runs so the label reflects the value
                ' now in use.
                Comm.WriteRegister(DevPM, RegNormierung, CUShort(GUI_Normierung))
                PM_Normierung = GUI_Normierung
                UpdateNormalizationLabel()
            End If

            'Trigger signal
            If TabControl1.SelectedIndex = 2 Then
                Dim TriggerSignal As Integer
                Comm.ReadRegister(DevPM, RegTriggerSignal, TriggerSignal)
                ' The raw value is scaled by 65536 and square-rooted. For example, 16384 gives
                ' sqrt(0.25) = 0.5, shown by the % format as 50.0 % and as 50 on the bar.
                Dim TriggerLevel As Single = Math.Sqrt(TriggerSignal / 65536)
                ProgressBarTrigger.Maximum = 100
                ProgressBarTrigger.Value = TriggerLevel * 100
                Label_Current_Trigger_Signal.Text = Format(TriggerLevel, "00.0 %")
            End If

            'Modulation depth
            If TabControl1.SelectedIndex = 5 And TabControl1.TabPages(5).Enabled Then
                Dim PowerOffset(3) As UShort
                ' The four offset registers read depend on the mode found from register 708
                ' earlier in this tick: 776 to 779 in sensitive mode, 676 to 679 otherwise.
                If SensitivityModeEnabled Then
                    Comm.ReadRegister(DevPM, 776, PowerOffset(0))
                    Comm.ReadRegister(DevPM, 777, PowerOffset(1))
                    Comm.ReadRegister(DevPM, 778, PowerOffset(2))
                    Comm.ReadRegister(DevPM, 779, PowerOffset(3))
                Else
                    Comm.ReadRegister(DevPM, 676, PowerOffset(0))
                    Comm.ReadRegister(DevPM, 677, PowerOffset(1))
                    Comm.ReadRegister(DevPM, 678, PowerOffset(2))
                    Comm.ReadRegister(DevPM, 679, PowerOffset(3))
                End If
                ' The mean of the four offsets is subtracted from both the minimum and the maximum
                ' reading.
                Dim OffsetMean As Single = (PowerOffset(0) + PowerOffset(1) + PowerOffset(2) + PowerOffset(3)) / 4

                Dim PowerMin As Single
                Comm.ReadRegister(DevPM, 612, PowerMin)
                ' Clamping at zero keeps an offset larger than the reading from producing a
                ' negative power.
                PowerMin = PowerMin - OffsetMean
                PowerMin = Math.Max(0, PowerMin)

                Dim PowerMax As Single
                Comm.ReadRegister(DevPM, 613, PowerMax)
                PowerMax = PowerMax - OffsetMean
                PowerMax = Math.Max(0, PowerMax)

                Dim ModDepth As Single
                ' A zero maximum, including one clamped to zero, gives a depth of 0 and avoids
                ' dividing by zero.
                If PowerMax = 0 Then
                    ModDepth = 0
                Else
                    ' Depth is 1 - min/max, clamped to the range 0 to 1. For example, with an
                    ' offset of 100, a min of 600 and a max of 1100, the result is 1 - 500/1000 =
                    ' 0.5, shown as 50.0 %.
                    ModDepth = 1 - PowerMin / PowerMax
                    ModDepth = Math.Max(0, ModDepth)
                    ModDepth = Math.Min(1, ModDepth)
                End If
                LabelCurrentModulationDepth.Text = Format(ModDepth, "00.0 %")
                ProgressBarModulationDepth.Maximum = 100
                ProgressBarModulationDepth.Value = ModDepth * 100
            End If

            ' One register feeds two tests: the bits from 15 upward decide the label text here,
            ' and its low bits decide the recording state further down.
            Comm.ReadRegister(DevPM, RegSDRAMActive, CurrentBlockfull)
            CurrentBlock = CurrentBlockfull >> 15

            Comm.ReadRegister(DevPM, RegCurBlock, CurBlock_tmp)
            ' The device block counter wraps back to zero, so a reading smaller than the previous
            ' one counts as one completed round.
            If CurBlock_tmp < PM_CurBlock Then
                PM_CurBlock_Rounds += 1
            End If
            PM_CurBlock = CurBlock_tmp
            ' The running total is rounds * blocks-per-round + block. For example, with exponent
            ' 16 there are 2^10 = 1024 blocks per round, so 2 rounds and block 5 give 2053.
            PM_CurBlock_True = PM_CurBlock_Rounds * 2 ^ (26 - LastMeasMemoryExponent) + PM_CurBlock

            If CurrentBlock > 0 Then
                ' While the upper bits are set, the count shown is one higher and marked as
                ' waiting for transfer.
                Label_CurBlock.Text = Format(PM_CurBlock_True + 1, "000") & " Events recorded. Waiting for file transfer..."
            Else
                Label_CurBlock.Text = Format(PM_CurBlock_True, "000 Events recorded")
            End If
            ' The bar spans one round of blocks, so it shows PM_CurBlock, not the running total.
            ProgressBarMemory.Maximum = 2 ^ (26 - LastMeasMemoryExponent)
            ProgressBarMemory.Value = PM_CurBlock

            ' Auto save runs only while no register transfer or Mueller measurement is active. It
            ' works whenever the running total has moved past NextAutoTransferBlock, and saves at
            ' most one block per tick.
            If GUI_AutoSave And (Not (RegTransferActive Or MeasMuellerActive)) Then
                If Not (PM_CurBlock_True = NextAutoTransferBlock) Then

                    ' The file name is the stem, then NextAutoTransferBlock formatted with the
                    ' _Ev000 pattern, then the extension.
                    System_Filename = System_Filename_Rumpf & Format(NextAutoTransferBlock, "_Ev000") & System_Filename_Ext

                    ' Save index 0 saves data only, index 1 saves data and an index line, and
                    ' index 2 or higher writes only the index line, because the data load below
                    ' needs an index under 2 and the index line needs an index above 0.
                    If ComboBoxSaveIndexFile.SelectedIndex < 2 Then
                        UpdateTimer.Stop()
                        ' The running block number is reduced modulo blocks-per-round to give the
                        ' block's address in device memory.
                        Daten_laden_ts(NextAutoTransferBlock Mod (2 ^ (26 - GUI_Memory_Exponent)))
                        ' A cancelled transfer skips both the save and all bookkeeping below, so
                        ' NextAutoTransferBlock stays put and the same block is tried again on a
                        ' later tick.
                        If CancelTransfer = False Then
                            FileIO.SaveData(CurrentMemoryParameters)
                            Label_CurFile.Text = Format(NextAutoTransferBlock + 1, "000") & " Files saved."
                        End If

                        ' Starting the timer here lets ticks fire during the rest of this tick.
                        ' Those ticks skip the device block because UpdateActive is still set.
                        UpdateTimer.Start()

                        ProgressBarFile.Value = 0
                        ProgressBarTransfer.Value = 0


                    End If

                    If CancelTransfer = False Then

                        ' The same wrapped block number is written to register 594 once the block
                        ' has been handled.
                        Comm.WriteRegister(DevPM, 594, NextAutoTransferBlock Mod (2 ^ (26 - GUI_Memory_Exponent)))

                        Dim LogstringTimestamp As String
                        ' The key depends on the toolbar's timestamp choice: index 0 writes
                        ' Timestamp and any other index writes TimestampUTC. Both use millisecond
                        ' precision.
                        If ToolStripTimestamp.SelectedIndex = 0 Then
                            LogstringTimestamp = "Timestamp='"
                        Else
                            LogstringTimestamp = "TimestampUTC='"
                        End If
                        LogstringTimestamp = LogstringTimestamp & CurrentMemoryParameters.TimeStamp.ToString("yyyy/MM/dd HH:mm:ss.fff") & "';"
                        If ComboBoxSaveIndexFile.SelectedIndex > 0 Then
                            AddToLogFile(System_Filename_Path & "\" & System_Filename_File & "_index.txt", LogstringTimestamp & "   " & CurrentMemoryParameters.TriggerSourceString & "   FileName:'" & System_Filename & "';" & vbCr)
                        End If
                        ' Free space is checked on the drive that holds the file name just built.
                        Dim Drive As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(System_Filename)
                        Dim drivespace As Long = 0
                        Try
                            ' If reading free space throws, the exception is logged and drivespace
                            ' stays at 0. That counts as less than 1 GB, so auto save is switched
                            ' off.
                            drivespace = CStr(Drive.TotalFreeSpace)
                        Catch ex As Exception
                            AddToLogFile(LOGFILE_FULLPATHNAME, vbCr & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                            AddToLogFile(LOGFILE_FULLPATHNAME, ex.ToString & vbCr)
                        End Try
                        ' 1073741824 bytes is 2^30. Anything at or below it shows the warning once
                        ' and stops auto save, multiple events and automatic activation.
                        If (drivespace > 1073741824) Then
                            HDDSpaceLeft = 1
                        Else
                            HDDSpaceLeft = 0
                            MsgBox("Available disk space less than 1 GB.")
                        End If
                        If (HDDSpaceLeft = 0) Then
                            GUI_AutoActivate = False
                            CheckBox_MultipleEvents.Checked = False
                            GUI_AutoSave = False
                            ButtonStartSaving.Text = "Start Saving"
                            ButtonStartSaving.BackColor = System.Drawing.Color.Transparent
                        End If


                        ' The counters advance only after a block that was not cancelled.
                        NextAutoTransferBlock += 1
                        GUI_AutoSave_Counter += 1
                        ' Auto save stops once it has caught up with the device's current block,
                        ' or when exponent 26 leaves a single block per round. Either way,
                        ' recording must have ended.
                        If (NextAutoTransferBlock Mod (2 ^ (26 - GUI_Memory_Exponent)) = PM_CurBlock Or GUI_Memory_Exponent = 26) And GUI_SDRAM_IsActive = False Then
                            GUI_AutoSave = False
                            ButtonStartSaving.Text = "Start Saving"
                            ButtonStartSaving.BackColor = System.Drawing.Color.Transparent
                        End If
                    End If
                End If
            End If


            ' The full-block save item is enabled only once at least one block has been written in
            ' this round.
            If PM_CurBlock > 0 Then
                SaveDataFullMemoryBlocksToolStripMenuItem.Enabled = True
            Else
                SaveDataFullMemoryBlocksToolStripMenuItem.Enabled = False
            End If
            If PM_CurBlock > 0 Then
                ' The oscilloscope's block selector is capped at the current block of this round.
                Oscilloscope.NumericUpDown_MemoryBlock.Maximum = PM_CurBlock
                Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
            Else
                Oscilloscope.NumericUpDown_MemoryBlock.Enabled = False
            End If


            ' Mod 4 being 1 or 3 means bit 0 of the register is set, which this code treats as
            ' recording in progress. While recording, the scope controls are locked.
            If ((CurrentBlockfull Mod 4 = 1 Or CurrentBlockfull Mod 4 = 3)) Then
                GUI_SDRAM_IsActive = True
                Oscilloscope.GroupBoxScopeControls1.Enabled = False
                Oscilloscope.GroupBoxScopeControls2.Enabled = False
                If RecordingIsCancelled = False Then
                    Button_Activate_Int_Trigger.Text = "Stop Recording"
                    Button_Activate_Int_Trigger.BackColor = System.Drawing.Color.LightGreen
                End If

            Else
                ' Only the change from recording to idle is acted on. GUI_SDRAM_IsActive remembers
                ' the state from the previous tick, so this work runs once per finished recording.
                If (GUI_SDRAM_IsActive = True) Then

                    GUI_SDRAM_IsActive = False
                    Oscilloscope.GroupBoxScopeControls1.Enabled = True
                    Oscilloscope.GroupBoxScopeControls2.Enabled = True

                    ' Without auto save, a finished recording is loaded from block 0 into the
                    ' oscilloscope if it is open. With auto save, the save path above fetches the
                    ' blocks instead.
                    If Not GUI_AutoSave Then
                        If OscilloscopeIsShown = True Then
                            Oscilloscope.RadioButtonMemory.Checked = True
                            Daten_laden_ts(0)

                            If CancelTransfer = False Then
                                Oscilloscope.Button_Save_Data_Grid.Enabled = True
                                Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
                                Oscilloscope.LocalDataParameters = CurrentMemoryParameters
                                ' The zoom and centre follow the memory size. For example,
                                ' exponent 16 gives zoom level 9 and centre 2^15 = 32768, the
                                ' middle of 2^16 samples.
                                Oscilloscope.MemoryZoomLevel = 25 - CurrentMemoryParameters.MemoryExponent
                                Oscilloscope.MemoryDataCenter = 2 ^ (CurrentMemoryParameters.MemoryExponent - 1)
                                Oscilloscope.Data_Replot_zoom()
                            End If
                        End If
                        ' A sphere fed from device memory, not live and not from a file, is
                        ' cleared for redraw after a recording ends.
                        If ShowSphereFr Then
                            If SphereLive = False Then
                                If SphereFile = False Then
                                    SphereFr.NewG = True
                                End If
                            End If
                        End If
                    End If
                End If
                Button_Activate_Int_Trigger.Text = "Start Recording"
                Button_Activate_Int_Trigger.BackColor = System.Drawing.Color.Transparent
            End If
        End If

        ' The sphere window is disabled while a register transfer runs and re-enabled once neither
        ' a transfer nor a Mueller measurement is active.
        If ShowSphereFr Then
            If RegTransferActive Then SphereFr.Enabled = False
        End If
        If ShowSphereFr And Not (RegTransferActive Or MeasMuellerActive) Then
            SphereFr.Enabled = True

            If SphereFr.IsPaused = False Then
                ' A setting of 0 turns auto clear off. Otherwise the sphere is cleared each time
                ' whole seconds since the last clear reach the setting, and only while not paused.
                Dim SecsAutoClear As Integer = SphereFr.NumericUpDownAutoClear.Value
                If SecsAutoClear > 0 Then
                    Dim TimeNow As Date = DateAndTime.Now
                    If DateDiff(DateInterval.Second, TimeLastAutoClear, TimeNow) >= SecsAutoClear Then
                        SphereFr.NewG = True
                        TimeLastAutoClear = DateAndTime.Now
                    End If
                End If
            End If

            ' Recal_Rotation selects a one-shot edit of the 4x4 matrix in registers 790 to 805,
            ' and each case resets it to 0. In case 1 the matrix is replaced with a rotation that
            ' carries the current state onto the +S1 axis.
            If Recal_Rotation = 1 Then

                Dim NULdummyw As UInt16
                ' A nonzero value in register 557 flips the sign of S3 after normalisation.
                Comm.ReadRegister(DevPM, 557, NULdummyw)
                Dim evec, DOPv, n, axis, DOPr As DenseVector
                Dim G0rot As DenseMatrix

                Dim tempUint16_h As UInt16

                'Obtain the Stokes vector
                evec = New DenseVector(4)
                Comm.ReadRegister(DevPM, 536, tempUint16_h)
                ' Element 0 is zeroed before normalising, so the norm uses only S1 to S3. It is
                ' set to 1 afterwards to form a full Stokes vector.
                evec(0) = 0

                Comm.ReadRegister(DevPM, 540, tempUint16_h)
                ' Raw words map linearly onto the range -1 to 1: 32768 gives 0, 65535 gives about
                ' 1, and 0 gives -1.
                evec(1) = (tempUint16_h - 32768) / 32768

                Comm.ReadRegister(DevPM, 541, tempUint16_h)
                evec(2) = (tempUint16_h - 32768) / 32768

                Comm.ReadRegister(DevPM, 542, tempUint16_h)
                evec(3) = (tempUint16_h - 32768) / 32768

                'Normalize
                evec = evec / evec.Norm(2)
                evec(0) = 1

                If NULdummyw > 0 Then
                    evec(3) = -evec(3)
                End If

                'Obtain the G matrix
                G0rot = New DenseMatrix(4)
                ' The matrix is stored column by column, at 790 + 4*col + row, with scale 16384,
                ' so a word of 49152 reads as 1 and 32768 reads as 0.
                For col As Byte = 0 To 3
                    For row As Byte = 0 To 3
                        Comm.ReadRegister(DevPM, 790 + col * 4 + row, tempUint16_h)
                        G0rot(row, col) = (tempUint16_h - 32768) / (16384)
                    Next
                Next

                'Calculating the polarization state
                DOPv = New DenseVector(4)
                ' DOPv is the transpose of the stored matrix applied to the measured Stokes
                ' vector.
                DOPv = G0rot.Transpose.Multiply(evec)

                ' With s = (DOPv1, DOPv2, DOPv3), the vector (0, s3, -s2) is s x (1,0,0). It is
                ' the rotation axis that takes s onto +S1.
                n = New DenseVector({0, DOPv(3), -DOPv(2)})
                axis = n / n.Norm(2)

                'Calculating the radius
                DOPr = New DenseVector({DOPv(1) - 1, DOPv(2), DOPv(3)})

                ' |s - e1| is the chord between s and (1,0,0). A chord d spans the angle
                ' 2*asin(d/2); for example, s = (0,1,0) gives a chord of sqrt 2 and theta = pi/2.
                Dim theta As Double = 2 * Math.Asin(DOPr.Norm(2) / 2)

                Dim r1x As Double = axis(1)
                Dim r1y As Double = axis(2)

                ' R1 is a rotation by theta about an axis with no S1 component, (0, r1x, r1y),
                ' embedded in a 4x4 matrix that leaves S0 unchanged.
                Dim R1 As DenseMatrix = New DenseMatrix(4)

                R1(0, 0) = 1
                R1(0, 1) = 0
                R1(0, 2) = 0
                R1(0, 3) = 0

                R1(1, 0) = 0
                R1(1, 1) = Cos(theta)
                R1(1, 2) = -r1y * Sin(theta)
                R1(1, 3) = r1x * Sin(theta)

                R1(2, 0) = 0
                R1(2, 1) = r1y * Sin(theta)
                R1(2, 2) = (r1x) ^ 2 * (1 - Cos(theta)) + Cos(theta)
                R1(2, 3) = r1x * r1y * (1 - Cos(theta))

                R1(3, 0) = 0
                R1(3, 1) = -r1x * Sin(theta)
                R1(3, 2) = r1x * r1y * (1 - Cos(theta))
                R1(3, 3) = (r1y) ^ 2 * (1 - Cos(theta)) + Cos(theta)

                ' The matrix is encoded as word = value*16384 + 32768 in the same column-major
                ' layout. Only R1 is written; the matrix read earlier is not folded in.
                For col As Byte = 0 To 3
                    For row As Byte = 0 To 3
                        tempUint16_h = R1(row, col) * (16384) + 32768
                        Comm.WriteRegister(DevPM, 790 + col * 4 + row, tempUint16_h)
                    Next
                Next

                Recal_Rotation = 0
                SphereFr.NewG = True
            ElseIf Recal_Rotation = 4 Then
                Dim NULdummyw4 As UInt16
                Comm.ReadRegister(DevPM, 557, NULdummyw4)
                Dim evec4, DOPv4, n4, axis4, DOPr4 As DenseVector
                Dim G0rot4 As DenseMatrix

                Dim tempUint16_h4 As UInt16

                'Obtain the Stokes vector
                evec4 = New DenseVector(4)
                Comm.ReadRegister(DevPM, 536, tempUint16_h4)
                evec4(0) = 0

                Comm.ReadRegister(DevPM, 540, tempUint16_h4)
                evec4(1) = (tempUint16_h4 - 32768) / 32768

                Comm.ReadRegister(DevPM, 541, tempUint16_h4)
                evec4(2) = (tempUint16_h4 - 32768) / 32768

                Comm.ReadRegister(DevPM, 542, tempUint16_h4)
                evec4(3) = (tempUint16_h4 - 32768) / 32768

                'Normalize
                evec4 = evec4 / evec4.Norm(2)
                evec4(0) = 1

                If NULdummyw4 > 0 Then
                    evec4(3) = -evec4(3)
                End If

                'Obtain the G matrix
                G0rot4 = New DenseMatrix(4)

                For col4 As Byte = 0 To 3
                    For row4 As Byte = 0 To 3
                        Comm.ReadRegister(DevPM, 790 + col4 * 4 + row4, tempUint16_h4)
                        G0rot4(row4, col4) = (tempUint16_h4 - 32768) / (16384)
                    Next
                Next

                'Calculating the polarization state
                DOPv4 = New DenseVector(4)
                DOPv4 = G0rot4.Transpose.Multiply(evec4)

                n4 = New DenseVector({0, -DOPv4(3), DOPv4(2)})
                axis4 = n4 / n4.Norm(2)

                'Calculating the radius
                DOPr4 = New DenseVector({DOPv4(1) + 1, DOPv4(2), DOPv4(3)})

                ' theta4 is the angle between s and (-1,0,0), found from the chord |s + e1|.
                Dim theta4 As Double = 2 * Math.Asin(DOPr4.Norm(2) / 2)

                Dim r1x4 As Double = axis4(1)
                Dim r1y4 As Double = axis4(2)

                Dim R14 As DenseMatrix = New DenseMatrix(4)

                R14(0, 0) = 1
                R14(0, 1) = 0
                R14(0, 2) = 0
                R14(0, 3) = 0

                R14(1, 0) = 0
                R14(1, 1) = Cos(theta4)
                R14(1, 2) = -r1y4 * Sin(theta4)
                R14(1, 3) = r1x4 * Sin(theta4)

                R14(2, 0) = 0
                R14(2, 1) = r1y4 * Sin(theta4)
                R14(2, 2) = (r1x4) ^ 2 * (1 - Cos(theta4)) + Cos(theta4)
                R14(2, 3) = r1x4 * r1y4 * (1 - Cos(theta4))

                R14(3, 0) = 0
                R14(3, 1) = -r1x4 * Sin(theta4)
                R14(3, 2) = r1x4 * r1y4 * (1 - Cos(theta4))
                R14(3, 3) = (r1y4) ^ 2 * (1 - Cos(theta4)) + Cos(theta4)

                For col4 As Byte = 0 To 3
                    For row4 As Byte = 0 To 3
                        tempUint16_h4 = R14(row4, col4) * (16384) + 32768
                        Comm.WriteRegister(DevPM, 790 + col4 * 4 + row4, tempUint16_h4)
                    Next
                Next

                Recal_Rotation = 0
                SphereFr.NewG = True

            ElseIf Recal_Rotation = 2 Then
                Dim NULDummyR2 As UInt16
                Comm.ReadRegister(DevPM, 557, NULDummyR2)
                Dim evec2 As DenseVector
                Dim G0rot2 As DenseMatrix

                Dim tempUint16_h2 As UInt16

                'Obtain the Stokes vector
                evec2 = New DenseVector(4)
                Comm.ReadRegister(DevPM, 536, tempUint16_h2)
                evec2(0) = 0

                Comm.ReadRegister(DevPM, 540, tempUint16_h2)
                evec2(1) = (tempUint16_h2 - 32768) / 32768

                Comm.ReadRegister(DevPM, 541, tempUint16_h2)
                evec2(2) = (tempUint16_h2 - 32768) / 32768

                Comm.ReadRegister(DevPM, 542, tempUint16_h2)
                evec2(3) = (tempUint16_h2 - 32768) / 32768

                'Normalize
                evec2 = evec2 / evec2.Norm(2)
                evec2(0) = 1

                If NULDummyR2 > 0 Then
                    evec2(3) = -evec2(3)
                End If

                'Obtain the G matrix
                G0rot2 = New DenseMatrix(4)
                For col2 As Byte = 0 To 3
                    For row2 As Byte = 0 To 3
                        Comm.ReadRegister(DevPM, 790 + col2 * 4 + row2, tempUint16_h2)
                        G0rot2(row2, col2) = (tempUint16_h2 - 32768) / (16384)
                    Next
                Next

                Dim alpha As Double

                ' Atan returns a value between -pi/2 and pi/2. alpha is taken from the ratio
                ' -S3/S2 of the normalised, possibly sign-flipped vector.
                alpha = Math.Atan(-evec2(3) / evec2(2))

                Dim R2 As DenseMatrix = New DenseMatrix(4)

                R2(0, 0) = 1
                R2(0, 1) = 0
                R2(0, 2) = 0
                R2(0, 3) = 0

                R2(1, 0) = 0
                R2(1, 1) = 1
                R2(1, 2) = 0
                R2(1, 3) = 0

                R2(2, 0) = 0
                R2(2, 1) = 0
                R2(2, 2) = Cos(alpha)
                R2(2, 3) = -Sin(alpha)

                R2(3, 0) = 0
                R2(3, 1) = 0
                R2(3, 2) = Sin(alpha)
                R2(3, 3) = Cos(alpha)

                Dim R2G As DenseMatrix = New DenseMatrix(4)

                ' R2 is applied on the left, so the new matrix is R2 times the one read back. This
                ' is unlike case 1, which writes R1 alone.
                R2G = R2.Multiply(G0rot2)

                For col2 As Byte = 0 To 3
                    For row2 As Byte = 0 To 3
                        tempUint16_h2 = R2G(row2, col2) * (16384) + 32768
                        Comm.WriteRegister(DevPM, 790 + col2 * 4 + row2, tempUint16_h2)
                    Next
                Next

                Recal_Rotation = 0
                SphereFr.NewG = True
            ElseIf Recal_Rotation = 3 Then
                ' Case 3 resets the stored matrix to the identity.
                Dim R0G As DenseMatrix = New DenseMatrix(4)

                R0G(0, 0) = 1
                R0G(0, 1) = 0
                R0G(0, 2) = 0
                R0G(0, 3) = 0

                R0G(1, 0) = 0
                R0G(1, 1) = 1
                R0G(1, 2) = 0
                R0G(1, 3) = 0

                R0G(2, 0) = 0
                R0G(2, 1) = 0
                R0G(2, 2) = 1
                R0G(2, 3) = 0

                R0G(3, 0) = 0
                R0G(3, 1) = 0
                R0G(3, 2) = 0
                R0G(3, 3) = 1

                Dim tempUint16_RG As UInt16

                For col As Byte = 0 To 3
                    For row As Byte = 0 To 3
                        ' With this encoding, diagonal entries of 1 become 49152 and off-diagonal
                        ' zeros become 32768.
                        tempUint16_RG = R0G(row, col) * (16384) + 32768
                        Comm.WriteRegister(DevPM, 790 + col * 4 + row, tempUint16_RG)
                    Next
                Next

                Recal_Rotation = 0
                SphereFr.NewG = True
            End If

            ' A redraw request resets the memory-fill bookkeeping and sends the sphere geometry to
            ' the device before any new points are painted.
            If SphereFr.NewG = True Then
                SphereFr.NewG = False
                SphereFr.RedrawSphere()

                SphereFilledByMemory = False
                SphereFilledByMemoryFullDepth = False
                SphereFilledByMemoryFullDepthCounter = 0
                SphereFillCounter = 0

                ' The sphere radius is written to register 871 so that the device works at the
                ' same scale as the display.
                Comm.WriteRegister(DevPM, 871, SphereFr.radius)

                Dim Wert(8) As Integer
                ' GMat is scaled by 16384 and rounded. Row 0 is negated, and rows 1 and 2 keep
                ' their sign.
                Wert(0) = -Math.Round(SphereFr.GMat(0, 0) * 16384)
                Wert(1) = -Math.Round(SphereFr.GMat(0, 1) * 16384)
                Wert(2) = -Math.Round(SphereFr.GMat(0, 2) * 16384)
                Wert(3) = Math.Round(SphereFr.GMat(1, 0) * 16384)
                Wert(4) = Math.Round(SphereFr.GMat(1, 1) * 16384)
                Wert(5) = Math.Round(SphereFr.GMat(1, 2) * 16384)
                Wert(6) = Math.Round(SphereFr.GMat(2, 0) * 16384)
                Wert(7) = Math.Round(SphereFr.GMat(2, 1) * 16384)
                Wert(8) = Math.Round(SphereFr.GMat(2, 2) * 16384)
                Dim i As Integer
                For i = 0 To 8
                    ' Negative values are wrapped to 16-bit two's complement, so -16384 becomes
                    ' 49152 and fits CUShort.
                    If Wert(i) < 0 Then
                        Wert(i) = 2 ^ 16 + Wert(i)
                    End If
                Next

                ' Row 1 goes to 688-690, negated row 0 goes to 691-693, and row 2 goes to 694-696.
                Comm.WriteRegister(DevPM, 688, CUShort(Wert(3)))
                Comm.WriteRegister(DevPM, 689, CUShort(Wert(4)))
                Comm.WriteRegister(DevPM, 690, CUShort(Wert(5)))
                Comm.WriteRegister(DevPM, 691, CUShort(Wert(0)))
                Comm.WriteRegister(DevPM, 692, CUShort(Wert(1)))
                Comm.WriteRegister(DevPM, 693, CUShort(Wert(2)))
                Comm.WriteRegister(DevPM, 694, CUShort(Wert(6)))
                Comm.WriteRegister(DevPM, 695, CUShort(Wert(7)))
                Comm.WriteRegister(DevPM, 696, CUShort(Wert(8)))

                Dim OverlayBitmap As Bitmap
                OverlayBitmap = SphereFr.overlay
                Dim brect As New Rectangle(0, 0, OverlayBitmap.Width, OverlayBitmap.Height)
                Dim bdat As System.Drawing.Imaging.BitmapData
                ' The overlay is copied into a managed array, edited there and copied back before
                ' UnlockBits. This code assumes 4 bytes per pixel.
                bdat = OverlayBitmap.LockBits(brect, System.Drawing.Imaging.ImageLockMode.WriteOnly, OverlayBitmap.PixelFormat)
                Dim ptr As IntPtr = bdat.Scan0
                Dim count As Integer = Math.Abs(bdat.Stride) * OverlayBitmap.Height
                Dim rgbValues(count - 1) As Byte
                Marshal.Copy(ptr, rgbValues, 0, count)
                ' Setting every fourth byte, the alpha byte in a 32-bit ARGB layout, to zero makes
                ' the whole overlay transparent.
                For i = 0 To count / 4 - 1
                    rgbValues(i * 4 + 3) = 0
                Next
                Marshal.Copy(rgbValues, 0, ptr, rgbValues.Length)
                OverlayBitmap.UnlockBits(bdat)
                SphereFr.overlay = OverlayBitmap
                ' For a non-live sphere, the loading label stays visible until points arrive.
                If SphereLive Then
                    SphereFr.LabelLoading.Visible = False
                Else
                    SphereFr.LabelLoading.Text = "Loading..."
                    SphereFr.LabelLoading.Visible = True
                End If

                ' A file-backed sphere reloads its file on a later tick that is not a redraw.
                If SphereFile Then SphereLoadFile = True


            Else
                Dim buffer(4095) As Byte
                Dim y2 As Integer
                Dim rindex As Integer
                Dim yp2 As Integer
                Dim x2 As Integer
                Dim xp2 As Integer
                Dim byt1 As Integer
                Dim byt2, byt3 As Byte
                Dim buffer_index As Integer
                Dim i As Integer
                Dim SphereMemoryLastBarDump As Integer

                Dim ii As Integer
                Dim jj As Integer

                Dim SphereUpdate As Integer

                SphereUpdate = 0

                UpdateNormalizationLabel()

                ' The point source is chosen here: live tiles or device memory while connected and
                ' not showing a file, otherwise a file load when one is pending.
                If SphereFile = False And (DevPM.IsConnectedByUSB = True Or DevPM.IsConnectedByLAN = True) Then

                    If SphereFr.IsPaused = False Then
                        If SphereLive = True Then
                            If GUI_PowerExtraATE <> PM_PowerExtraATE Then
                                Comm.WriteRegister(DevPM, 704, GUI_PowerExtraATE)
                                PM_PowerExtraATE = GUI_PowerExtraATE
                            End If
                            ' UpdateBarsFr returns a bit mask of the tiles that have new data,
                            ' which the tile loop below reads.
                            SphereUpdate = UpdateBarsFr
                        Else
                            ' In memory mode, bit 5 of the returned dump value controls the
                            ' loading label.
                            SphereUpdate = UpdateBarsFrMemory(SphereMemoryLastBarDump)
                            If (SphereMemoryLastBarDump And 1 << 5) > 0 Then
                                SphereFr.LabelLoading.Visible = True
                            Else
                                SphereFr.LabelLoading.Visible = False
                            End If
                        End If
                    End If
                Else
                    If SphereLoadFile = True And System_Filename.Length > 0 Then

                        Dim startTime As DateTime = DateAndTime.Now
                        Daten_laden_FromFile()

                        Dim stopTime As DateTime = DateAndTime.Now
                        Dim elapsedTime As System.TimeSpan = System.TimeSpan.FromTicks(stopTime.Ticks - startTime.Ticks)
                        UpdateBarsFile()

                    End If
                End If

                Dim BitmapPoincEvent As Bitmap
                BitmapPoincEvent = SphereFr.output
                Dim BitmapRect As New Rectangle(0, 0, BitmapPoincEvent.Width, BitmapPoincEvent.Height)
                Dim procData As System.Drawing.Imaging.BitmapData
                ' The output bitmap is locked read-write. New points are added on top of the
                ' existing pixels, not drawn on a cleared image.
                procData = BitmapPoincEvent.LockBits(BitmapRect, System.Drawing.Imaging.ImageLockMode.ReadWrite, BitmapPoincEvent.PixelFormat)
                Dim proxPtr As IntPtr = procData.Scan0
                Dim imageSizeInByte As Integer = Math.Abs(procData.Stride) * BitmapPoincEvent.Height
                Dim imageBytesChannelData(imageSizeInByte - 1) As Byte
                Marshal.Copy(proxPtr, imageBytesChannelData, 0, imageSizeInByte)


                ' The radius and offsets are copied from SphereFr once, so every point below uses
                ' the same mapping.
                PoincRadius = SphereFr.radius
                PoincOffset.X = SphereFr.osx
                PoincOffset.Y = SphereFr.osy
                SphereFr.Label1.Text = String.Format("{0,6:#0.000}", PoincObjectSizeRad)

                ' The flag is cleared first, so the file is drawn once per load request.
                If SphereLoadFile = True And System_Filename.Length > 0 Then
                    SphereLoadFile = False

                    For i = 0 To CurrentFileParametersFile.DataMaxIndex - 1
                        Dim sstokes As New LinearAlgebra.Single.DenseVector(3)
                        ' Each file word is mapped to the range -1 to 1 and negated.
                        sstokes(0) = (CurrentFileParametersFile.Data3(i) - 32768) / (32768) * (-1) ' x = S3/S0
                        sstokes(1) = (CurrentFileParametersFile.Data2(i) - 32768) / (32768) * (-1) ' y = S2/S0
                        sstokes(2) = (CurrentFileParametersFile.Data4(i) - 32768) / (32768) * (-1) ' z = S1/S0

                        Dim sstokesg As New LinearAlgebra.Single.DenseVector(3)
                        ' The sphere's GMat rotates each point before projection, the same matrix
                        ' sent to registers 688 to 696.
                        sstokesg = SphereFR.GMat.Multiply(sstokes)

                        sstokesg(1) = -sstokesg(1)

                        Dim rDisc As Double
                        rDisc = sstokesg(1) ^ 2 + sstokesg(0) ^ 2
                        ' Points on or outside the unit disc are divided by the squared radius x^2
                        ' + y^2, not by the radius.
                        If rDisc >= 1 Then
                            sstokesg(0) = sstokesg(0) / rDisc
                            sstokesg(1) = sstokesg(1) / rDisc
                        End If
                        Dim PoincCoord As Point

                        ' Component 1 gives the pixel column and component 0 the row. Both are
                        ' clamped to the bitmap.
                        PoincCoord.X = Math.Max(0, Math.Min(sstokesg(1) * PoincRadius + PoincOffset.X, BitmapPoincEvent.Width - 1))
                        PoincCoord.Y = Math.Max(0, Math.Min(sstokesg(0) * PoincRadius + PoincOffset.Y, BitmapPoincEvent.Height - 1))

                        Dim position As Integer
                        ' The offset assumes rows of 4*Width bytes and is capped at Length-4, so
                        ' the three byte writes stay inside the array.
                        position = Math.Min(Math.Max(0, PoincCoord.Y * 4 * BitmapPoincEvent.Width + PoincCoord.X * 4), (imageBytesChannelData.Length - 4))
                        ' Bytes 0 to 2 are blue, green and red in memory order. Points with z <= 0
                        ' paint red, and points with z > 0 paint blue.
                        If sstokesg(2) <= 0 Then
                            imageBytesChannelData(position + 0) = 0
                            imageBytesChannelData(position + 1) = 0
                            imageBytesChannelData(position + 2) = 255
                        Else
                            ' Blue is written only if the pixel is not already pure red, so red
                            ' wins where both hemispheres land on one pixel.
                            If imageBytesChannelData(position + 2) < 255 Or imageBytesChannelData(position + 0) > 0 Then
                                imageBytesChannelData(position + 0) = 255
                                imageBytesChannelData(position + 1) = 0
                                imageBytesChannelData(position + 2) = 0
                            End If
                        End If
                    Next

                    SphereFr.LabelLoading.Visible = False
                End If

                If SphereFr.IsPaused = False Then
                    If SphereFile = False Then
                        ' Live data covers a 5x5 grid of 128x128 tiles, numbered 5*row + column
                        ' from 0 to 24. Only tiles whose bit is set in SphereUpdate are fetched.
                        For x1 As Integer = 0 To 4 Step 1
                            For x2 = 0 To 4 Step 1
                                rindex = 5 * x1 + x2
                                If 2 ^ rindex And SphereUpdate Then
                                    ' Each 4096-byte buffer holds 128 rows of 32 bytes. Each row
                                    ' is 16 byte pairs, and each pair covers 8 pixels.
                                    Comm.ReadRegisterFr(DevPM, rindex, buffer)

                                    For y2 = 0 To 127 Step 1
                                        yp2 = (128 * x1) + y2 + 1 - 320 + SphereFr.osy
                                        byt1 = 32 * y2

                                        xp2 = (128 * x2) - 320 + SphereFr.osx
                                        For jj = 0 To 15 Step 1

                                            byt2 = buffer(byt1)
                                            byt3 = buffer(byt1 + 1)

                                            ' The start is capped at Length-32 so that the 8
                                            ' pixels of 4 bytes written below stay inside the
                                            ' array.
                                            buffer_index = Math.Min(Math.Max(0, yp2 * BitmapPoincEvent.Width * 4 + xp2 * 4), (imageBytesChannelData.Length - 32))

                                            For ii = 0 To 7 Step 1
                                                ' Bits are taken least significant first. A set bit
                                                ' in the first byte paints red, which takes priority
                                                ' over a set bit in the second byte, which paints
                                                ' blue. A pixel with neither bit set is left
                                                ' unchanged.
                                                If (byt2 And 1) Then
                                                    imageBytesChannelData(buffer_index + 0) = 0
                                                    imageBytesChannelData(buffer_index + 1) = 0
                                                    imageBytesChannelData(buffer_index + 2) = 255
                                                ElseIf (byt3 And 1) Then
                                                    imageBytesChannelData(buffer_index + 0) = 255
                                                    imageBytesChannelData(buffer_index + 1) = 0
                                                    imageBytesChannelData(buffer_index + 2) = 0
                                                End If
                                                byt2 = byt2 >> 1
                                                byt3 = byt3 >> 1
                                                buffer_index += 4
                                            Next
                                            byt1 += 2
                                            xp2 += 8
                                        Next
                                    Next

                                End If
                            Next
                        Next
                    End If
                End If

                ' The edited bytes are copied back before UnlockBits, and the same bitmap object
                ' is then set back as the output.
                Marshal.Copy(imageBytesChannelData, 0, proxPtr, imageBytesChannelData.Length)
                BitmapPoincEvent.UnlockBits(procData)

                SphereFr.output = BitmapPoincEvent


                ' MeasObjectSize fills PoincObjectSizeRad and the start and end points used below,
                ' either for the extinction-ratio line or for a centring request.
                If SphereFr.CheckBoxPER.Checked = True Or SphereFr.ToCenter = 1 Then
                    MeasObjectSize(imageBytesChannelData, BitmapPoincEvent.Width, BitmapPoincEvent.Height)
                End If

                If SphereFr.CheckBoxPER.Checked = True Then
                    Dim PoincERdB As Single
                    ' For example, a size of 0.2 gives asin(0.1) of about 0.1002, half of that
                    ' tan-squared is about 0.00251, and the result is about -26.0 dB.
                    PoincERdB = 10 * Math.Log10((Math.Tan(0.5 * Math.Asin(PoincObjectSizeRad / 2))) ^ 2)
                    Dim P1V As Point = PoincObjectEnd
                    Dim P0V As Point = PoincObjectStart

                    Dim OverlayBitmap As Bitmap

                    OverlayBitmap = SphereFr.overlay
                    Dim brect As New Rectangle(0, 0, OverlayBitmap.Width, OverlayBitmap.Height)
                    Dim bdat As System.Drawing.Imaging.BitmapData
                    bdat = OverlayBitmap.LockBits(brect, System.Drawing.Imaging.ImageLockMode.WriteOnly, OverlayBitmap.PixelFormat)
                    Dim ptr As IntPtr = bdat.Scan0
                    Dim count As Integer = Math.Abs(bdat.Stride) * OverlayBitmap.Height
                    Dim rgbValues(count - 1) As Byte
                    Marshal.Copy(ptr, rgbValues, 0, count)

                    ' The line is drawn on the overlay between the measured start and end points,
                    ' after first making the whole overlay transparent.
                    Dim Vpx As Integer = P1V.X - P0V.X
                    Dim Vpy As Integer = P1V.Y - P0V.Y
                    Dim err As Integer = 0
                    Dim inc As Integer = P0V.X
                    Dim incy As Integer = P0V.Y
                    Dim pos As Integer
                    Dim pos2 As Integer
                    Dim pos3 As Integer

                    For i = 0 To count / 4 - 1
                        rgbValues(i * 4 + 3) = 0
                    Next
                    ' Objects of 0.05 or smaller get no line, which leaves the overlay fully
                    ' transparent.
                    If SphereFr.CheckBoxPER.Checked = True And PoincObjectSizeRad > 0.05 Then


                        ' Steps one pixel at a time along the longer axis from P0 to P1, rounding
                        ' the other coordinate. Each step paints three opaque grey pixels across
                        ' the line. A segment of zero length draws nothing.
                        While err = 0 And (Vpx <> 0 Or Vpy <> 0)

                            ' The longer axis is stepped so that consecutive pixels touch. The
                            ' first painted pixel is one step past P0.
                            If Math.Abs(Vpx) > Math.Abs(Vpy) Then
                                If inc = P1V.X Then
                                    err = -1
                                Else
                                    inc = inc + Math.Sign(Vpx)
                                    incy = P0V.Y + Math.Round((inc - P0V.X) * Vpy / Vpx)
                                End If

                                ' For a mostly horizontal line, pos2 and pos3 are the pixels above
                                ' and below, which makes the line three pixels thick.
                                pos = 4 * incy * OverlayBitmap.Width + 4 * inc
                                pos2 = 4 * (incy + 1) * OverlayBitmap.Width + 4 * inc
                                pos3 = 4 * (incy - 1) * OverlayBitmap.Width + 4 * inc

                            Else
                                If incy = P1V.Y Then
                                    err = -1
                                Else
                                    incy = incy + Math.Sign(Vpy)
                                    inc = P0V.X + Math.Round((incy - P0V.Y) * Vpx / Vpy)
                                End If
                                ' For a mostly vertical line, the neighbours are taken to the left
                                ' and right instead.
                                pos = 4 * incy * OverlayBitmap.Width + 4 * inc
                                pos2 = 4 * incy * OverlayBitmap.Width + 4 * (inc + 1)
                                pos3 = 4 * incy * OverlayBitmap.Width + 4 * (inc - 1)

                            End If

                            ' The pass that reaches P1 paints it again and sets err, which ends
                            ' the loop.
                            rgbValues(pos) = 100
                            rgbValues(pos + 1) = 100
                            rgbValues(pos + 2) = 100
                            rgbValues(pos + 3) = 255

                            rgbValues(pos2) = 100
                            rgbValues(pos2 + 1) = 100
                            rgbValues(pos2 + 2) = 100
                            rgbValues(pos2 + 3) = 255

                            rgbValues(pos3) = 100
                            rgbValues(pos3 + 1) = 100
                            rgbValues(pos3 + 2) = 100
                            rgbValues(pos3 + 3) = 255

                        End While
                    End If
                    Marshal.Copy(rgbValues, 0, ptr, rgbValues.Length)
                    OverlayBitmap.UnlockBits(bdat)
                    SphereFr.overlay = OverlayBitmap
                End If

                ' A centring request is used once. The midpoint of the measured start and stop
                ' Stokes vectors is normalised onto the unit sphere.
                If SphereFr.ToCenter > 0 Then
                    SphereFr.ToCenter = 0
                    Dim S_0() As Single = {0, 0, 0}
                    S_0(0) = (StartStokes(0) + StopStokes(0)) / 2
                    S_0(1) = (StartStokes(1) + StopStokes(1)) / 2
                    S_0(2) = (StartStokes(2) + StopStokes(2)) / 2
                    Dim NormS_0 As Single = Math.Sqrt(S_0(0) ^ 2 + S_0(1) ^ 2 + S_0(2) ^ 2)
                    S_0(0) = S_0(0) / NormS_0
                    S_0(1) = S_0(1) / NormS_0
                    S_0(2) = S_0(2) / NormS_0

                    ' normPP is the chord from S_0 to the pole (0,0,1), and th is the matching
                    ' angle. For example, S_0 = (1,0,0) gives a chord of sqrt 2 and th = pi/2.
                    Dim normPP As Single = Math.Sqrt(S_0(0) ^ 2 + S_0(1) ^ 2 + (1 - S_0(2)) ^ 2)
                    Dim th As Single = 2 * Math.Asin(normPP / 2)
                    Dim norm_p As Single = Math.Sqrt(S_0(0) ^ 2 + S_0(1) ^ 2)
                    ' For a point already on the pole axis, norm_p of 1 gives p = (0,0) instead of
                    ' dividing by zero.
                    If norm_p = 0 Then
                        norm_p = 1
                    End If
                    Dim p(1) As Single
                    p(0) = S_0(0) / norm_p
                    p(1) = S_0(1) / norm_p

                    ' (-p1, p0) is perpendicular to the point's direction in the x-y plane. It
                    ' serves as the axis for turning the point through th to the pole.
                    SphereFr.RotToCenter(-p(1), p(0), th)

                End If

            End If
            ' The window is refreshed on every tick in which the sphere is shown and no register
            ' transfer or Mueller measurement is active.
            SphereFr.DisplayUpdate()

        End If

        ' Runs on every tick, so the timer restarts even when the device block was skipped; the
        ' flag is cleared by the tick that found it clear.
        If OwnsUpdate Then UpdateActive = False

        UpdateTimer.Start()


    End Sub


End Class
