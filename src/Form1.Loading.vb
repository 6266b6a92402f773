' Holds the form's shared state and the code that starts it up, connects to a device, and loads
' four-channel sample records from a file or from device memory. On load the form disables its
' tabs, restores saved settings and lists attached USB devices whose description begins with "PM".
' Picking one in ComPortBox1 closes any open link, connects, runs GUI_Initialize and restarts
' UpdateTimer. Daten_laden_FromFile fills CurrentFileParametersFile from System_Filename, and
' Daten_laden_ts reads one memory block through Comm into CurrentMemoryParameters, rotating it
' around a trigger sample when one is found. Both loaders set RegTransferActive while they
' transfer, and AddToLogFile appends text to a log file.
Imports System.Numerics
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SoftwareVersion must stay declared before AboutString, because field initializers run in
    ''' textual order and AboutString copies the version text once, when the form is built.
    ''' </summary>
    Public SoftwareVersion As String = "1.1.0.8"
    ''' <summary>
    ''' Written as the first text of a log file when AddToLogFile creates it.
    ''' </summary>
    Public AboutString As String = "Privaren PM_GUI" & vbCr & "Software Version " & SoftwareVersion & "." & vbCr

    Public DebugMode As Boolean = False
    Public DevPM As New DeviceParams
    Public DevEPS As New DeviceParams
    Public DevLU As New DeviceParams
    ''' <summary>
    ''' Form1_Load sets this to True when the driver DLL is missing, and while it is True there the
    ''' USB device search is skipped.
    ''' </summary>
    Public DemoMode As Boolean = False
    Public RecordingIsCancelled As Boolean = False
    Public GUI_Initialize_Active As Boolean = True
    Public SupportsPowerEvents As Boolean = False
    Public SupportsPowerTransients As Boolean = False
    Public SupportsTimeStampCorrection As Boolean = False
    Public EventDataTimeStampsActivated As Boolean = False
    ''' <summary>
    ''' Set by Daten_laden_ts from the trigger sample, assembled from a 5-bit part and three 16-bit
    ''' parts, or set to 0 when the record holds no trigger sample.
    ''' </summary>
    Public EventDataTimeStamp As ULong = 0

    ''' <summary>
    ''' Filled by Daten_laden_FromFile: the header comes from read_header, followed by four data
    ''' arrays of 2^MemoryExponent entries each.
    ''' </summary>
    Public CurrentFileParametersFile As New FileParams
    ''' <summary>
    ''' Filled by Daten_laden_ts from device memory, together with the trigger and timestamp
    ''' settings in force when the block is read.
    ''' </summary>
    Public CurrentMemoryParameters As New FileParams
    Public FileIO As New PM_FileIO
    Public Comm As New PM_Comm
    Public NextAutoTransferBlock As Integer = 0

    Public Data_AutoSave As Boolean = False

    ''' <summary>
    ''' True while a loader is running. Daten_laden_FromFile sets it only after the header has been
    ''' read, so a header error leaves it untouched.
    ''' </summary>
    Public RegTransferActive As Boolean = False
    Public MeasMuellerActive As Boolean = False
    Public UpdateActive As Boolean = False
    Public FlexibleBNCDelay As Boolean = False
    Public EPSSpeedTable As Boolean = False 'zeigt, dass die neue Acuum-FW ohne Speedtable arbeitet!
    Public PowerExtraATE As Boolean = False
    Public GUI_PowerExtraATE As Integer = 0
    Public PM_PowerExtraATE As Integer = 0

    Public PM_AlarmCondition As Integer = 0
    Public Recal_Rotation As Integer = 0
    Public System_Filename As String = ""
    Public System_Filename_Subpath_Counter As Integer = 0
    Public FileOverwrite As Boolean = False

    ''' <summary>
    ''' 4096 by 1024 Short values (indexes 0 to 4095 and 0 to 1023), about 8 MB allocated with every
    ''' form instance.
    ''' </summary>
    Public PersistenceMemory(4096 - 1, 1024 - 1) As Short

    '-------------------------------------------
    'Logging System variables
    Public RT_Rate As Integer = 50000
    Public RT_Rate_soll As Single = 50000
    Public LOGFILE_NAME_BODY As String = "pm_gui_log"
    Public LOGFILE_NAME_EXT As String = "txt"
    ''' <summary>
    ''' A literal, not built from the body and extension fields above, so changing either of them
    ''' does not change this path.
    ''' </summary>
    Public LOGFILE_FULLPATHNAME As String = "pm_gui_log.txt"

    '-------------------------------------------

    Public DeviceFirmwareVersion As Integer = 0

    Public PoincObjectSize As Integer = 0
    ''' <summary>
    ''' Three elements each, indexes 0 to 2.
    ''' </summary>
    Public StartStokes(2) As Single
    Public StopStokes(2) As Single
    Public PoincObjectSizeRad As Single = 0

    Public TimeLastAutoClear As DateTime = Now
    Public SensitivityModeEnabled As Boolean = False

    Public SphereLive As Boolean = False
    Public SphereFile As Boolean = False
    Public SphereLoadFile As Boolean = False
    Public ShowSphereFr As Boolean = False

    Public SphereFilledByMemory As Boolean = False
    Public SphereFilledByMemoryFullDepth As Boolean = False
    Public SphereFilledByMemoryFullDepthCounter As Double = 0
    Public SphereFillCounter As Integer = 0

    ''' <summary>
    ''' 1000 rows of four values each, with column indexes 0 to 3.
    ''' </summary>
    Public StokesMemory(1000 - 1, 3) As Single
    Public StokesMemoryCounter As Integer = 0
    Public StokesMemoryFull As Boolean = False

    Public StokesVect As New MathNet.Numerics.LinearAlgebra.Single.DenseVector(3)

    Public DevMinFrequency As Single = 0
    Public DevMaxFrequency As Single = 0
    Public DevMinCalFrequency As Integer = 0
    Public DevMaxCalFrequency As Integer = 0
    Public DevMaxPower As Integer = 0

    Public FileMemoryExponent As Integer = 10

    Public LastMeasStokesDOP As Integer = 0
    ''' <summary>
    ''' Sets the sample count that Daten_laden_ts reads: 2^10 = 1024 by default, while 16 would mean
    ''' 65536 samples.
    ''' </summary>
    Public LastMeasMemoryExponent As Integer = 10
    Public LastMeasATE As Integer = 0
    Public LastMeasNormalization As Integer = 0
    Public MemoryPowerLeftShift As Integer = 0
    '----------------------------------------------------------
    Public GUI_ATE As Integer = 0

    ''' <summary>
    ''' Daten_laden_ts checks this after every sample and before every sub-block. When it is True
    ''' the transfer stops, and CurrentMemoryParameters keeps its cleared arrays and its earlier
    ''' header values.
    ''' </summary>
    Public CancelTransfer As Boolean = False

    '----------------------------------------------------------
    'All trigger settings
    Public GUI_IntGateTrigEnable As Integer = 0
    Public PM_IntGateTrigEnable As Integer = 0
    Public GUI_IntGateTrigActiveLow As Integer = 0
    Public PM_IntGateTrigActiveLow As Integer = 0
    Public GUI_PowGateTrigEnable As Integer = 0
    Public PM_PowGateTrigEnable As Integer = 0
    Public GUI_PowGateTrigActiveLow As Integer = 0
    Public PM_PowGateTrigActiveLow As Integer = 0
    Public GUI_ExtGateTrigEnable As Integer = 0
    Public PM_ExtGateTrigEnable As Integer = 0
    Public GUI_ExtGateTrigActiveLow As Integer = 0
    Public PM_ExtGateTrigActiveLow As Integer = 0
    Public GUI_InclDispToGating As Integer = 0
    Public PM_InclDispToGating As Integer = 0
    Public GUI_ExtCalibration As Integer = 0
    Public PM_ExtCalibration As Integer = 0
    Public GUI_BandSel As Integer = 0
    Public PM_BandSel As Integer = 0
    Public GUI_FreqSel As Integer = 0
    Public PM_FreqSel As Integer = 0

    '----------------------------------------------------------
    'All register Register
    Public GUI_SDRAM_IsActive As Boolean = False
    Public GUI_ReferenceSOP(2) As Integer
    Public GUI_Reference_Use_Intern As Integer = 0
    Public GUI_Reference_Intern_Tau As Integer = 0
    Public GUI_Reference_Intern_ClkExp As Integer = 0

    Public GUI_AutoActivate As Boolean = False
    Public GUI_AutoSave_Counter As Integer = 0
    Public HDDSpaceLeft As Integer = 1
    Public GUI_AutoSave As Boolean = False
    Public Measurement_saved As Boolean = False

    Public GUI_Normierung As Integer = 0
    Public PM_Normierung As Integer = 0

    Public OscLastUpdate As DateTime = Now
    Public TextLastUpdate As DateTime = Now
    Public SpeedLastUpdate As DateTime = Now
    Public PowHistLastUpdate As DateTime = Now

    Public HistDataArray(1024 - 1) As Double
    Public PowHistDataArray(1024 - 1) As Double

    Public OscilloscopeIsShown As Boolean = False
    Public SpeedDistributionIsShown As Boolean = False
    Public PowerDistributionIsShown As Boolean = False


    Public ATE_Save As Integer = 0
    Public PDL_Ext_MeasCancel As Boolean = False
    ''' <summary>
    ''' 8 by 2 arrays with indexes 0 to 7 and 0 to 1, and the Min, Max and current tables share this
    ''' shape.
    ''' </summary>
    Public DacValueArrMin(7, 1) As Integer
    Public DacValueArrMax(7, 1) As Integer
    Public DacValueArr(7, 1) As Integer

    Public StatusString As String = "Idle."
    Public DebugString As String = ""

    Public PDL_Ext_Step1 As Integer = 0
    Public PDL_Ext_Step2 As Integer = 0
    Public PDL_Ext_ATE1 As Integer = 0
    Public PDL_Ext_ATE2 As Integer = 0


    Public StepArray(1) As Integer
    Public ATEArray(1) As Integer
    ''' <summary>
    ''' A 2 by 2 matrix of System.Numerics.Complex values, which is why that namespace is imported.
    ''' </summary>
    Public mJones(1, 1) As Complex

    Public iVoltAnzahl As Integer = 8
    Public iStatesLocal As Integer = 14

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Me.LabelStatus.Visible = False


        ' Tab pages 0 to 4 are disabled at start. Page 5 is disabled inside a Try, so a form with
        ' fewer pages still loads, because the index error is caught and ignored.
        Me.TabControl1.TabPages.Item(0).Enabled = False
        Me.TabControl1.TabPages.Item(1).Enabled = False
        Me.TabControl1.TabPages.Item(2).Enabled = False
        Me.TabControl1.TabPages.Item(3).Enabled = False
        Me.TabControl1.TabPages.Item(4).Enabled = False
        Try
            Me.TabControl1.TabPages.Item(5).Enabled = False
        Catch ex As Exception
        End Try

        ' Only the existence of this driver file is checked. When it is absent the form switches
        ' to DemoMode, and the whole USB search below is skipped.
        If Not My.Computer.FileSystem.FileExists("C:\WINDOWS\System32\FTD2XX.DLL") Then
            MsgBox("ERROR: Driver not installed or device not connected.")
            DemoMode = True
        End If

        ' Restores the last session's choices. LastTriggerTimeStamp is stored as ticks and turned
        ' back into the DateTime that Daten_laden_ts uses as the base of record timestamps.
        ComboBoxBinary.SelectedIndex = My.Settings.UseBinaryFiles
        ComboBoxSaveIndexFile.SelectedIndex = My.Settings.SaveIndexFile
        ComboBoxAutoAveraging.SelectedIndex = My.Settings.AutoAverage
        ToolStripPowerReference.Text = My.Settings.PowerReference
        Me.TimestampStart = New DateTime(My.Settings.LastTriggerTimeStamp)
        PowerThreshForSOPTRig.Value = My.Settings.PowerThreshForSOPTRig
        ComboBoxPreTriggerDataRatio.SelectedIndex = My.Settings.PreTriggerRatio
        ' Always starts at the second entry, whatever the saved settings hold.
        ComboBoxIStates.SelectedIndex = 1

        TextBoxLanDevice.Text = My.Settings.LastIpAddress

        ' Only the radio button is set here, and no LAN connection is opened.
        If My.Settings.LastConnectedByLAN = True Then
            RadioButtonLanDevice.Checked = True
        End If

        'verfügbare USB-Geräte suchen
        If DemoMode = False Then
            Dim DeviceString As String = vbNullChar   'Try to avoid Invalid data...
            Dim DevIndex As Integer

            ' i receives the number of attached devices and bounds the loop below. On a failing
            ' status the method returns at once, which also skips starting UpdateTimer at the end.
            FT_Status = FT_GetNumberOfDevices(i, DeviceString, &H80000000)

            If FT_Status <> FT_OK Then Exit Sub ' error


            InfoString = "Compatible USB devices:" & vbCr
            ' The placeholder takes index 0, so device entries start at index 1.
            ComPortBox1.Items.Add("Please select device...")
            For DevIndex = 1 To i
                ' A fresh 64-character buffer is prepared for each query. The device index passed
                ' on is zero-based, while the loop counter starts at 1.
                DeviceString = Space(64)

                ' Get device #i's string for its ID.
                FT_Status = FT_GetDeviceString((DevIndex - 1), DeviceString, &H40000002)
                If FT_Status = FT_OK Then
                    ' Keeps the text before the first null character, so a buffer holding "PM-A",
                    ' a null and padding yields "PM-A".
                    FT_Description = Strings.Left(DeviceString, InStr(1, DeviceString, vbNullChar) - 1)
                    ' Devices whose description does not start with "PM" are left out of both the
                    ' list and InfoString.
                    If FT_Description.StartsWith("PM") Then
                        ComPortBox1.Items.Add(FT_Description)
                        InfoString = InfoString & "- " & FT_Description & vbCr
                    End If
                End If
            Next

            InfoString = InfoString & vbCr & vbCr

            ' With exactly one matching device the list holds two entries, and selecting index 1
            ' raises SelectedIndexChanged, which connects at once. Otherwise the placeholder is
            ' selected and nothing connects.
            If ComPortBox1.Items.Count = 2 Then
                ComPortBox1.SelectedIndex = 1
            Else
                ComPortBox1.SelectedIndex = 0
            End If

        End If

        ' The tick interval is 100 ms, and ComPortBox_SelectedIndexChanged sets the same interval
        ' when it restarts the timer.
        UpdateTimer.Interval = 100
        UpdateTimer.Start()

    End Sub

    ''' <summary>
    ''' A new file starts with AboutString and a carriage return before the first entry. No
    ''' separator is added between entries, so callers supply their own line ends.
    ''' </summary>
    Public Sub AddToLogFile(ByVal FullPath As String, ByVal LogString As String)
        If Not System.IO.File.Exists(FullPath) Then
            Try
                System.IO.File.WriteAllText(FullPath, AboutString & vbCr & LogString)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        Else
            Try
                ' The whole file is read and written back with the entry appended, so each call
                ' costs time in proportion to the file's size. An I/O error is only shown in a
                ' message box, and the entry is then not stored.
                System.IO.File.WriteAllText(FullPath, System.IO.File.ReadAllText(FullPath) + LogString)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If
    End Sub


    ''' <summary>
    ''' The timer is stopped before the current USB or LAN link is closed, and it is restarted only
    ''' after a successful new connection.
    ''' </summary>
    Private Sub ComPortBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComPortBox1.SelectedIndexChanged
        If (DevPM.IsConnectedByUSB = True) Or (DevPM.IsConnectedByLAN = True) Then
            UpdateTimer.Stop()
            Comm.USB_Disconnect(DevPM)
        End If

        FT_Description = ComPortBox1.Text

        ' The "Please select device..." entry fails this test, so choosing it only closes an
        ' existing link.
        If FT_Description.StartsWith("PM") Then
            DevPM.DevDescr = FT_Description
            ' Comm.USB_Connect reports success as 1, and any other value leads to the message with
            ' USBLogString.
            If Comm.USB_Connect(DevPM) = 1 Then
                InfoString = "Connected to" & vbCr
                InfoString = InfoString & FT_Description & vbCr & vbCr
                Sleep(100)
                ' Clearing LastConnectedByLAN means that Form1_Load will not select the LAN radio
                ' button on the next start.
                My.Settings.LastConnectedByLAN = False
                My.Settings.Save()
                RadioButtonUsbDevice.Checked = True
                GUI_Initialize()
                UpdateTimer.Interval = 100
                UpdateTimer.Start()
            Else
                ' If an open link was closed above and this connection fails, UpdateTimer stays
                ' stopped.
                MsgBox("Usb Connection failed." & vbCr & "Log:" & vbCr & USBLogString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the file named by System_Filename twice. The first stream reads only the header
    ''' through read_header. The data is then read from the header length on with a second stream,
    ''' or line by line as text when the header marks the file as not binary.
    ''' </summary>
    Public Sub Daten_laden_FromFile()

        Dim Datei As System.IO.FileStream = Nothing
        Try
            Datei = New System.IO.FileStream(System_Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim BR As New System.IO.BinaryReader(Datei)
            CurrentFileParametersFile = read_header(BR)
            Datei.Close()
            BR.Close()
        Catch ex As Exception
            ' If read_header throws, CurrentFileParametersFile keeps its previous contents and the
            ' data stage is skipped.
            If Datei IsNot Nothing Then Datei.Close()
            MsgBox(ex.ToString)
            Exit Sub
        End Try

        ' A MemoryExponent of 12 gives 4096 entries per channel, indexes 0 to 4095.
        Dim MemorySize As Integer = 2 ^ (CurrentFileParametersFile.MemoryExponent)
        ReDim CurrentFileParametersFile.Data1(MemorySize - 1)
        ReDim CurrentFileParametersFile.Data2(MemorySize - 1)
        ReDim CurrentFileParametersFile.Data3(MemorySize - 1)
        ReDim CurrentFileParametersFile.Data4(MemorySize - 1)


        Dim TempInt As Integer
        Dim TempIntAbsIndex As Integer
        Me.Cursor = Cursors.WaitCursor
        RegTransferActive = True

        Dim meinStream As New IO.FileStream(System_Filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim DatenSizeinByte As Integer = (CurrentFileParametersFile.Headerlength)
        Dim MeinReader As New System.IO.BinaryReader(meinStream)

        TempIntAbsIndex = 0

        ' A file with more samples than its header's exponent allows, or a value that does not
        ' fit, is reported; what was read until then is kept.
        Try
            If CurrentFileParametersFile.IsBinary = True Then
                MeinReader.BaseStream.Position = CurrentFileParametersFile.Headerlength
                TempInt = 0
                ' Continues only while at least 8 bytes remain, so a trailing partial sample is
                ' ignored.
                Do While MeinReader.BaseStream.Position <= (MeinReader.BaseStream.Length - 8)
                    ' Each 8-byte sample holds four unsigned 16-bit values stored low byte first,
                    ' so the bytes 34 hex and 12 hex give 1234 hex, which is 4660.
                    TempInt = MeinReader.ReadByte + MeinReader.ReadByte * 256
                    CurrentFileParametersFile.Data1(TempIntAbsIndex) = TempInt
                    TempInt = MeinReader.ReadByte + MeinReader.ReadByte * 256
                    CurrentFileParametersFile.Data2(TempIntAbsIndex) = TempInt
                    TempInt = MeinReader.ReadByte + MeinReader.ReadByte * 256
                    CurrentFileParametersFile.Data3(TempIntAbsIndex) = TempInt
                    TempInt = MeinReader.ReadByte + MeinReader.ReadByte * 256
                    CurrentFileParametersFile.Data4(TempIntAbsIndex) = TempInt
                    TempIntAbsIndex += 1
                Loop
            Else
                Dim tmpArray() As String
                For Each tmpline As String In System.IO.File.ReadAllLines(System_Filename)
                    ' Lines starting with "#" are skipped without using a slot.
                    If tmpline.StartsWith("#") Then
                        Continue For
                    End If
                    tmpArray = Split(tmpline, ",")
                    ' A field that IsNumeric rejects leaves that channel's slot at the 0 it got
                    ' from ReDim.
                    If tmpArray.Length >= 4 Then
                        If IsNumeric(tmpArray(0)) Then
                            CurrentFileParametersFile.Data1(TempIntAbsIndex) = CInt(tmpArray(0))
                        End If
                        If IsNumeric(tmpArray(1)) Then
                            CurrentFileParametersFile.Data2(TempIntAbsIndex) = CInt(tmpArray(1))
                        End If
                        If IsNumeric(tmpArray(2)) Then
                            CurrentFileParametersFile.Data3(TempIntAbsIndex) = CInt(tmpArray(2))
                        End If
                        If IsNumeric(tmpArray(3)) Then
                            CurrentFileParametersFile.Data4(TempIntAbsIndex) = CInt(tmpArray(3))
                        End If
                    End If
                    ' A line with fewer than four fields, even an empty one, still uses up a slot
                    ' and leaves all four channels at 0 there.
                    TempIntAbsIndex += 1
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' TempIntAbsIndex counts the slots used, so an empty data section gives -1 and three
        ' samples give 2.
        CurrentFileParametersFile.DataMaxIndex = TempIntAbsIndex - 1
        meinStream.Close()
        MeinReader.Close()
        Me.Cursor = Cursors.Default
        RegTransferActive = False

    End Sub

    ''' <summary>
    ''' Reads 2^LastMeasMemoryExponent samples of memory block CurBlock, each made of four UInt16
    ''' words, into CurrentMemoryParameters, and then stores the trigger and timestamp settings with
    ''' them.
    ''' </summary>
    Public Sub Daten_laden_ts(ByVal CurBlock As Integer)

        CancelTransfer = False
        RegTransferActive = True
        Oscilloscope.GroupBoxScopeControls1.Enabled = False
        Oscilloscope.GroupBoxScopeControls2.Enabled = False

        ' ReDim with 2^n as upper bound gives 2^n + 1 elements, indexes 0 to 2^n, and Array.Clear
        ' zeroes the first 2^n of them.
        ReDim CurrentMemoryParameters.Data1(2 ^ LastMeasMemoryExponent)
        ReDim CurrentMemoryParameters.Data2(2 ^ LastMeasMemoryExponent)
        ReDim CurrentMemoryParameters.Data3(2 ^ LastMeasMemoryExponent)
        ReDim CurrentMemoryParameters.Data4(2 ^ LastMeasMemoryExponent)
        Array.Clear(CurrentMemoryParameters.Data1, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(CurrentMemoryParameters.Data2, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(CurrentMemoryParameters.Data3, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(CurrentMemoryParameters.Data4, 0, 2 ^ LastMeasMemoryExponent)

        ' Staging arrays for the four words of each sample, sized like the Data arrays. They are
        ' later either copied into those arrays or used in their place.
        Dim TSCount(2 ^ LastMeasMemoryExponent) As UInt16
        Dim TSBin1(2 ^ LastMeasMemoryExponent) As UInt16
        Dim TSBin2(2 ^ LastMeasMemoryExponent) As UInt16
        Dim TSBin3(2 ^ LastMeasMemoryExponent) As UInt16
        Array.Clear(TSCount, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(TSBin1, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(TSBin2, 0, 2 ^ LastMeasMemoryExponent)
        Array.Clear(TSBin3, 0, 2 ^ LastMeasMemoryExponent)

        Dim BlZahl As Integer
        Dim SubBlZahl As Integer
        ' USB reads sub-blocks of 8192 samples and LAN reads sub-blocks of 32768. DataArray holds
        ' BlZahl / 2 words, which is four words for each sample of a sub-block (32768 = 4 × 8192,
        ' 131072 = 4 × 32768).
        If DevPM.IsConnectedByUSB = True Then
            BlZahl = 65536
            SubBlZahl = 8192
        Else
            BlZahl = 262144
            SubBlZahl = 32768
        End If
        'SensibilityMode

        Dim DataArray((BlZahl / 2) - 1) As UInt16
        ' With an exponent of 16 this is 65535.
        CurrentMemoryParameters.DataMaxIndex = 2 ^ LastMeasMemoryExponent - 1


        ProgressBarTransfer.Value = 0
        ProgressBarTransfer.Step = 1
        ' Over USB with an exponent of 16 the bar maximum is Floor(65535 / 8192) = 7, while the
        ' loop steps it 8 times, and the last step leaves it at its maximum.
        ProgressBarTransfer.Maximum = Math.Floor(CurrentMemoryParameters.DataMaxIndex / SubBlZahl)

        Comm.WriteRegister(DevPM, RegSDRAMUnderSample, 0)

        Dim ii As Integer = 0
        Dim DataArrayPntr As Integer = 0
        Dim tsloop As Integer = 0
        Dim triggerpointer As Integer = 0
        Dim TrigFound As Boolean = False
        ' ii counts the samples already copied, and DataArrayPntr is the offset within the block;
        ' both grow by ReadBlockSize, so each read takes the smaller of SubBlZahl and the
        ' remaining samples. With an exponent of 16 over USB that is eight reads of 8192 samples
        ' at offsets 0, 8192, and so on up to 57344.
        Do While (CurrentMemoryParameters.DataMaxIndex + 1 - ii) > 0 And CancelTransfer = False
            tsloop = DataArrayPntr + (CurrentMemoryParameters.DataMaxIndex - ii)
            If tsloop > (2 ^ LastMeasMemoryExponent) - 1 Then
                tsloop = (2 ^ LastMeasMemoryExponent) - 1
            End If
            Dim ReadBlockSize = Math.Min(SubBlZahl, (tsloop - DataArrayPntr) + 1)
            ' The device address is the block base CurBlock × 2^n plus the offset within the
            ' block.
            Comm.ReadRegisterHS(DevPM, CUInt(CurBlock * (2 ^ LastMeasMemoryExponent) + DataArrayPntr), ReadBlockSize, DataArray)

            For jj As Integer = 0 To ReadBlockSize - 1
                TSCount(ii + jj) = DataArray(4 * jj)
                TSBin1(ii + jj) = DataArray(4 * jj + 1)
                TSBin2(ii + jj) = DataArray(4 * jj + 2)
                TSBin3(ii + jj) = DataArray(4 * jj + 3)
                ' A count word of FF00 hex or higher marks a trigger sample, and when several
                ' occur the last one read wins.
                If TSCount(ii + jj) >= &HFF00 Then
                    triggerpointer = ii + jj
                    TrigFound = True
                End If

                If CancelTransfer = True Then Exit For
            Next

            DataArrayPntr = (DataArrayPntr + ReadBlockSize) Mod (2 ^ LastMeasMemoryExponent)
            ii += ReadBlockSize
            ProgressBarTransfer.PerformStep()
            ' Lets the window process messages between sub-blocks, so the progress bar redraws and
            ' the loop can see a change to CancelTransfer.
            Application.DoEvents()
        Loop

        Dim Timestampdivider As Integer()
        ReDim Timestampdivider(3)

        If CancelTransfer = False Then
            Dim ATE_Local As Integer = 0

            If TrigFound = True Then
                'Aufnahme mit Timestamps
                ProgressBarTransfer.Value = 0
                ProgressBarTransfer.Maximum = 8
                ' The record is rotated so that the sample after the trigger comes first and the
                ' trigger sample itself is dropped. With 8 samples and the trigger at 3, this copy
                ' fills Data1(0..4) from TSCount(4..8), with the extra last element landing at
                ' index 4. The second copy then writes TSCount(0..2) to Data1(4..6), and Data1(7)
                ' stays 0.
                Array.Copy(TSCount, triggerpointer + 1, CurrentMemoryParameters.Data1, 0, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer))
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin1, triggerpointer + 1, CurrentMemoryParameters.Data2, 0, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer))
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin2, triggerpointer + 1, CurrentMemoryParameters.Data3, 0, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer))
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin3, triggerpointer + 1, CurrentMemoryParameters.Data4, 0, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer))
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()

                Array.Copy(TSCount, 0, CurrentMemoryParameters.Data1, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer) - 1, triggerpointer)
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin1, 0, CurrentMemoryParameters.Data2, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer) - 1, triggerpointer)
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin2, 0, CurrentMemoryParameters.Data3, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer) - 1, triggerpointer)
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()
                Array.Copy(TSBin3, 0, CurrentMemoryParameters.Data4, CInt((2 ^ LastMeasMemoryExponent) - triggerpointer) - 1, triggerpointer)
                ProgressBarTransfer.PerformStep()
                Application.DoEvents()

                ' Bits 5 to 7 of the trigger count word give a 3-bit value that is tested below as
                ' trigger source flags. Its lowest 5 bits form the highest part of the timestamp.
                ATE_Local = (TSCount(triggerpointer) >> 5) Mod 8
                Timestampdivider(0) = TSCount(triggerpointer) Mod 32
                ' Subtracting 8000 hex and adding 65536 to a negative result flips the top bit of
                ' the 16-bit word, so 8001 hex becomes 1 and 5 becomes 8005 hex (32773).
                Timestampdivider(1) = TSBin1(triggerpointer) - &H8000
                Timestampdivider(2) = TSBin2(triggerpointer) - &H8000
                Timestampdivider(3) = TSBin3(triggerpointer) - &H8000
                If Timestampdivider(1) < 0 Then Timestampdivider(1) += 65536
                If Timestampdivider(2) < 0 Then Timestampdivider(2) += 65536
                If Timestampdivider(3) < 0 Then Timestampdivider(3) += 65536
                ' 281474976710656 is 2^48, so the parts sit at bits 48, 32, 16 and 0, giving at
                ' most 53 bits; parts 0, 0, 1 and 2 give 65538.
                EventDataTimeStamp = Timestampdivider(0) * 281474976710656 + Timestampdivider(1) * (2 ^ 32) + Timestampdivider(2) * 65536 + Timestampdivider(3)
            Else
                'Aufnahme ohne Timestamps
                CurrentMemoryParameters.Data1 = TSCount
                CurrentMemoryParameters.Data2 = TSBin1
                CurrentMemoryParameters.Data3 = TSBin2
                CurrentMemoryParameters.Data4 = TSBin3
                EventDataTimeStamp = 0
            End If

            ' EventDataTimeStamp is divided by 1000 and rounded to whole milliseconds before it is
            ' added to TimestampStart, so 1,500,400 adds 1500 ms and 0 gives TimestampStart
            ' itself.
            CurrentMemoryParameters.TimeStamp = TimestampStart.AddMilliseconds(Math.Round((EventDataTimeStamp / 1000), 0))
            CurrentMemoryParameters.TimeStampString = (CurrentMemoryParameters.TimeStamp.ToString("yyyy/MM/dd HH:mm:ss.fff"))
            CurrentMemoryParameters.MemoryExponent = LastMeasMemoryExponent
            CurrentMemoryParameters.Data1PowerDOP = LastMeasStokesDOP
            CurrentMemoryParameters.PowerLeftShift = MemoryPowerLeftShift
            CurrentMemoryParameters.ATE = LastMeasATE
            CurrentMemoryParameters.NormalizationMode = LastMeasNormalization

            CurrentMemoryParameters.StokesPowerReference = ToolStripPowerReference.Text

            ' Three settings come from device registers through DummyInt, which each ReadRegister
            ' call overwrites. The power trigger values and the pre-trigger ratio are taken from
            ' the controls instead.
            Comm.ReadRegister(DevPM, RegTriggerRefSopDelayed, DummyInt)
            CurrentMemoryParameters.SOPTriggerConfiguration = DummyInt
            Comm.ReadRegister(DevPM, RegTriggerThreshold, DummyInt)
            CurrentMemoryParameters.SOPTriggerThreshold = DummyInt
            CurrentMemoryParameters.POWTriggerReference = NumBox_PowTarget.Value
            CurrentMemoryParameters.POWTriggerThreshold = NumBox_PowThreshold.Value
            Comm.ReadRegister(DevPM, RegGateTrigIntExt, DummyInt)
            CurrentMemoryParameters.TriggerGatingConfiguration = DummyInt
            CurrentMemoryParameters.SOPTriggerPowerThreshold = PowerThreshForSOPTRig.Value
            ' The pre-trigger text is stored wrapped in single quotes.
            CurrentMemoryParameters.PreTriggerSamples = "'" & ComboBoxPreTriggerDataRatio.Text & "'"
            ' Flags are tested in the order 1, 2, 4, so when several are set the first one wins.
            ' Without a trigger ATE_Local is 0 and the source string is empty.
            If (ATE_Local And &H1) > 0 Then
                CurrentMemoryParameters.TriggerSourceString = "TriggerSource='SOP " & LabelThresKrads.Text & "';"
            ElseIf (ATE_Local And &H2) > 0 Then
                CurrentMemoryParameters.TriggerSourceString = "TriggerSource='EXT';"
            ElseIf (ATE_Local And &H4) > 0 Then
                ' The power source text shows either the threshold in uW or the transient factor
                ' in dB, depending on which radio button is checked.
                If RadioButtonPowThresh.Checked = True Then
                    CurrentMemoryParameters.TriggerSourceString = "TriggerSource='POW " & NumBox_PowThreshold.Value & " uW';"
                Else
                    CurrentMemoryParameters.TriggerSourceString = "TriggerSource='POW " & NumericUpDown_PowTransFact.Value & " dB';"
                End If
            Else
                CurrentMemoryParameters.TriggerSourceString = ""
            End If


        End If

        ' The scope controls are re-enabled only when GUI_SDRAM_IsActive is False, and this also
        ' holds after a cancelled transfer.
        If GUI_SDRAM_IsActive = False Then
            Oscilloscope.GroupBoxScopeControls1.Enabled = True
            Oscilloscope.GroupBoxScopeControls2.Enabled = True
        End If

        RegTransferActive = False

    End Sub

    ''' <summary>
    ''' Drops trailing characters until the last one is numeric or one character remains. What is
    ''' left is converted if IsNumeric accepts it, and otherwise 0 is returned: "250uW" becomes
    ''' "250u", then "250", giving 250, while "abc" stops at "a" and gives 0.
    ''' </summary>
    Private Function getNumeric(ByVal EinString)
        Dim tmpString As String = EinString
        Dim tmpZ = 0
        While Not IsNumeric(tmpString.Chars(tmpString.Length - 1)) And tmpString.Length > 1
            tmpString = Mid(tmpString, 1, tmpString.Length - 1)
        End While
        If IsNumeric(tmpString) Then
            tmpZ = tmpString
        End If
        Return (tmpZ)
    End Function

End Class
