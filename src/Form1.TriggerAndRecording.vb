' Sets up the device through the trigger, reference SOP, frequency, sampling-rate and memory
' controls on Form1, and starts or stops recording on DevPM. Most handlers turn a control value
' into a raw integer, write it with Comm.WriteRegister, and then refresh the labels that depend on
' it. The Update* helpers rebuild those labels from shared GUI_* fields, so a field must be set
' before its helper is called. Meas_Activate saves the recording settings into LastMeas* fields,
' writes the configuration registers, writes RegSDRAMActive last, and resets the block counters.
' Closing stops UpdateTimer and disconnects all three devices.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization
Imports System.Threading
Imports System.Security.Permissions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "GUI Presets / Control"
    ''' <summary>
    ''' Reads the selected frequency and the device limits, which are in hundredths of a THz, loads
    ''' them into NumBox_Frequency, and builds FreqString. It shows LabelFreqWarning when a nonzero
    ''' selection lies outside the calibrated range.
    ''' </summary>
    Private Sub UpdateFreq()


        Dim value As Integer
        Dim uservalue As Single

        Comm.ReadRegister(DevPM, Me.RegOptFrequency, value)
        ' Raw register units are hundredths of a THz, so a reading of 19310 shows as 193.10.
        uservalue = value / 100
        Me.GUI_FreqSel = value
        Me.PM_FreqSel = value


        Comm.ReadRegister(DevPM, Me.RegMinExtrFreq, Me.DevMinFrequency)
        Me.DevMinFrequency = Me.DevMinFrequency / 100
        Comm.ReadRegister(DevPM, 580, Me.DevMaxFrequency)
        Me.DevMaxFrequency = Me.DevMaxFrequency / 100

        ' NumericUpDown throws if Value is set outside Minimum..Maximum, so the range is widened
        ' first to 0..655, which covers every 16-bit raw value divided by 100. The device limits
        ' are applied only after Value is set.
        Me.NumBox_Frequency.Minimum = 0
        Me.NumBox_Frequency.Maximum = 655

        Me.NumBox_Frequency.Value = Math.Round(uservalue, 2)
        Me.NumBox_Frequency.Minimum = Math.Round(Me.DevMinFrequency, 2)
        Me.NumBox_Frequency.Maximum = Math.Round(Me.DevMaxFrequency, 2)
        ' The calibration limits stay raw (hundredths) for the comparison below and are divided by
        ' 100 only for display.
        Comm.ReadRegister(DevPM, 582, Me.DevMinCalFrequency)
        Comm.ReadRegister(DevPM, 583, Me.DevMaxCalFrequency)

        FreqString = "Min. extr. Freq.: " & CStr(Format(Me.DevMinFrequency, "000.0 THz")) & ControlChars.Cr
        FreqString = FreqString & "Max. extr. Freq.: " & CStr(Format(Me.DevMaxFrequency, "000.0 THz")) & ControlChars.Cr
        FreqString = FreqString & "Min. cal. Freq.:  " & CStr(Format((Me.DevMinCalFrequency / 100), "000.0 THz")) & ControlChars.Cr
        FreqString = FreqString & "Max. cal. Freq.:  " & CStr(Format((Me.DevMaxCalFrequency / 100), "000.0 THz")) & ControlChars.Cr


        ' Both sides of this comparison are in raw hundredths. A value of 0 never shows the
        ' warning.
        If (((value < Me.DevMinCalFrequency) Or (value > Me.DevMaxCalFrequency)) And (value > 0)) Then
            Me.LabelFreqWarning.Visible = True
        Else
            Me.LabelFreqWarning.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' The delay is 10 ns × tau × 2^ClkExp in seconds, and the threshold angle divided by that
    ''' delay gives rad/s. Example: 1 rad with tau=1 and ClkExp=0 gives 1 rad / 10 ns = 1e8, shown
    ''' as "100.00 Mrad/s".
    ''' </summary>
    Private Sub UpdateLabelThresKrads()
        Dim value = GUI_TriggerInRads / ((10 * GUI_Reference_Intern_Tau) * (2 ^ GUI_Reference_Intern_ClkExp) / 1000 / 1000 / 1000)
        Dim valuestring As String
        If value > 1000000 Then
            valuestring = Format(value / 1000000, "0.00") & " Mrad/s"
        ElseIf value > 1000 Then
            valuestring = Format(value / 1000, "0.00") & " krad/s"
        Else
            valuestring = Format(value, "0.00") & " rad/s"
        End If
        Me.LabelThresKrads.Text = valuestring

        ' Compares the delay with one sample period, both counted in 10 ns clock ticks
        ' (tau·2^ClkExp against 2^ATE). The first warning takes priority over the ClkExp check.
        If ((GUI_Reference_Intern_Tau * 2 ^ GUI_Reference_Intern_ClkExp) < (2 ^ GUI_ATE)) Then
            Me.LabelWarningDelay.Visible = True
            Me.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf (GUI_Reference_Intern_ClkExp < GUI_ATE) Then
            Me.LabelWarningDelay.Visible = True
            Me.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            Me.LabelWarningDelay.Visible = False
        End If
    End Sub

    Private Sub UpdateSamplingRateText()
        Dim value As Single
        ' The base rate is 100 MS/s, divided by 2^ATE. ATE=0 gives 100 MS/s, and ATE=10 gives
        ' 97656 S/s, which is shown in kS/s.
        value = (100 * 1000 * 1000 / 2 ^ GUI_ATE)
        Dim valuestring As String = " S/s)"
        If value > 1000000 Then
            valuestring = " MS/s)"
            value = value / 1000000
        ElseIf value > 1000 Then
            valuestring = " kS/s)"
            value = value / 1000
        End If


        Me.LabelSamplingRate.Text = Format(value, "(.0") & valuestring
    End Sub

    Private Sub UpdateMemorySamplesText()
        ' A block holds 2^exponent samples. Exponent 16 shows "64 KiS/Block", and exponent 20
        ' shows "1 MiS/Block".
        If (GUI_Memory_Exponent < 20) Then
            Me.Label_Samples_Per_Block.Text = "(" & CStr(2 ^ (GUI_Memory_Exponent - 10)) & " KiS/Block)"
        Else
            Me.Label_Samples_Per_Block.Text = "(" & CStr(2 ^ (GUI_Memory_Exponent - 20)) & " MiS/Block)"
        End If
    End Sub

    Private Sub UpdateMemoryTimeText()
        ' The recording span is samples × sample period, that is 2^exp × 2^ATE × 10 ns. With
        ' exp=20 and ATE=0 this is about 0.0105 s, shown as "10.5 ms". The chain below then picks
        ' the largest unit that keeps the value at 1 or more.
        Dim Value As Single = (2 ^ GUI_Memory_Exponent) * 2 ^ GUI_ATE * (10 / (1000 * 1000 * 1000))
        Dim ValueString As String
        If Value < (1 / 1000) Then
            Value = Value * 1000 * 1000
            ValueString = " µs"
        ElseIf Value < 1 Then
            Value = Value * 1000
            ValueString = " ms"
        ElseIf Value < 60 Then
            ValueString = " s"
        ElseIf Value < 3600 Then
            ValueString = " min"
            Value = Value / 60
        ElseIf Value < 86400 Then
            ValueString = " h"
            Value = Value / (60 * 60)
        Else
            ValueString = " d"
            Value = Value / (60 * 60) / 24
        End If

        Me.Label_RecordingTime.Text = Format(Value, ".0") & ValueString
    End Sub

    Private Sub Numbox_Memory_Exponent_ValueChanged(sender As Object, e As EventArgs) Handles Numbox_Memory_Exponent.ValueChanged
        ' The exponent is clamped to 10..26, the range the text helpers and the block count in
        ' Meas_Activate assume. It is written to the device only while DevPM has a USB or LAN
        ' link.
        Me.GUI_Memory_Exponent = CInt(Math.Max(10, Math.Min(26, Me.Numbox_Memory_Exponent.Value)))
        UpdateMemorySamplesText()
        UpdateMemoryTimeText()
        If (Me.DevPM.IsConnectedByUSB Or Me.DevPM.IsConnectedByLAN) Then
            Comm.WriteRegister(DevPM, RegMemoryExponent, GUI_Memory_Exponent)
        End If

    End Sub

    Private Sub Numbox_Trigger_Threshold_ValueChanged(sender As Object, e As EventArgs) Handles Numbox_Trigger_Threshold.ValueChanged
        If Not (GUI_Initialize_Active) Then
            ' The threshold t in 0..1 maps to the angle θ for which sin(θ/2)=t. For example, t=0.5
            ' gives θ≈1.047 rad.
            GUI_Trigger_Threshold = Math.Max(0, Math.Min(1, Me.Numbox_Trigger_Threshold.Value))
            Me.GUI_TriggerInRads = 2 * Math.Asin(Me.GUI_Trigger_Threshold)
            Me.Label_Threshold_In_Radians.Text = "(" & Format(Me.GUI_TriggerInRads, "0.00") & " rad)"
            ' The register holds t² scaled to 16 bits. t=0.5 gives 16384, and t=1 gives 65536,
            ' which is clamped to 65535 so it fits the register.
            Dim Temp As Integer = CInt((2 ^ 16) * (GUI_Trigger_Threshold ^ 2))
            Temp = CInt(Math.Min(65535, Temp))
            Comm.WriteRegister(DevPM, RegTriggerThreshold, Temp)
            UpdateLabelThresKrads()
        End If
    End Sub

    Private Sub Button_Set_Reference_SOP_Click(sender As Object, e As EventArgs) Handles Button_Set_Reference_SOP.Click
        Dim Splitstring() As String
        Dim DecimalSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Commas and dots are both replaced by the current culture's decimal separator and spaces
        ' are removed, so "0.5, 0.5" style input parses on any locale. Semicolons separate the
        ' three components.
        Splitstring = Split(Replace(Replace(Replace(Me.ComboBox_Reference_SOP.Text, ",", DecimalSep), ".", DecimalSep), " ", ""), ";")
        Dim SOP(0 To 2) As Single
        ' Exactly three parts must parse with the current culture, the same culture
        ' Convert.ToSingle uses below. Any other input shows the format hint and writes nothing.
        If (Splitstring.Length <> 3) OrElse Not Splitstring.All(Function(Part) Single.TryParse(Part, New Single)) Then
            MsgBox("Please insert SOP in Format '0.00; 0.00; 0.00' or select from list.")
            Exit Sub
        End If
        For i = 0 To 2
            SOP(i) = Convert.ToSingle(Splitstring(i))
        Next i

        ' The vector is scaled to unit length. An all-zero vector is left unscaled so there is no
        ' division by zero.
        Dim norm As Single = CSng(Math.Sqrt(Math.Pow(SOP(0), 2) + Math.Pow(SOP(1), 2) + Math.Pow(SOP(2), 2)))
        If norm > 0 Then
            For i = 0 To 2
                SOP(i) = SOP(i) / norm
            Next i
        End If
        Me.Label_ReferenceSOP.Text = "[" & Format(SOP(0), "0.00") & "; " & Format(SOP(1), "0.00") & "; " & Format(SOP(2), "0.00") & "]"
        ' Each component is written as an offset-binary value: -1 maps to 0, 0 maps to 32768, and
        ' +1 maps to 65536, which is clamped to 65535. Rounding and clamping keep the value inside
        ' the UShort range.
        Comm.WriteRegister(DevPM, RegTriggerRefSOP_S1, CUShort(Math.Min(65535, Math.Max(0, Math.Round(SOP(0) * 2 ^ 15 + 2 ^ 15)))))
        Comm.WriteRegister(DevPM, 600, CUShort(Math.Min(65535, Math.Max(0, Math.Round(SOP(1) * 2 ^ 15 + 2 ^ 15)))))
        Comm.WriteRegister(DevPM, 601, CUShort(Math.Min(65535, Math.Max(0, Math.Round(SOP(2) * 2 ^ 15 + 2 ^ 15)))))

    End Sub

    ''' <summary>
    ''' Copies the raw current-SOP registers unchanged into the reference registers. It then decodes
    ''' each value from offset binary only for the label, so 49152 shows as 0.50.
    ''' </summary>
    Private Sub Button_Set_Current_SOP_Click(sender As Object, e As EventArgs) Handles Button_Set_Current_SOP.Click
        Dim Temp(0 To 2) As Integer
        Dim TempSOP(0 To 2) As Single
        For i = 0 To 2
            Comm.ReadRegister(DevPM, Me.RegCurrentSOP_S1 + i, Temp(i))
            Comm.WriteRegister(DevPM, CUShort(Me.RegTriggerRefSOP_S1 + i), CUShort(Temp(i)))
            TempSOP(i) = (Temp(i) - (2 ^ 15)) / (2 ^ 15)
        Next i
        Me.Label_ReferenceSOP.Text = "[" & Format(TempSOP(0), "0.00") & "; " & Format(TempSOP(1), "0.00") & "; " & Format(TempSOP(2), "0.00") & "]"
    End Sub

    Private Sub NumBox_Frequency_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_Frequency.ValueChanged
        ' THz is converted to raw hundredths, so 193.10 becomes 19310. The value is only stored
        ' here, and this handler writes no register.
        Dim temp = CInt(CSng(NumBox_Frequency.Value) * 100)
        Me.GUI_FreqSel = temp
    End Sub

    Private Sub NumBox_ATE_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_ATE.ValueChanged

        ' A new ATE changes the sample period. The sampling-rate text, the recording-time text and
        ' the delay warnings on this form and on the speed and power distribution forms are all
        ' recomputed.
        Me.GUI_ATE = CInt(NumBox_ATE.Value)
        Comm.WriteRegister(DevPM, Me.RegATE, CUShort((Me.GUI_ATE)))
        UpdateSamplingRateText()
        UpdateMemoryTimeText()

        ' This repeats the check in UpdateLabelThresKrads, because that method is not called here.
        If ((Me.GUI_Reference_Intern_Tau * 2 ^ Me.GUI_Reference_Intern_ClkExp) < (2 ^ Me.GUI_ATE)) Then
            Me.LabelWarningDelay.Visible = True
            Me.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf (Me.GUI_Reference_Intern_ClkExp < Me.GUI_ATE) Then
            Me.LabelWarningDelay.Visible = True
            Me.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            Me.LabelWarningDelay.Visible = False
        End If
        ' The same delay check is applied to the histogram delay settings (HistTau/HistClkdiv and
        ' PowHistTau/PowHistClkdiv), and the result is shown on their own forms.
        If ((Me.HistTau * 2 ^ Me.HistClkdiv) < (2 ^ Me.GUI_ATE)) Then
            Speed_Distribution_Form.LabelWarningDelay.Visible = True
            Speed_Distribution_Form.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf (Me.HistClkdiv < Me.GUI_ATE) Then
            Speed_Distribution_Form.LabelWarningDelay.Visible = True
            Speed_Distribution_Form.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            Speed_Distribution_Form.LabelWarningDelay.Visible = False
        End If

        If ((Me.PowHistTau * 2 ^ Me.PowHistClkdiv) < (2 ^ Me.GUI_ATE)) Then
            Power_Distribution_Form.LabelWarningDelay.Visible = True
            Power_Distribution_Form.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf (Me.PowHistClkdiv < Me.GUI_ATE) Then
            Power_Distribution_Form.LabelWarningDelay.Visible = True
            Power_Distribution_Form.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            Power_Distribution_Form.LabelWarningDelay.Visible = False
        End If

    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click

    End Sub

    Private Sub Button_Activate_Int_Trigger_Click(sender As Object, e As EventArgs) Handles Button_Activate_Int_Trigger.Click
        If (Me.GUI_SDRAM_IsActive) Then 'Then recording is active, so it will be deactivated with this button press
            ' Stopping sets RecordingIsCancelled, clears GUI_AutoActivate, resets the button, and
            ' writes 1 to RegSDRAMActive.
            RecordingIsCancelled = True
            Me.Button_Activate_Int_Trigger.Text = "Start Recording"
            Me.Button_Activate_Int_Trigger.BackColor = Color.Transparent


            Me.GUI_AutoActivate = False
            Comm.WriteRegister(DevPM, RegSDRAMActive, &H1)

        Else
            ' Starting clears the cancel flag, and enables auto activation only in multiple-event
            ' mode, before Meas_Activate configures the device.
            RecordingIsCancelled = False

            If Me.CheckBox_MultipleEvents.Checked Then
                Me.GUI_AutoActivate = True
            End If
            Me.Button_Activate_Int_Trigger.Text = "Stop Recording"
            Me.Button_Activate_Int_Trigger.BackColor = Color.LightGreen
            Meas_Activate()
        End If

    End Sub

    ''' <summary>
    ''' Saves the recording settings into LastMeas* fields, then writes the recording configuration
    ''' and finally the start value to RegSDRAMActive. Both start paths also save the timestamp, set
    ''' GUI_SDRAM_IsActive, lock the scope controls and reset the block counters.
    ''' </summary>
    Private Sub Meas_Activate()
        LastMeasStokesDOP = ComboBoxRecordStokesDOP.SelectedIndex
        LastMeasMemoryExponent = GUI_Memory_Exponent
        Comm.ReadRegister(DevPM, RegNormierung, LastMeasNormalization)
        LastMeasATE = GUI_ATE

        ' The transfer position is reset on both the host side (NextAutoTransferBlock) and the
        ' device side (register 608) before a new recording.
        NextAutoTransferBlock = 0
        Comm.WriteRegister(DevPM, 608, 0)

        ' Index 0 of ComboBoxRecordStokesDOP selects 0, and every other index selects 1.
        If ComboBoxRecordStokesDOP.SelectedIndex = 0 Then
            Comm.WriteRegister(DevPM, RegSdramPowerDop, 0)
        Else
            Comm.WriteRegister(DevPM, RegSdramPowerDop, 1)
        End If

        If CheckBoxAutoPowerLeftShift.Checked Then
            Dim temp As Integer
            Comm.ReadRegister(DevPM, RegCurrentPowerInuW, temp)
            ' Picks the largest shift that keeps power × 2^shift within 2^15: floor(log2(32768 /
            ' power)), clamped to 0..15. A power of 1000 µW gives log2(32.77)≈5.03, so the shift
            ' is 5. A reading of 0 gives an infinite quotient, which clamps to 15.
            NumBox_PowerLeftShift.Value = Math.Floor(Math.Min(15, Math.Max(0, Math.Log10((2 ^ 15) / temp) / Math.Log10(2))))
        End If

        MemoryPowerLeftShift = NumBox_PowerLeftShift.Value
        Comm.WriteRegister(DevPM, RegPowerLeftShift, CUShort(MemoryPowerLeftShift))

        Dim Delaytau As Integer, Delayclkexp As Byte
        '###RegBNCDelay 
        Delaytau = CInt(Math.Max(0, NumBoxBNCDelayTau.Value - BNCDelayOffset))
        Delayclkexp = NumBoxBNCDelayClkExp.Value
        ' Packs the BNC delay as clkexp × 512 + tau, where tau has BNCDelayOffset subtracted and
        ' is floored at 0. Example: clkexp 3 and tau 100 give 1636.
        Comm.WriteRegister(DevPM, 739, CInt(Math.Round(Delayclkexp * 512 + Delaytau)))

        ' ### BNCDelay Ende

        Comm.WriteRegister(DevPM, 620, Me.PowerThreshForSOPTRig.Value)
        ' These two values are also saved to My.Settings so they survive a restart. They are
        ' written to disk by the Save call at the end.
        My.Settings.PowerThreshForSOPTRig = CInt(Me.PowerThreshForSOPTRig.Value)
        Comm.WriteRegister(DevPM, 713, ComboBoxPreTriggerDataRatio.SelectedIndex)
        My.Settings.PreTriggerRatio = ComboBoxPreTriggerDataRatio.SelectedIndex

        EventDataTimeStampsActivated = False
        If Not (CheckBoxTriggerEvent.Checked) Then
            ' This is continuous recording: RegSDRAMActive gets 1, and LastRegWasCyclic is saved
            ' as False.
            Comm.WriteRegister(DevPM, RegSDRAMActive, &H1)
            My.Settings.LastRegWasCyclic = False


            ' Index 0 of the timestamp selector stamps local time, and any other index stamps UTC.
            ' The ticks are saved so the start time persists.
            If Me.ToolStripTimestamp.SelectedIndex = 0 Then
                TimestampStart = Date.Now
            Else
                TimestampStart = Date.UtcNow
            End If
            My.Settings.LastTriggerTimeStamp = TimestampStart.Ticks
            GUI_SDRAM_IsActive = True

            Oscilloscope.GroupBoxScopeControls1.Enabled = False
            Oscilloscope.GroupBoxScopeControls2.Enabled = False

            PM_CurBlock = 0
            PM_CurBlock_True = 0
            PM_CurBlock_Rounds = 0


        Else
            ' At least one of the internal, power or external gate/trigger enables must equal 1.
            ' Value 2 does not count as a trigger source, and if this check fails nothing is
            ' armed.
            If (Not (Me.GUI_IntGateTrigEnable = 1) And Not (Me.GUI_PowGateTrigEnable = 1) And Not (Me.GUI_ExtGateTrigEnable = 1)) Then
                MsgBox("Warning: For event recording at least one trigger source must be selected in the 'Triggering/Gating' tab.")
            Else


                Dim Temp As Integer
                ' Computes the block count minus one, 2^(26−exp)−1, clamped to 1..65535. Exponent
                ' 20 gives 63, exponent 10 gives 65535, and exponent 26 gives 0, which is raised
                ' to 1.
                Temp = CInt(2 ^ (26 - Me.GUI_Memory_Exponent) - 1)
                Temp = Math.Min(65535, Temp)
                Temp = Math.Max(1, Temp)
                ' Multiple-event mode writes the block count to register 594 and &H1D to
                ' RegSDRAMActive. Single-event mode writes 0 and &H5.
                If (Me.CheckBox_MultipleEvents.Checked) Then
                    Comm.WriteRegister(DevPM, 594, CUShort(Temp))
                    Comm.WriteRegister(DevPM, RegSDRAMActive, &H1D)
                Else
                    Comm.WriteRegister(DevPM, 594, 0)
                    Comm.WriteRegister(DevPM, RegSDRAMActive, &H5)
                End If
                My.Settings.LastRegWasCyclic = True

                If Me.ToolStripTimestamp.SelectedIndex = 0 Then
                    TimestampStart = Date.Now
                Else
                    TimestampStart = Date.UtcNow
                End If
                My.Settings.LastTriggerTimeStamp = TimestampStart.Ticks
                GUI_SDRAM_IsActive = True

                Oscilloscope.GroupBoxScopeControls1.Enabled = False
                Oscilloscope.GroupBoxScopeControls2.Enabled = False

                PM_CurBlock = 0
                PM_CurBlock_True = 0
                PM_CurBlock_Rounds = 0
            End If

        End If
        ' Runs on every path, including the path where no trigger source is selected, so the
        ' settings changed above are always saved.
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The reference delay register packs ClkExp × 128 + (tau − 1) × 2 + the use-internal flag.
    ''' ClkExp 2, tau 5 and flag 1 give 265, with a delay of 10 × 5 × 4 = 200 ns. Writes are skipped
    ''' while GUI_Initialize_Active is set.
    ''' </summary>
    Private Sub NumBox_Reference_Tau_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_Reference_Tau.ValueChanged
        If Not (GUI_Initialize_Active) Then
            GUI_Reference_Intern_Tau = NumBox_Reference_Tau.Value
            Comm.WriteRegister(DevPM, RegTriggerRefSopDelayed, GUI_Reference_Intern_ClkExp * 128 + (GUI_Reference_Intern_Tau - 1) * 2 + GUI_Reference_Use_Intern)
            Label_Reference_Delay.Text = "= " & CStr(10 * GUI_Reference_Intern_Tau * 2 ^ GUI_Reference_Intern_ClkExp) & " ns"
            UpdateLabelThresKrads()
        End If
    End Sub

    ''' <summary>
    ''' Writes the same packed register as the tau handler, from the new ClkExp, and then refreshes
    ''' the delay and threshold labels.
    ''' </summary>
    Private Sub NumBox_Reference_ClkExp_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_Reference_ClkExp.ValueChanged
        If Not (GUI_Initialize_Active) Then
            GUI_Reference_Intern_ClkExp = NumBox_Reference_ClkExp.Value
            Comm.WriteRegister(DevPM, RegTriggerRefSopDelayed, GUI_Reference_Intern_ClkExp * 128 + (GUI_Reference_Intern_Tau - 1) * 2 + GUI_Reference_Use_Intern)
            Label_Reference_Delay.Text = "= " & CStr(10 * GUI_Reference_Intern_Tau * 2 ^ GUI_Reference_Intern_ClkExp) & " ns"
            UpdateLabelThresKrads()
        End If
    End Sub

    ''' <summary>
    ''' The flag becomes the lowest bit of the packed register. ClkExp is re-read from its box so
    ''' the packed value matches the control, but the threshold label is not refreshed here.
    ''' </summary>
    Private Sub RadioButton_Delayed_Reference_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Delayed_Reference.CheckedChanged
        If Not (GUI_Initialize_Active) Then
            If Me.RadioButton_Delayed_Reference.Checked = False Then
                Me.GUI_Reference_Use_Intern = 0
            Else
                Me.GUI_Reference_Use_Intern = 1
            End If
            GUI_Reference_Intern_ClkExp = NumBox_Reference_ClkExp.Value
            Comm.WriteRegister(DevPM, RegTriggerRefSopDelayed, GUI_Reference_Intern_ClkExp * 128 + (GUI_Reference_Intern_Tau - 1) * 2 + GUI_Reference_Use_Intern)
            Label_Reference_Delay.Text = "= " & CStr(10 * GUI_Reference_Intern_Tau * 2 ^ GUI_Reference_Intern_ClkExp) & " ns"

        End If
    End Sub

#End Region


#Region "Form Settings"

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click

        ' The timer is stopped first, so no further ticks fire while the device links are being
        ' closed.
        UpdateTimer.Stop()


        ' Each of DevPM, DevEPS and DevLU is closed through whichever link it reports, with USB
        ' checked before LAN.
        If Me.DevPM.IsConnectedByUSB Then
            Me.Comm.USB_Disconnect(DevPM)
        ElseIf Me.DevPM.IsConnectedByLAN Then
            Me.Comm.LAN_Disconnect(DevPM)
        End If
        If Me.DevEPS.IsConnectedByUSB Then
            Me.Comm.USB_Disconnect(DevEPS)
        ElseIf Me.DevEPS.IsConnectedByLAN Then
            Me.Comm.LAN_Disconnect(DevEPS)
        End If
        If Me.DevLU.IsConnectedByUSB Then
            Me.Comm.USB_Disconnect(Me.DevLU)
        ElseIf Me.DevLU.IsConnectedByLAN Then
            Me.Comm.LAN_Disconnect(Me.DevLU)
        End If

        Me.Close()

    End Sub


    'Attempt to Stop Timer on closing
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This also runs for the Me.Close call in CloseButton_Click, so every close path stops the
        ' timer.
        UpdateTimer.Stop()
    End Sub

    Private Sub Button_Show_Sphere_Live_Click(sender As Object, e As EventArgs) Handles Button_Show_Sphere_Live.Click
        SphereFR.RadioButtonLive.Checked = True

        SphereLive = True
        ' Writes 0 to register 698 and sets NewG on the sphere form before showing it in live
        ' mode.
        Comm.WriteRegister(DevPM, 698, 0)
        SphereFR.NewG = True
        OpenSphereFr()
    End Sub

    Sub OpenSphereFr()
        ' ShowSphereFr keeps Show from being repeated on an open form. CloseSphereFr hides the
        ' form instead of closing it, so the same instance is reused and the flags are cleared.
        If ShowSphereFr = True Then Exit Sub
        SphereFR.Show()
        ShowSphereFr = True
    End Sub

    Sub CloseSphereFr()
        SphereFR.Hide()
        ShowSphereFr = False
        SphereLive = False
    End Sub

    Private Sub ComboBoxNormalization_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxNormalization.SelectedIndexChanged
        ' The index is only stored here. Meas_Activate reads the normalization from the device
        ' register instead.
        Me.GUI_Normierung = ComboBoxNormalization.SelectedIndex
    End Sub

    Private Sub Button_ShowOscilloscope_Click(sender As Object, e As EventArgs) Handles Button_ShowOscilloscope.Click
        Oscilloscope.Show()

        OscilloscopeIsShown = True


        ' With a device link, the scope opens in memory mode on block 0. The zoom level is 25 −
        ' exponent, and the view is centred at half a block, 2^(exp−1). Exponent 20 gives zoom 5
        ' and centre 524288. Without a link, the scope opens in file mode.
        If (Me.DevPM.IsConnectedByUSB Or Me.DevPM.IsConnectedByLAN) Then
            Oscilloscope.RadioButtonMemory.Checked = True
            Me.Daten_laden_ts(0)
            Oscilloscope.Button_Save_Data_Grid.Enabled = True
            Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
            Oscilloscope.LocalDataParameters = Me.CurrentMemoryParameters
            Oscilloscope.MemoryZoomLevel = 25 - CurrentMemoryParameters.MemoryExponent
            Oscilloscope.MemoryDataCenter = CInt(2 ^ (CurrentMemoryParameters.MemoryExponent - 1))
            Oscilloscope.Data_Replot_zoom()
        Else
            Oscilloscope.RadioButtonFile.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both the button that gets cleared and the one that gets checked.
    ''' Each handler in this group writes only when its own button is checked, so the field takes
    ''' the value of the selected option: 0, 1 or 2 for the enables, and 0 or 1 for active-low.
    ''' </summary>
    Private Sub RadioButtonIntGateTrig0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntGateTrig0.CheckedChanged
        If (RadioButtonIntGateTrig0.Checked) Then
            GUI_IntGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonIntGateTrig1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntGateTrig1.CheckedChanged
        If (RadioButtonIntGateTrig1.Checked) Then
            GUI_IntGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonIntGateTrig2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntGateTrig2.CheckedChanged
        If (RadioButtonIntGateTrig2.Checked) Then
            GUI_IntGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonIntGateTrigActLow0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntGateTrigActLow0.CheckedChanged
        If (RadioButtonIntGateTrigActLow0.Checked) Then
            GUI_IntGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonIntGateTrigActLow1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonIntGateTrigActLow1.CheckedChanged
        If (RadioButtonIntGateTrigActLow1.Checked) Then
            GUI_IntGateTrigActiveLow = 1
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowGateTrig0.CheckedChanged
        If (RadioButtonPowGateTrig0.Checked) Then
            GUI_PowGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowGateTrig1.CheckedChanged
        If (RadioButtonPowGateTrig1.Checked) Then
            GUI_PowGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowGateTrig2.CheckedChanged
        If (RadioButtonPowGateTrig2.Checked) Then
            GUI_PowGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonPowGateTrigActLow0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowGateTrigActLow0.CheckedChanged
        If (RadioButtonPowGateTrigActLow0.Checked) Then
            GUI_PowGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonPowGateTrigActLow1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowGateTrigActLow1.CheckedChanged
        If (RadioButtonPowGateTrigActLow1.Checked) Then
            GUI_PowGateTrigActiveLow = 1
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtGateTrig0.CheckedChanged
        If (RadioButtonExtGateTrig0.Checked) Then
            GUI_ExtGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtGateTrig1.CheckedChanged
        If (RadioButtonExtGateTrig1.Checked) Then
            GUI_ExtGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtGateTrig2.CheckedChanged
        If (RadioButtonExtGateTrig2.Checked) Then
            GUI_ExtGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonExtGateTrigActLow0_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtGateTrigActLow0.CheckedChanged
        If (RadioButtonExtGateTrigActLow0.Checked) Then
            GUI_ExtGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonExtGateTrigActLow1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtGateTrigActLow1.CheckedChanged
        If (RadioButtonExtGateTrigActLow1.Checked) Then
            GUI_ExtGateTrigActiveLow = 1
        End If
    End Sub

#End Region

End Class
