' Turns polarization descriptions between Mueller and Jones form, runs a stepwise SOP measurement,
' and keeps form controls and device registers in step. The stepwise measurement writes each row
' of mVolt to the EPS device and stores one Stokes vector per row in mSMess. Most event handlers
' push a control's value into a power-meter or EPS register, and several do so only while DevPM is
' connected by LAN or USB. Register 611 holds three fields: the modulation period in bits 0–9, the
' depth in bits 10–12 and the differential flag in bit 15. Each handler for one of these fields
' reads the register, keeps the other bits, writes it back, and then calls UpdateModulationValues
' to refresh every control from the device.
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics
Imports System.Numerics
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "SOP Analysis"
    ''' <summary>
    ''' Calculates a single jones matrix from a given muellermatrix using the cholesky algorithm. But according
    ''' to Goldstein, the algorithm yields sometimes non right results, if the matrix is not physical
    ''' realisable.
    ''' </summary>
    ''' <param name="M">The mueller matrix as 4x4 DenseMatrix</param>
    ''' <returns>A 2x2 Complex Array</returns>
    ''' The following algorithm is taken from the thesis of Ch. Brosseau:
    ''' Ch. Brosseau, Fundamentals of polarized light: A statistical optics approach, 
    ''' John Wiley and Sons, New York, 1998
    Private Function mueller2jones(M As DenseMatrix) As Complex(,)
        Dim J(1, 1) As System.Numerics.Complex
        Dim c0, c1, c2, c3 As System.Numerics.Complex
        Dim i As Complex

        ' c0..c3 are the magnitudes of the four Jones elements, taken from the top-left 2x2 block
        ' of M. Complex.Sqrt gives an imaginary result instead of NaN when a sum is negative. For
        ' M = identity: c0 = sqrt(1/2*(1+0+0+1)) = 1, c1 = 0, c2 = 0 and c3 = 1.
        c0 = Complex.Sqrt(1 / 2 * (M(0, 0) + M(0, 1) + M(1, 0) + M(1, 1)))
        c1 = Complex.Sqrt(1 / 2 * (M(0, 0) - M(0, 1) + M(1, 0) - M(1, 1)))
        c2 = Complex.Sqrt(1 / 2 * (M(0, 0) + M(0, 1) - M(1, 0) - M(1, 1)))
        c3 = Complex.Sqrt(1 / 2 * (M(0, 0) - M(0, 1) - M(1, 0) + M(1, 1)))
        i = Complex.ImaginaryOne

        'Ausnahmebehandlung für quadratische Root-Operation
        Dim a00, a11, a01, a10 As System.Numerics.Complex
        ' Only the phases of a00, a01, a10, a11 and b00 reach J. Their magnitudes are used only to
        ' choose the branch below. For M = identity: a00 = 1 and a11 = 0.
        a00 = 1 / 2 * ((M(2, 2) + M(3, 3)) - i * (M(2, 3) - M(3, 2)))
        a01 = 1 / 2 * ((M(0, 2) + M(1, 2)) + i * (M(0, 3) + M(1, 3)))
        a10 = 1 / 2 * ((M(2, 0) + M(2, 1)) - i * (M(3, 0) + M(3, 1)))
        a11 = 1 / 2 * ((M(2, 2) - M(3, 3)) - i * (M(2, 3) + M(3, 2)))
        Dim b00 As System.Numerics.Complex
        b00 = 1 / 2 * ((M(0, 2) - M(1, 2)) + i * (M(0, 3) - M(1, 3)))

        ' The phase reference is whichever of a00 and a11 has the larger magnitude. In
        ' System.Numerics a zero complex number has phase 0, so taking the larger one gives a
        ' usable reference. For M = identity this branch is taken with cphase = 1, and J becomes
        ' the identity.
        If (Complex.Abs(a00) > Complex.Abs(a11)) Then
            'b11 * b00* = c2* c0
            'b11 = c2 * c0* / b00* = (c0 / b00) * (c2 / b00*)

            Dim cphase As Complex = Complex.Exp(i * 1 / 2 * a00.Phase)
            ' Half of a00's phase goes to J(0,0) and the conjugate half to J(1,1). Their relative
            ' phase therefore equals a00's phase. The off-diagonal elements add their own phases
            ' on top of cphase.
            J(0, 0) = c0 * cphase
            J(1, 1) = c3 * Complex.Conjugate(cphase)
            J(0, 1) = c1 * cphase * Complex.Exp(i * a01.Phase)
            J(1, 0) = c2 * cphase * Complex.Exp(i * a10.Phase)
        Else
            'b10 * b01* = a11* a10
            'b10 = a11* a10 / b01* = b11 * (a10 / b01*)

            Dim cphase As Complex = Complex.Exp(i * 1 / 2 * (-a11).Phase)
            ' Here the reference is half the phase of -a11, placed on J(1,0) and conjugated on
            ' J(0,1), which also gets a sign flip. The diagonal elements then take their phases
            ' from a10 and b00.
            J(1, 0) = c2 * cphase
            J(0, 1) = -c1 * Complex.Conjugate(cphase)
            J(0, 0) = c0 * cphase * Complex.Exp(-i * a10.Phase)
            J(1, 1) = c3 * cphase * Complex.Exp(i * b00.Phase)
        End If

        ' The common phase of J is not fixed by M, so only relative phases are meaningful.
        Return J
    End Function

    ''' <summary>
    ''' Returns a 4x4 Mueller Matrix without depolarisation. Only one Matrix is returned,
    ''' both for Mueller-Ref-Table (old) and Mueler-DUT-Table.
    ''' </summary>
    ''' <param name="xMueller">Old Version: Matrix for Mueller-(REF bzw. DUT)-Table</param>
    ''' <returns>A 4x4 DenseMatrix</returns>
    Private Function NichtDepolarisierend(ByVal xMueller)
        ' The result starts as zeros and is filled element by element in the second double loop.
        Dim M As DenseMatrix = DenseMatrix.Create(4, 4, 0)

        ' sigma(b, k, n) holds four 2x2 basis matrices, indexed by b = 0..3. Both double loops use
        ' b as the Mueller row or column index, so one table serves the forward and the backward
        ' transform.
        Dim sigma(3, 1, 1) As System.Numerics.Complex
        'Sigma im Terra-Format
        'sigma(0,:,:) ist identitätsmatrix
        sigma(0, 0, 0) = 1 : sigma(0, 0, 1) = 0
        sigma(0, 1, 0) = 0 : sigma(0, 1, 1) = 1

        'sigma(1,:,:) ist Pauli X
        sigma(1, 0, 0) = 1 : sigma(1, 0, 1) = 0
        sigma(1, 1, 0) = 0 : sigma(1, 1, 1) = -1

        'sigma(2,:,:) ist Pauli Z
        sigma(2, 0, 0) = 0 : sigma(2, 0, 1) = 1
        sigma(2, 1, 0) = 1 : sigma(2, 1, 1) = 0

        'sigma(3,:,:) ist Pauli Y
        sigma(3, 0, 0) = 0 : sigma(3, 0, 1) = -Complex.ImaginaryOne 'Mist, es ist eigentlich Pauli -Z
        sigma(3, 1, 0) = Complex.ImaginaryOne : sigma(3, 1, 1) = 0

        ' The first double loop builds the 4x4 complex matrix H = sum over i,j of xMueller(i,j) *
        ' conj(sigma_i) ⊗ sigma_j. xMueller is untyped, so it must provide At(i, j) at run time.
        Dim tempMatrix As LinearAlgebra.Complex.DenseMatrix = LinearAlgebra.Complex.DenseMatrix.Create(4, 4, 0)
        Dim ewerte As LinearAlgebra.Complex.DenseVector
        Dim evektoren As LinearAlgebra.Complex.DenseMatrix
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                Dim tempi(1, 1), tempj(1, 1) As System.Numerics.Complex
                Dim tempim, tempjm As LinearAlgebra.Complex.DenseMatrix
                For k As Integer = 0 To 1
                    For n As Integer = 0 To 1
                        tempi(k, n) = sigma(i, k, n)
                        tempj(k, n) = sigma(j, k, n)
                    Next
                Next
                tempim = LinearAlgebra.Complex.DenseMatrix.OfArray(tempi)
                tempjm = LinearAlgebra.Complex.DenseMatrix.OfArray(tempj)
                tempMatrix = tempMatrix.Add((tempim.Conjugate.KroneckerProduct(tempjm)).Multiply(xMueller.At(i, j)))
            Next
        Next
        ' This halving belongs to the forward transform. The second loop applies its own halving
        ' at the end.
        tempMatrix = tempMatrix.Multiply(1 / 2)
        ' The code takes column 3 of the eigenvectors and ewerte(3) as the dominant eigenpair, so
        ' it relies on the decomposition placing that pair last.
        ewerte = tempMatrix.Evd().EigenValues
        evektoren = tempMatrix.Evd().EigenVectors
        ' This replaces H by the rank-one matrix lambda * v * v^H built from that single
        ' eigenpair. All other eigencomponents are discarded, which is how depolarization is
        ' removed.
        tempMatrix = (evektoren.Column(3).ToColumnMatrix).Multiply((evektoren.Column(3).ToRowMatrix.Conjugate)).Multiply(ewerte(3))

        ' The inverse transform gives M(i,j) as the sum of all elementwise products of H with
        ' sigma_i ⊗ conj(sigma_j), and keeps only the real part.
        For i = 0 To 3
            For j = 0 To 3
                Dim tempi(1, 1), tempj(1, 1) As System.Numerics.Complex
                Dim tempim, tempjm As LinearAlgebra.Complex.DenseMatrix
                For k As Integer = 0 To 1
                    For n As Integer = 0 To 1
                        tempi(k, n) = sigma(i, k, n)
                        tempj(k, n) = sigma(j, k, n)
                    Next
                Next
                tempim = LinearAlgebra.Complex.DenseMatrix.OfArray(tempi)
                tempjm = LinearAlgebra.Complex.DenseMatrix.OfArray(tempj)
                M(i, j) = (tempMatrix.PointwiseMultiply(tempim.KroneckerProduct(tempjm.Conjugate)).ColumnSums.Sum).Real
            Next
        Next
        ' The overall factor 1/2 also scales M(0,0), so the result is not renormalized to M(0,0) =
        ' 1.
        M = M.Multiply(1 / 2)
        'Wohl richtig, außer M(1,2) hab ich vergessen ??? Bei Fujiwara, Gleichung 1.12 ist M(12) ein Minus vorhin, aber
        ' das hier stimmt besser mit den Messungen überein

        Return M
    End Function

    ''' <summary>
    ''' Tries to measure the Stokes Parameters in the time domain and calculate a Muller Table
    ''' from these measurement points in the time domain. Needs the whole 65536 Steps for about
    ''' 1600 SOPs. This algorithm does not give any usable results when in the ATE mode another
    ''' step size (meaning not 16) is used.
    ''' </summary>
    Private Function fMeasureStokes()
        ' Results come back only through mSMess. The function itself returns Nothing.
        Dim i, j As Integer

        NumBox_ATE.Value = 15
        ' mSMess gets 4 Stokes rows and one column per SOP row of mVolt. Columns not reached
        ' before a cancel stay zero.
        mSMess = DenseMatrix.Create(4, mVolt.RowCount, 0)

        'Initialize Progress Form
        ProgressFormX.ProgressBar1.Value = 0
        ' The bar maximum equals the SOP count and each SOP advances it by one.
        ProgressFormX.ProgressBar1.Step = 1
        ProgressFormX.ProgressBar1.Maximum = mVolt.RowCount
        ProgressFormX.Text = "Please wait while measuring SOP..."
        ProgressFormX.Show()

        ' Each mVolt row holds 16 values, written to registers 50 to 65 with 8192 added to each.
        For i = 0 To mVolt.RowCount - 1 'Loop over all SOPs B
            ProgressFormX.ProgressBar1.PerformStep()
            ProgressFormX.Text = "Please wait while measuring SOP " & i + 1 & " of " & mVolt.RowCount & "..."
            ' DoEvents repaints the progress form and lets a UI action set CancelTransfer while
            ' the loop runs.
            Application.DoEvents()

            For j = 0 To 15 'Loop over 16 Steps
                Comm.WriteRegister(DevEPS, 50 + j, 8192 + mVolt(i, j))
            Next
            ' The one-second wait runs once per SOP, so about 1600 SOPs take roughly 27 minutes.
            Thread.Sleep(1000)

            'Take Snapshot at 100% Gating
            mSMess.SetColumn(i, getStokes_uW())

            ' Cancellation is checked after the snapshot, so the current SOP's column is stored
            ' before the loop exits.
            If CancelTransfer Then
                Exit For
            End If

        Next

        ProgressFormX.Hide()
        Return Nothing
    End Function
#End Region

#Region "Events"
    Private Sub Button_SOP_Speed_Click(sender As Object, e As EventArgs) Handles Button_SOP_Speed.Click
        Speed_Distribution_Form.Show()
        ' The flag records that the window was opened. This handler never clears it.
        SpeedDistributionIsShown = True
    End Sub

    Private Sub Button_Power_Distribution_Click(sender As Object, e As EventArgs) Handles Button_Power_Distribution.Click
        Power_Distribution_Form.Show()
        PowerDistributionIsShown = True
    End Sub

    ''' <summary>
    ''' CurrPow stays 0 when the power meter is disconnected. The numeric box is still set outside
    ''' the If, so it then shows 0.
    ''' </summary>
    Private Sub Button_Set_Current_Pow_Click(sender As Object, e As EventArgs) Handles Button_Set_Current_Pow.Click
        Dim CurrPow As Integer

        If (DevPM.IsConnectedByLAN Or DevPM.IsConnectedByUSB) Then

            Comm.ReadRegister(DevPM, RegCurrentPowerInuW, CurrPow)
            Comm.WriteRegister(DevPM, RegPowTriggerRef, CurrPow)

        End If
        ' Setting the box raises NumBox_PowTarget_ValueChanged when the value changes, which
        ' writes the same reference again while connected.
        NumBox_PowTarget.Value = CurrPow

    End Sub

    Private Sub NumBox_PowTarget_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_PowTarget.ValueChanged
        ' Convert.ToInt32 rounds the Decimal value to the nearest integer, with halves going to
        ' the even neighbour.
        Dim tTarget As Integer = Convert.ToInt32(NumBox_PowTarget.Value)

        If (DevPM.IsConnectedByLAN Or DevPM.IsConnectedByUSB) Then

            Comm.WriteRegister(DevPM, RegPowTriggerRef, tTarget)

        End If

    End Sub

    Private Sub NumBox_PowThreshold_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_PowThreshold.ValueChanged
        Dim tThres As Integer = Convert.ToInt32(NumBox_PowThreshold.Value)

        If (DevPM.IsConnectedByLAN Or DevPM.IsConnectedByUSB) Then

            Comm.WriteRegister(DevPM, RegPowTriggerThres, tThres)

        End If

    End Sub

    Public Sub UpdateSwitches()

        ' Switch 1 maps to bit 0 and switch 2 to bit 1, so both checked writes 3 and neither
        ' writes 0. No connection check is made here.
        Dim val1 As Integer = 0
        Dim val2 As Integer = 0

        If CheckBoxSwitch1.Checked = True Then
            val1 = 1
        End If

        If CheckBoxSwitch2.Checked = True Then
            val2 = 2
        End If

        Comm.WriteRegister(DevPM, 942, val2 + val1)
    End Sub

    Private Sub CheckBoxSwitch1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSwitch1.CheckedChanged
        UpdateSwitches()
    End Sub

    Private Sub CheckBoxSwitch2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSwitch2.CheckedChanged
        UpdateSwitches()
    End Sub

    Private Sub CheckBoxSyncBNC1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSyncBNC1.CheckedChanged
        ' Both check and uncheck disable the three table buttons. Only the delay-measurement
        ' button follows the checkbox state.
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_Ref_OldTable.Enabled = False
        Button_Sweep_LU1000.Enabled = False

        If CheckBoxSyncBNC1.Checked = True Then
            ButtonDUTDelayMeas.Enabled = True
        Else
            ButtonDUTDelayMeas.Enabled = False
        End If
    End Sub

    Private Sub ToolStripComboBoxS3Orientation_Changed(sender As Object, e As EventArgs) Handles ToolStripComboBoxS3Orientation.SelectedIndexChanged
        ' The selected index is written unchanged. It is -1 when nothing is selected.
        Comm.WriteRegister(DevPM, 557, ToolStripComboBoxS3Orientation.SelectedIndex)
    End Sub

    Private Sub UpdateBNCDelayLabel()
        Dim tDelay As Integer = 0

        ' The delay in ns is 10 * tau * 2^exp. For tau 5 and exp 10: 10*5*1024 = 51200 ns, shown
        ' as "51.20 µs". Assigning to Integer throws OverflowException above Int32.MaxValue.
        tDelay = Convert.ToDouble(10 * NumBoxBNCDelayTau.Value) * (Math.Pow(2, (Convert.ToDouble(NumBoxBNCDelayClkExp.Value))))

        ' The comparisons are strict, so exactly 1000 ns stays "1000 ns" and exactly 1000000 ns
        ' shows "1000.00 µs".
        If tDelay > 1000000 Then
            LabelBNCDelay.Text = Format(tDelay / 1000000, "0.00") & " ms"
        ElseIf tDelay > 1000 Then
            LabelBNCDelay.Text = Format(tDelay / 1000, "0.00") & " µs"
        Else
            LabelBNCDelay.Text = Format(tDelay, "0") & " ns"
        End If

    End Sub

    Private Sub NumBoxBNCDelayTau_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxBNCDelayTau.ValueChanged
        UpdateBNCDelayLabel()

    End Sub

    Private Sub NumBoxBNCDelayClkExp_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxBNCDelayClkExp.ValueChanged
        UpdateBNCDelayLabel()
    End Sub

    Private Sub ButtonDUTDelayMeas_Click(sender As Object, e As EventArgs) Handles ButtonDUTDelayMeas.Click
        Dim tDepthDUT As Integer = 2
        ' Both tables have 2 rows of 16 entries. Only MuellerDUT(0, 8) is set, and
        ' MuellerFiberBypass is never written to the device here.
        Dim MuellerDUT As DenseMatrix = DenseMatrix.Create(tDepthDUT, 16, 0)
        Dim MuellerFiberBypass As DenseMatrix = DenseMatrix.Create(tDepthDUT, 16, 0)

        ' Checking these radio buttons runs their own CheckedChanged handlers before any register
        ' writes below.
        RadioButtonIntGateTrig0.Checked = True
        RadioButtonPowGateTrig0.Checked = True
        RadioButtonExtGateTrig1.Checked = True


        MuellerDUT(0, 8) = 1000 'Needs to be smaller than the min value specified in r305

        Comm.WriteRegister(DevEPS, 239, 3) 'Trigger Half Cycle $b (That is the GateTrig1 Signal)
        Comm.WriteRegister(DevEPS, 229, 127)
        ' The table is written with the depth register 228 set afterwards to the same row count.
        EPS_WriteTable(MuellerDUT, 0)
        Comm.WriteRegister(DevEPS, 228, tDepthDUT)
        D2XX_Unit_NET.Sleep(100)

        'Disable MTBO, PCTBO, KOMBO 0 and 1
        Comm.WriteRegister(DevEPS, 126, 0)
        Comm.WriteRegister(DevEPS, 132, 0)
        Comm.WriteRegister(DevEPS, 224, 0)

        'Set and enable boundary trigger (Phase Counter)
        Comm.WriteRegister(DevEPS, 218, 1) 'Boundary Trigger will detect counter --> TRUE (Bit 0)
        Comm.WriteRegister(DevEPS, 225, 1) 'Boundary Trigger will use counter --> TRUE (Bit 0)
        Comm.WriteRegister(DevEPS, 229, 127)

        'Set boundary value
        Comm.WriteRegister(DevEPS, 220, 0)
        ' The 32-bit boundary is split into two 16-bit registers: low = 2500000 Mod 65536 = 9632
        ' and high = 2500000 >> 16 = 38.
        Dim XX As Integer = 2500000
        Comm.WriteRegister(DevEPS, 222, XX Mod 65536)
        Comm.WriteRegister(DevEPS, 223, XX >> 16)

        'Enable PCTBO Register
        Comm.WriteRegister(DevEPS, 226, 2) 'PCTBO Trig 1
        Comm.WriteRegister(DevEPS, 225, 1)

        'Max Averaging
        NumBox_ATE.Value = 12
        Numbox_Memory_Exponent.Value = 10

        'Set Normalization to ON
        ComboBoxNormalization.SelectedIndex = 1
        Comm.WriteRegister(DevPM, RegNormierung, 1)

        Comm.WriteRegister(DevPM, 738, 10)
        Comm.WriteRegister(DevPM, RegSDRAMUnderSample, 0)   'Disable Undersampling (OutSample factor 1)
        Comm.WriteRegister(DevEPS, 226, 3)

    End Sub

    Private Sub CheckBoxExclDispFromGating_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxExclDispFromGating.CheckedChanged

        'Do the check
        If CheckBoxExclDispFromGating.Checked = True Then
            ' The mapping is inverted: checked means the display is excluded, so the stored value
            ' is 0.
            GUI_InclDispToGating = 0
        Else
            GUI_InclDispToGating = 1
        End If
    End Sub

    Private Sub UpdateModulationValues()
        Dim RawReg611 As UShort

        Comm.ReadRegister(DevPM, 611, RawReg611)

        ' A reading of &HFFFF is treated as having no modulation support. Both group boxes are
        ' disabled and the controls are not updated.
        If RawReg611 = &HFFFF Then
            GroupBoxModulation.Enabled = False
            GroupBoxDemodulation.Enabled = False
            Exit Sub
        End If

        GroupBoxModulation.Enabled = True
        GroupBoxDemodulation.Enabled = True


        ' The period is taken from bits 0–9 (values 0–1023). It is only assigned when within the
        ' control's range, since an out-of-range Value would throw.
        Dim tPeriod As UShort = RawReg611 Mod (1024)

        If tPeriod <= NumericUpDownModulationPeriod.Maximum And tPeriod >= NumericUpDownModulationPeriod.Minimum Then
            ' Setting Value raises the period handler only when it differs. That handler writes
            ' back and calls this method again, and the second pass finds matching values and
            ' stops.
            NumericUpDownModulationPeriod.Value = tPeriod
        End If

        ' For period 3 the label is 1/2^5 * 100000 = 3125, shown as "3125 kHz"; for period 0 it
        ' shows "25000 kHz".
        LabelModulationPeriod.Text = Format((1 / (System.Math.Pow(2, (tPeriod + 2))) * 100000), "00 kHz")

        ' The depth is bits 10–12 (values 0–7), and bit 15 alone decides the differential
        ' checkbox.
        Dim tDepth As UShort = (RawReg611 >> 10) Mod (8)

        If tDepth <= NumericUpDownModulationDepth.Maximum And tDepth >= NumericUpDownModulationDepth.Minimum Then
            NumericUpDownModulationDepth.Value = tDepth
        End If

        If RawReg611 >= &H8000 Then
            CheckBoxDifferentialMeas.Checked = True
        Else
            CheckBoxDifferentialMeas.Checked = False
        End If

        ' RawReg611 is reused for register 610, the measurement delay in 10 ns steps; for 5 the
        ' label reads "50 ns". Only the upper bound is checked because UShort cannot be negative.
        Comm.ReadRegister(DevPM, 610, RawReg611)

        If RawReg611 <= NumericUpDownMeasDelay.Maximum Then
            NumericUpDownMeasDelay.Value = RawReg611
        End If

        LabelMeasurementDelay.Text = Format((10 * (NumericUpDownMeasDelay.Value)), "0 ns")

    End Sub

    Private Sub NumericUpDownModulationDepth_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownModulationDepth.ValueChanged
        Dim RegData As UInt16
        ' &H83FF keeps bits 0–9 and 15 and clears bits 10–14 before the depth is shifted in. For
        ' example, 0x0005 with depth 3 becomes 0x0C05.
        Dim EraseBits As UInt16 = &H83FF

        If (DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN) Then
            Comm.ReadRegister(DevPM, 611, RegData)
            RegData = ((RegData And EraseBits) Or (NumericUpDownModulationDepth.Value << 10))
            Comm.WriteRegister(DevPM, 611, RegData)
            UpdateModulationValues()
        End If
    End Sub

    Private Sub CheckBoxDifferentialMeas_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDifferentialMeas.CheckedChanged
        Dim DiffOnOff As UInt16
        Dim RegData As UInt16
        ' &H1FFF keeps bits 0–12 and clears bits 13–15, so only the differential flag is placed at
        ' bit 15.
        Dim EraseBit As UInt16 = &H1FFF

        If CheckBoxDifferentialMeas.Checked Then
            DiffOnOff = 1
        Else
            DiffOnOff = 0
        End If

        If (DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN) Then
            Comm.ReadRegister(DevPM, 611, RegData)
            RegData = ((RegData And EraseBit) Or (DiffOnOff << 15))
            Comm.WriteRegister(DevPM, 611, RegData)
            UpdateModulationValues()
        End If

    End Sub

    Private Sub NumericUpDownModulationPeriod_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownModulationPeriod.ValueChanged
        ' &H9C00 keeps bits 10–12 and 15, preserving depth and differential, and clears bits 0–9
        ' for the new period.
        Dim EraseBits As UInt16 = &H9C00
        Dim RegData As UInt16

        If (DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN) Then
            Comm.ReadRegister(DevPM, 611, RegData)
            RegData = ((RegData And EraseBits) Or (NumericUpDownModulationPeriod.Value))
            Comm.WriteRegister(DevPM, 611, RegData)
            UpdateModulationValues()
        End If

    End Sub

    Private Sub NumericUpDownMeasDelay_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownMeasDelay.ValueChanged

        If (DevPM.IsConnectedByUSB Or DevPM.IsConnectedByLAN) Then
            ' Register 610 holds only the delay, so it is written directly without a
            ' read-modify-write.
            Comm.WriteRegister(DevPM, 610, NumericUpDownMeasDelay.Value)
            UpdateModulationValues()
        End If

    End Sub

    Private Sub ToolStripComboBoxHighSensitivityModeSelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxHighSensitivityMode.SelectedIndexChanged

        ' Index 1 writes 0 and index 2 writes 1. Any other index, including 0 and -1, writes 2.
        If ToolStripComboBoxHighSensitivityMode.SelectedIndex = 1 Then
            Comm.WriteRegister(DevPM, 708, 0) 'False
        ElseIf ToolStripComboBoxHighSensitivityMode.SelectedIndex = 2 Then
            Comm.WriteRegister(DevPM, 708, 1) 'True
        Else
            Comm.WriteRegister(DevPM, 708, 2) 'Auto
        End If
        ' Closing the drop-down right after a choice returns the menu to its collapsed state.
        ToolStripMenuItem1.HideDropDown()

    End Sub

    Private Sub Button_Sweep_LU1000_Click(sender As Object, e As EventArgs) Handles Button_Sweep_LU1000.Click
        SweepLU1000.Show()
    End Sub

#End Region

#Region "Help Functions"
    Public Function OnlyHexInString(ByVal teststring)
        ' The whole string must be one or more hex digits, so an empty string gives False. \Z also
        ' accepts a single trailing newline. The untyped parameter is passed to Regex.IsMatch at
        ' run time.
        Return System.Text.RegularExpressions.Regex.IsMatch(teststring, "\A\b[0-9a-fA-F]+\b\Z")
    End Function
#End Region
End Class
