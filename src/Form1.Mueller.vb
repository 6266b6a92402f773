' Runs a Mueller-matrix measurement. It builds a table of input Stokes vectors chosen by
' iStatesLocal, where each column is a 1 followed by three polarization components. It then
' measures the output Stokes vectors, either through a synchronized table run or through
' fMeasureStokes. A reference run saves the outputs as mSoutRef and unlocks the DUT buttons. A
' later DUT run fits the matrix that maps the reference outputs onto the DUT outputs and reports
' it with its Jones form, mean loss and PDL, so the reference run must come first and use the same
' number of states.
Imports Microsoft.Win32.SafeHandles
Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Runtime.InteropServices
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Numerics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' OptimizeTable runs voltage calibration before measuring, MeasDUT selects the DUT path
    ''' instead of the reference path, and EnableForm decides whether the form is re-enabled at the
    ''' end; when it is False the caller must re-enable it.
    ''' </summary>
    Public Function MeasMueller(ByVal OptimizeTable As Boolean, ByVal MeasDUT As Boolean, EnableForm As Boolean)
        MeasMuellerActive = True
        ' A nonzero result from IsThereAnInterrupt skips the whole measurement; only the flag
        ' reset at the end still runs.
        If IsThereAnInterrupt() = 0 Then
            Me.Enabled = False
            CancelTransfer = False

            ' After the transpose mTrans is 3x4, and its columns (1,1,1), (1,-1,-1), (-1,1,-1) and
            ' (-1,-1,1) are the vertices of a regular tetrahedron.
            Dim mTrans As DenseMatrix = DenseMatrix.OfArray({{CDbl(1), 1, 1}, {1, -1, -1},
                                                             {-1, 1, -1}, {-1, -1, 1}}).Transpose
            ' Prepending a row of ones and dividing by √3 gives four Stokes columns whose
            ' polarization part has length 1, e.g. column 0 = (1, 0.577, 0.577, 0.577).
            Dim m4SOP As DenseMatrix = DenseMatrix.OfRows({DenseVector.Create(4, 1), mTrans.Row(0).Divide(Math.Sqrt(3)), mTrans.Row(1).Divide(Math.Sqrt(3)), mTrans.Row(2).Divide(Math.Sqrt(3))})
            ' Same columns with the polarization part negated, so each column is the opposite
            ' point of the matching m4SOP column.
            Dim m4SOP_Minus As DenseMatrix = DenseMatrix.OfRows({DenseVector.Create(4, 1), mTrans.Row(0).Divide(Math.Sqrt(3)).Negate,
                                                                 mTrans.Row(1).Divide(Math.Sqrt(3)).Negate, mTrans.Row(2).Divide(Math.Sqrt(3)).Negate})

            ' Matrix with random states, generated with Mathematica
            Dim m26States As DenseMatrix = DenseMatrix.OfArray(
                {{1, 0.5774, 0.5774, 0.5774}, {1, 0.3568, 0, 0.9342}, {1, -0.9342, -0.3568, 0},
                 {1, 0.9342, 0.3568, 0}, {1, -0.5774, 0.5774, -0.5774},
                 {1, 0, -0.9342, -0.3568}, {1, -0.9342, 0.3568, 0}, {1, 0.5774, -0.5774, 0.5774},
                 {1, -0.5774, 0.5774, 0.5774}, {1, -0.5774, -0.5774, 0.5774},
                 {1, 0.5774, -0.5774, -0.5774}, {1, 0.3568, 0, -0.9342},
                 {1, -0.5774, -0.5774, -0.5774}, {1, 0, -0.9342, 0.3568},
                 {1, 0, 0.9342, -0.3568}, {1, -0.3568, 0, 0.9342}, {1, 0.9342, -0.3568, 0},
                 {1, -0.3568, 0, -0.9342}, {1, 0.5774, 0.5774, -0.5774},
                 {1, 0, 0.9342, 0.3568}}).Transpose
            Dim mSin_soll_plus As DenseMatrix

            ' copy columns of m4SOP into left-half of mSin_soll
            mSin_soll_plus = DenseMatrix.Create(m4SOP.RowCount, m4SOP.ColumnCount * 2, 0)
            ' Result is 4x8: columns 0-3 are the tetrahedron states, and column i+4 holds the
            ' opposite of column i.
            For i As Integer = 0 To m4SOP.ColumnCount - 1
                mSin_soll_plus.SetColumn(i, m4SOP.Column(i))
                mSin_soll_plus.SetColumn(i + m4SOP.ColumnCount, m4SOP_Minus.Column(i))
            Next

            Dim [mE] As DenseMatrix = DenseMatrix.OfArray(
                                            {{1, 0, 0},
                                            {0, 1, 0},
                                            {0, 0, 1}}).Transpose
            ' Prepending a ones row to the identity gives three Stokes columns, (1,1,0,0),
            ' (1,0,1,0) and (1,0,0,1), one along each axis.
            [mE] = DenseMatrix.OfRows({DenseVector.Create(3, 1), [mE].Row(0), [mE].Row(1), [mE].Row(2)})
            Dim mE_Minus As DenseMatrix = DenseMatrix.OfArray(
                                            {{1, 0, 0},
                                            {0, 1, 0},
                                            {0, 0, 1}}).Transpose.Negate()
            ' Negating before the ones row is added keeps the first entry at 1, giving (1,-1,0,0),
            ' (1,0,-1,0) and (1,0,0,-1).
            mE_Minus = DenseMatrix.OfRows({DenseVector.Create(3, 1), mE_Minus.Row(0), mE_Minus.Row(1),
                                           mE_Minus.Row(2)})

            Dim mEplus As DenseMatrix
            mEplus = DenseMatrix.Create([mE].RowCount, 2 * [mE].ColumnCount, 0)
            ' mEplus is 4x6, each axis state followed three columns later by its opposite.
            For i As Integer = 0 To [mE].ColumnCount - 1
                mEplus.SetColumn(i, [mE].Column(i))
                mEplus.SetColumn(i + [mE].ColumnCount, mE_Minus.Column(i))
            Next


            ' join Sin_Soll_plus with mE_plus
            Dim joined As DenseMatrix
            ' joined is 4x14: the eight tetrahedron states first, then the six axis states.
            joined = DenseMatrix.Create(mSin_soll_plus.RowCount, mSin_soll_plus.ColumnCount + mEplus.ColumnCount,
                                        0)
            For i As Integer = 0 To mSin_soll_plus.ColumnCount - 1
                joined.SetColumn(i, mSin_soll_plus.Column(i))
            Next
            For i As Integer = 0 To mEplus.ColumnCount - 1
                joined.SetColumn(mSin_soll_plus.ColumnCount + i, mEplus.Column(i))
            Next

            ' Each listed case picks a table whose column count equals iStatesLocal; any other
            ' value falls back to the four tetrahedron states, so mSin_soll.ColumnCount, not
            ' iStatesLocal, is the state count used from here on.
            Select Case iStatesLocal
                Case 6
                    mSin_soll = DenseMatrix.OfMatrix(mEplus)
                Case 8
                    mSin_soll = DenseMatrix.OfMatrix(mSin_soll_plus)
                Case 14
                    mSin_soll = DenseMatrix.OfMatrix(joined)
                Case 20
                    ' After the transpose m26States has 20 columns, each with first entry 1 and a
                    ' polarization part of length about 1 (0.3568² + 0.9342² ≈ 1).
                    mSin_soll = DenseMatrix.OfMatrix(m26States)
                Case Else
                    mSin_soll = DenseMatrix.OfMatrix(m4SOP)
            End Select


            If CheckBoxSyncBNC1.Checked Then
                Dim nAv As Integer = 0
                ' The delay is reduced by BNCDelayOffset and clamped at zero, so a box value below
                ' the offset sends 0.
                Dim BNCDelayTau As Integer = CInt(Math.Max(0, NumBoxBNCDelayTau.Value - BNCDelayOffset))
                Dim BNCDelayClockExp As Byte = CByte(NumBoxBNCDelayClkExp.Value)
                If MeasDUT Then
                    ' Register value is the clock exponent times 512 plus the delay: exponent 2
                    ' with delay 100 gives 1124, and the sum must fit CUShort's 0..65535 range. A
                    ' reference run writes 0 here instead.
                    Comm.WriteRegister(DevPM, &H2E3, CUShort(BNCDelayClockExp * 512 + BNCDelayTau))
                Else
                    Comm.WriteRegister(DevPM, &H2E3, 0)
                End If
                If OptimizeTable And (Not CancelTransfer) Then
                    Dim start As DateTime = Now
                    nAv = sCalibrateVoltage_Sync()
                    Dim duration As New TimeSpan(Now.Ticks - start.Ticks)
                End If
                ' nAv stays 0 when calibration is skipped, so only a negative calibration result
                ' cancels the run.
                If nAv < 0 Then
                    CancelTransfer = True
                Else
                    ' Normalization is switched off and a fixed external power reference of 4096
                    ' with a left shift of 4 is written before the table measurement.
                    ComboBoxNormalization.SelectedIndex = 0
                    Comm.WriteRegister(DevPM, RegNormierung, &H0)
                    ToolStripPowerReference.Text = 4096 ' mTargetphotocurrent
                    Comm.WriteRegister(DevPM, RegExtPowRef, 4096)
                    Comm.WriteRegister(DevPM, RegPowerLeftShift, 4)

                    ' One row per input state with four Stokes components; the transpose into
                    ' mSMess gives one state per column, the same layout as mSin_soll.
                    mSMess_orig = DenseMatrix.Create(mSin_soll.ColumnCount, 4, 0)
                    nAv = EPS_MeasTable(mSin_soll.ColumnCount, 0, mSMess_orig)
                    mSMess = mSMess_orig.Transpose
                End If
                ' Written after both the DUT and the reference path, so the delay register ends at
                ' the configured value regardless of MeasDUT.
                Comm.WriteRegister(DevPM, &H2E3, CUShort(BNCDelayClockExp * 512 + BNCDelayTau))
            Else
                ' When calibration is skipped, the mVolt table the form already holds is written
                ' as it stands.
                If OptimizeTable And (Not CancelTransfer) Then sCalibrateVoltage()

                If Not CancelTransfer Then
                    Dim divider_val = 24999999
                    ' The 32-bit divider is split over two 16-bit registers: 24999999 Mod 65536 =
                    ' 30783 goes to &HED and 24999999 >> 16 = 381 to &HEE, and 381 × 65536 + 30783
                    ' restores it.
                    Comm.WriteRegister(DevEPS, &HED, CUShort(divider_val Mod 2 ^ 16))
                    Comm.WriteRegister(DevEPS, &HEE, CUShort(divider_val >> 16))
                    EPS_WriteTable(mVolt, 0)
                    ' The table length, mVolt's row count, is written after the table itself.
                    Comm.WriteRegister(DevEPS, &HE4, CUShort(mVolt.RowCount))
                End If
                If Not CancelTransfer Then fMeasureStokes()
            End If

            If Not CancelTransfer Then
                If MeasDUT Then
                    Dim mSoutDUT As DenseMatrix = DenseMatrix.OfMatrix(mSMess)
                    If CheckBoxDispTable.Checked Then
                        MsgBox("mSoutRef:" & vbCr & mSoutRef.ToMatrixString() & vbCr & vbCr &
                               "mSoutDUT:" & vbCr & mSoutDUT.ToMatrixString() & vbCr & vbCr)
                    End If
                    ' Least-squares fit of M with M·Sref ≈ Sdut, as M = Sdut·Srefᵀ·(Sref·Srefᵀ)⁻¹;
                    ' for real data ConjugateTranspose is the plain transpose. With four states
                    ' Sref is square and this reduces to Sdut·Sref⁻¹, and with more states the
                    ' extra columns are fitted in the least-squares sense. It needs mSoutRef with
                    ' the same column count, and Sref·Srefᵀ is invertible only if the reference
                    ' states span all four Stokes dimensions.
                    mDUTvsREF = mSoutDUT.Multiply(mSoutRef.ConjugateTranspose).
                                         Multiply((mSoutRef.Multiply(mSoutRef.ConjugateTranspose).Inverse))

                    ' The raw fit goes through NichtDepolarisierend, and the report shows the
                    ' result as the Mueller-Jones matrix; loss, PDL and Jones values all come from
                    ' mMueller, not from mDUTvsREF.
                    mMueller = DenseMatrix.OfMatrix(NichtDepolarisierend(mDUTvsREF))

                    ' mJones is read as a 2x2 complex array, and each entry is printed as real
                    ' part and imaginary magnitude to four decimals, with signs from SpaceSign and
                    ' PlusSign, two entries per row.
                    mJones = mueller2jones(mMueller)

                    'Print Jones Matrix
                    Dim m_Jones_String As String = SpaceSign(mJones(0, 0).Real) & Format(Math.Abs(mJones(0, 0).Real), "0.0000") &
                                                    " " & PlusSign(mJones(0, 0).Imaginary) &
                                                    " " & Format(Math.Abs(mJones(0, 0).Imaginary), "0.0000i") &
                                                    "     " & SpaceSign(mJones(0, 1).Real) &
                                                            Format(Math.Abs(mJones(0, 1).Real), "0.0000") & " " &
                                                            PlusSign(mJones(0, 1).Imaginary) &
                                                            " " & Format(Math.Abs(mJones(0, 1).Imaginary), "0.0000i") _
                                & vbLf _
                                & SpaceSign(mJones(1, 0).Real) & Format(Math.Abs(mJones(1, 0).Real), "0.0000") & " " &
                                PlusSign(mJones(1, 0).Imaginary) & " " &
                                Format(Math.Abs(mJones(1, 0).Imaginary), "0.0000i") & "     " &
                                SpaceSign(mJones(1, 1).Real) &
                                Format(Math.Abs(mJones(1, 1).Real), "0.0000") & " " &
                                PlusSign(mJones(1, 1).Imaginary) & " " &
                                Format(Math.Abs(mJones(1, 1).Imaginary), "0.0000i")

                    ' Synthetic calculations of polarization-dependant loss
                    Dim m_reduced As DenseMatrix = mMueller.Svd(True).W
                    ' Svd(True).W holds the singular values in descending order, so tmp_PDL is
                    ' half the natural log of largest over smallest.
                    Dim tmp_PDL As Double = 1 / 2 * Math.Log(m_reduced(0, 0) / m_reduced(3, 3))
                    ' (cosh t + sinh t)/(cosh t − sinh t) = e^(2t), so this equals
                    ' 10·log10(s0/s3): s0 = 1 and s3 = 0.5 give t ≈ 0.347 and 3.010 dB. A zero
                    ' smallest singular value makes it infinite.
                    PDL_dB = 10 * Math.Log10((Math.Cosh(tmp_PDL) + Math.Sinh(tmp_PDL)) / (Math.Cosh(tmp_PDL) - Math.Sinh(tmp_PDL)))

                    ' Mean loss uses only element (0,0) of the Mueller-Jones matrix, so a value of
                    ' 0.5 gives 3.010 dB.
                    ResultForm.RichTextBox1.Text = "Mueller Matrix:" & vbLf & mDUTvsREF.ToMatrixString() & vbLf &
                                                   "Mueller-Jones Matrix:" & vbLf & mMueller.ToMatrixString() & vbLf &
                                                   "Jones Matrix:" & vbLf & m_Jones_String & vbLf & vbLf &
                                                   "Mean Loss: " & Format(-10 * Math.Log10(mMueller(0, 0)), "0.000 dB") & vbLf &
                                                   "PDL:       " & Format(PDL_dB, "0.000 dB")
                    ResultForm.Show()
                Else
                    ' On the reference path the output table becomes mSoutRef, and the buttons
                    ' that rely on it are enabled only now.
                    mSoutRef = DenseMatrix.OfMatrix(mSMess)
                    Button_Mueller_DUT.Enabled = True
                    Button_Mueller_Ref_OldTable.Enabled = True
                    Button_Sweep_LU1000.Enabled = True
                End If

            End If

            If EnableForm Then
                Me.Enabled = True
                Me.TopMost = True 'Fensterausrichtung fuer den Anfang erzwingen
                Me.TopMost = False 'Und gleich aufheben, damit das Fenster nicht
            End If

            ResultForm.TopMost = True 'Fensterausrichtung fuer den Anfang erzwingen
            ResultForm.TopMost = False

        End If
        ' Cleared even when an interrupt skipped the measurement.
        MeasMuellerActive = False
    End Function

    Private Sub Button_Mueller_DUT_Click(sender As Object, e As EventArgs) Handles Button_Mueller_DUT.Click
        ' Measures the DUT without recalibrating and re-enables the form afterwards, using
        ' mSoutRef and mSin_soll from the preceding reference run.
        MeasMueller(False, True, True)
    End Sub

    ''' <summary>
    ''' Single-path DUT measurement that uses mSin_soll as already set, never calibrates, always
    ''' writes the BNC delay on the sync path, and keeps all its results in local variables.
    ''' </summary>
    Private Sub Button_Mueller_DUT_Click_old()
        Dim iStates As Integer

        CancelTransfer = False
        Me.Enabled = False

        ' Flip Halfwave!
        If CheckBoxSyncBNC1.Checked Then
            ComboBoxNormalization.SelectedIndex = 0
            Comm.WriteRegister(DevPM, RegNormierung, &H0)
            ToolStripPowerReference.Text = 4096 ' mTargetphotocurrent
            Comm.WriteRegister(DevPM, RegExtPowRef, 4096)
            Comm.WriteRegister(DevPM, RegPowerLeftShift, 4)

            Dim BNCDelayTau As Integer = CInt(Math.Max(0, NumBoxBNCDelayTau.Value - BNCDelayOffset))
            Dim BNCDelayClockExp As Byte = CByte(NumBoxBNCDelayClkExp.Value)
            ' Same packing as in MeasMueller: exponent times 512 plus the clamped delay.
            Comm.WriteRegister(DevPM, &H2E3, CUShort(BNCDelayClockExp * 512 + BNCDelayTau))

            mSMess_orig = DenseMatrix.Create(mSin_soll.ColumnCount, 4, 0)
            ' mSin_soll must already exist from a MeasMueller run, because its column count sets
            ' how many states are measured.
            iStates = EPS_MeasTable(mSin_soll.ColumnCount, 0, mSMess_orig)

            mSMess = mSMess_orig.Transpose
            ' Old: Abwechselnd Messen
        Else
            fMeasureStokes()
        End If


        If Not CancelTransfer Then

            Dim mSoutDUT As DenseMatrix = DenseMatrix.OfMatrix(mSMess)
            If CheckBoxDispTable.Checked Then
                MsgBox("mSoutRef:" & vbCr & mSoutRef.ToMatrixString() & vbCr & vbCr &
                       "mSoutDUT:" & vbCr & mSoutDUT.ToMatrixString() & vbCr & vbCr)
            End If
            ' Same least-squares fit as in MeasMueller, but declared locally, so nothing outside
            ' this method sees the result.
            Dim mDUTvsREF As DenseMatrix = mSoutDUT.Multiply(mSoutRef.ConjugateTranspose).
                                                Multiply((mSoutRef.Multiply(mSoutRef.ConjugateTranspose).Inverse))

            Dim mMueller As DenseMatrix = DenseMatrix.OfMatrix(NichtDepolarisierend(mDUTvsREF))

            Dim mJones(1, 1) As System.Numerics.Complex

            mJones = mueller2jones(mMueller)

            Dim m_Jones_String As String = SpaceSign(mJones(0, 0).Real) & Format(Math.Abs(mJones(0, 0).Real), "0.0000") & " " &
                                           PlusSign(mJones(0, 0).Imaginary) &
                                           " " & Format(Math.Abs(mJones(0, 0).Imaginary), "0.0000i") &
                                           "     " & SpaceSign(mJones(0, 1).Real) &
                                           Format(Math.Abs(mJones(0, 1).Real), "0.0000") & " " & PlusSign(mJones(0, 1).Imaginary) &
                                           " " & Format(Math.Abs(mJones(0, 1).Imaginary), "0.0000i") _
                        & vbLf _
                        & SpaceSign(mJones(1, 0).Real) & Format(Math.Abs(mJones(1, 0).Real), "0.0000") & " " & PlusSign(mJones(1, 0).Imaginary) &
                                " " & Format(Math.Abs(mJones(1, 0).Imaginary), "0.0000i") & "     " & SpaceSign(mJones(1, 1).Real) &
                                Format(Math.Abs(mJones(1, 1).Real), "0.0000") & " " & PlusSign(mJones(1, 1).Imaginary) & " " &
                                Format(Math.Abs(mJones(1, 1).Imaginary), "0.0000i")

            ' Synthetic calculations of polarization-dependant loss
            Dim m_reduced As DenseMatrix = mMueller.Svd(True).W
            Dim tmp_PDL As Double = 1 / 2 * Math.Log(m_reduced(0, 0) / m_reduced(3, 3))
            ' Same PDL formula as in MeasMueller, but kept local instead of being stored in
            ' PDL_dB.
            Dim PDL As Double = 10 * Math.Log10((Math.Cosh(tmp_PDL) + Math.Sinh(tmp_PDL)) / (Math.Cosh(tmp_PDL) - Math.Sinh(tmp_PDL)))

            ResultForm.RichTextBox1.Text = "Mueller Matrix:" & vbLf & mDUTvsREF.ToMatrixString() & vbLf &
                                           "Mueller-Jones Matrix:" & vbLf & mMueller.ToMatrixString() & vbLf &
                                           "Jones Matrix:" & vbLf & m_Jones_String & vbLf & vbLf &
                                           "Mean Loss: " & Format(-10 * Math.Log10(mMueller(0, 0)), "0.000 dB") & vbLf &
                                           "PDL:       " & Format(PDL, "0.000 dB")
            ResultForm.Show()

        End If
        ' The form is re-enabled unconditionally here, and MeasMuellerActive is never set by this
        ' method.
        Me.Enabled = True
        ResultForm.TopMost = True 'Fensterausrichtung fuer den Anfang erzwingen
        ResultForm.TopMost = False
    End Sub

End Class
