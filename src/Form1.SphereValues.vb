' Turns polarization data into the sphere window's readouts. MeasObjectSize scans a
' four-byte-per-pixel buffer for a coloured outline and maps its extreme points onto a unit
' sphere. It stores the widest arc between them in PoincObjectSizeRad, PoincObjectStart,
' PoincObjectEnd, StartStokes and StopStokes. UpdateNormalizationLabel reads PoincObjectSizeRad,
' so it shows the last measurement and belongs after it. UpdateBarsFile, UpdateBarsFrMemory and
' UpdateBarsFr fill the same power, DOP and Stokes labels on SphereFR, from the stored sample at
' DataMaxIndex and from two register reads through Comm.ReadRegister on DevPM, and pass five
' values to SphereFR.PlotBars. UpdateBarsFr skips that refresh when the device's error word is
' set.
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading.Thread

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Adressen Powre Slit File

    Private Sub MeasObjectSize(rgbValues As Byte(), xsize As Integer, ysize As Integer)
        ' Four start/end pairs, each the two ends of one candidate diameter of the outline:
        ' (StartPoint1, EndPoint1), (StartPoint2, EndPoint2), (StartPoint3, EndPoint4) and
        ' (StartPoint4, EndPoint3); the pair spanning the largest arc is kept.
        Dim StartPoint1 As Point
        Dim EndPoint1 As Point
        Dim StartPoint2 As Point
        Dim EndPoint2 As Point
        Dim StartPoint3 As Point
        Dim EndPoint3 As Point
        Dim StartPoint4 As Point
        Dim EndPoint4 As Point

        ' Set by the first two scans only, and the measurement is used only when both are True;
        ' they are not reset between the two passes of the Do loop.
        Dim PointObjectRedPix1 As Boolean = False
        Dim PointObjectRedPix2 As Boolean = False

        'Initialisieren
        StartPoint1.X = PoincOffset.X
        StartPoint1.Y = PoincOffset.Y

        ' Like StartPoint1, every point starts at PoincOffset, so a diagonal scan that finds no
        ' pixel leaves its point there, which later maps to normalized (0, 0) with a third
        ' component of +1 or -1.
        EndPoint1.X = PoincOffset.X
        EndPoint1.Y = PoincOffset.Y

        EndPoint2.X = PoincOffset.X
        EndPoint2.Y = PoincOffset.Y

        StartPoint2.X = PoincOffset.X
        StartPoint2.Y = PoincOffset.Y

        StartPoint3.X = PoincOffset.X
        StartPoint3.Y = PoincOffset.Y

        EndPoint3.X = PoincOffset.X
        EndPoint3.Y = PoincOffset.Y

        StartPoint4.X = PoincOffset.X
        StartPoint4.Y = PoincOffset.Y

        EndPoint4.X = PoincOffset.X
        EndPoint4.Y = PoincOffset.Y

        Dim XY As Integer

        ' Scans cover only columns SphereOffset to xsize-1, the right-hand ysize-wide square; e.g.
        ' xsize 800 and ysize 400 give columns 400 to 799.
        Dim SphereOffset As Integer = xsize - ysize
        Dim Threshold As Byte
        Dim Threshold_Green As Byte
        Dim Threshold_Blue As Byte
        ' Sign picks the colour pattern searched and, later, the sign of the third sphere
        ' component. The Do loop runs with 1, then -1, and exits after the pass that matched, so
        ' Sign records which pattern was found.
        Dim Sign As Single = 1


        Dim StokesValue As Single


        Do
            ' Pass 1 looks for bytes 0, 0, 255 at offsets 0, 1, 2 of a pixel, pass 2 for 255, 0,
            ' 0; the fourth byte is never tested.
            If Sign = 1 Then
                Threshold = 0
                Threshold_Green = 0
                Threshold_Blue = 255
            Else
                Threshold = 255
                Threshold_Green = 0
                Threshold_Blue = 0
            End If
            'Restrict point search to half sphere
            For XX As Integer = SphereOffset To xsize - 1
                For YY As Integer = 0 To ysize - 1
                    ' Rows are packed at exactly 4*xsize bytes, so pixel (XX, YY) starts at byte
                    ' 4*(xsize*YY + XX).
                    XY = (4 * xsize * YY) + 4 * XX
                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        ' Column by column from the left, top to bottom: the first hit is the
                        ' topmost outline pixel in the leftmost column that has one.
                        StartPoint1.X = XX
                        StartPoint1.Y = YY
                        PointObjectRedPix1 = True
                        GoTo Start_Found
                    End If
                Next
            Next
Start_Found:
            'Restrict point search to half sphere
            For XX As Integer = xsize - 1 To SphereOffset Step -1
                For YY As Integer = 0 To ysize - 1
                    XY = (4 * xsize * YY) + 4 * XX
                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        ' Same scan from the right: topmost pixel of the rightmost occupied
                        ' column. It covers the same pixels as the scan above, so it finds a pixel
                        ' exactly when that one did.
                        EndPoint1.X = XX
                        EndPoint1.Y = YY
                        PointObjectRedPix2 = True
                        GoTo Stop_Found
                    End If
                Next
            Next
Stop_Found:


            'Restrict point search to half sphere
            For YY As Integer = 0 To ysize - 1
                For XX As Integer = SphereOffset To xsize - 1
                    XY = (4 * xsize * YY) + 4 * XX
                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        ' Row by row from the top: the leftmost pixel of the topmost occupied row.
                        StartPoint2.X = XX
                        StartPoint2.Y = YY
                        GoTo Start_Found2
                    End If
                Next
            Next
Start_Found2:

            'Restrict point search to half sphere
            For YY As Integer = ysize - 1 To 0 Step -1
                For XX As Integer = SphereOffset To xsize - 1
                    XY = (4 * xsize * YY) + 4 * XX
                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        ' Row by row from the bottom: the leftmost pixel of the bottom occupied
                        ' row.
                        EndPoint2.X = XX
                        EndPoint2.Y = YY
                        GoTo Stop_Found2
                    End If
                Next
            Next
Stop_Found2:
            'Start Point Nummer 3 

            'start to Stop Point
            For XX As Integer = StartPoint1.X To StartPoint2.X
                ' Each XX starts a walk at (XX, StartPoint2.Y) and steps down-left until column
                ' StartPoint1.X. So each walk follows one line x+y = constant, the constant
                ' growing with XX, and the first hit has the smallest x+y in the box. Example:
                ' StartPoint1 (10,50), StartPoint2 (40,20): XX=10 tests only (10,20); XX=11 tests
                ' (11,20) then (10,21). Both ranges are non-negative because StartPoint1 lies in
                ' the leftmost and StartPoint2 in the topmost occupied line.
                For YY_Add As Integer = 0 To StartPoint1.Y - StartPoint2.Y
                    Dim XX_Rot As Integer = XX - YY_Add
                    Dim YY_Rot As Integer = StartPoint2.Y + YY_Add

                    XY = (4 * xsize * YY_Rot) + 4 * XX_Rot

                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        StartPoint3.X = XX_Rot
                        StartPoint3.Y = YY_Rot
                        GoTo Start_Found3
                    End If
                    'Exit Loop
                    If XX_Rot = StartPoint1.X Then
                        Exit For
                    End If
                Next
            Next
Start_Found3:

            'Stop Point 4
            'start to Stop Point
            For XX As Integer = EndPoint1.X To EndPoint2.X Step -1
                ' YY_Add counts 0, -1, -2, so each walk starts at (XX, EndPoint2.Y) and steps
                ' up-right until column EndPoint1.X along x+y = XX+EndPoint2.Y. The sum falls as
                ' XX drops, so the first hit has the largest x+y. EndPoint2 is in the bottom
                ' occupied row, which keeps EndPoint1.Y - EndPoint2.Y at zero or below, so the
                ' Step -1 range is never empty.
                For YY_Add As Integer = 0 To EndPoint1.Y - EndPoint2.Y Step -1
                    Dim XX_Rot As Integer = XX - YY_Add
                    Dim YY_Rot As Integer = EndPoint2.Y + YY_Add

                    XY = (4 * xsize * YY_Rot) + 4 * XX_Rot

                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        EndPoint4.X = XX_Rot
                        EndPoint4.Y = YY_Rot
                        GoTo Start_Found4
                    End If
                    'Exit Loop
                    If XX_Rot = EndPoint1.X Then
                        Exit For
                    End If
                Next
            Next
Start_Found4:

            'Start Point Nummer 5 


            'start to Stop Point
            For XX As Integer = StartPoint1.X To EndPoint2.X
                ' Walks start at (XX, EndPoint2.Y) and step up-left until column StartPoint1.X,
                ' each along x-y = XX-EndPoint2.Y; with XX rising, the first hit has the smallest
                ' x-y.
                For YY_Add As Integer = 0 To EndPoint2.Y - StartPoint1.Y
                    Dim XX_Rot As Integer = XX - YY_Add
                    Dim YY_Rot As Integer = EndPoint2.Y - YY_Add

                    XY = (4 * xsize * YY_Rot) + 4 * XX_Rot

                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        StartPoint4.X = XX_Rot
                        StartPoint4.Y = YY_Rot
                        GoTo Start_Found5
                    End If
                    'Exit Loop
                    If XX_Rot = StartPoint1.X Then
                        Exit For
                    End If
                Next
            Next
Start_Found5:

            'Start Point Nummer 6 

            'start to Stop Point
            For XX As Integer = EndPoint1.X To StartPoint2.X Step -1
                ' Walks start on the top occupied row at (XX, StartPoint2.Y), XX falling from
                ' EndPoint1.X, and step down-left along x+y = XX+StartPoint2.Y until column
                ' StartPoint2.X.
                For YY_Add As Integer = 0 To EndPoint1.Y - StartPoint2.Y
                    Dim XX_Rot As Integer = XX - YY_Add
                    Dim YY_Rot As Integer = StartPoint2.Y + YY_Add

                    XY = (4 * xsize * YY_Rot) + 4 * XX_Rot

                    'Test for Pixel on Outline
                    If (rgbValues(XY + 0) = Threshold) And (rgbValues(XY + 1) = Threshold_Green) And (rgbValues(XY + 2) = Threshold_Blue) Then
                        EndPoint3.X = XX_Rot
                        EndPoint3.Y = YY_Rot
                        GoTo Start_Found6
                    End If
                    'Exit Loop
                    If XX_Rot = StartPoint2.X Then
                        Exit For
                    End If
                Next
            Next
Start_Found6:

            'Ende gefunden
            If (PointObjectRedPix1 And PointObjectRedPix2) Then
                Exit Do
            End If

            ' 1 becomes -1 for the second pass; -1 becomes -3 and ends the loop, so Sign is 1 or
            ' -1 whenever both flags are True.
            Sign -= 2
        Loop While Sign >= -1

        StokesValue = 0

        If (PointObjectRedPix1 And PointObjectRedPix2) Then

            Dim A1 As Integer
            Dim A2 As Integer

            Dim TargetDistance As Single
            Dim TargetVector(2) As Single

            A1 = CInt(Math.Sqrt((StartPoint1.X - EndPoint1.X) ^ 2 + (StartPoint1.Y - EndPoint1.Y) ^ 2))
            A2 = CInt(Math.Sqrt((StartPoint2.X - EndPoint2.X) ^ 2 + (StartPoint2.Y - EndPoint2.Y) ^ 2))


            Dim StartStokes1(2) As Single
            Dim EndStokes1(2) As Single

            ' The pixel offset from PoincOffset over PoincRadius, clamped to [-1, 1], gives the
            ' first two coordinates. The third is Sign*sqrt(1-a²-b²), floored at 0 so points
            ' outside the circle yield 0 instead of NaN. This puts each point on the unit sphere,
            ' in the hemisphere of the matched pass.
            StartStokes1(0) = CSng(Math.Min(1, Math.Max(-1, (StartPoint1.X - PoincOffset.X) / PoincRadius)))
            StartStokes1(1) = CSng(Math.Min(1, Math.Max(-1, (StartPoint1.Y - PoincOffset.Y) / PoincRadius)))
            StartStokes1(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - StartStokes1(0) ^ 2 - StartStokes1(1) ^ 2)))

            EndStokes1(0) = CSng(Math.Min(1, Math.Max(-1, (EndPoint1.X - PoincOffset.X) / PoincRadius)))
            EndStokes1(1) = CSng(Math.Min(1, Math.Max(-1, (EndPoint1.Y - PoincOffset.Y) / PoincRadius)))
            EndStokes1(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - EndStokes1(0) ^ 2 - EndStokes1(1) ^ 2)))

            TargetVector(0) = StartStokes1(0) - EndStokes1(0)
            TargetVector(1) = StartStokes1(1) - EndStokes1(1)
            TargetVector(2) = StartStokes1(2) - EndStokes1(2)
            ' Chord length between the two unit vectors, capped at 2 so Asin never gets more than
            ' 1; 2*Asin(d/2) turns it into the central angle in radians. Example: (1,0,0) and
            ' (0,1,0) give d = 1.414 and an angle of 1.571.
            TargetDistance = CSng(Math.Min(2, Math.Sqrt(TargetVector(0) ^ 2 + TargetVector(1) ^ 2 + TargetVector(2) ^ 2)))

            Dim Stokes_Value1 As Single
            Stokes_Value1 = CSng(2 * Math.Asin(TargetDistance / 2))


            Dim StartStokes2(2) As Single
            Dim EndStokes2(2) As Single

            StartStokes2(0) = CSng(Math.Min(1, Math.Max(-1, (StartPoint2.X - PoincOffset.X) / PoincRadius)))
            StartStokes2(1) = CSng(Math.Min(1, Math.Max(-1, (StartPoint2.Y - PoincOffset.Y) / PoincRadius)))
            StartStokes2(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - StartStokes2(0) ^ 2 - StartStokes2(1) ^ 2)))

            EndStokes2(0) = CSng(Math.Min(1, Math.Max(-1, (EndPoint2.X - PoincOffset.X) / PoincRadius)))
            EndStokes2(1) = CSng(Math.Min(1, Math.Max(-1, (EndPoint2.Y - PoincOffset.Y) / PoincRadius)))
            EndStokes2(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - EndStokes2(0) ^ 2 - EndStokes2(1) ^ 2)))

            TargetVector(0) = StartStokes2(0) - EndStokes2(0)
            TargetVector(1) = StartStokes2(1) - EndStokes2(1)
            TargetVector(2) = StartStokes2(2) - EndStokes2(2)
            TargetDistance = CSng(Math.Min(2, Math.Sqrt(TargetVector(0) ^ 2 + TargetVector(1) ^ 2 + TargetVector(2) ^ 2)))

            Dim Stokes_Value2 As Single
            Stokes_Value2 = CSng(2 * Math.Asin(TargetDistance / 2))


            Dim StartStokes3(2) As Single
            Dim EndStokes3(2) As Single

            StartStokes3(0) = CSng(Math.Min(1, Math.Max(-1, (StartPoint3.X - PoincOffset.X) / PoincRadius)))
            StartStokes3(1) = CSng(Math.Min(1, Math.Max(-1, (StartPoint3.Y - PoincOffset.Y) / PoincRadius)))
            ' Pair 3 joins StartPoint3 with EndPoint4, the two ends found by the x+y diagonal
            ' walks.
            StartStokes3(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - StartStokes3(0) ^ 2 - StartStokes3(1) ^ 2)))

            EndStokes3(0) = CSng(Math.Min(1, Math.Max(-1, (EndPoint4.X - PoincOffset.X) / PoincRadius)))
            EndStokes3(1) = CSng(Math.Min(1, Math.Max(-1, (EndPoint4.Y - PoincOffset.Y) / PoincRadius)))
            EndStokes3(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - EndStokes3(0) ^ 2 - EndStokes3(1) ^ 2)))

            TargetVector(0) = StartStokes3(0) - EndStokes3(0)
            TargetVector(1) = StartStokes3(1) - EndStokes3(1)
            TargetVector(2) = StartStokes3(2) - EndStokes3(2)
            TargetDistance = CSng(Math.Min(2, Math.Sqrt(TargetVector(0) ^ 2 + TargetVector(1) ^ 2 + TargetVector(2) ^ 2)))

            Dim Stokes_Value3 As Single
            Stokes_Value3 = CSng(2 * Math.Asin(TargetDistance / 2))


            Dim StartStokes4(2) As Single
            Dim EndStokes4(2) As Single

            StartStokes4(0) = CSng(Math.Min(1, Math.Max(-1, (StartPoint4.X - PoincOffset.X) / PoincRadius)))
            StartStokes4(1) = CSng(Math.Min(1, Math.Max(-1, (StartPoint4.Y - PoincOffset.Y) / PoincRadius)))
            StartStokes4(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - StartStokes4(0) ^ 2 - StartStokes4(1) ^ 2)))

            ' Pair 4 joins StartPoint4 with EndPoint3.
            EndStokes4(0) = CSng(Math.Min(1, Math.Max(-1, (EndPoint3.X - PoincOffset.X) / PoincRadius)))
            EndStokes4(1) = CSng(Math.Min(1, Math.Max(-1, (EndPoint3.Y - PoincOffset.Y) / PoincRadius)))
            EndStokes4(2) = CSng(Sign * Math.Sqrt(Math.Max(0, 1 - EndStokes4(0) ^ 2 - EndStokes4(1) ^ 2)))

            TargetVector(0) = StartStokes4(0) - EndStokes4(0)
            TargetVector(1) = StartStokes4(1) - EndStokes4(1)
            TargetVector(2) = StartStokes4(2) - EndStokes4(2)
            TargetDistance = CSng(Math.Min(2, Math.Sqrt(TargetVector(0) ^ 2 + TargetVector(1) ^ 2 + TargetVector(2) ^ 2)))

            Dim Stokes_Value4 As Single
            Stokes_Value4 = CSng(2 * Math.Asin(TargetDistance / 2))

            ' The largest angle wins. A tie between pairs 1 and 2 picks pair 2, and pairs 3 and 4
            ' replace the choice only when strictly larger. The chosen points and vectors land in
            ' the shared fields read elsewhere.
            If Stokes_Value1 > Stokes_Value2 Then
                PoincObjectStart = StartPoint1
                PoincObjectEnd = EndPoint1
                StokesValue = Stokes_Value1
                StartStokes = StartStokes1
                StopStokes = EndStokes1
            Else
                PoincObjectStart = StartPoint2
                PoincObjectEnd = EndPoint2
                StokesValue = Stokes_Value2
                StartStokes = StartStokes2
                StopStokes = EndStokes2
            End If

            If Stokes_Value3 > StokesValue Then
                PoincObjectStart = StartPoint3
                PoincObjectEnd = EndPoint4
                StokesValue = Stokes_Value3
                StartStokes = StartStokes3
                StopStokes = EndStokes3
            End If

            If Stokes_Value4 > StokesValue Then

                PoincObjectStart = StartPoint4
                PoincObjectEnd = EndPoint3
                StokesValue = Stokes_Value4
                StartStokes = StartStokes4
                StopStokes = EndStokes4
            End If

        Else
            ' No outline in either colour: size 0 and both points at (0,0); StartStokes and
            ' StopStokes keep whatever they held before.
            StokesValue = 0
            PoincObjectStart.X = 0
            PoincObjectStart.Y = 0
            PoincObjectEnd.X = 0
            PoincObjectEnd.Y = 0
        End If


        ' UpdateNormalizationLabel reads this value and shows 0 as an infinite PER.
        PoincObjectSizeRad = StokesValue

    End Sub

    Private Function UpdateBarsFile()
        Dim MaxIndex = CurrentFileParametersFile.DataMaxIndex - 1
        Dim PowerULL As UShort

        Dim PowerL As UShort

        PowerL = 0
        PowerULL = 0

        ' With Data1PowerDOP = 0, Data1 holds power. Dividing by 2^PowerLeftShift undoes the
        ' stored shift, CType rounds to UShort, and the value over 1000 is shown in mW. Example:
        ' 8000 with shift 2 gives 2000, 2.000 mW and 3.01 dBm. A zero value makes Log10 return
        ' negative infinity.
        If CurrentFileParametersFile.Data1PowerDOP = 0 Then

            PowerL = CType(CurrentFileParametersFile.Data1(CurrentFileParametersFile.DataMaxIndex) / 2 ^ CurrentFileParametersFile.PowerLeftShift, UShort)
            SphereFR.LabelPower_mW.Text = Format(CDbl(PowerL / 1000), "0.000") & " mW"
            SphereFR.LabelPower_dB.Text = Format(10 * System.Math.Log10(PowerL / 1000), "0.00") & " dBm"
            SphereFR.LabelDOPValue.Text = "n.def."

        Else
            ' Otherwise the same word goes to the DOP label as word/32768, so 32768 shows 1.000,
            ' and both power labels read n.def.
            PowerULL = CurrentFileParametersFile.Data1(CurrentFileParametersFile.DataMaxIndex)
            SphereFR.LabelPower_mW.Text = "n.def."
            SphereFR.LabelPower_dB.Text = "n.def."
            SphereFR.LabelDOPValue.Text = Format(PowerULL / 32768, "0.000")
        End If
        ' Stokes words are offset binary: (word-32768)/32768 maps 0 to -1.000, 32768 to 0.000 and
        ' 49152 to 0.500; {0,6:...} right-aligns the text in six characters.
        SphereFR.LabelStokes1Value.Text = String.Format("{0,6:#0.000}", (CurrentFileParametersFile.Data2(CurrentFileParametersFile.DataMaxIndex) - 32768) / 32768)
        SphereFR.LabelStokes2Value.Text = String.Format("{0,6:#0.000}", (CurrentFileParametersFile.Data3(CurrentFileParametersFile.DataMaxIndex) - 32768) / 32768)
        SphereFR.LabelStokes3Value.Text = String.Format("{0,6:#0.000}", (CurrentFileParametersFile.Data4(CurrentFileParametersFile.DataMaxIndex) - 32768) / 32768)

        ' Format follows the current culture, so a comma decimal separator is swapped for a point
        ' to keep the labels identical in every locale.
        SphereFR.LabelPower_mW.Text = SphereFR.LabelPower_mW.Text.Replace(",", ".")
        SphereFR.LabelPower_dB.Text = SphereFR.LabelPower_dB.Text.Replace(",", ".")
        SphereFR.LabelDOPValue.Text = SphereFR.LabelDOPValue.Text.Replace(",", ".")
        SphereFR.LabelStokes1Value.Text = SphereFR.LabelStokes1Value.Text.Replace(",", ".")
        SphereFR.LabelStokes2Value.Text = SphereFR.LabelStokes2Value.Text.Replace(",", ".")
        SphereFR.LabelStokes3Value.Text = SphereFR.LabelStokes3Value.Text.Replace(",", ".")

        'Labels updaten
        Dim Powerdouble(4) As Double

        ' Bars get PowerL scaled by 65536, the DOP word and the three raw Stokes words; at least
        ' one of the first two is 0, since only one branch above sets its variable.
        Powerdouble(0) = PowerL * 2 ^ 16
        Powerdouble(1) = PowerULL
        Powerdouble(2) = CurrentFileParametersFile.Data2(CurrentFileParametersFile.DataMaxIndex)
        Powerdouble(3) = CurrentFileParametersFile.Data3(CurrentFileParametersFile.DataMaxIndex)
        Powerdouble(4) = CurrentFileParametersFile.Data4(CurrentFileParametersFile.DataMaxIndex)


        SphereFR.PlotBars(Powerdouble)


    End Function

    ''' <summary>
    ''' Reads nine registers in one call. Data_array(i) answers Reg_array(i), so both lists must
    ''' stay in the same order. Status receives the word from register 584, and the return value
    ''' joins registers 874 (low word) and 875 (high word). A failed read changes nothing and returns 0.
    ''' </summary>
    Private Function UpdateBarsFrMemory(ByRef Status) As Integer
        Dim err

        Dim PowerL As UShort
        Dim Power_ul As UShort
        Dim PowerMinLeftShift As UShort

        Dim PowerJustificationCode As System.UInt16

        Dim DataValueUS(2) As UShort

        Dim PowerValue(2) As Integer

        Dim i As Byte


        Dim Data_array(8) As UShort
        Dim Reg_array(8) As UShort

        ' The read order fixes each slot's meaning: Data_array(0) shift count, (1) flag word, (2)
        ' power or DOP word, (3) to (5) the words from registers 735 to 737 shown as Stokes 1 to
        ' 3, (6) and (7) the returned pair, (8) Status.
        Reg_array(0) = RegPowerLeftShift  ' Anzahl der Shift nach links
        Reg_array(1) = RegSdramPowerDop  'Flags zeigt DOP_nDOP =0 in Bit 1 oder Power_Slit_ULL in Bit 0 bzw. 1 gültig ist
        Reg_array(2) = 734 'Power_Slit_L
        Reg_array(3) = 735 'Power_Slit_ul
        Reg_array(4) = 736 'Stokes_1
        Reg_array(5) = 737 'Stokes_2
        Reg_array(6) = 874 'Stokes_3
        Reg_array(7) = 875
        Reg_array(8) = RegSDRAMActive 'Power_Slit_ULL anzeige in uW

        err = Comm.ReadRegister(DevPM, Reg_array, Data_array)
        If err <> 0 Then Return 0
        Power_ul = 0
        'lesen der uW Werte nur wichtig wenn k-Faktor > 0, alternativ Darstellung ULL als uW Werte

        PowerMinLeftShift = Data_array(0) ' Anzahl der Shift nach links
        PowerJustificationCode = Data_array(1)
        PowerL = 0


        ' Powerline

        If (Data_array(1) And &H2) = 0 Then
            'Power L and UL >>

            PowerL = CType(Data_array(2) / 2 ^ PowerMinLeftShift, UShort)
            ' Bit 1 of the flag word clear: Data_array(2) is power, divided by 2^Data_array(0) and
            ' rounded to UShort, then shown in mW and dBm as in UpdateBarsFile.
            SphereFR.LabelPower_mW.Text = Format(CDbl(PowerL / 1000), "0.000") & " mW"
            SphereFR.LabelPower_dB.Text = Format(CSng((10 * System.Math.Log10(PowerL / 1000))), "0.00") & " dBm"
            SphereFR.LabelDOPValue.Text = "n.def."

        Else

            'Power UL >>
            Power_ul = Data_array(2)
            ' Bit 1 set: the same word is shown as DOP = word/32768, and power stays 0 for the
            ' bars.
            SphereFR.LabelPower_mW.Text = "n.def."
            SphereFR.LabelPower_dB.Text = "n.def."
            SphereFR.LabelDOPValue.Text = Format(Power_ul / 32768, "0.000")
        End If

        DataValueUS(0) = Data_array(3)
        DataValueUS(1) = Data_array(4)
        DataValueUS(2) = Data_array(5)

        For i = 0 To 2
            ' Each word is read as a signed 16-bit value and then offset by 0x8000. Example:
            ' 0xC000 becomes -16384, then 16384, shown as -0.500; 0x4000 stays 16384, then 49152,
            ' shown as 0.500.
            PowerValue(i) = DataValueUS(i)

            If PowerValue(i) >= &H8000 Then
                PowerValue(i) = CInt(PowerValue(i) - &H10000)
            End If

            PowerValue(i) = CInt(PowerValue(i) + &H8000)

        Next
        ' PowerValue holds signed+32768, so subtracting 0x8000 recovers the signed value over
        ' 32768.
        SphereFR.LabelStokes1Value.Text = String.Format("{0,6:#0.000}", (PowerValue(0) - &H8000) / &H8000)
        SphereFR.LabelStokes2Value.Text = String.Format("{0,6:#0.000}", (PowerValue(1) - &H8000) / &H8000)
        SphereFR.LabelStokes3Value.Text = String.Format("{0,6:#0.000}", (PowerValue(2) - &H8000) / &H8000)

        SphereFR.LabelPower_mW.Text = SphereFR.LabelPower_mW.Text.Replace(",", ".")
        SphereFR.LabelPower_dB.Text = SphereFR.LabelPower_dB.Text.Replace(",", ".")
        SphereFR.LabelDOPValue.Text = SphereFR.LabelDOPValue.Text.Replace(",", ".")
        SphereFR.LabelStokes1Value.Text = SphereFR.LabelStokes1Value.Text.Replace(",", ".")
        SphereFR.LabelStokes2Value.Text = SphereFR.LabelStokes2Value.Text.Replace(",", ".")
        SphereFR.LabelStokes3Value.Text = SphereFR.LabelStokes3Value.Text.Replace(",", ".")

        'Labels updaten
        Dim Powerdouble(4) As Double

        ' Bars: PowerL scaled by 65536, the DOP word, then the three offset Stokes values, not the
        ' raw words.
        Powerdouble(0) = PowerL * 2 ^ 16
        Powerdouble(1) = Power_ul
        Powerdouble(2) = PowerValue(0)
        Powerdouble(3) = PowerValue(1)
        Powerdouble(4) = PowerValue(2)


        SphereFR.PlotBars(Powerdouble)


        Dim PowerSphereTest As Integer

        ' A high word of 0x8000 or more makes the sum exceed Integer.MaxValue, so CInt throws
        ' OverflowException.
        PowerSphereTest = CInt(Data_array(6) + 2 ^ 16 * Data_array(7))

        Status = Data_array(8)

        UpdateBarsFrMemory = PowerSphereTest

    End Function

    ''' <summary>
    ''' Reads the live values. The error word at 0x200 is read with them and decides whether labels
    ''' and bars are refreshed. Returns registers 0x36A (low) and 0x36B (high) joined into one
    ''' Integer, even after a device error; a failed read changes nothing and returns 0.
    ''' </summary>
    Private Function UpdateBarsFr() As Integer


        Dim err
        Dim PowerSphereTest As Integer = 0

        Dim Data_array(8) As UShort
        Dim Reg_array(8) As UShort


        'Initialisieren Reg_array fehlende Fals bei PowerExtraATE = False  : bei Normierung?
        If PowerExtraATE = True Then
            ' This block fills all nine slots; the code below overwrites most of them, but slots 3
            ' to 6 keep these values when GUI_Normierung is not 0, 1 or 2.
            Reg_array(0) = &H200
            Reg_array(1) = &H2C1
            Reg_array(2) = &H2C2
            Reg_array(3) = &H218
            Reg_array(4) = &H21C
            Reg_array(5) = &H21D
            Reg_array(6) = &H21E
            Reg_array(7) = &H36A
            Reg_array(8) = &H36B
        Else
            Reg_array(0) = &H200
            Reg_array(1) = RegCurrentPowerInuW '&H20A
            Reg_array(2) = (RegCurrentPowerInuW + 1)
            Reg_array(3) = &H218
            Reg_array(4) = &H21C
            Reg_array(5) = &H21D
            Reg_array(6) = &H21E
            Reg_array(7) = &H36A
            Reg_array(8) = &H36B
        End If


        Reg_array(0) = &H200

        If PowerExtraATE = True Then

            Reg_array(1) = &H2C1
            Reg_array(2) = &H2C2

            Data_array(1) = 0
            Data_array(2) = 0
        Else
            Reg_array(1) = RegCurrentPowerInuW '&H20A
            Reg_array(2) = (RegCurrentPowerInuW + 1)

            Data_array(1) = 0
            Data_array(2) = 0
        End If

        ' GUI_Normierung picks the registers for the DOP slot (3) and the three Stokes slots (4 to
        ' 6): 0 reads 536 and 551 to 553, 1 reads 0x218 and 0x21C to 0x21E, 2 reads 543 and 547 to
        ' 549. 536 and 0x218 are the same register, so modes 0 and 1 share the DOP source.
        If GUI_Normierung = 0 Then
            Reg_array(3) = 536
            Reg_array(4) = 551
            Reg_array(5) = 552
            Reg_array(6) = 553

            Data_array(3) = 0
            Data_array(4) = 0
            Data_array(5) = 0
            Data_array(6) = 0
        ElseIf GUI_Normierung = 1 Then
            Reg_array(3) = &H218
            Reg_array(4) = &H21C
            Reg_array(5) = &H21D
            Reg_array(6) = &H21E

            Data_array(3) = 0
            Data_array(4) = 0
            Data_array(5) = 0
            Data_array(6) = 0

        ElseIf GUI_Normierung = 2 Then
            Reg_array(3) = 543
            Reg_array(4) = 547
            Reg_array(5) = 548
            Reg_array(6) = 549

            Data_array(3) = 0
            Data_array(4) = 0
            Data_array(5) = 0
            Data_array(6) = 0

        End If

        Reg_array(7) = &H36A
        Reg_array(8) = &H36B

        err = Comm.ReadRegister(DevPM, Reg_array, Data_array)
        If err <> 0 Then Return 0

        Dim err_reg As Integer

        Dim PowerL As UShort
        Dim Power_ul As UShort
        Dim PowerMinLeftShift As UShort

        Dim PowerJustificationCode As System.UInt16

        Dim DataValueUS(2) As UShort

        Dim i As Byte

        PowerL = 0

        ' Register 0x200 is the error word; any non-zero value replaces the normal refresh below.
        err_reg = Data_array(0)

        If err_reg > 0 Then

            ' 0 is written back to 0x200 first. Only the power labels can change here; DOP, Stokes
            ' and bars keep their last values. Bit 1 wins over bit 2, and the third test can match
            ' only through bit 0 or bit 3, since bit 1 was taken first. A word such as 0x10
            ' changes no label.
            Call Comm.WriteRegister(DevPM, &H200, 0)

            If (err_reg And &H2) <> 0 Then
                SphereFR.LabelPower_mW.Text = "Overrange"
                SphereFR.LabelPower_dB.Text = "Overrange"
            ElseIf (err_reg And &H4) <> 0 Then
                SphereFR.LabelPower_mW.Text = "Underrange"
                SphereFR.LabelPower_dB.Text = "Underrange"
            ElseIf ((err_reg And &H1) Or (err_reg And &H2) Or (err_reg And &H8)) <> 0 Then
                SphereFR.LabelPower_mW.Text = "Gating active"
                SphereFR.LabelPower_dB.Text = "Gating active"
            End If

        Else



            ' Both branches build the same value: word 1 is the integer part, word 2 a fraction in
            ' steps of 1/65536, and the sum over 1000 is shown in mW. Example: 2000 and 0 give
            ' 2.000 mW and 3.01 dBm. They differ only in which registers were read.
            If PowerExtraATE = True Then

                Power_ul = Data_array(2)

                Dim PowerValue1 As Single

                PowerValue1 = CSng((Data_array(1) + Data_array(2) / 65536) / 1000)
                SphereFR.LabelPower_mW.Text = Format(CDbl(PowerValue1), "0.000") & " mW"
                SphereFR.LabelPower_dB.Text = Format(CSng((10 * System.Math.Log10(PowerValue1))), "0.00") & " dBm"

            Else
                Power_ul = Data_array(2)

                Dim PowerValue1 As Single

                PowerValue1 = CSng(Data_array(1) + Data_array(2) / &H10000) / 1000

                SphereFR.LabelPower_mW.Text = Format(CDbl(PowerValue1), "0.000") & " mW"
                SphereFR.LabelPower_dB.Text = Format(CSng((10 * System.Math.Log10(PowerValue1))), "0.00") & " dBm"

            End If

            ' The DOP word is a plain fraction of 32768, with no offset.
            SphereFR.LabelDOPValue.Text = Format(Data_array(3) / 32768, "0.000")

            Dim PowerValue(2) As UShort

            PowerValue(0) = Data_array(4)
            PowerValue(1) = Data_array(5)
            PowerValue(2) = Data_array(6)


            ' These words are taken as offset binary directly; UShort minus 0x8000 widens to
            ' Integer, so 0x4000 shows -0.500 and 0xC000 shows 0.500, the opposite of
            ' UpdateBarsFrMemory's signed reading.
            SphereFR.LabelStokes1Value.Text = String.Format("{0,6:#0.000}", (PowerValue(0) - &H8000) / &H8000)
            SphereFR.LabelStokes2Value.Text = String.Format("{0,6:#0.000}", (PowerValue(1) - &H8000) / &H8000)
            SphereFR.LabelStokes3Value.Text = String.Format("{0,6:#0.000}", (PowerValue(2) - &H8000) / &H8000)

            SphereFR.LabelPower_mW.Text = SphereFR.LabelPower_mW.Text.Replace(",", ".")
            SphereFR.LabelPower_dB.Text = SphereFR.LabelPower_dB.Text.Replace(",", ".")
            SphereFR.LabelDOPValue.Text = SphereFR.LabelDOPValue.Text.Replace(",", ".")
            SphereFR.LabelStokes1Value.Text = SphereFR.LabelStokes1Value.Text.Replace(",", ".")
            SphereFR.LabelStokes2Value.Text = SphereFR.LabelStokes2Value.Text.Replace(",", ".")
            SphereFR.LabelStokes3Value.Text = SphereFR.LabelStokes3Value.Text.Replace(",", ".")

            Dim Powerdouble(4) As Double

            ' Bar 0 is the integer power word times 65536, bar 1 the fraction word, then the three
            ' raw Stokes words.
            Powerdouble(0) = Data_array(1) * 2 ^ 16
            Powerdouble(1) = Data_array(2)
            Powerdouble(2) = PowerValue(0)
            Powerdouble(3) = PowerValue(1)
            Powerdouble(4) = PowerValue(2)


            SphereFR.PlotBars(Powerdouble)

        End If

        ' As in UpdateBarsFrMemory, a high word of 0x8000 or more overflows Integer and makes CInt
        ' throw.
        PowerSphereTest = CInt(Data_array(7) + 2 ^ 16 * Data_array(8))
        UpdateBarsFr = PowerSphereTest
    End Function

    Private Sub UpdateNormalizationLabel()

        'Wenn kein Mittelwert genommen werden kann (PointAll und GUI_Normierung = Non normalized)
        'ist also der checkbox PER disabled 
        If GUI_Normierung = 0 Then
            ' Mode 0 unchecks and disables the PER checkbox; other modes only enable it and leave
            ' its checked state alone.
            SphereFR.CheckBoxPER.Checked = False
            SphereFR.CheckBoxPER.Enabled = False
        Else
            SphereFR.CheckBoxPER.Enabled = True
        End If

        If SphereFR.CheckBoxPER.Checked = True Then

            'Bei maximaler Ausrichtung (kein Spot) Polarization exctinction ratio = infinity

            If PoincObjectSizeRad = 0 Then
                ' PoincObjectSizeRad is 0 when MeasObjectSize found no outline or its chosen
                ' points share a sphere position; the ratio below would then have a zero
                ' denominator.
                SphereFR.LabelNormalizationTitle.Text = "PER: inf."

            Else

                'PER=10*LOG10(((cos(Winkel in rad/2))²)/((sin(Winkel in rad/2))²))
                Dim PER As Single
                ' PER = 10*log10(cot²(d/4)). Example: d = 1.571 gives cot²(0.393) = 5.83, so 7.66
                ' dB. MeasObjectSize's largest possible d, π, gives 0.00 dB, so shown values never
                ' drop below 0 dB.
                PER = CSng((10.0 * Math.Log10((Math.Cos(PoincObjectSizeRad / 4.0F) ^ 2) / (Math.Sin(PoincObjectSizeRad / 4.0F) ^ 2))))
                SphereFR.LabelNormalizationTitle.Text = "PER: " & String.Format("{0,6:#0.00 dB}", PER)
                SphereFR.LabelNormalizationTitle.Text = SphereFR.LabelNormalizationTitle.Text.Replace(",", ".")
            End If

            ' Shows the size as "(d=1.57 rad)"; the closing bracket sits inside the format string
            ' as literal text.
            SphereFR.LabelNormalizationMode.Text = "      (d=" & String.Format("{0,6:#0.00 rad)}", PoincObjectSizeRad)
            SphereFR.LabelNormalizationMode.Text = SphereFR.LabelNormalizationMode.Text.Replace(",", ".")
        Else

            SphereFR.LabelNormalizationTitle.Text = "Normalization mode:"
            ' Values other than 0, 1 and 2 leave the mode label showing its previous text.
            If GUI_Normierung = 0 Then
                SphereFR.LabelNormalizationMode.Text = "Non-normalized"
            ElseIf GUI_Normierung = 1 Then
                SphereFR.LabelNormalizationMode.Text = "Standard"
            ElseIf GUI_Normierung = 2 Then
                SphereFR.LabelNormalizationMode.Text = "Exact"
            End If
        End If

    End Sub



End Class
