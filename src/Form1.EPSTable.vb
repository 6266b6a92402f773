' Calibrates the voltage tables of a polarization controller (DevEPS) against target Stokes
' vectors read from a polarimeter (DevPM). EPS_MeasTable arms a polarimeter capture, waits for it
' and reads back one Stokes row per table entry. sCalibrateVoltage_Sync uses it to tune one
' voltage channel at a time across all table rows at once, while sCalibrateVoltage tunes each
' target state in turn with single getStokes readings. Both step a channel by -d, 0 and +d, fit a
' parabola to the projection onto the target and move toward its maximum, clamped to ±6000. They
' share mSin_soll, ProgressFormX and the CancelTransfer flag.
Imports PM1000.D2XX_Unit_NET
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Captures npos Stokes rows from the polarimeter into Dout and returns 1, or -1 if the capture
    ''' does not finish; normalization 0 gives raw scaled integers, any other value gives fractions.
    ''' </summary>
    Private Function EPS_MeasTable(ByVal npos, ByVal normalization, ByRef Dout) As Integer
        Dim i, o, ak As Integer

        ' The row count goes to polarimeter register 608 before the capture is armed.
        Comm.WriteRegister(DevPM, 608, CUShort(npos))

        i = 1
        o = 0
        ak = 0


        ' With i=1, o=0 and ak=0 this writes 0*64+1*32+0*4+1 = 33; bit 0 is the busy flag polled
        ' below.
        Comm.WriteRegister(DevPM, RegSDRAMActive, CUShort(o * 64 + i * 32 + ak * 4 + 1))
        Sleep(20)
        ' EPS register 226 stays at 3 only while the capture runs and is set back to 2 below.
        Comm.WriteRegister(DevEPS, 226, 3)
        Dim tstatus As Integer = 1
        Dim abbr As Boolean = False
        Dim nowx As DateTime = Now
        Dim cktime As TimeSpan
        ' Polls bit 0 of the busy register until it clears; once more than 5 seconds have passed,
        ' a message is shown and the loop ends.
        While tstatus = 1 And abbr = False
            Comm.ReadRegister(DevPM, RegSDRAMActive, tstatus)
            tstatus = tstatus Mod 2
            cktime = TimeSpan.FromTicks(Now().Ticks - nowx.Ticks)
            If cktime.Seconds > 5 Then
                abbr = True
                MsgBox("Timeout reached. Check BNC cable.")
            End If
        End While
        ' Restored before the timeout test so the timeout path also leaves register 226 at 2.
        Comm.WriteRegister(DevEPS, 226, 2)
        If abbr = True Then
            EPS_MeasTable = -1
            Exit Function
        End If
        Array.Clear(CurrentMemoryParameters.Data1, 0, npos - 1)
        Array.Clear(CurrentMemoryParameters.Data2, 0, npos - 1)
        Array.Clear(CurrentMemoryParameters.Data3, 0, npos - 1)
        Array.Clear(CurrentMemoryParameters.Data4, 0, npos - 1)

        ' Each table row occupies four consecutive 16-bit words: intensity, then the three Stokes
        ' components.
        Dim RegVal(4 * npos) As UInt16
        Comm.ReadRegisterHS(DevPM, &H0, npos, RegVal)

        ' Raw mode doubles the component and removes the offset, so a word of 32768 gives 0 and 0
        ' gives -65536; the intensity word is copied unchanged.
        If normalization = 0 Then
            For Zeile = 0 To npos - 1

                Dout(Zeile, 0) = RegVal(4 * Zeile)
                Dout(Zeile, 1) = 2 * RegVal(4 * Zeile + 1) - 65536
                Dout(Zeile, 2) = 2 * RegVal(4 * Zeile + 2) - 65536
                Dout(Zeile, 3) = 2 * RegVal(4 * Zeile + 3) - 65536
            Next
        Else
            ' Normalized mode maps the intensity word to [0, 1) and each component to [-1, 1); for
            ' example 49152/32768 - 1 = 0.5.
            For Zeile = 0 To npos - 1

                Dout(Zeile, 0) = RegVal(4 * Zeile) / 65536
                Dout(Zeile, 1) = RegVal(4 * Zeile + 1) / 32768 - 1
                Dout(Zeile, 2) = RegVal(4 * Zeile + 2) / 32768 - 1
                Dout(Zeile, 3) = RegVal(4 * Zeile + 3) / 32768 - 1
            Next
        End If

        EPS_MeasTable = 1
    End Function




    ''' <summary>
    ''' Tunes the twelve channels one after another for every row of the voltage table at once, four
    ''' passes per channel, and returns the last EPS_MeasTable status (-1 on timeout, 0 if cancelled
    ''' before any capture).
    ''' </summary>
    Private Function sCalibrateVoltage_Sync()
        Dim status As Integer = 0
        Dim cP1 As Integer
        ' One-based channel numbers; channel n is column n-1 of the 16-column table.
        Dim EPSRegs() As Byte = {7, 8, 9, 10, 3, 4, 5, 6, 11, 12, 13, 14}

        Dim maxaddVoltage As Integer = 6000
        Dim Columns As Integer = mSin_soll.ColumnCount
        ' One row per target column of mSin_soll; TmpVoltOld holds the snapshot each pass adjusts
        ' from.
        Dim TmpVolt As DenseMatrix = DenseMatrix.Create(Columns, 16, 0)
        Dim TmpVoltOld As DenseMatrix = DenseMatrix.Create(Columns, 16, 0)

        Comm.WriteRegister(DevEPS, 239, 3)
        Comm.WriteRegister(DevEPS, 229, &H7F)
        ' An all-zero table is loaded before the controller is configured, so tuning starts from
        ' zero volts on every channel.
        EPS_WriteTable(TmpVolt, 0)
        Comm.WriteRegister(DevEPS, 228, CUShort(Columns))
        Sleep(100)
        Comm.WriteRegister(DevEPS, 126, 0)
        Comm.WriteRegister(DevEPS, 132, 0)
        Comm.WriteRegister(DevEPS, 224, 0)
        Comm.WriteRegister(DevEPS, 218, 1)

        Comm.WriteRegister(DevEPS, 225, 1)
        Comm.WriteRegister(DevEPS, 229, &H7F)
        Comm.WriteRegister(DevEPS, 220, 0)
        ' The 32-bit repetition time is split into a low word (25000) and a high word (0) for
        ' registers 222 and 223.
        Dim repetitionTime As Integer = 25000
        Comm.WriteRegister(DevEPS, 222, CUShort(repetitionTime Mod 65536))
        Comm.WriteRegister(DevEPS, 223, CUShort(repetitionTime >> 16))

        Comm.WriteRegister(DevEPS, 226, 2)
        Comm.WriteRegister(DevEPS, 225, 1)
        NumBox_ATE.Value = 13
        Numbox_Memory_Exponent.Value = 10
        ComboBoxNormalization.SelectedIndex = 1

        ' Polarimeter normalization on matches the normalization=1 reads below, which return
        ' components in [-1, 1).
        Comm.WriteRegister(DevPM, RegNormierung, 1)
        Comm.WriteRegister(DevPM, 738, 10)
        Comm.WriteRegister(DevPM, RegSDRAMUnderSample, 0)

        ProgressFormX.ProgressBar1.Value = 0
        ProgressFormX.ProgressBar1.Step = 1
        ProgressFormX.ProgressBar1.Maximum = EPSRegs.Length
        ProgressFormX.Text = "Please wait while optimizing..."
        ProgressFormX.Show()

        Dim TmpStokesOriginal As DenseMatrix = DenseMatrix.Create(Columns, 4, 0)
        Dim TmpStokesNeg As DenseMatrix = DenseMatrix.Create(Columns, 4, 0)
        Dim TmpStokesPos As DenseMatrix = DenseMatrix.Create(Columns, 4, 0)
        For cP1 = 0 To EPSRegs.Length - 1
            If CancelTransfer = True Then Exit For

            ProgressFormX.Text = "Please wait while optimizing voltage set " & cP1 + 1 & " of " & EPSRegs.Length & "..."
            ProgressFormX.ProgressBar1.PerformStep()
            System.Windows.Forms.Application.DoEvents()
            Dim voltNumber As Byte = EPSRegs(cP1)
            Dim exp As Byte
            exp = 9
            ' The step is 2^9 = 512 for every pass; only the centre of the three probes moves
            ' between passes.
            Dim addVoltage As Integer = 2 ^ exp
            Dim stepvalue As Integer = 1

            Dim startzeit, i, ii As Date
            Dim zeit As TimeSpan
            ' Exactly four passes per channel unless cancelled or a capture times out.
            While stepvalue < 5
                If CancelTransfer = True Then Exit While
                Application.DoEvents()

                For kmessung = 0 To Columns - 1
                    For volti = 0 To 15
                        TmpVoltOld(kmessung, volti) = TmpVolt(kmessung, volti)
                    Next
                Next

                ' Every row is shifted by the same -512 so a single table write and a single
                ' capture measure all rows at that offset.
                For kmessung = 0 To Columns - 1
                    TmpVolt(kmessung, voltNumber - 1) = TmpVoltOld(kmessung, voltNumber - 1) - addVoltage
                Next
                startzeit = Now()
                EPS_WriteTable(TmpVolt, voltNumber)
                i = Now()
                status = EPS_MeasTable(Columns, 1, TmpStokesNeg)
                If status < 0 Then Exit While
                ii = Now()
                zeit = TimeSpan.FromTicks(i.Ticks - startzeit.Ticks)
                Dim zeit2 As TimeSpan = TimeSpan.FromTicks(ii.Ticks - i.Ticks)
                ' Puts the channel back to its snapshot for the centre measurement.
                For k = 0 To Columns - 1
                    TmpVolt(k, voltNumber - 1) = TmpVoltOld(k, voltNumber - 1)
                Next
                EPS_WriteTable(TmpVolt, voltNumber)
                status = EPS_MeasTable(Columns, 1, TmpStokesOriginal)
                If status < 0 Then Exit While
                For k = 0 To Columns - 1
                    TmpVolt(k, voltNumber - 1) = TmpVoltOld(k, voltNumber - 1) + addVoltage
                Next

                EPS_WriteTable(TmpVolt, voltNumber)
                status = EPS_MeasTable(Columns, 1, TmpStokesPos)
                If status < 0 Then Exit While

                Dim stokeZeilenSummePositiv As DenseVector = New DenseVector(3)
                Dim stokeZeilenSummeMinimal As DenseVector = New DenseVector(3)
                Dim stokeZeilenSummeN As DenseVector = New DenseVector(3)
                Dim stokeZeilenSumme As DenseVector = New DenseVector(3)
                ' Each row is optimized independently against its own target column k.
                For k = 0 To Columns - 1

                    Dim Soll As DenseVector = New Double() {mSin_soll(1, k), mSin_soll(2, k), mSin_soll(3, k)}
                    stokeZeilenSummeN = New Double() {TmpStokesNeg(k, 1), TmpStokesNeg(k, 2), TmpStokesNeg(k, 3)}
                    stokeZeilenSummeMinimal = New Double() {TmpStokesOriginal(k, 1), TmpStokesOriginal(k, 2), TmpStokesOriginal(k, 3)}
                    stokeZeilenSummePositiv = New Double() {TmpStokesPos(k, 1), TmpStokesPos(k, 2), TmpStokesPos(k, 3)}

                    ' Dot product of measured S1..S3 with the target S1..S3, so a larger value
                    ' means closer to the target state; indices 0, 1, 2 correspond to offsets -1,
                    ' 0, +1.
                    stokeZeilenSumme(0) = stokeZeilenSummeN * Soll
                    stokeZeilenSumme(1) = stokeZeilenSummeMinimal * Soll
                    stokeZeilenSumme(2) = stokeZeilenSummePositiv * Soll

                    'Fitten der Parablel
                    Dim rrr() As Double = Fit.Polynomial(New Double() {-1, 0, 1}, CType(stokeZeilenSumme, Double()), 2) ' Fit Polynomial

                    ' Fit.Polynomial returns coefficients lowest order first; swapping puts the x²
                    ' term in rrr(0) and the constant in rrr(2).
                    Dim help As Double = rrr(0)
                    rrr(0) = rrr(2)
                    rrr(2) = help

                    Dim x_max_anteil As Double
                    ' For a downward parabola the vertex is -b/(2a); for samples 0.2, 0.8, 0.6 the
                    ' fit is a=-0.4, b=0.2, giving x=0.25.
                    If rrr(0) < 0 Then           'NACHTRAG
                        x_max_anteil = -(rrr(1) / (2 * rrr(0))) ' Maxima der Parabelfunktion
                    Else                            'NACHTRAG
                        x_max_anteil = 2                'NACHTRAG
                    End If                           'NACHTRAG

                    ' An upward parabola (forced to 2) or a vertex outside [-1, 1] falls back to
                    ' whichever of the three probes scored highest.
                    If Math.Abs(x_max_anteil) > 1 Then

                        Dim maxx As Double = -1000
                        Dim position As Integer = 1
                        For iii = 0 To 2

                            If stokeZeilenSumme(iii) > maxx Then
                                maxx = stokeZeilenSumme(iii)
                                position = iii
                            End If
                        Next
                        x_max_anteil = position - 1
                    End If

                    Dim deltavoltage As Integer
                    ' CInt rounds to the nearest integer; x=0.25 with a 512 step gives +128.
                    deltavoltage = CInt(x_max_anteil * addVoltage)
                    TmpVolt(k, voltNumber - 1) = TmpVoltOld(k, voltNumber - 1) + deltavoltage

                    ' Keeps every channel within ±6000 regardless of the fit.
                    If TmpVolt(k, voltNumber - 1) > maxaddVoltage Then
                        TmpVolt(k, voltNumber - 1) = maxaddVoltage
                    ElseIf TmpVolt(k, voltNumber - 1) < -maxaddVoltage Then
                        TmpVolt(k, voltNumber - 1) = -maxaddVoltage
                    End If
                Next
                ' The adjusted table is loaded so the next pass snapshots and probes around it.
                EPS_WriteTable(TmpVolt, voltNumber)
                If status < 0 Then Exit While
                stepvalue = stepvalue + 1
            End While
            ' A capture timeout aborts all remaining channels.
            If status < 0 Then Exit For
        Next

        ProgressFormX.Hide()
        ' TmpStokesOriginal shown here is the centre capture from the last pass completed.
        If CheckBoxDispTable.Checked Then MsgBox("mVolt_Sync:" & vbCr & TmpVolt.ToMatrixString & vbCr & vbCr & "DoutNull:" & vbCr & TmpStokesOriginal.ToMatrixString & vbCr & vbCr)

        Return status
    End Function

    ''' <summary>
    ''' Tunes mVolt one target state at a time, driving each channel directly through registers 50
    ''' to 65 and repeating a channel until its step reaches zero, changes sign or hits the clamp.
    ''' </summary>
    Private Sub sCalibrateVoltage()
        NumBox_ATE.Value = 15

        ' The first eight channels in this order use a 512 step and the last four a 256 step.
        Dim EPSRegs() As Byte = {7, 8, 9, 10, 5, 6, 11, 12, 3, 4, 13, 14}

        Dim Stoke1 As DenseVector = New DenseVector(3)
        Dim Stoke2 As DenseVector = New DenseVector(3)
        Dim Stoke3 As DenseVector = New DenseVector(3)
        Dim stokeZeilenSumme As DenseVector = New DenseVector(3)

        Dim neg_x_max_anteil As Double = 0
        Dim stopvalue As Boolean = False

        Dim maxaddVoltage As Integer = 6000
        ' mVolt is rebuilt as zeros, one row per target column, so every call starts from zero
        ' volts.
        mVolt = DenseMatrix.Create(mSin_soll.ColumnCount, 16, 0)

        ProgressFormX.ProgressBar1.Value = 0
        ProgressFormX.ProgressBar1.Step = 1
        ProgressFormX.ProgressBar1.Maximum = mSin_soll.ColumnCount
        ProgressFormX.Text = "Please wait while optimizing..."
        ProgressFormX.Show()

        Comm.WriteRegister(DevEPS, 229, 0)
        Dim Eigenvector As DenseVector = New DenseVector(3)
        For cP1 = 0 To mSin_soll.ColumnCount - 1
            ProgressFormX.Text = "Please wait while optimizing SOP " & cP1 + 1 & " of " & mSin_soll.ColumnCount & "..."
            ProgressFormX.ProgressBar1.PerformStep()
            System.Windows.Forms.Application.DoEvents()
            ' Loads all 16 voltages of this state with an 8192 offset; the ±6000 clamp keeps
            ' register values between 2192 and 14192.
            For i = 0 To 15
                Comm.WriteRegister(DevEPS, CUShort(50 + i), CUShort(8192 + mVolt(cP1, i)))
            Next
            Threading.Thread.Sleep(500)

            For cCH = 0 To EPSRegs.Length - 1
                Dim voltNumber As Byte = EPSRegs(cCH)
                Dim exp As Integer
                If cCH < 8 Then
                    exp = 9
                Else
                    exp = 8
                End If

                Dim addVoltage As Integer = 2 ^ exp

                ' The projection target for this state is column cP1 of mSin_soll.
                Eigenvector = mSin_soll.Column(cP1)

                neg_x_max_anteil = 0
                stopvalue = False
                ' Unlike the synchronous version, the probe step stays fixed while the centre
                ' keeps moving until a stop condition is met.
                While stopvalue = False
                    Comm.WriteRegister(DevEPS, CUShort(50 + voltNumber - 1), CUShort(8192 + mVolt(cP1, voltNumber - 1) + addVoltage))
                    Threading.Thread.Sleep(10)
                    Stoke1 = getStokes()
                    'auf Einschwingen warten, sonst Addvoltage geht in Winkel (gemessen)
                    Comm.WriteRegister(DevEPS, CUShort(50 + voltNumber - 1), CUShort(8192 + mVolt(cP1, voltNumber - 1)))
                    Threading.Thread.Sleep(10)
                    Stoke2 = getStokes()
                    Comm.WriteRegister(DevEPS, CUShort(50 + voltNumber - 1), CUShort(8192 + mVolt(cP1, voltNumber - 1) - addVoltage))
                    Threading.Thread.Sleep(10)
                    Stoke3 = getStokes()

                    ' The +step reading goes to index 2 and the -step reading to index 0 so the
                    ' fit's x axis runs -1, 0, +1.
                    stokeZeilenSumme(2) = Stoke1 * Eigenvector
                    stokeZeilenSumme(1) = Stoke2 * Eigenvector
                    stokeZeilenSumme(0) = Stoke3 * Eigenvector
                    Dim rrr() As Double
                    rrr = Fit.Polynomial(New Double() {-1, 0, 1}, CType(stokeZeilenSumme, Double()), 2)
                    Dim help As Double = rrr(0)
                    rrr(0) = rrr(2)
                    rrr(2) = help

                    Dim x_max_anteil As Double
                    If rrr(0) < 0 Then           'NACHTRAG
                        x_max_anteil = -(rrr(1) / (2 * rrr(0))) ' Maxima der Parabelfunktion
                    Else                            'NACHTRAG
                        x_max_anteil = 2                'NACHTRAG
                    End If                           'NACHTRAG

                    If Math.Abs(x_max_anteil) > 1 Then

                        Dim maxx As Double = -1000
                        Dim position As Integer = 1
                        For ca = 0 To 2

                            If stokeZeilenSumme(ca) > maxx Then
                                maxx = stokeZeilenSumme(ca)
                                position = ca
                            End If
                        Next
                        x_max_anteil = position - 1
                    End If

                    Dim deltavoltage As Integer
                    deltavoltage = CInt(x_max_anteil * addVoltage)
                    ' Accumulates onto the current value, so each pass probes around the result of
                    ' the previous one.
                    mVolt(cP1, voltNumber - 1) = mVolt(cP1, voltNumber - 1) + deltavoltage
                    If mVolt(cP1, voltNumber - 1) > maxaddVoltage Then
                        mVolt(cP1, voltNumber - 1) = maxaddVoltage
                        stopvalue = True
                    ElseIf mVolt(cP1, voltNumber - 1) < -maxaddVoltage Then
                        mVolt(cP1, voltNumber - 1) = -maxaddVoltage
                        stopvalue = True
                    End If

                    Comm.WriteRegister(DevEPS, CUShort(50 + voltNumber - 1), CUShort(8192 + mVolt(cP1, voltNumber - 1)))
                    Threading.Thread.Sleep(50)
                    ' A change of sign against the previous step means the optimum was crossed, so
                    ' this channel stops here. Reaching a clamp limit or a step of 0 (the optimum
                    ' reached) also stops it.
                    If deltavoltage = 0 Then stopvalue = True
                    If neg_x_max_anteil <> 0 Then
                        If Math.Sign(neg_x_max_anteil) <> Math.Sign(x_max_anteil) Then
                            stopvalue = True
                        End If
                    End If
                    ' Remembers this pass's vertex position for the sign comparison on the next
                    ' pass; it starts at 0 so the first pass is never stopped by it.
                    neg_x_max_anteil = x_max_anteil
                    Application.DoEvents()
                    If CancelTransfer = True Then Exit While
                End While
                If CancelTransfer = True Then Exit For
            Next
            If CancelTransfer = True Then Exit For
        Next

        ProgressFormX.Hide()
        If CheckBoxDispTable.Checked Then MessageBox.Show(mVolt.ToMatrixString())

    End Sub

    ''' <summary>
    ''' Returns "-" for negative numbers and "+" for zero or positive ones.
    ''' </summary>
    Function PlusSign(Number) As String
        If Number < 0 Then
            PlusSign = "-"
        Else
            PlusSign = "+"
        End If
    End Function
    ''' <summary>
    ''' Same as PlusSign but returns a space instead of "+", so non-negative values keep the same
    ''' width.
    ''' </summary>
    Function SpaceSign(Number) As String
        If Number < 0 Then
            SpaceSign = "-"
        Else
            SpaceSign = " "
        End If
    End Function
End Class
