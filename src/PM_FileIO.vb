''' <summary>
''' Saves a memory capture to the file named in Form1.System_Filename, as text when the name ends in
''' ".txt" and as binary otherwise. SaveData records that choice on both the passed FileParams and
''' Form1.CurrentMemoryParameters and creates or overwrites the file. It then has Write_Header emit
''' semicolon-terminated key=value lines before streaming four data columns per sample. While
''' writing, it updates Form1.ProgressBarFile, yields to the UI, and stops early once
''' Form1.CancelTransfer is set.
''' </summary>
Public Class PM_FileIO

    Private Sub Write_Header(ByRef sw As System.IO.BinaryWriter, ByVal fp As FileParams)
        Dim s As String
        Dim t As String
        Dim time_string As String

        ' Index 0 of the timestamp selector writes the key "Timestamp"; any other index writes
        ' "TimestampUTC".
        If (Form1.ToolStripTimestamp.SelectedIndex = 0) Then
            time_string = "Timestamp='"
        Else  ' UTC:
            time_string = "TimestampUTC='"
        End If
        time_string = time_string & fp.TimeStampString & "';"

        ' not binary? add comment characters
        If fp.IsBinary Then
            t = ""
            s = "headerlength=512;" & vbCr
        Else
            t = "# "
            s = ""
        End If
        s = s & t & time_string & vbCr
        s = s & t & "ATE=" & fp.ATE & ";" & vbCr
        ' The period is 10 ns times 2^ATE; for example, ATE=3 gives 80.
        s = s & t & "SamplePeriod_ns=" & (2 ^ fp.ATE) * 10 & ";" & vbCr
        s = s & t & "ME=" & fp.MemoryExponent & ";" & vbCr
        ' for now, this is fixed to 2 data types
        If (fp.Data1PowerDOP = 0) Then
            s = s & t & "Data1Name='Power';" & vbCr
        Else
            s = s & t & "Data1Name='DOP';" & vbCr
        End If

        s = s & t & "PowerLeftShift=" & fp.PowerLeftShift & ";" & vbCr
        s = s & t & "Normalization=" & fp.NormalizationMode & ";" & vbCr
        s = s & t & "NonNormPowRef=" & fp.StokesPowerReference & ";" & vbCr
        s = s & t & "TriggerGatingReg=" & fp.TriggerGatingConfiguration & ";" & vbCr
        ' The cyclic flag comes from My.Settings rather than from fp, and the pre-trigger and
        ' trigger lines are written only when it is set.
        If My.Settings.LastRegWasCyclic = False Then
            s = s & t & "CyclicRecording=0;" & vbCr
        Else
            s = s & t & "CyclicRecording=1;" & vbCr
            s = s & t & "PreTriggerSamples=" & fp.PreTriggerSamples & ";" & vbCr

            s = s & t & fp.TriggerSourceString & vbCr
            s = s & t & "SOPTriggerConfiguration=" & fp.SOPTriggerConfiguration & ";" & vbCr
            s = s & t & "SOPTriggerThreshold=" & fp.SOPTriggerThreshold & ";" & vbCr
            s = s & t & "SOPTriggerPowerThreshold=" & fp.SOPTriggerPowerThreshold & ";" & vbCr
            s = s & t & "POWTriggerReference=" & fp.POWTriggerReference & ";" & vbCr
            s = s & t & "POWTriggerThreshold=" & fp.POWTriggerThreshold & ";" & vbCr
        End If


        If fp.IsBinary = False Then
            Try
                For i = 0 To s.Length - 1
                    sw.Write(s.Chars(i))
                Next
            Catch ex As Exception
            End Try

        Else
            Try
                ' Exactly 512 characters are written to match the declared headerlength; a shorter
                ' header is padded with spaces, and a longer one is cut at 512.
                For i = 0 To 511
                    If i < s.Length Then
                        sw.Write(s.Chars(i))
                    Else
                        sw.Write(CByte(32))
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    Public Sub SaveData(ByVal fp As FileParams)
        Dim examplestring As String
        Form1.ProgressBarFile.Value = 0
        Form1.ProgressBarFile.Step = 1
        ' Progress advances one step per 16384 (2^14) samples, so a MemoryExponent of 20 gives 64
        ' steps.
        Form1.ProgressBarFile.Maximum = 2 ^ (fp.MemoryExponent - 14)
        ' DoEvents lets the progress bar repaint, and during the loop it also lets a cancel click
        ' set CancelTransfer.
        System.Windows.Forms.Application.DoEvents()

        If (Form1.System_Filename.EndsWith(".txt") = True) Then
            fp.IsBinary = False
            Form1.CurrentMemoryParameters.IsBinary = False
        Else
            fp.IsBinary = True
            Form1.CurrentMemoryParameters.IsBinary = True
        End If

        Dim fs As System.IO.FileStream
        fs = New System.IO.FileStream(Form1.System_Filename, System.IO.FileMode.Create)
        Dim sw As System.IO.BinaryWriter
        sw = New System.IO.BinaryWriter(fs)

        ' The file is closed even when writing fails.
        Try
            Write_Header(sw, fp)

            For i = 0 To ((2 ^ fp.MemoryExponent) - 2)
                If (Form1.CancelTransfer = True) Then Exit For
                ' Report progress
                If (i Mod (2 ^ 14) = 0) Then
                    Form1.ProgressBarFile.PerformStep()
                    System.Windows.Forms.Application.DoEvents()
                End If

                If (fp.IsBinary = True) Then
                    ' Binary rows hold the four values back to back, with no separators, each in
                    ' its array's element type.
                    sw.Write(fp.Data1(i))
                    sw.Write(fp.Data2(i))
                    sw.Write(fp.Data3(i))
                    sw.Write(fp.Data4(i))
                Else
                    ' Text rows convert each value to UInteger, separate them with a comma and
                    ' three spaces, and end the row with a lone carriage return.
                    examplestring = CStr(CUInt(fp.Data1(i))) & ",   " &
                                        CStr(CUInt(fp.Data2(i))) & ",   " &
                                        CStr(CUInt(fp.Data3(i))) & ",   " &
                                        CStr(CUInt(fp.Data4(i))) & vbCr

                    For s = 0 To examplestring.Length - 1
                        sw.Write(examplestring.Chars(s))
                    Next
                End If

            Next
        Finally
            fs.Close()
            sw.Close()
        End Try

    End Sub

End Class
