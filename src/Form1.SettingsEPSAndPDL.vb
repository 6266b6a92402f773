' Handles the main form's settings and menu events, the EPS connection, and the
' PDL/extinction-ratio search. Most settings handlers store a combo box index in My.Settings and
' save at once. Some also write a register over Comm when the power meter DevPM is connected.
' Calibration values move between DevPM registers and a text file holding one signed number per
' line, offset by 2^15. PDL_Extinction_messen drives the EPS DAC registers in a maximum pass and
' then a minimum pass, averages the power after each pass, and then calls PDL_Evaluate.
Option Explicit On

Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports MathNet.Numerics


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Config Objektvariablen"

    Private Sub RadioButtonExtCalibration_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExtCalibration.CheckedChanged
        ' The register value is 1 when external calibration is checked and 0 when it is not. The
        ' user calibration group can only be edited while it is 1. ButtonWriteCalToFlash_Click
        ' later adds 2 to whatever this register holds.
        If RadioButtonExtCalibration.Checked = True Then
            GUI_ExtCalibration = 1
            Comm.WriteRegister(DevPM, RegUseExtCal, GUI_ExtCalibration)
            GroupBoxUserCalibration.Enabled = True
        Else
            GUI_ExtCalibration = 0
            Comm.WriteRegister(DevPM, RegUseExtCal, GUI_ExtCalibration)
            GroupBoxUserCalibration.Enabled = False
        End If
    End Sub

    Private Sub ToolStripLogFileDirectoryChanged() Handles ToolStripLogFileDirectory.SelectedIndexChanged
        ' Index 0 puts the log on the desktop. Any other index uses the bare file name, which is
        ' relative and so resolves against the process working directory.
        If ToolStripLogFileDirectory.SelectedIndex = 0 Then
            My.Settings.LogFilePathIsApp = 0
            My.Settings.Save()
            LOGFILE_FULLPATHNAME = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & LOGFILE_NAME
        Else
            My.Settings.LogFilePathIsApp = 1
            My.Settings.Save()
            LOGFILE_FULLPATHNAME = LOGFILE_NAME
        End If
        ' The current LogString is appended at once, so the newly chosen log location starts with
        ' the session log.
        AddToLogFile(LOGFILE_FULLPATHNAME, vbCr & LogString & vbCr)
    End Sub

    Private Sub ToolStripTimestampChanged() Handles ToolStripTimestamp.SelectedIndexChanged
        ' The stored value is 0 for local time and 1 for UTC, taken from the selected index.
        If ToolStripTimestamp.SelectedIndex = 0 Then 'Local time
            My.Settings.TimestampIsUTC = 0
            My.Settings.Save()
        Else
            My.Settings.TimestampIsUTC = 1
            My.Settings.Save()
        End If
    End Sub

    Private Sub UseBinaryFilesChanged() Handles ComboBoxBinary.SelectedIndexChanged
        ' The raw index is stored. SaveDataFullMemoryBlocksToolStripMenuItem_Click treats index 0
        ' as binary (.bin) and any other index as text.
        My.Settings.UseBinaryFiles = ComboBoxBinary.SelectedIndex
        My.Settings.Save()
    End Sub

    Private Sub SubDirsChanged() Handles ToolStripComboBoxSubDirs.SelectedIndexChanged
        My.Settings.SubDirs = ToolStripComboBoxSubDirs.SelectedIndex
        My.Settings.Save()
    End Sub

    Private Sub SaveIndexFileChanged() Handles ComboBoxSaveIndexFile.SelectedIndexChanged
        My.Settings.SaveIndexFile = ComboBoxSaveIndexFile.SelectedIndex
        My.Settings.Save()
    End Sub

    Private Sub AutoAverageChanged() Handles ComboBoxAutoAveraging.SelectedIndexChanged
        My.Settings.AutoAverage = ComboBoxAutoAveraging.SelectedIndex
        My.Settings.Save()
        ' The register is written only while a connection exists. Otherwise the choice is just
        ' kept in My.Settings.
        If DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN Then
            ' Newer firmware takes a level value in register 732: 1 for index 0 and 3 otherwise.
            ' Older firmware takes 0 or the summed flag value 128+8+2+1 = 139.
            If DeviceFirmwareVersion >= 4115 Then  'Firmware timestamp 2020-04-09
                If ComboBoxAutoAveraging.SelectedIndex = 0 Then
                    Comm.WriteRegister(DevPM, 732, 1) 'Minimum
                Else
                    Comm.WriteRegister(DevPM, 732, 3) 'Reduced (2) OR Maximum (3)
                End If
            Else
                If ComboBoxAutoAveraging.SelectedIndex = 0 Then
                    Comm.WriteRegister(DevPM, 732, 0) 'Auto Averaging Off
                Else
                    Comm.WriteRegister(DevPM, 732, 128 + 8 + 2 + 1) 'Auto Averaging On (128), Average 400 Values (8)
                End If
            End If
        End If
    End Sub

    Private Sub ToolStripPowerReferenceChanged() Handles ToolStripPowerReference.TextChanged
        If DevPM.IsConnectedByLAN Or DevPM.IsConnectedByUSB Then
            If IsNumeric(ToolStripPowerReference.Text) AndAlso CDbl(ToolStripPowerReference.Text) >= 0 AndAlso CDbl(ToolStripPowerReference.Text) < Integer.MaxValue Then
                ' Values above 65535 are capped for the register but saved uncapped in the
                ' settings. CInt rounds fractional text; negative text or text beyond the Int32
                ' range counts as not numeric.
                Comm.WriteRegister(DevPM, RegExtPowRef, Math.Min(65535.0, CInt(ToolStripPowerReference.Text))) 'Maximum force input
                My.Settings.PowerReference = CInt(ToolStripPowerReference.Text)
                My.Settings.Save()
            Else
                ' Resetting the text raises TextChanged again, so the default of 1000 then passes
                ' the numeric check and is written to the register and the settings.
                ToolStripPowerReference.Text = "1000"
            End If
        End If
    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisconnectToolStripMenuItem.Click
        ' Only the first ComPortBox1 entry is selected. With an empty list, nothing happens.
        If ComPortBox1.Items.Count > 0 Then
            ComPortBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub SaveDataFullMemoryBlocksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveDataFullMemoryBlocksToolStripMenuItem.Click
        Dim i_loop As UShort

        ' The saved-files counter is reset to "000" before the device check, so it shows zero even
        ' when nothing is connected.
        Label_CurFile.Text = Format(0, "000") & " Files saved."

        If DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN Then
            Dim DateiDlg = New SaveFileDialog()
            FileOverwrite = True
            If ComboBoxBinary.SelectedIndex = 0 Then
                DateiDlg.Filter = "Binary Files (*.bin)|*.bin"
            Else
                DateiDlg.Filter = "Text Files (*.txt)|*.txt"
            End If
            DateiDlg.Title = "Save Data As"
            If DateiDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK And DateiDlg.FileName.Length > 0 Then
                System_Filename = DateiDlg.FileName
                ' Mid with a start of Length-3 takes the last four characters as the extension.
                ' For example, "C:\d\run.bin" gives ".bin" and a stem of "C:\d\run".
                System_Filename_Ext = Mid(System_Filename, System_Filename.Length - 3) 'Extension
                System_Filename_Rumpf = Mid(System_Filename, 1, System_Filename.Length - 4) 'Filename
                ' Blocks 0 to PM_CurBlock-1 are loaded, and at least block 0 even when PM_CurBlock
                ' is 0. With PM_CurBlock = 3, the files are run_Ev000.bin, run_Ev001.bin and
                ' run_Ev002.bin.
                For i_loop = 0 To Math.Max(0, PM_CurBlock - 1)
                    System_Filename = System_Filename_Rumpf & Format(i_loop, "_Ev000") & System_Filename_Ext
                    ProgressFormX.Text = "Please wait  while loading data block " & i_loop + 1 & " of " & Math.Max(0, PM_CurBlock - 1) + 1 & " ..."
                    ' The update timer is stopped around each block load and save. It is restarted
                    ' before the cancel check, so it runs again even when the loop exits early.
                    UpdateTimer.Stop()
                    Daten_laden_ts(i_loop)
                    ' A cancelled block is not saved, and the blocks after it are not loaded.
                    If Not CancelTransfer Then
                        Call FileIO.SaveData(CurrentMemoryParameters)
                        Label_CurFile.Text = Format(i_loop + 1, "000") & " Files saved."
                    End If
                    UpdateTimer.Start()
                    If CancelTransfer Then Exit For
                Next i_loop
                ' The progress caption is put back to its generic text after the loop, whether it
                ' finished or was cancelled.
                ProgressFormX.Text = "Please wait  while loading data ..."
            End If
        Else
            MsgBox("Device not connected.")
        End If
    End Sub

    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Shows InfoString and FreqString in the shared InfoBox, which is opened without blocking
        ' the main form.
        InfoBox.LabelInfo.Text = InfoString & vbCr & FreqString
        InfoBox.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        ' The About text also collects exception texts appended by ButtonSaveCalToFile_Click.
        InfoBox.LabelInfo.Text = AboutString
        InfoBox.Show()
    End Sub

    Private Sub ButtonSaveCalToFile_Click(sender As Object, e As EventArgs) Handles ButtonSaveCalToFile.Click
        Dim DateiDlg As New SaveFileDialog
        Dim MyFileStream As System.IO.FileStream
        Dim MyBinaryWriter As BinaryWriter
        Dim tempString As String
        Dim DummyInt As Integer
        Dim i As Integer, ii As Integer

        ' FileOverwrite is set here as well as in the block export.
        FileOverwrite = True

        DateiDlg.Filter = "Text Files (*.txt)|*.txt"
        DateiDlg.Title = "Save data as"

        If DateiDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK And DateiDlg.FileName.Length > 0 Then
            System_Filename = DateiDlg.FileName
            Try
                'Open file
                MyFileStream = New System.IO.FileStream(System_Filename, FileMode.Create)
                MyBinaryWriter = New BinaryWriter(MyFileStream)

                'Parameter
                For i = 0 To 15
                    ' Each of the 16 coefficient registers from RegUserCalM onward is read and
                    ' written as a signed number. For example, a register value of 30000 becomes
                    ' "-2768" and 32768 becomes "0".
                    Comm.ReadRegister(DevPM, RegUserCalM + i, DummyInt)
                    tempString = CStr(DummyInt - 2 ^ 15) & vbCr
                    For ii = 0 To tempString.Length - 1
                        ' Characters are written one at a time through BinaryWriter, and lines end
                        ' with a bare carriage return. StreamReader.ReadLine in
                        ' ButtonLoadCalFromFile_Click also treats a bare CR as a line end.
                        MyBinaryWriter.Write(tempString(ii))
                    Next
                Next i

                ' This register is saved signed like the coefficients, as the load adds 2^15 back
                ' to every line.
                Comm.ReadRegister(DevPM, RegUserCalFP, DummyInt)
                tempString = CStr(DummyInt - 2 ^ 15) & vbCr
                For ii = 0 To tempString.Length - 1
                    MyBinaryWriter.Write(tempString(ii))
                Next

                'Close
                MyFileStream.Close()
                MyBinaryWriter.Close()
            Catch ex As Exception 'Fehler
                ' The error is shown and also appended to AboutString, up to about 20000
                ' characters.
                If MyFileStream IsNot Nothing Then MyFileStream.Close()
                If AboutString.Length < 20000 Then AboutString = AboutString & vbCr & ex.ToString & vbCr 'Buffer
                MsgBox("The file could not be written:" & ex.Message)
            End Try
        End If

    End Sub

    Private Sub ButtonLoadCalFromFile_Click(sender As Object, e As EventArgs) Handles ButtonLoadCalFromFile.Click
        Dim openFileDialog1 As New OpenFileDialog()
        Dim sr As StreamReader
        Dim Line As String
        Dim i As Integer, DummyInt As Integer

        openFileDialog1.CheckFileExists = False
        openFileDialog1.CheckPathExists = True
        openFileDialog1.AddExtension = True
        openFileDialog1.Filter = "Text File (*.txt)|*.txt|All Files (*.*)|*.*"
        openFileDialog1.FilterIndex = 1

        If (openFileDialog1.ShowDialog() = DialogResult.OK) Then
            System_Filename = openFileDialog1.FileName
            Try
                sr = New StreamReader(System_Filename)
                i = 0
                ' Line i is written to RegUserCalM + i after adding 2^15 back; for example,
                ' "-2768" becomes 30000. Reading stops at end of file or after 17 lines, so a
                ' 17-line file from the save routine fills offsets 0 to 16.
                Do
                    Line = sr.ReadLine
                    If Not Line Is Nothing Then
                        ' A non-numeric line makes CInt throw. The catch then closes the reader,
                        ' and any registers already written keep their new values.
                        DummyInt = CInt(Line)
                        Comm.WriteRegister(DevPM, CUShort(RegUserCalM + i), CUShort(DummyInt + 2 ^ 15))
                    End If
                    i = i + 1
                Loop Until Line Is Nothing Or i > 16
                sr.Close()
            Catch Except As Exception
                If sr IsNot Nothing Then sr.Close()
                MsgBox("The file could not be read:" & Except.Message)
            End Try
        End If
    End Sub

    Private Sub ButtonWriteCalToFlash_Click(sender As Object, e As EventArgs) Handles ButtonWriteCalToFlash.Click
        ' The current value of RegUseExtCal is kept and 2 is added to it. For example, 1 (external
        ' calibration on) is written back as 3, and 0 as 2.
        Comm.ReadRegister(DevPM, RegUseExtCal, DummyInt)
        Comm.WriteRegister(DevPM, RegUseExtCal, 2 + DummyInt)
        MsgBox("User configuration has been stored in PM1000 Flash memory")
    End Sub

    Private Sub ButtonResetDarkCurrent_Click(sender As Object, e As EventArgs) Handles ButtonResetDarkCurrent.Click
        Dim iDummy As Integer, UDummy As UShort, iComp As Integer

        ' The button stays disabled for the whole sequence, including while the warning box is
        ' open.
        ButtonResetDarkCurrent.Enabled = False

        'Check if there is no light

        Comm.ReadRegister(DevPM, RegCurrentPowerInuW, iDummy)
        ' A reading above 10 only brings up a warning. After OK, the dark values are taken
        ' regardless of the light level.
        If iDummy > 10 Then
            MsgBox("Please turn off optical power." & vbCr & "Press OK to proceed...")
        End If

        'Read Dark Current Registers (non volatile memory) and write to Dark Current Registers (volatile memory)

        Comm.WriteRegister(DevPM, 708, 1)
        ' Register 708 is set first, and the 200 ms pause separates that switch from the reads of
        ' 672 to 675.
        Sleep(200)

        For iComp = 0 To 3
            ' The four values at 672 to 675 are copied one to one into 676 to 679, so iComp = 2
            ' copies 674 into 678.
            Comm.ReadRegister(DevPM, 672 + iComp, UDummy)
            Comm.WriteRegister(DevPM, CUShort(676 + iComp), UDummy)
        Next iComp

        ' The menu item's Enabled state decides whether the second set of dark values exists.
        If HighSensitivityModeToolStripMenuItem.Enabled = True Then 'Firmware timestamp 2021-01-07 (introduction of 2nd set of Dark Values)

            Comm.WriteRegister(DevPM, 708, 0) 'Switch to high sensitivity mode
            Sleep(200)

            'Second set of Dark Current Registers
            For iComp = 0 To 3
                Comm.ReadRegister(DevPM, 672 + iComp, UDummy)
                ' In this mode, the same source registers 672 to 675 are copied into the second
                ' set at 776 to 779.
                Comm.WriteRegister(DevPM, CUShort(776 + iComp), UDummy)
            Next iComp

            ' Register 708 is restored from the combo selection: index 1 gives 0, index 2 gives 1,
            ' and any other index gives 2.
            If ToolStripComboBoxHighSensitivityMode.SelectedIndex = 1 Then
                Comm.WriteRegister(DevPM, 708, 0) 'High sensitivity low noise mode
            ElseIf ToolStripComboBoxHighSensitivityMode.SelectedIndex = 2 Then
                Comm.WriteRegister(DevPM, 708, 1)
            Else
                Comm.WriteRegister(DevPM, 708, 2) 'Extended high sensitivity mode
            End If
        End If

        'At the end, enable button and send message.

        ButtonResetDarkCurrent.Enabled = True
        MsgBox("New dark current values stored in PM1000 registers." & vbCr & "For permanent storage press the button 'Rewrite PM1000 Flash Memory'.")

    End Sub

#End Region

#Region "MainMenu"

    Private Sub CheckBox_MultipleEvents_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_MultipleEvents.CheckedChanged
        ' Turning multiple events on forces the trigger event on. Turning it off leaves the
        ' trigger event checkbox as it is.
        If CheckBox_MultipleEvents.Checked Then
            CheckBoxTriggerEvent.Checked = True
        End If
    End Sub

    Private Sub LogFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogFileToolStripMenuItem.Click
        If File.Exists(LOGFILE_FULLPATHNAME) Then
            ' The log file is opened with the application associated with its file type.
            System.Diagnostics.Process.Start(LOGFILE_FULLPATHNAME)
        Else
            MsgBox("Log File Does Not Exist")
        End If
    End Sub

    Private Sub ClearLogFile()
        Try
            ' The log is not emptied. It is overwritten with AboutString followed by the current
            ' LogString.
            File.WriteAllText(LOGFILE_FULLPATHNAME, AboutString & vbCr & LogString)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub ClearLogFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearLogFileToolStripMenuItem.Click
        ClearLogFile()
    End Sub

#End Region

#Region "EPS"

    Private Sub EPS_Refresh()
        Dim NumOfDev As Integer, TestDevDescr As String = vbNullChar, i_Loop As Integer
        ' The list is rebuilt only if the device count call succeeds. Otherwise the previous
        ' entries stay.
        FT_Status = FT_GetNumberOfDevices(NumOfDev, TestDevDescr, &H80000000)
        If FT_Status = FT_OK Then
            ComboBox_EPS_List.Items.Clear()
            ComboBox_EPS_List.Items.Add("Please select device...")
            For i_Loop = 1 To NumOfDev
                ' A 64-character buffer is filled by the driver call, and only the text before the
                ' first null character is kept as the description.
                TestDevDescr = Space(64)
                FT_Status = FT_GetDeviceString(i_Loop - 1, TestDevDescr, &H40000002)
                If FT_Status = FT_OK Then
                    FT_Description = Strings.Left(TestDevDescr, InStr(1, TestDevDescr, vbNullChar) - 1)
                    ' Only devices whose description begins with "EPS" are offered, after the
                    ' placeholder at index 0.
                    If FT_Description.StartsWith("EPS") Then
                        ComboBox_EPS_List.Items.Add(FT_Description)
                    End If
                End If
            Next i_Loop
            ' With exactly one EPS found, the count is 2 including the placeholder, so it is
            ' preselected. Otherwise the placeholder stays selected.
            If ComboBox_EPS_List.Items.Count = 2 Then
                ComboBox_EPS_List.SelectedIndex = 1
            Else
                ComboBox_EPS_List.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub Button_EPS_Refresh_Click(sender As Object, e As EventArgs) Handles Button_EPS_Refresh.Click
        EPS_Refresh()
    End Sub

    Private Sub Button_EPS_Connect_Click(sender As Object, e As EventArgs) Handles Button_EPS_Connect.Click
        Dim EPS_Description As String, EPS_DriverVersion As Integer

        ' The button toggles. A USB-connected EPS is disconnected, and otherwise a connection is
        ' attempted with the selected name.
        If DevEPS.IsConnectedByUSB Then
            Comm.USB_Disconnect(DevEPS)
        Else

            EPS_Description = ComboBox_EPS_List.Text
            ' Selecting the placeholder text fails this check and leads to the invalid-name
            ' message.
            If EPS_Description.StartsWith("EPS") Then
                LogString = USBLogString & vbCr
                LogString = LogString & "USB_Connect called at " & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr
                LogString = LogString & "EPS_Description = " & EPS_Description & vbCr

                DevEPS.DevDescr = EPS_Description
                ' USB_Connect reports success as 1. Any other result stops here and leaves the
                ' controls as they were.
                If Comm.USB_Connect(DevEPS) <> 1 Then
                    MsgBox("Usb Connection failed." & vbCr & "Log:" & vbCr & USBLogString)
                    Exit Sub
                End If
                Comm.ReadRegister(DevEPS, &H54, EPS_DriverVersion) 'EPS driver version:
                ' A driver version of &H1100 (4352) or higher turns on EPSSpeedTable.
                If EPS_DriverVersion >= &H1100 Then
                    EPSSpeedTable = True
                Else
                    EPSSpeedTable = False
                End If


                Comm.WriteRegister(DevEPS, 0, 0) 'MasterCMD = 0 = CMD_None

                ' After connecting, the device list and refresh button are locked, and the PDL and
                ' Mueller groups become usable.
                Button_EPS_Refresh.Enabled = False
                ComboBox_EPS_List.Enabled = False
                GroupBox_PDL.Enabled = True
                GroupBox_Mueller.Enabled = True
                Button_EPS_Connect.Text = "Disconnect"
            Else
                MsgBox("Invalid device name:" & vbCr & EPS_Description)
            End If

        End If

    End Sub

#End Region

#Region "PDL, ER"

    ''' <summary>
    ''' Returns the DevPM alarm value, which is 0 when no alarm is set, and shows a message listing
    ''' each known flag. Register &amp;H200 is written with 0 before it is read back.
    ''' </summary>
    Private Function IsThereAnInterrupt()

        'ALARM REGISTER 512
        '  2 (=2^1) Input Power Overrange
        '  4 (=2^2) Input Power Underrange
        ' 16 (=2^4) Board Temperature Critical

        Dim Alarmtext As String

        Comm.WriteRegister(DevPM, &H200, 0)
        Comm.ReadRegister(DevPM, &H200, PM_AlarmCondition)

        If PM_AlarmCondition > 0 Then
            Alarmtext = "Alarm condition present: " & PM_AlarmCondition
            ' Each known bit adds its own line. For example, a value of 6 reports both overrange
            ' and underrange, while other bits show only in the number.
            If (PM_AlarmCondition And &B10) > 0 Then
                Alarmtext = Alarmtext & vbCr & "Input power overrange."
            End If
            If (PM_AlarmCondition And &B100) > 0 Then
                Alarmtext = Alarmtext & vbCr & "Input power underrange."
            End If
            If (PM_AlarmCondition And &B10000) > 0 Then
                Alarmtext = Alarmtext & vbCr & "Critical board temperature."
            End If

            MsgBox(Alarmtext)
        End If

        Return PM_AlarmCondition

    End Function

    Private Sub Button_Extinction_PDL_Measurement_Click(sender As Object, e As EventArgs) Handles Button_Extinction_PDL_Measurement.Click
        ' A nonzero alarm blocks the measurement. The PDL form is opened only when the alarm
        ' register reads 0.
        If IsThereAnInterrupt() = 0 Then
            'Um diese Variablen bei erneuter Messung neu zu initialisieren, außerhalb der Module hier definieren.
            ReDim DacValueArrMax(7, 1)
            ReDim DacValueArrMin(7, 1)

            PDL_Extinction_Form.Show()
            ' The main form stays disabled while the PDL form is open.
            Me.Enabled = False
        End If
    End Sub

    Private Sub PDL_Extinction_Form_Update()

        ' Each label shows one DAC of one axis as four digits: row = axis 0 to 7, column = first
        ' or second DAC.
        PDL_Extinction_Form.LabelU01.Text = Format(DacValueArr(0, 0), "0000")
        PDL_Extinction_Form.LabelU02.Text = Format(DacValueArr(0, 1), "0000")
        PDL_Extinction_Form.LabelU11.Text = Format(DacValueArr(1, 0), "0000")
        PDL_Extinction_Form.LabelU12.Text = Format(DacValueArr(1, 1), "0000")
        PDL_Extinction_Form.LabelU21.Text = Format(DacValueArr(2, 0), "0000")
        PDL_Extinction_Form.LabelU22.Text = Format(DacValueArr(2, 1), "0000")
        PDL_Extinction_Form.LabelU31.Text = Format(DacValueArr(3, 0), "0000")
        PDL_Extinction_Form.LabelU32.Text = Format(DacValueArr(3, 1), "0000")
        PDL_Extinction_Form.LabelU41.Text = Format(DacValueArr(4, 0), "0000")
        PDL_Extinction_Form.LabelU42.Text = Format(DacValueArr(4, 1), "0000")
        PDL_Extinction_Form.LabelU51.Text = Format(DacValueArr(5, 0), "0000")
        PDL_Extinction_Form.LabelU52.Text = Format(DacValueArr(5, 1), "0000")
        PDL_Extinction_Form.LabelU61.Text = Format(DacValueArr(6, 0), "0000")
        PDL_Extinction_Form.LabelU62.Text = Format(DacValueArr(6, 1), "0000")
        PDL_Extinction_Form.LabelU71.Text = Format(DacValueArr(7, 0), "0000")
        PDL_Extinction_Form.LabelU72.Text = Format(DacValueArr(7, 1), "0000")

        PDL_Extinction_Form.LabelMaxADC.Text = Format(MaxIntDac, "000.00 µW")
        PDL_Extinction_Form.LabelMinADC.Text = Format(MinIntDac, "000.00 µW")
        PDL_Extinction_Form.LabelCurADC.Text = Format(CurIntDac, "000.00 µW")

        PDL_Extinction_Form.Label_PDL_Extinction_Status.Text = StatusString

        ' DoEvents lets pending window messages, such as repaints, run while the long measurement
        ' keeps the UI thread busy.
        Application.DoEvents()

    End Sub

    Public Sub PDL_Extinction_messen()

        'Global variables

        'DacValueArr
        'Actual DAC states
        'Rows: axes 0 to 7
        'Columns: first and second DAC of each axis
        'StepArray
        'Step sizes, 0 for the first 4 axes, 1 for the next 4 ones
        'ATEArray
        'AutoTranEdge+Resolution, 0 for the first 4 axes, 1 for the next 4 ones


        MeasMuellerActive = True

        ' All power results are cleared at the start. The maximum pass starts MinIntDac at 0, and
        ' the minimum pass sets it to 65536.
        MinIntDac = 0 'in µW

        MaxIntDac = 0
        CurIntDac = 0
        MinIntDacRef = 0
        MaxIntDacRef = 0

        Comm.WriteRegister(DevEPS, 229, 0) 'MasterCMD = 0 = None

        ' The ATE register value from the GUI is kept, because each axis rewrites RegATE. It is
        ' written back after both passes, including after a cancel.
        ATE_Save = GUI_ATE

        StepArray(0) = CInt(PDL_Extinction_Form.NumBox_Step1.Value)
        StepArray(1) = CInt(PDL_Extinction_Form.NumBox_Step2.Value)

        ATEArray(0) = CInt(PDL_Extinction_Form.NumBox_ATE1.Value)
        ATEArray(1) = CInt(PDL_Extinction_Form.NumBox_ATE2.Value)

        ' PDL_Method_Max_Min takes -1 for the maximum search and then +1 for the minimum search,
        ' and is passed on to PDL_Festschritt.
        For PDL_Method_Max_Min As Integer = -1 To 1 Step 2

            If PDL_Method_Max_Min < 0 Then
                ' Arrays are references, so DacValueArr and DacValueArrMax (or DacValueArrMin)
                ' point to the same data. Changes made through DacValueArr show up in the stored
                ' array at once.
                DacValueArr = DacValueArrMax
                StatusString = "Searching for maximum ..."
            Else
                DacValueArr = DacValueArrMin
                StatusString = "Searching for minimum ..."
                MinIntDac = 65536
            End If

            'Set DACs
            For AxisLoop As Integer = 0 To 7
                For MuellerLoop As Integer = 0 To 1
                    ' Sixteen registers starting at &H32 receive the DAC states, offset by 8192.
                    ' For example, axis 3's second DAC goes to &H32 + 7 with value 8192 +
                    ' DacValueArr(3, 1).
                    Comm.WriteRegister(DevEPS, CUShort(&H32 + ((AxisLoop * 2) + MuellerLoop)), CUShort(8192 + DacValueArr(AxisLoop, MuellerLoop)))
                Next MuellerLoop
            Next AxisLoop
            PDL_Extinction_Form_Update()

            Sleep(500)

            'Search for extinction ratio minimum or maximum at all axes
            For Current_Loop As Integer = 0 To 7

                Dim GUI_StepMinimumDAC As Integer, ATE_Temp As Integer

                ' Axes 0 to 3 use the first step size and ATE value from the form, and axes 4 to 7
                ' use the second.
                If Current_Loop <= 3 Then
                    GUI_StepMinimumDAC = StepArray(0)
                    ATE_Temp = ATEArray(0)
                Else
                    GUI_StepMinimumDAC = StepArray(1)
                    ATE_Temp = ATEArray(1)
                End If

                Comm.WriteRegister(DevPM, RegATE, ATE_Temp)

                'Search for minimum or maximum at Current_Loop

                Dim LastResolution As Single = 100

                For PDL_Polarization As Integer = 0 To 1

                    PDL_Festschritt(Current_Loop, PDL_Polarization, PDL_Method_Max_Min, GUI_StepMinimumDAC, LastResolution)
                    ' A cancel ends the polarization loop, the axis loop and the max/min loop in
                    ' turn.
                    If PDL_Ext_MeasCancel Then Exit For

                Next PDL_Polarization

                If PDL_Ext_MeasCancel Then Exit For

            Next Current_Loop

            ' After a cancel, no average is taken for that pass and the minimum pass is not run.
            If PDL_Ext_MeasCancel Then Exit For

            'Max/Min best measurement array
            If PDL_Method_Max_Min < 0 Then
                DacValueArrMax = DacValueArr
            Else
                DacValueArrMin = DacValueArr
            End If

            If Not PDL_Ext_MeasCancel Then
                Dim Average As Double = 0
                If PDL_Method_Max_Min < 0 Then
                    'Max
                    For i As Integer = 1 To 100 'Average all 100 measure values
                        Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt) 'PDL measured power, uW, Format 16.1
                        Comm.ReadRegister(DevPM, 523, DummyInt2) 'PDL measured power, uW, Format 32.16
                        ' The integer reading plus the fractional register divided by 65536 gives
                        ' one sample. For example, 12 and 32768 give 12.5, and the sum of 100
                        ' samples is divided by 100.
                        Average = Average + DummyInt + (DummyInt2 / 2 ^ 16)
                    Next i
                    MaxIntDac = Average / 100
                Else
                    'Min
                    For i As Integer = 1 To 100 'Average all 100 measure values
                        Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt) 'PDL measured power, uW, Format 16.1
                        Comm.ReadRegister(DevPM, 523, DummyInt2) 'PDL measured power, uW, Format 32.16
                        Average = Average + DummyInt + (DummyInt2 / 2 ^ 16)
                    Next i
                    MinIntDac = Average / 100
                End If
            End If

            PDL_Extinction_Form_Update()

        Next PDL_Method_Max_Min

        ' ATE_Save is written back to RegATE after both passes.
        Comm.WriteRegister(DevPM, RegATE, ATE_Save)

        StatusString = "Finished!"
        PDL_Extinction_Form_Update()

        ' PDL_Evaluate is called whether the passes finished or were cancelled. MeasMuellerActive
        ' stays True until it returns.
        PDL_Evaluate()

        MeasMuellerActive = False

    End Sub

#End Region

End Class
