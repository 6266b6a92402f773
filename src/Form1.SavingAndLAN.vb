' Form event handlers for starting and stopping file saving, connecting over LAN, and pushing a
' few GUI settings to the connected device. Starting a save builds the base path
' System_Filename_Rumpf from a file dialog and resets the block counters before it sets
' GUI_AutoSave, which the rest of the form reads elsewhere. Several handlers return early while
' GUI_Initialize_Active is set. They only write to the device when it is connected by USB or LAN.
Imports PM1000.D2XX_Unit_NET
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    'Wird vom Windows Form-Designer benötigt.

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Button Start/Stop Saving"
    Private Sub ButtonStartSaving_Click(sender As Object, e As EventArgs) Handles ButtonStartSaving.Click
        ' The same button toggles between start and stop, and GUI_AutoSave decides which branch
        ' runs.
        If GUI_AutoSave = False Then
            Label_CurFile.Text = Format(0, "000") + " Files saved."
            Dim MyselectDiag As New SaveFileDialog()
            FileOverwrite = False
            ' Index 0 of ComboBoxBinary picks the binary format. Any other index picks text.
            If ComboBoxBinary.SelectedIndex = 0 Then
                MyselectDiag.Filter = "Binary Files (*.bin)|*.bin"
            Else
                MyselectDiag.Filter = "Text Files (*.txt)|*.txt"
            End If
            MyselectDiag.Title = "Save Data As"
            Dim result As System.Windows.Forms.DialogResult = MyselectDiag.ShowDialog()
            ' Both conditions are checked, so a cancelled dialog or an empty name leaves every
            ' path and flag unchanged.
            If result = System.Windows.Forms.DialogResult.OK And MyselectDiag.FileName.Length > 0 Then 'cancel maybe no name, so check
                System_Filename_Path = Path.GetDirectoryName(MyselectDiag.FileName)
                System_Filename_File = Path.GetFileNameWithoutExtension(MyselectDiag.FileName)
                System_Filename_Ext = Path.GetExtension(MyselectDiag.FileName)
                System_Filename = MyselectDiag.FileName
                ' Index 1 puts the files in a subfolder named after the file plus "000". For
                ' C:\d\run.bin that is C:\d\run000, and the base becomes C:\d\run000\run.
                If ToolStripComboBoxSubDirs.SelectedIndex = 1 Then ' use filename + 000 subfolder
                    If Not IO.Directory.Exists(System_Filename_Path + "\" + System_Filename_File + "000") Then
                        Try
                            IO.Directory.CreateDirectory(System_Filename_Path + "\" + System_Filename_File + "000")
                        Catch ex As Exception
                            ' A failed directory creation is reported and saving does not start.
                            MsgBox(ex.ToString)
                            Exit Sub
                        End Try
                    End If
                    ' System_Filename_Rumpf has no extension. The extension is kept apart in
                    ' System_Filename_Ext.
                    System_Filename_Rumpf = System_Filename_Path + "\" + System_Filename_File + "000\" + System_Filename_File
                Else ' use selected filename as base
                    System_Filename_Rumpf = System_Filename_Path + "\" + System_Filename_File
                End If

                ' Counters are reset before GUI_AutoSave becomes True, so a new run never starts
                ' from an old run's block position.
                PM_CurBlock_Rounds = 0
                NextAutoTransferBlock = 0
                GUI_AutoSave_Counter = 0

                GUI_AutoSave = True
                ButtonStartSaving.Text = "Stop Saving"
                ButtonStartSaving.BackColor = Color.LightGreen
            End If
        Else
            ' Stopping also sets CancelTransfer. GUI_AutoSave is cleared in the same step.
            CancelTransfer = True
            GUI_AutoSave = False
            ButtonStartSaving.Text = "Start Saving"
            ButtonStartSaving.BackColor = Color.Transparent
        End If
    End Sub
#End Region

    Private Sub ButtonShowDeviceInfo_Click(sender As Object, e As EventArgs) Handles ButtonShowDeviceInfo.Click
        InfoBox.LabelInfo.Text = InfoString + vbCr + FreqString
        InfoBox.Show()
    End Sub

    Private Sub TextBoxLanDevice_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxLanDevice.KeyPress
        ' InStr returns 0 when the typed character is not a digit, a dot or backspace (ChrW(8)).
        ' Such keys are swallowed.
        If InStr("0123456789." & ChrW(8), CStr(e.KeyChar)) = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub ButtonLanConnect_Click(sender As Object, e As EventArgs) Handles ButtonLanConnect.Click
        Dim IpAddress = TextBoxLanDevice.Text
        ' Only a result above zero counts as connected. The address is stored in the settings only
        ' then.
        If Comm.LAN_Connect(DevPM, IpAddress) > 0 Then
            InfoString = "Connected to LAN device" & vbCr & vbCr
            My.Settings.LastConnectedByLAN = True
            My.Settings.LastIpAddress = IpAddress
            My.Settings.Save()
            ' A short pause comes before GUI_Initialize reads the device. The update timer is then
            ' started at an interval of 100.
            D2XX_Unit_NET.Sleep(100)
            GUI_Initialize()
            UpdateTimer.Interval = 100
            UpdateTimer.Start()
        End If
    End Sub

    Private Sub ComboBoxIStates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxIStates.SelectedIndexChanged
        ' The three buttons stay disabled after any change of state count.
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_Ref_OldTable.Enabled = False
        Button_Sweep_LU1000.Enabled = False 'Button  disabled until calibration loaded
        ' Index to count: 0→20, 1→14, 2→8, 3→6. Any other index, including -1 with nothing
        ' selected, gives 4.
        Select Case ComboBoxIStates.SelectedIndex
            Case 0
                iStatesLocal = 20
            Case 1
                iStatesLocal = 14
            Case 2
                iStatesLocal = 8
            Case 3
                iStatesLocal = 6
            Case Else
                iStatesLocal = 4
        End Select
    End Sub

    Private Sub RadioButtonPowTrans_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowTrans.CheckedChanged
        UpdatePowTransRegister()
        ' Checking this button clears PowThresh. Unchecking it raises this handler again, which
        ' rewrites the register without the mode bit.
        If RadioButtonPowTrans.Checked = True Then
            RadioButtonPowThresh.Checked = False
        End If
    End Sub

    Private Sub NumericUpDown_PowTransFact_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_PowTransFact.ValueChanged
        UpdatePowTransRegister()
    End Sub

    Private Sub UpdatePowTransRegister()
        If GUI_Initialize_Active = True Then Return
        Dim Value_GUI As Single = NumericUpDown_PowTransFact.Value
        Dim RegVal As Int32
        ' Turns the dB value into linear form scaled by 1024. For 3 dB: 1024·10^0.3 ≈ 2043. Values
        ' from about 15.05 dB up are capped at 32767, so bit 15 stays free.
        RegVal = CInt(1024.0 * (10 ^ (Value_GUI / 10.0F)))
        RegVal = Math.Min(32767, RegVal)
        If RadioButtonPowTrans.Checked = True Then
            ' Bit 15 marks transmission mode. For example, 2043 becomes 34811.
            RegVal += 32768
        End If

        If (DevPM.IsConnectedByLAN Or DevPM.IsConnectedByUSB) Then
            Comm.WriteRegister(DevPM, RegPowTransFact, RegVal)
        End If
    End Sub

    Private Sub RadioButtonPowThresh_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowThresh.CheckedChanged
        If RadioButtonPowThresh.Checked = True Then
            RadioButtonPowTrans.Checked = False
        End If
    End Sub

    Private Sub ComboBoxOptBand_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOptBand.SelectedIndexChanged
        If GUI_Initialize_Active = True Then Return

        If DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN Then
            ' The band is stored only while connected and not initializing.
            GUI_BandSel = ComboBoxOptBand.SelectedIndex
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' RegTransferActive stays set during both timing loops and is cleared at the end. A pause
        ' comes before the first measurement.
        RegTransferActive = True
        Sleep(500)
        Dim starting = Now

        ' Each loop times 1000 reads of one register. The TimeSpan shows the total for all reads,
        ' not the time per read.
        For test = 0 To 999
            Comm.ReadRegister(DevEPS, 84, DummyInt)
        Next

        Dim ending = Now
        Dim difference As TimeSpan = TimeSpan.FromTicks(ending.Ticks - starting.Ticks)
        MsgBox("EPS read Time: " & difference.ToString)

        starting = Now

        For test = 0 To 999
            Comm.ReadRegister(DevPM, RegTriggerThreshold, DummyInt)
        Next

        ending = Now
        difference = TimeSpan.FromTicks(ending.Ticks - starting.Ticks)
        MsgBox("PM read Time: " & difference.ToString)

        RegTransferActive = False

    End Sub
End Class
