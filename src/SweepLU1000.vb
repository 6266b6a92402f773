''' <summary>
''' Lets the user pick an LU1000 laser unit from the USB devices found, connect to it and read its
''' identity and tuning range. It then runs a channel sweep that writes a MATLAB-style .m file.
''' LU_Refresh fills the device list on load and on demand. The connect handler fills the class
''' fields and enables the sweep settings, and these must happen before a sweep can start. For each
''' channel the sweep tunes the laser and lets it settle. It then calls Form1.MeasMueller twice,
''' with register 942 on Form1.DevPM written to 0 and then to 3, and appends the laser frequency,
''' the matrices, the loss and the PDL to the file.
''' </summary>
Public Class SweepLU1000
    ''' <summary>
    ''' Firmware version packed as four 4-bit digits, one per nibble. For example, &amp;H1203 is
    ''' shown as 1.2.0.3.
    ''' </summary>
    Private FirmwareBCD As UShort = 0
    Private ModuleTypeString As String
    Private SerialNumber As UShort
    Private NoOfLasers As UShort
    ''' <summary>
    ''' The L1 frequency fields are in THz and are rebuilt from a register pair: the integer part
    ''' plus the second register divided by 10000.
    ''' </summary>
    Private L1MinFrequency As Single = 0.0
    Private L1MaxFrequency As Single = 0.0
    ''' <summary>
    ''' Grid spacing is in units of 0.1 GHz; it is shown divided by 10, so 500 is displayed as 50
    ''' GHz.
    ''' </summary>
    Private L1CurrentGridSpacing As UShort = 0
    Private L1MaxChannels As Single = 0.0
    Private L1ChannelFrequency As Single = 0.0
    Dim System_Filename As String
    ''' <summary>
    ''' Dummy1 and Dummy2 are scratch registers shared by the connect handler and the sweep loop.
    ''' </summary>
    Dim Dummy1 As UShort
    Dim Dummy2 As UShort

    Private Sub SweepLU1000_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sweep settings stay disabled until a successful connect fills the channel limits.
        GroupBoxSweepSettings.Enabled = False
        RichTextBox1.Text = ""
        LU_Refresh()
    End Sub

    Private Sub SweepLU1000_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Releases the USB link when the form closes, so it is not left open.
        If Form1.DevLU.IsConnectedByUSB Then
            Form1.Comm.USB_Disconnect(Form1.DevLU)
        End If


    End Sub

    Private Sub LU_Refresh() Handles Button_LU_Refresh.Click

        Dim numDevs As Integer
        Dim strDescription As String
        Dim strSerial As String = Chr(0)

        ' Use the FT_ListDevices method to list the devices connected to the system.
        FT_Status = FT_GetNumberOfDevices(numDevs, strSerial, &H80000000)

        ' Check the status.  If the FT_ListDevices method succeeded, output the number of devices connected.
        If FT_Status = FT_OK Then

            ' Update the GUI
            ComboBox_LU_List.Items.Clear()
            ' Index 0 is always this placeholder, so real devices start at index 1.
            ComboBox_LU_List.Items.Add("Please select device...")
            For I = 1 To numDevs
                strDescription = Space(64)
                ' The device index passed here is zero-based while the loop counter starts at 1.
                FT_Status = FT_GetDeviceString(I - 1, strDescription, &H40000002)
                If FT_Status = FT_OK Then
                    ' Keeps only the text before the first null character, which ends the string
                    ' in the Space(64) buffer.
                    FT_Description = Strings.Left(strDescription, InStr(1, strDescription, Chr(0), CompareMethod.Binary) - 1)
                    If FT_Description.StartsWith("LU1000") Then
                        ComboBox_LU_List.Items.Add(FT_Description)
                    End If
                End If
            Next I
            'Check if a device was found; if yes, select this one
            If ComboBox_LU_List.Items.Count = 2 Then
                ' Exactly one LU1000 in the list (count 2 with the placeholder) is selected
                ' automatically; with none or several, the placeholder stays selected so the user
                ' has to choose.
                ComboBox_LU_List.SelectedIndex = 1
            Else
                ComboBox_LU_List.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub Button_LU_Connect_Click(sender As Object, e As EventArgs) Handles Button_LU_Connect.Click
        ' The same button acts as Disconnect when a device is already connected.
        If Form1.DevLU.IsConnectedByUSB = True Then
            ' CHG 20191209: Use USB_Disconnect, not old FT_Disconnect
            Form1.Comm.USB_Disconnect(Form1.DevLU)
            GroupBoxSweepSettings.Enabled = False
            RichTextBox1.Text = ""
            Exit Sub
        End If
        Dim LU_Description As String = ComboBox_LU_List.Text
        Dim DummyLU As UShort
        'Check if device is LU1000
        If LU_Description.StartsWith("LU1000") Then
            Form1.LogString = Form1.LogString & vbCr
            Form1.LogString = Form1.LogString & "USB_Connect called at " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr
            Form1.LogString = Form1.LogString & "EPS_Description = " & LU_Description & vbCr

            Form1.DevLU.DevDescr = LU_Description
            ' Any return value other than 1 counts as a failed connect, and the USB log is shown.
            If Form1.Comm.USB_Connect(Form1.DevLU) <> 1 Then
                MsgBox("Usb Connection failed." & vbCr & "Log:" & vbCr & Form1.USBLogString)
                Exit Sub
            End If

            ' Wait until device has started
            Form1.Comm.ReadRegister(Form1.DevLU, 1, DummyLU)
            ' Register 1 is polled every 10 ms, with DoEvents keeping the UI responsive, until it
            ' reads 0. Only then is the device treated as started and its other registers read.
            Form1.Comm.ReadRegister(Form1.DevLU, 1, DummyLU)
            While DummyLU > 0
                Application.DoEvents()
                Sleep(10)

                Form1.Comm.ReadRegister(Form1.DevLU, 1, DummyLU)

            End While
            Dim xx As Integer
            For xx = 0 To 15
                ' Registers 68 to 83 each hold two characters, high byte first, which gives up to
                ' 32 characters. The result is appended to ModuleTypeString.
                Form1.Comm.ReadRegister(Form1.DevLU, CUShort(68 + xx), Dummy1)
                ModuleTypeString = ModuleTypeString & Chr(Dummy1 >> 8) & Chr(Dummy1 Mod 256)
            Next xx
            Form1.Comm.ReadRegister(Form1.DevLU, 65, SerialNumber)
            Form1.Comm.ReadRegister(Form1.DevLU, 64, FirmwareBCD)
            Form1.Comm.ReadRegister(Form1.DevLU, 2, NoOfLasers)

            RichTextBox1.Text = LU_Description
            RichTextBox1.AppendText(vbLf & "Device Firmware Version: ")
            RichTextBox1.AppendText(CStr(FirmwareBCD >> 12) & ".")
            RichTextBox1.AppendText(CStr((FirmwareBCD >> 8) Mod 16) & ".")
            RichTextBox1.AppendText(CStr((FirmwareBCD >> 4) Mod 16) & ".")
            RichTextBox1.AppendText(CStr(FirmwareBCD Mod 16))
            RichTextBox1.AppendText(vbLf & NoOfLasers & " Laser(s) installed.")

            'Get L1 min. and max. wavelength
            Form1.Comm.ReadRegister(Form1.DevLU, 210, Dummy1)
            Form1.Comm.ReadRegister(Form1.DevLU, 211, Dummy2)
            ' For example, 191 and 3500 give 191.35 THz.
            L1MinFrequency = Dummy1 + Dummy2 / 10000
            RichTextBox1.AppendText(vbLf & "Min. Frequency: " & Format(L1MinFrequency, "000.00 THz"))
            Form1.Comm.ReadRegister(Form1.DevLU, 212, Dummy1)
            Form1.Comm.ReadRegister(Form1.DevLU, 213, Dummy2)
            L1MaxFrequency = Dummy1 + Dummy2 / 10000
            RichTextBox1.AppendText(vbLf & "Max. Frequency: " & Format(L1MaxFrequency, "000.00 THz"))
            'Get grid spacing
            Form1.Comm.ReadRegister(Form1.DevLU, 180, L1CurrentGridSpacing)
            RichTextBox1.AppendText(vbLf & "Grid Spacing: " & Format(L1CurrentGridSpacing / 10, "000.00 GHz"))
            'Calculate and display max. channel numbers
            L1MaxChannels = Math.Floor(((L1MaxFrequency - L1MinFrequency) * 10000) / L1CurrentGridSpacing) + 1
            RichTextBox1.AppendText(vbLf & "Max. Channel Nr.: " & L1MaxChannels)
            'set sweep channel values
            NumericUpDownFirstChannel.Value = 1
            ' NumericUpDown rejects a Value outside Minimum..Maximum, so each Maximum is set
            ' before the Value that may exceed the old one.
            NumericUpDownFirstChannel.Maximum = L1MaxChannels
            ' Resetting FirstChannel to 1 before the maxima change keeps its Value inside the new
            ' range.
            NumericUpDownLastChannel.Maximum = L1MaxChannels
            NumericUpDownLastChannel.Value = L1MaxChannels
            NumericUpDownChannelStep.Value = 1
            NumericUpDownPauseTime.Value = 10
            GroupBoxSweepSettings.Enabled = True

            ' Marking the device as connected and locking the selector makes the next click of the
            ' connect button take the disconnect path.
            Form1.DevLU.IsConnectedByUSB = True
            Button_LU_Refresh.Enabled = False
            ComboBox_LU_List.Enabled = False
            Button_LU_Connect.Text = "Disconnect"

        Else
            MsgBox("Invalid device name:" & vbCr & LU_Description)

        End If

    End Sub

    Private Sub ButtonSweepStart_Click(sender As Object, e As EventArgs) Handles ButtonSweepStart.Click

        ' Bring file dialog and save data there
        Dim F As New SaveFileDialog
        Dim dialogOK As Boolean

        ' The .m extension matches the file contents: MATLAB-style assignments and % comment
        ' lines.
        F.Filter = "Text Files (*.m)|*.m"
        F.Title = "Save Data As"
        dialogOK = (F.ShowDialog() = DialogResult.OK)

        If dialogOK And F.FileName.Length > 0 Then
            System_Filename = F.FileName

            ' Both forms are disabled during the sweep. Application.DoEvents still keeps the
            ' progress form painting.
            Me.Enabled = False
            Form1.Enabled = False
            Dim newChan As Integer
            Dim i1 As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer

            Dim MinCh As Integer = NumericUpDownFirstChannel.Value
            Dim MaxCh As Integer = NumericUpDownLastChannel.Value
            Dim ChanStep As Integer = NumericUpDownChannelStep.Value
            ' The pause control is in seconds and Sleep takes milliseconds, so the default of 10
            ' waits 10000 ms at each channel.
            Dim PauseTime As Integer = NumericUpDownPauseTime.Value * 1000
            With ProgressFormX.ProgressBar1
                .Value = 0
                .Step = 1
                ' The bar advances by ChanStep at each visited channel, so it tracks the span of
                ' channels covered rather than the count of channels.
                .Maximum = Math.Max(0, MaxCh - MinCh + 1)
            End With
            ProgressFormX.Text = "Please wait while measuring..."
            ProgressFormX.Show()
            ' CHG 20200202 - allow for cancel button to cancel sweep
            Form1.CancelTransfer = False

            Dim fs As System.IO.FileStream = Nothing
            Try
                ' Create a file to write to.
                fs = New System.IO.FileStream(System_Filename, System.IO.FileMode.Create)
                Dim w As New System.IO.BinaryWriter(fs)

                Dim wroteString As String
                ' Write the text to a file.
                ' CHG 20200131

                wroteString = "%Data measured " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr

                For i1 = 0 To wroteString.Length - 1
                    ' Characters are written one at a time because BinaryWriter.Write(String)
                    ' would prefix a length byte, while Write(Char) writes only the encoded
                    ' character.
                    w.Write(wroteString(i1))
                Next i1

                'Start sweep
                i = 0
                Dim k1 As Integer
                ' i counts the channels actually written, starting at 1, so the arrays in the file
                ' are contiguous whatever the step. For example, channels 1, 4 and 7 become
                ' entries 1, 2 and 3.
                For newChan = MinCh To MaxCh Step ChanStep
                    i = i + 1
                    'first set laser channel

                    Form1.Comm.WriteRegister(Form1.DevLU, 176, newChan)
                    Form1.Comm.WriteRegister(Form1.DevPM, 942, 0)
                    ProgressFormX.Text = "Please wait while measuring at channel " & newChan & "..."
                    For k1 = 1 To ChanStep
                        ProgressFormX.ProgressBar1.PerformStep()
                    Next k1
                    Application.DoEvents()

                    ' The laser settles for the full pause before anything is measured at the new
                    ' channel.
                    Sleep(PauseTime)

                    ' CHG: 20020202
                    If Form1.CancelTransfer Then Exit For

                    Form1.Comm.ReadRegister(Form1.DevLU, 192, Dummy1)
                    Form1.Comm.ReadRegister(Form1.DevLU, 193, Dummy2)
                    ' The actual channel frequency is read back and rebuilt the same way as the
                    ' minimum and maximum frequencies.
                    L1ChannelFrequency = Dummy1 + Dummy2 / 10000
                    'Save laser frequency
                    wroteString = vbCr & "laserfreq_thz(" & i & ") = " & L1ChannelFrequency.ToString("000.0000", System.Globalization.CultureInfo.InvariantCulture) & ";"
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1

                    'Do measurement
                    Form1.MeasMueller(False, False, False)
                    Application.DoEvents()

                    'Set E-PS to ref state
                    Form1.Comm.WriteRegister(Form1.DevPM, 942, 3)
                    Sleep(300)

                    ' CHG: 20200202
                    If Form1.CancelTransfer Then Exit For

                    Form1.MeasMueller(False, True, False)
                    Application.DoEvents()
                    'Write Mueller matrix(:,:,i) to file

                    ' CHG 20200131

                    wroteString = vbCr & "muellermat(:,:," & i & ") = ["
                    ' Each row holds four values separated by spaces. Rows end with ";" and a
                    ' continuation indent, and the last row closes the bracket.
                    For k = 0 To 3
                        For j = 0 To 3
                            wroteString = wroteString & Form1.mDUTvsREF.Item(k, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                            If j < 3 Then wroteString = wroteString & "     "
                        Next j
                        If k = 3 Then
                            wroteString = wroteString & "];"
                        Else
                            wroteString = wroteString & ";" & vbCr & "                       "
                        End If
                    Next k
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1

                    ' CHG 20200201: Write all 4 Jones matrices into file

                    wroteString = vbCr & "muellerjones(:,:," & i & ") = ["
                    ' The same 4x4 layout as above, taken from mMueller instead of mDUTvsREF.
                    For k = 0 To 3
                        For j = 0 To 3
                            wroteString = wroteString & Form1.mMueller.Item(k, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                            If j < 3 Then wroteString = wroteString & "     "
                        Next j
                        If k = 3 Then
                            wroteString = wroteString & "];" & vbCr
                        Else
                            wroteString = wroteString & ";" & vbCr & "                       "
                        End If
                    Next k
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1

                    Dim TempDouble As Double

                    ' CHG 20200131

                    wroteString = "jonesmat(:,:," & i & ") = ["
                    ' The absolute value of the imaginary part is written with an "i" suffix, so
                    ' its sign comes only from what PlusSign returns.
                    TempDouble = Math.Abs(Form1.mJones(0, 0).Imaginary)
                    wroteString = wroteString & "(" & Form1.mJones(0, 0).Real.ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture) & " " & Form1.PlusSign(Form1.mJones(0, 0).Imaginary) & TempDouble.ToString("0.00000000i", System.Globalization.CultureInfo.InvariantCulture) & ")"
                    TempDouble = Math.Abs(Form1.mJones(0, 1).Imaginary)
                    wroteString = wroteString & "     (" & Form1.mJones(0, 1).Real.ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture) & " " & Form1.PlusSign(Form1.mJones(0, 1).Imaginary) & TempDouble.ToString("0.00000000i", System.Globalization.CultureInfo.InvariantCulture) & ");" & vbCr
                    TempDouble = Math.Abs(Form1.mJones(1, 0).Imaginary)
                    wroteString = wroteString & "                    (" & Form1.mJones(1, 0).Real.ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture) & " " & Form1.PlusSign(Form1.mJones(1, 0).Imaginary) & " " & TempDouble.ToString("0.00000000i", System.Globalization.CultureInfo.InvariantCulture) & ")"
                    TempDouble = Math.Abs(Form1.mJones(1, 1).Imaginary)
                    wroteString = wroteString & "     (" & Form1.mJones(1, 1).Real.ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture) & " " & Form1.PlusSign(Form1.mJones(1, 1).Imaginary) & " " & TempDouble.ToString("0.00000000i", System.Globalization.CultureInfo.InvariantCulture) & ")];" & vbCr
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1

                    'Write total mean loss and PDL to file

                    ' CHG 20200202
                    TempDouble = -10 * Math.Log10(Form1.mMueller.Item(0, 0))
                    wroteString = "meanloss_db(" & i & ") = " & TempDouble.ToString("0.0000", System.Globalization.CultureInfo.InvariantCulture) & ";" & vbCr
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1
                    wroteString = "pdl_db(" & i & ") = " & Form1.PDL_dB.ToString("0.0000", System.Globalization.CultureInfo.InvariantCulture) & ";" & vbCr
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1
                    ' Setting TopMost on and then off brings the progress window to the front
                    ' without keeping it above other windows.
                    ProgressFormX.TopMost = True
                    ProgressFormX.TopMost = False
                Next newChan

                ' CHG: 20020202

                If Form1.CancelTransfer Then
                    ' A cancelled sweep leaves the entries already written and adds this % comment
                    ' line as a marker.
                    wroteString = vbCr & vbCr & "%-------------Measurement cancelled."
                    For i1 = 0 To wroteString.Length - 1
                        w.Write(wroteString(i1))
                    Next i1
                End If

                ProgressFormX.Hide()

                ' Close the file.
                fs.Close()
                w.Close()


                Form1.UpdateSwitches()

            Catch Ex As Exception
                ' On any exception the progress window is hidden, the stream is closed if it was
                ' opened, and the full exception text is shown. The forms are re-enabled after
                ' either path.
                ProgressFormX.Hide()
                If fs IsNot Nothing Then fs.Close()
                MsgBox(Ex.ToString)
            End Try
            Form1.Enabled = True
            Me.Enabled = True

            ' Brings this form back to the front once the sweep has finished.
            TopMost = True
            TopMost = False
        End If


    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
