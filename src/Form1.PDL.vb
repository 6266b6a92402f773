' Optimizes optical power by stepping signed DAC values in DacValueArr, writing each one offset by
' 8192 to a DevEPS channel register and reading the power back from DevPM. PDL_Festschritt
' searches with fixed steps and PDL_Gradientenschritt follows a measured gradient. Both push the
' best power found into MinIntDac or MaxIntDac, which PDL_Evaluate turns into a dB figure. Both
' loops share the DummyInt/DummyInt2 read buffers, report through CurIntDac and
' PDL_Extinction_Form_Update, and stop early on PDL_Ext_MeasCancel. The helpers read Stokes
' vectors from DevPM and load voltage tables row by row into DevEPS.
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Math
Imports D2XX_Unit_NET

Partial Public Class Form1
    Inherits Form


#Region "PDL"
    ' PDL SUB
    Function PDL_Festschritt(iSect, iUpsmc, MaxMin, StepWidth, StepPause) As Integer
        Dim DeltaInt, LastIntDac As Double
        Dim FirstBreak As Boolean
        Dim i As Integer = 0
        Dim DacVorher As Integer
        Dim StepDir As Integer = -1

        Do
            FirstBreak = False
            Do Until FirstBreak = True
                DebugString = vbCr & i & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & StepDir & " X1"
                DacVorher = DacValueArr(iSect, iUpsmc)
                ' Only the channel at (iSect, iUpsmc) moves, and the old value is kept so a bad
                ' step can be undone.
                DacValueArr(iSect, iUpsmc) = DacValueArr(iSect, iUpsmc) + StepDir * StepWidth

                ' A clamp to ±6000 keeps the written register value within 2192..14192 after the
                ' 8192 offset.
                DacValueArr(iSect, iUpsmc) = Min(6000, DacValueArr(iSect, iUpsmc))
                DacValueArr(iSect, iUpsmc) = Max(-6000, DacValueArr(iSect, iUpsmc))
                DebugString = vbCr & i & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & StepDir & " X2"
                Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt)
                Comm.ReadRegister(DevPM, RegCurrentPowerInuW + 1, DummyInt2)

                ' Power arrives as an integer register plus a 1/65536 fraction register, so 12 and
                ' 32768 give 12.5.
                LastIntDac = DummyInt + DummyInt2 / 65536
                Comm.WriteRegister(DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr(iSect, iUpsmc))
                ' The pause is at least 1 ms so the power meter settles before the second reading.
                Sleep(Max(1, StepPause))

                Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt)
                Comm.ReadRegister(DevPM, RegCurrentPowerInuW + 1, DummyInt2)
                DeltaInt = DummyInt + DummyInt2 / 65536

                ' Vorheriger Power-Wert (DeltaInt) größer als aktueller Power-Wert (LastIntDac) * StepDirection
                DebugString = vbCr & i & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & StepDir & " X3"
                ' MaxMin sets the goal. With MaxMin = 1, a step from 5.0 to 4.8 is kept (4.8 <
                ' 5.0) and stepping goes on. A step that does not improve the power restores the
                ' DAC and ends this direction.
                If MaxMin * DeltaInt < MaxMin * LastIntDac Then
                    LastIntDac = DeltaInt
                Else
                    DebugString = vbCr & i & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & StepDir & " X4"
                    DacValueArr(iSect, iUpsmc) = DacVorher
                    Comm.WriteRegister(DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacVorher)
                    Sleep(Max(1, StepPause))
                    FirstBreak = True
                    DebugString = vbCr & i & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & StepDir & " X5"
                    Sleep(10)
                End If
                CurIntDac = DeltaInt
                If MaxMin > 0 Then
                    ' LastIntDac holds the better of the two readings here, which is also the
                    ' power at the DAC value that is kept.
                    If LastIntDac < MinIntDac Then MinIntDac = LastIntDac
                Else
                    If LastIntDac > MaxIntDac Then MaxIntDac = LastIntDac
                End If
                If PDL_Ext_MeasCancel = True Then
                    ' This leaves only the inner loop. The upward pass still runs one step before
                    ' the flag stops it again.
                    Exit Do  ' sonst geht ewig weiter
                End If
                PDL_Extinction_Form_Update()

            Loop
            ' The step direction goes from -1 to +1, so the outer loop runs at most two passes.
            StepDir = StepDir + 2

        Loop While StepDir <= 1

    End Function

    Function PDL_Gradientenschritt(iSect, iUpsmc, MaxMin, StepWidth, StepPause) As Integer
        Dim DeltaInt, LastIntDac As Double
        Dim MaxGradientStep = 6000
        Dim FirstBreak As Boolean
        Dim i = 0
        Dim LastGradientStep As Integer = 0
        Dim NewGradientStep As Integer
        Dim DacValueArrOld(7, 1) As Integer
        DacValueArrOld = DacValueArr

        FirstBreak = False
        Do While FirstBreak = False

            ' The power is probed at +StepWidth and then at -StepWidth around the current value,
            ' without changing DacValueArr.
            Comm.WriteRegister(DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr(iSect, iUpsmc) + StepWidth)
            Sleep(StepPause)
            Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt)
            Comm.ReadRegister(DevPM, RegCurrentPowerInuW + 1, DummyInt2)
            LastIntDac = DummyInt + DummyInt2 / 65536

            Comm.WriteRegister(DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr(iSect, iUpsmc) - StepWidth)
            Sleep(StepPause)
            Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt)
            Comm.ReadRegister(DevPM, RegCurrentPowerInuW + 1, DummyInt2)
            DeltaInt = DummyInt + DummyInt2 / 65536
            CurIntDac = (LastIntDac + DeltaInt) / 2

            ' The step is proportional to the power difference. With MaxMin = 1, a minus-side
            ' power of 6.0, a plus-side power of 5.0 and StepWidth 50, the step is 1*1*200/50 =
            ' +4, moving toward the lower power.
            NewGradientStep = CInt(Math.Round(MaxMin * (DeltaInt - LastIntDac) * 200 / StepWidth))
            DacValueArr(iSect, iUpsmc) = DacValueArr(iSect, iUpsmc) + NewGradientStep
            ' The loop ends if the unclamped target leaves ±6000, but the clamped value is still
            ' written.
            If Abs(DacValueArr(iSect, iUpsmc)) > MaxGradientStep Then FirstBreak = True
            DacValueArr(iSect, iUpsmc) = Min(DacValueArr(iSect, iUpsmc), MaxGradientStep)
            DacValueArr(iSect, iUpsmc) = Max(DacValueArr(iSect, iUpsmc), -MaxGradientStep)
            Comm.WriteRegister(DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr(iSect, iUpsmc))
            ' The first step has nothing to compare against. After that, a sign change (or a zero
            ' step) means the extremum was passed, so the loop stops.
            If i > 0 Then
                If Sign(LastGradientStep) <> Sign(NewGradientStep) Then FirstBreak = True
            End If
            LastGradientStep = NewGradientStep
            i = i + 1
            If PDL_Ext_MeasCancel = True Then
                FirstBreak = True
            End If
            PDL_Extinction_Form_Update()
        Loop
    End Function

    Function PDL_Evaluate()
        ' A MaxIntDac of 0 is treated as no stored measurement.
        If MaxIntDac = 0 Then
            MsgBox("Error: No PDL Measurement stored yet.")
            Exit Function
        End If

        Dim RatioPower As Double = MaxIntDac / MinIntDac
        Dim InfoStr As String = "Extinction Method:" & vbCr & vbCr
        InfoStr = InfoStr & "Max. Power: " & Format(MaxIntDac, "000.00 µW") & vbCr
        InfoStr = InfoStr & "Min. Power: " & Format(MinIntDac, "000.00 µW") & vbCr & vbCr

        If MinIntDacRef > 0 Then
            Dim MinInt2 = Math.Max(0, MinIntDacRef)
            Dim MaxInt2 = Math.Max(1, MaxIntDacRef)
            ' Raw data of max 100 and min 50 gives a ratio of 2. A reference of min 90 and max 100
            ' scales it by 0.9 to 1.8, so the PDL is 2.5527 dB instead of 3.0103 dB.
            Dim RatioWithReference = MinInt2 / MaxInt2
            RatioPower = RatioPower * RatioWithReference

            ' The mean loss compares the summed reference powers with the summed measured powers,
            ' so (90+100)/(50+100) gives 1.0266 dB.
            Dim ModulatorLossTotal = (MinInt2 + MaxInt2) / (MinIntDac + MaxIntDac)
            Dim ModulatorLoss As Double = 10 * Math.Log10(ModulatorLossTotal)

            Dim ModulatorLossWorstTotal = MaxInt2 / MaxIntDac
            Dim ModulatorLossWorst As Double = 10 * Math.Log10(ModulatorLossWorstTotal)
            InfoStr = InfoStr & "Mean Loss = " & Math.Round(ModulatorLoss, 4) & " dB" & vbCr & "Min. Loss = " & Math.Round(ModulatorLossWorst, 4) & " dB" & vbCr
        End If

        ' PDL in dB
        PDL_dB = 10 * Math.Log10(RatioPower)
        InfoStr = InfoStr & "PDL = " & Math.Round(PDL_dB, 4) & " dB"
        MsgBox(InfoStr, , "PDL Evaluation")

    End Function


#End Region

    Private Sub Button_Extinction_PDL_Evaluate_Click(sender As Object, e As EventArgs)
        PDL_Evaluate()
    End Sub

    Private Sub Button_Mueller_Ref_Click(sender As Object, e As EventArgs) Handles Button_Mueller_Ref.Click
        MeasMueller(True, False, True)
    End Sub


    Private Sub Button_Mueller_Ref_OldTable_Click(sender As Object, e As EventArgs) Handles Button_Mueller_Ref_OldTable.Click
        MeasMueller(False, False, True)
    End Sub


    ''' <summary>
    ''' Reads Stokes values in µW as an integer register plus a 1/65536 fraction. S1..S3 are offset
    ''' by 32768, so a high word of 32770 and a low word of 0 give 2 + 32768/65536 = 2.5.
    ''' </summary>
    Private Function getStokes_uW()
        Dim Stokes As New DenseVector(4)
        Comm.ReadRegister(DevPM, RegCurrentPowerInuW, DummyInt)
        Stokes(0) = DummyInt
        Comm.ReadRegister(DevPM, &H20B, DummyInt)
        Stokes(0) = Stokes(0) + DummyInt / 65536
        Comm.ReadRegister(DevPM, &H212, DummyInt)
        Stokes(1) = DummyInt - 32768
        Comm.ReadRegister(DevPM, &H213, DummyInt)
        ' The XOR flips bit 15 of the low word before it is scaled.
        Stokes(1) = Stokes(1) + (DummyInt Xor CLng(32768)) / 65536
        Comm.ReadRegister(DevPM, &H214, DummyInt)
        Stokes(2) = DummyInt - 32768
        Comm.ReadRegister(DevPM, &H215, DummyInt)
        Stokes(2) = Stokes(2) + (DummyInt Xor CLng(32768)) / 65536
        Comm.ReadRegister(DevPM, &H216, DummyInt)
        Stokes(3) = DummyInt - 32768
        Comm.ReadRegister(DevPM, &H217, DummyInt)
        Stokes(3) = Stokes(3) + (DummyInt Xor CLng(32768)) / 65536
        Return Stokes
    End Function

    ''' <summary>
    ''' Reads normalized Stokes values, where S0 = raw/32768 and S1..S3 = (raw-32768)/32768, so a
    ''' raw value of 49152 gives 0.5.
    ''' </summary>
    Private Function getStokes()
        Dim Stokes As New DenseVector(4)
        Comm.ReadRegister(DevPM, &H218, DummyInt)
        Stokes(0) = DummyInt / 32768
        Comm.ReadRegister(DevPM, &H21C, DummyInt)
        Stokes(1) = (DummyInt - 32768) / 32768
        Comm.ReadRegister(DevPM, &H21D, DummyInt)
        Stokes(2) = (DummyInt - 32768) / 32768
        Comm.ReadRegister(DevPM, &H21E, DummyInt)
        Stokes(3) = (DummyInt - 32768) / 32768
        Return Stokes
    End Function

    ''' <summary>
    ''' nvolt = 0 writes all 16 columns, and any other value writes only column nvolt-1.
    ''' </summary>
    Private Sub EPS_WriteTable(mVolt_Write, nvolt)

        Dim StartInd, EndInd, nDumB As Integer

        nDumB = 0
        If nvolt = 0 Then
            StartInd = 0
            EndInd = 15
        Else
            StartInd = nvolt - 1
            EndInd = nvolt - 1
        End If

        For j As Integer = 0 To mVolt_Write.RowCount - 1
            ' Register 219 selects the table row before its column values are sent.
            Comm.WriteRegister(DevEPS, 219, j)

            nDumB = 0
            For k = StartInd To EndInd

                ' EPSSpeedTable chooses base register 252 or 250, and each value carries the same
                ' 8192 (&H2000) offset as the DAC writes.
                If (EPSSpeedTable) Then
                    Comm.WriteRegister(DevEPS, 252 + k, mVolt_Write(j, k) + &H2000)
                Else
                    Comm.WriteRegister(DevEPS, 250 + k, mVolt_Write(j, k) + &H2000)
                End If
                ' The bitmask records which columns were written, so a single column 3 gives 4 and
                ' all 16 columns give 65535. The mask is written to register 221 once per row.
                nDumB = nDumB + 2 ^ k

            Next k
            Comm.WriteRegister(DevEPS, 221, nDumB)

        Next j
    End Sub
End Class
