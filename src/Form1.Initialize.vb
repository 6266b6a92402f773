' Reads the identity, firmware version and settings of the connected device through Comm register
' reads and writes, and copies them into this form's fields, its controls and those of the
' SphereFR, Oscilloscope and distribution forms. DeviceFirmwareVersion is read early and then
' decides which features are flagged as supported and which controls are enabled, so later steps
' depend on flags set earlier: GroupBoxDispGating.Enabled, FlexibleBNCDelay and
' SupportsPowerEvents are each tested further down. Many settings are kept as a PM_ value decoded
' from a register and a GUI_ value that starts equal to it. The device name, serial number,
' firmware string and detected options are appended to InfoString. A bulk transfer test runs at
' the end.
Imports MathNet.Numerics.IntegralTransforms
Imports MathNet.Numerics
Imports System.IO

Partial Public Class Form1
    Inherits Form

    Public Sub GUI_Initialize()

        ' Set first and cleared only as the final step, so it reads True while every control below
        ' is being assigned.
        Me.GUI_Initialize_Active = True

        Comm.WriteRegister(DevPM, 512, 0)
        Dim DevName As String = ""
        Dim DevNameRegister, DevSN, SopOrientationFlip, DevOptions As Integer
        Dim FW_Version_String As String
        Dim DevOptions16 As UShort
        Dim x, y As Integer
        Dim ReadRegisterValue As UShort
        Dim BncDelayTauInt As Integer
        Dim BncDelayClkExp As Byte
        Dim TriggerThresholdValue, RefSopDelayedValue As Integer

        'Reading device identifier
        For RegOffset = 0 To 15
            ' Walks registers 671 down to 656 and prepends both bytes of each, high byte ahead of
            ' low byte. The final 32-character string therefore starts with the high byte of
            ' register 656, and trailing spaces are then trimmed.
            Comm.ReadRegister(DevPM, 671 - RegOffset, DevNameRegister)
            DevName = DevName.Insert(0, Chr(DevNameRegister And 255)) 'readLB
            DevName = DevName.Insert(0, Chr((DevNameRegister >> 8) And 255)) 'readHB
        Next RegOffset
        DevName = DevName.TrimEnd(" ")

        ' InfoString collects one line per fact, each ended by a carriage return.
        Me.InfoString = Me.InfoString & DevName & vbCr

        'Reading device serial number
        Comm.ReadRegister(DevPM, RegModuleSerial, DevSN)

        ' The format pads to five digits, e.g. serial 42 gives "S/N 00042".
        Me.InfoString = Me.InfoString & "S/N " & Format(DevSN, "00000") & vbCr

        'Composing log file name based on the device model and serial number
        If DevName.StartsWith("PM500") Then
            ' With model PM1000 and serial 42 the name becomes "pm_gui_log_PM1000_00042." plus
            ' LOGFILE_NAME_EXT; any other model gets no model part.
            Me.LOGFILE_NAME = "pm_gui_log_PM500_" & Format(DevSN, "00000") & "." & Me.LOGFILE_NAME_EXT
        ElseIf DevName.StartsWith("PM1000") Then
            Me.LOGFILE_NAME = "pm_gui_log_PM1000_" & Format(DevSN, "00000") & "." & Me.LOGFILE_NAME_EXT
        Else
            Me.LOGFILE_NAME = "pm_gui_log_" & Format(DevSN, "00000") & "." & Me.LOGFILE_NAME_EXT
        End If
        'If the log file path selected in Settings is defined to be the GUI installation directory,
        '    use DeviceName_SerialNumber.tsv as file name; otherwise use full path name 
        '    Desktop\DeviceName_SerialNumber.tsv as file name
        If My.Settings.LogFilePathIsApp = 0 Then
            Me.ToolStripLogFileDirectory.SelectedIndex = 0
            ' Setting 0 gives a full Desktop path; any other value keeps the bare file name, which
            ' the file system resolves against the process's current directory.
            Me.LOGFILE_FULLPATHNAME = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & Me.LOGFILE_NAME
        Else
            Me.ToolStripLogFileDirectory.SelectedIndex = 1
            Me.LOGFILE_FULLPATHNAME = Me.LOGFILE_NAME
        End If


        'If the timestamp format in the log file stored as last time in Settings is UTC, select UTC as
        '    timestamp format. Otherwise, select PM1000-Time.
        If My.Settings.TimestampIsUTC = 0 Then
            Me.ToolStripTimestamp.SelectedIndex = 0
        Else
            Me.ToolStripTimestamp.SelectedIndex = 1
        End If

        'If the sub-directory structure should be stored as per the settings of the last session,
        '    select on or off
        If My.Settings.SubDirs = 0 Then
            Me.ToolStripComboBoxSubDirs.SelectedIndex = 0
        Else
            Me.ToolStripComboBoxSubDirs.SelectedIndex = 1
        End If

        'Read SOP_OrientationFlip. If it is 1, select the corresponding mode in the right-click menu
        Comm.ReadRegister(DevPM, 557, SopOrientationFlip)
        ' Only a register value of exactly 1 selects index 1; every other value selects index 0.
        If SopOrientationFlip = 1 Then
            Me.ToolStripComboBoxS3Orientation.SelectedIndex = 1
        Else
            Me.ToolStripComboBoxS3Orientation.SelectedIndex = 0
        End If

        ' Every firmware gate below compares against this value, so it must be read before them.
        Comm.ReadRegister(DevPM, RegFirmWare, DeviceFirmwareVersion)

        'Write FW version to info string
        FW_Version_String = DeviceFirmwareVersion Mod 16
        FW_Version_String = FW_Version_String.Insert(0, ".")
        FW_Version_String = FW_Version_String.Insert(0, CStr((DeviceFirmwareVersion >> 4) Mod 16))
        FW_Version_String = FW_Version_String.Insert(0, ".")
        FW_Version_String = FW_Version_String.Insert(0, CStr((DeviceFirmwareVersion >> 8) Mod 16))
        FW_Version_String = FW_Version_String.Insert(0, ".")
        FW_Version_String = FW_Version_String.Insert(0, CStr((DeviceFirmwareVersion >> 12) Mod 16))
        FW_Version_String = FW_Version_String.Insert(0, "Firmware ")
        Me.InfoString = Me.InfoString & FW_Version_String & vbCr

        ' Both version warnings only inform the user; initialization continues either way.
        If DeviceFirmwareVersion >= 4192 Then
            MsgBox("Found " & FW_Version_String & "." & vbCr & "This GUI version is optimized for PM1000 with firmware < 1.0.6.0. " & vbCr & "It is recommended to use a later GUI version.")
        End If

        If DeviceFirmwareVersion < 4176 Then
            MsgBox("Found " & FW_Version_String & "." & vbCr & "This GUI version is optimized for PM1000 with firmware >= 1.0.5.0. " & vbCr & "It is recommended to use an earlier GUI version.")
        End If

        'Read bit 0-3 of regDeviceOptions. 1 means "Modulation/Demodulation upgrade" present
        Comm.ReadRegister(DevPM, 614, DevOptions16)
        ' Only low-nibble value 1 counts; 0 or 2 to 15 disable the sixth tab page.
        If (DevOptions16 And &HF) = 1 Then
            'Modulation/Demodulation option present
            Me.InfoString = Me.InfoString & "Modulation/Demodulation option detected" & vbCr
        Else
            Me.TabControl1.TabPages(5).Enabled = False
        End If


        'Activate Zeitskala if regLastRegWasCyclic was true at last sesssion
        If My.Settings.LastRegWasCyclic = True Then
            ' Only switches the flag on; a False setting leaves its current value untouched.
            Me.EventDataTimeStampsActivated = True
        End If

        'Check for the dual range option (bit 1)
        If DeviceFirmwareVersion >= 4163 Then
            ' DummyInt is a shared field, not a local. Bit 1 is tested, e.g. a value of 2 gives (2
            ' >> 1) Mod 2 = 1 and the option is reported, while 1 gives 0.
            Comm.ReadRegister(DevPM, 708, DummyInt)
            If ((DummyInt >> 1) Mod 2) > 0 Then
                'DualRangeUpgrade
                Me.InfoString = Me.InfoString & "Dual range option detected" & vbCr
            End If
        End If

        'If FW >= 4161, read the power averaging setting; otherwise disable the power averaging controls
        If DeviceFirmwareVersion >= 4161 Then
            Me.PowerExtraATE = True
            Comm.ReadRegister(DevPM, 704, DummyInt)
            ' Capped at 31 before reaching the NumericUpDown, whose Value setter throws if given a
            ' number outside its Minimum and Maximum.
            DummyInt = Math.Min(31, DummyInt)
            Me.PM_PowerExtraATE = DummyInt
            Me.GUI_PowerExtraATE = DummyInt
            SphereFR.NumericUpDownPowerAveraging.Value = DummyInt
        Else
            'Disable controls
            SphereFR.LabelPowerAveraging.Visible = False
            SphereFR.NumericUpDownPowerAveraging.Enabled = False
        End If

        'If DeviceFirmwareVersion < 4160 disable RECAL buttons in SphereFR window
        If DeviceFirmwareVersion < 4160 Then
            SphereFR.Button_Recal_Horizontal.Enabled = False
            SphereFR.Button_Recal_Linear.Enabled = False
            SphereFR.Button_Recal_Reset.Enabled = False
        End If

        'If DeviceFirmwareVersion >= 4146 enable checkbox for gating disp
        If DeviceFirmwareVersion >= 4146 Then
            GroupBoxDispGating.Enabled = True
        End If


        'If firmware >= 4145 then enable flexible BNC delay and version 2 of this PC-Software
        If DeviceFirmwareVersion >= 4145 Then
            ' The Tau range depends on firmware: 524 with a flexible delay, otherwise 140 with the
            ' clock exponent forced to 0 and locked. FlexibleBNCDelay is checked again when
            ' register 739 is decoded.
            Me.NumBoxBNCDelayTau.Maximum = 524
            Me.NumBoxBNCDelayTau.Minimum = BNCDelayOffset
            Me.FlexibleBNCDelay = True
        Else
            Me.FlexibleBNCDelay = False
            Me.NumBoxBNCDelayTau.Maximum = 140
            Me.NumBoxBNCDelayTau.Minimum = BNCDelayOffset
            Me.NumBoxBNCDelayClkExp.Value = 0
            Me.NumBoxBNCDelayClkExp.Enabled = False
        End If

        'If DeviceFirmwareVersion >= 4114 then enable Button_SOP_Speed if connected by USB
        If DeviceFirmwareVersion >= 4114 Then
            ' The USB check only gates the button; the histogram registers are read and written
            ' whatever the connection.
            If Me.DevPM.IsConnectedByUSB = True Then
                Me.Button_SOP_Speed.Enabled = True
            End If
            Dim SpeedDistPrecExp As Integer
            Comm.ReadRegister(DevPM, 748, SpeedDistPrecExp)
            ' Register 748 packs Tau minus 1 in its low 6 bits and the clock divider above them.
            ' For example 200 = 3*64 + 8 gives HistTau 9 and HistClkdiv 3, and both are then
            ' clamped to the speed-distribution form's control ranges.
            Me.HistTau = (SpeedDistPrecExp Mod 64) + 1
            Me.HistTau = Math.Min(Speed_Distribution_Form.NumBoxHistTau.Maximum, Me.HistTau)
            Me.HistTau = Math.Max(Speed_Distribution_Form.NumBoxHistTau.Minimum, Me.HistTau)
            Me.HistClkdiv = SpeedDistPrecExp >> 6
            Me.HistClkdiv = Math.Min(Speed_Distribution_Form.NumBoxHistClkexp.Maximum, Me.HistClkdiv)
            Me.HistClkdiv = Math.Max(Speed_Distribution_Form.NumBoxHistClkexp.Minimum, Me.HistClkdiv)
            ' Writes shift value 3 to the device and mirrors it in HistVexp and the form's box, so
            ' all three agree.
            Comm.WriteRegister(DevPM, 746, 3)
            Me.HistVexp = 3
            Speed_Distribution_Form.NumBoxShiftBits.Value = 3
        End If


        'If DeviceFirmwareVersion >= 4117 enable Button_Power_Distribution if connected by USB
        If (DeviceFirmwareVersion >= 4117) And 1 Then
            If Me.DevPM.IsConnectedByUSB = True Then
                Me.Button_Power_Distribution.Enabled = True
            End If
            Dim PowDistPrecExp As Integer
            Comm.ReadRegister(DevPM, 750, PowDistPrecExp)
            ' Register 750 uses the same packing as 748: Tau minus 1 in bits 0 to 5 and the clock
            ' divider in the bits above.
            Me.PowHistTau = (PowDistPrecExp Mod 64) + 1
            Me.PowHistTau = Math.Min(Power_Distribution_Form.NumBoxHistTau.Maximum, Me.PowHistTau)
            Me.PowHistTau = Math.Max(Power_Distribution_Form.NumBoxHistTau.Minimum, Me.PowHistTau)
            Me.PowHistClkdiv = PowDistPrecExp >> 6
            Me.PowHistClkdiv = Math.Min(Power_Distribution_Form.NumBoxHistClkexp.Maximum, Me.PowHistClkdiv)
            Me.PowHistClkdiv = Math.Max(Power_Distribution_Form.NumBoxHistClkexp.Minimum, Me.PowHistClkdiv)
            Me.PowHistSr = 0
            Me.PowHistSel = 0
            ' Sr and Sel are both zero here, so the packed word Sr*8 + Sel written to register 749
            ' is 0.
            Comm.WriteRegister(DevPM, 749, (Me.PowHistSr * 8) + Me.PowHistSel)
        End If

        ' The tool strip text must hold an integer; otherwise CInt throws InvalidCastException.
        Comm.WriteRegister(DevPM, RegExtPowRef, CInt(Me.ToolStripPowerReference.Text))
        If DeviceFirmwareVersion >= 4112 Then
            SupportsPowerEvents = True
            SupportsTimeStampCorrection = True
        Else
            SupportsPowerEvents = False
            SupportsTimeStampCorrection = False
        End If

        ' Bit 15 of this register drives the radio button. The low 15 bits are a linear factor in
        ' which 1024 means 1, converted here to dB, e.g. 2048 gives 10*log10(2) = 3.01. Results
        ' are clamped to 0..32, so factors below 1024 and a factor of 0 (minus infinity) both show
        ' 0.
        If DeviceFirmwareVersion >= 4177 Then
            SupportsPowerTransients = True
            Dim RefValue As Single
            Comm.ReadRegister(DevPM, RegPowTransFact, DevOptions16)
            If (DevOptions16 And &H8000) > 0 Then
                Me.RadioButtonPowTrans.Checked = True
            Else
                Me.RadioButtonPowTrans.Checked = False
            End If
            DevOptions16 = DevOptions16 And &H7FFF
            RefValue = CSng(10 * Math.Log10(DevOptions16 / 1024))
            Me.NumericUpDown_PowTransFact.Value = Math.Max(0, Math.Min(32, Math.Round(RefValue, 2)))
        Else
            SupportsPowerTransients = False
        End If

        'DevMaxPower is set to 2000 mW to ensure that FPGA_App_DevMaxPower register can be set to 2000 mW.
        'At the same time DevMaxPower is read for hardware control.
        Comm.ReadRegister(DevPM, RegMaxPower, DevMaxPower)
        DevMaxPower = 2000
        Comm.ReadRegister(DevPM, 709, ReadRegisterValue)
        ' When all nine low bits are set, the high-sensitivity menu item is disabled.
        If (ReadRegisterValue And 511) = 511 Then
            Me.HighSensitivityModeToolStripMenuItem.Enabled = False
        Else
            Me.HighSensitivityModeToolStripMenuItem.Enabled = True
        End If
        Comm.ReadRegister(DevPM, 708, ReadRegisterValue)
        ' Low two bits of register 708: 0 selects index 1, 1 selects index 2, and 2 or 3 select
        ' index 0. Register 708 also carries the dual-range bit tested above.
        If (ReadRegisterValue And 3) = 0 Then
            Me.ToolStripComboBoxHighSensitivityMode.SelectedIndex = 1
        ElseIf (ReadRegisterValue And 3) = 1 Then
            Me.ToolStripComboBoxHighSensitivityMode.SelectedIndex = 2
        Else
            Me.ToolStripComboBoxHighSensitivityMode.SelectedIndex = 0
        End If

        'Read Memory Exponent from FPGA and set it in the NumBox
        Comm.ReadRegister(DevPM, RegMemoryExponent, GUI_Memory_Exponent)
        ' Clamped to 10..26, so a read of 30 shows 26; LastMeasMemoryExponent then takes the
        ' clamped value.
        GUI_Memory_Exponent = Math.Max(10, Math.Min(26, GUI_Memory_Exponent))
        Me.Numbox_Memory_Exponent.Value = GUI_Memory_Exponent
        Me.LastMeasMemoryExponent = Me.GUI_Memory_Exponent ' Sync Last Meas Value

        'Read Normierung from FPGA
        Comm.ReadRegister(DevPM, RegNormierung, Me.LastMeasNormalization)
        Comm.ReadRegister(DevPM, RegSdramPowerDop, Me.LastMeasStokesDOP)
        ' extract bit 1 for Stokesvector
        Me.LastMeasStokesDOP = (Math.Floor(Me.LastMeasStokesDOP / 2) Mod 2)
        Me.ComboBoxRecordStokesDOP.SelectedIndex = Me.LastMeasStokesDOP

        'Read left shift from FPGA and update the NumBox
        Comm.ReadRegister(DevPM, RegPowerLeftShift, Me.MemoryPowerLeftShift)
        Me.NumBox_PowerLeftShift.Value = Me.MemoryPowerLeftShift

        'Read input binding configuration from FPGA, decode it and set controls accordingly
        Comm.ReadRegister(DevPM, RegGateTrigIntExt, DevOptions)

        ' Bit layout of the gate/trigger word: bits 0-1 internal enable, bit 2 internal
        ' active-low, bits 3-4 external enable, bit 5 external active-low, bits 6-7 power enable,
        ' bit 8 power active-low. For example 45 decodes to internal 1/1, external 1/1 and power
        ' 0/0.
        Me.PM_IntGateTrigEnable = DevOptions Mod 4
        Me.GUI_IntGateTrigEnable = Me.PM_IntGateTrigEnable
        Me.PM_IntGateTrigActiveLow = (Math.Floor(DevOptions / 4)) Mod 2
        Me.GUI_IntGateTrigActiveLow = Me.PM_IntGateTrigActiveLow

        Me.PM_ExtGateTrigEnable = (Math.Floor(DevOptions / 8)) Mod 4
        Me.GUI_ExtGateTrigEnable = Me.PM_ExtGateTrigEnable
        Me.PM_ExtGateTrigActiveLow = (Math.Floor(DevOptions / 32)) Mod 2
        Me.GUI_ExtGateTrigActiveLow = Me.PM_ExtGateTrigActiveLow

        Me.PM_PowGateTrigEnable = (Math.Floor(DevOptions / 64)) Mod 4
        Me.GUI_PowGateTrigEnable = Me.PM_PowGateTrigEnable
        Me.PM_PowGateTrigActiveLow = (Math.Floor(DevOptions / 256)) Mod 2
        Me.GUI_PowGateTrigActiveLow = Me.PM_PowGateTrigActiveLow

        ' Division by 2^15 keeps every bit from 15 upward, so a 16-bit value yields 0 or 1.
        Me.PM_InclDispToGating = Math.Floor(DevOptions / (2 ^ 15)) 'includedispertiontogating
        Me.GUI_InclDispToGating = Me.PM_InclDispToGating
        ' An enable value of 3 matches no radio button, so the group keeps whatever was checked
        ' before.
        If Me.PM_IntGateTrigEnable = 0 Then
            Me.RadioButtonIntGateTrig0.Checked = True
        ElseIf Me.PM_IntGateTrigEnable = 1 Then
            Me.RadioButtonIntGateTrig1.Checked = True
        ElseIf Me.PM_IntGateTrigEnable = 2 Then
            Me.RadioButtonIntGateTrig2.Checked = True
        End If
        If Me.PM_IntGateTrigActiveLow = 0 Then
            Me.RadioButtonIntGateTrigActLow0.Checked = True
        Else
            Me.RadioButtonIntGateTrigActLow1.Checked = True
        End If

        If Me.PM_PowGateTrigEnable = 0 Then
            Me.RadioButtonPowGateTrig0.Checked = True
        ElseIf Me.PM_PowGateTrigEnable = 1 Then
            Me.RadioButtonPowGateTrig1.Checked = True
        ElseIf Me.PM_PowGateTrigEnable = 2 Then
            Me.RadioButtonPowGateTrig2.Checked = True
        End If
        If Me.PM_PowGateTrigActiveLow = 0 Then
            Me.RadioButtonPowGateTrigActLow0.Checked = True
        Else
            Me.RadioButtonPowGateTrigActLow1.Checked = True
        End If

        If Me.PM_ExtGateTrigEnable = 0 Then
            Me.RadioButtonExtGateTrig0.Checked = True
        ElseIf Me.PM_ExtGateTrigEnable = 1 Then
            Me.RadioButtonExtGateTrig1.Checked = True
        ElseIf Me.PM_ExtGateTrigEnable = 2 Then
            Me.RadioButtonExtGateTrig2.Checked = True
        End If
        If Me.PM_ExtGateTrigActiveLow = 0 Then
            Me.RadioButtonExtGateTrigActLow0.Checked = True
        Else
            Me.RadioButtonExtGateTrigActLow1.Checked = True
        End If

        ' The checkbox has the inverse sense of the register: an inclusion bit of 0 checks
        ' "exclude".
        If Me.GroupBoxDispGating.Enabled Then
            If Me.PM_InclDispToGating = 0 Then
                Me.CheckBoxExclDispFromGating.Checked = True
            Else
                Me.CheckBoxExclDispFromGating.Checked = False
            End If
        End If


        Comm.ReadRegister(DevPM, 739, DevOptions)
        ' 65535 (all bits set) skips the delay decode and leaves the boxes unchanged.
        If DevOptions < 65535 Then
            If Me.FlexibleBNCDelay Then
                'If RegChDelta is set, the extract the new delay variables
                BncDelayTauInt = (DevOptions Mod 2 ^ 9) + BNCDelayOffset
                BncDelayClkExp = ((DevOptions Mod 2 ^ 13) >> 9)
                If BncDelayTauInt <= NumBoxBNCDelayTau.Maximum And BncDelayTauInt >= NumBoxBNCDelayTau.Minimum Then
                    NumBoxBNCDelayTau.Value = BncDelayTauInt
                End If
                If BncDelayClkExp <= NumBoxBNCDelayClkExp.Maximum Then
                    NumBoxBNCDelayClkExp.Value = BncDelayClkExp
                End If
            Else
                'If RegChDelta is set, then extract the new delay variables
                BncDelayTauInt = (DevOptions Mod 2 ^ 9) + BNCDelayOffset
                BncDelayClkExp = 0
                If BncDelayTauInt <= NumBoxBNCDelayTau.Maximum And BncDelayTauInt >= NumBoxBNCDelayTau.Minimum Then
                    NumBoxBNCDelayTau.Value = BncDelayTauInt
                End If
            End If
        End If

        Comm.ReadRegister(DevPM, RegNormierung, Me.PM_Normierung)
        ' Keeps the low two bits and caps them at 2, so a raw 3 selects index 2.
        Me.PM_Normierung = Me.PM_Normierung Mod 4
        Me.PM_Normierung = Math.Min(2, Me.PM_Normierung)
        Me.ComboBoxNormalization.SelectedIndex = Me.PM_Normierung
        Me.GUI_Normierung = Me.PM_Normierung
        UpdateNormalizationLabel()

        'Read trigger threshold from FPGA and update Label in the GroupBox
        Comm.ReadRegister(DevPM, RegTriggerThreshold, TriggerThresholdValue)
        ' The threshold is stored squared, with 65536 meaning 1, e.g. 16384 gives sqrt(0.25) =
        ' 0.5, and 2*Asin(0.5) then shows "(1.05 rad)". Asin gives a real angle only for raw
        ' values up to 65536.
        GUI_Trigger_Threshold = Math.Round(Math.Sqrt(TriggerThresholdValue / (256 * 256)), 2)
        Me.Numbox_Trigger_Threshold.Value = GUI_Trigger_Threshold

        'Display the calculated degrees in label behind threshold value
        GUI_TriggerInRads = 2 * Math.Asin(Me.GUI_Trigger_Threshold)
        Me.Label_Threshold_In_Radians.Text = "(" & Format(Me.GUI_TriggerInRads, "0.00") & " rad)"

        'Update ReferenceSOPCheckBox    
        Comm.ReadRegister(DevPM, RegTriggerRefSopDelayed, RefSopDelayedValue)
        ' Bit 0 selects the internal reference, bits 1-6 hold Tau minus 1 and bits 7-10 the clock
        ' exponent. For example 261 gives use 1, Tau 3 and exponent 2, so the label reads 10*3*2^2
        ' = 120 ns.
        GUI_Reference_Use_Intern = RefSopDelayedValue Mod 2
        GUI_Reference_Intern_Tau = ((RefSopDelayedValue >> 1) Mod 2 ^ 6) + 1
        GUI_Reference_Intern_ClkExp = ((RefSopDelayedValue >> 7) Mod 2 ^ 4)
        If GUI_Reference_Use_Intern = 1 Then
            Me.RadioButton_Delayed_Reference.Checked = True
        Else
            Me.RadioButton_Delayed_Reference.Checked = False
        End If
        Me.NumBox_Reference_Tau.Value = CDec(GUI_Reference_Intern_Tau)
        Me.NumBox_Reference_ClkExp.Value = CDec(GUI_Reference_Intern_ClkExp)
        Me.Label_Reference_Delay.Text = "= " & CStr(10 * GUI_Reference_Intern_Tau * 2 ^ GUI_Reference_Intern_ClkExp) & " ns"
        ' Runs only once both the threshold and the reference-delay fields hold the device values.
        UpdateLabelThresKrads()

        'Update ReferenceSOP
        Comm.ReadRegister(DevPM, RegTriggerRefSOP_S1, GUI_ReferenceSOP(0))
        Comm.ReadRegister(DevPM, 600, GUI_ReferenceSOP(1))
        Comm.ReadRegister(DevPM, 601, GUI_ReferenceSOP(2))
        Dim ReferenceSop_Dummy(2) As Single
        ' Each component is offset binary with 32768 as zero and 32768 as full scale, e.g. 49152
        ' shows 0.50 and 0 shows -1.00.
        ReferenceSop_Dummy(0) = Math.Round((GUI_ReferenceSOP(0) - 32768) / 32768, 2)
        ReferenceSop_Dummy(1) = Math.Round((GUI_ReferenceSOP(1) - 32768) / 32768, 2)
        ReferenceSop_Dummy(2) = Math.Round((GUI_ReferenceSOP(2) - 32768) / 32768, 2)
        Me.Label_ReferenceSOP.Text = "[" & Format(ReferenceSop_Dummy(0), "0.00") & "; " & Format(ReferenceSop_Dummy(1), "0.00") & "; " & Format(ReferenceSop_Dummy(2), "0.00") & "]"

        ' Power triggering and gating controls are enabled only for firmware from 4112, and the
        ' transient group only from 4177.
        If SupportsPowerEvents = True Then
            GroupBoxPowerEventTrigGat.Enabled = True
            GroupBoxPowerEventEdge.Enabled = True

            'Power trigger reference value
            Comm.ReadRegister(DevPM, RegPowTriggerRef, x)
            Me.NumBox_PowTarget.Value = x
            Comm.ReadRegister(DevPM, RegPowTriggerThres, y)
            Me.NumBox_PowThreshold.Value = y
            If SupportsPowerTransients Then
                GroupBoxPowerTransients.Enabled = True
            Else
                GroupBoxPowerTransients.Enabled = False
            End If
        Else
            ' Any exception from disabling the third tab, for instance when the tab does not
            ' exist, is discarded.
            Try
                Me.TabControl2.TabPages(2).Enabled = False
            Catch ex As Exception
            End Try
        End If

        UpdateFreq()

        'Select first channel in OpticalBand comboBox
        Me.ComboBoxOptBand.SelectedIndex = 0
        'Read optical switch settings from FPGA
        Comm.ReadRegister(DevPM, 578, ReadRegisterValue)
        'Set bandSel depending on fiber switches
        If ((ReadRegisterValue >> 8) And 3) = 1 Then
            Me.ComboBoxOptBand.Enabled = True
            If (ReadRegisterValue And 3) = 1 Then Me.ComboBoxOptBand.SelectedIndex = 1
        Else
            Me.ComboBoxOptBand.Enabled = False
            If Me.DevMinFrequency > 200 Then
                Me.ComboBoxOptBand.Items(0) = "O-Band"
            End If
        End If
        ' The resulting index becomes both the device and the GUI band selection.
        Me.PM_BandSel = Me.ComboBoxOptBand.SelectedIndex
        Me.GUI_BandSel = Me.PM_BandSel

        'Read extern attenuation from FPGA and fill NumBox
        Comm.ReadRegister(DevPM, RegATE, Me.GUI_ATE)
        Me.NumBox_ATE.Value = Me.GUI_ATE
        ' Both text updates run after the attenuation, memory exponent and normalization fields
        ' above are set.
        UpdateSamplingRateText()
        UpdateMemoryTimeText()
        Me.LastMeasATE = Me.GUI_ATE ' Sync Last Meas Value

        'Read external calibration state of PM
        Comm.ReadRegister(DevPM, RegUseExtCal, Me.PM_ExtCalibration)
        ' Only value 1 checks the radio button; other values leave it as it was.
        If Me.PM_ExtCalibration = 1 Then Me.RadioButtonExtCalibration.Checked = True

        'Read current Memory Block from FPGA
        Comm.ReadRegister(DevPM, RegCurBlock, Me.PM_CurBlock)
        Me.PM_CurBlock_True = Me.PM_CurBlock
        Me.PM_CurBlock_Rounds = 0
        ' The custom format zero-pads to three digits, e.g. 7 shows "007 Events recorded".
        Me.Label_CurBlock.Text = Format(Me.PM_CurBlock, "000 Events recorded")

        'set maximum and minimum values of NumericUpDown_MemoryBlock
        If Me.PM_CurBlock > 0 Then
            ' The block selector spans 1..PM_CurBlock; with no recorded blocks it is disabled.
            Oscilloscope.NumericUpDown_MemoryBlock.Value = 1
            Oscilloscope.NumericUpDown_MemoryBlock.Maximum = Me.PM_CurBlock
            Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
        Else
            Oscilloscope.NumericUpDown_MemoryBlock.Enabled = False
        End If

        Me.PM_CurBlock_Rounds = 0

        'Read switch states from FPGA
        UpdateSwitches()

        'Update Modulation and demodulation GUI elements
        UpdateModulationValues()

        'If auto-averaging is on, write 1 to RegCurBlock_AverageReset, otherwise 3
        If Me.ComboBoxAutoAveraging.SelectedIndex = 0 Then
            Comm.WriteRegister(DevPM, 732, 1)
        Else
            Comm.WriteRegister(DevPM, 732, 3)
        End If

        Dim DummyUShortArray(1000) As UShort, DummyByteArray((2 ^ 12) - 1) As Byte

        ' Reads 4096 bytes in one transfer; only a negative return from ReadRegisterFr counts as
        ' failure and leads to the message.
        If Comm.ReadRegisterFr(DevPM, 0, DummyByteArray) < 0 Then
            MsgBox("Transmission test failed. Please connect the PM1000 to a fast USB port without any HUB in between.")
        End If

        Me.EPS_Refresh()
        Me.GUI_Initialize_Active = False
        Exit Sub
    End Sub

End Class
