' Draws a zoomable oscilloscope-style view of a recorded data set into a 700×200 bitmap shown in
' PictureBox1. It plots three channels centred at 32768 and a black curve that shows power, DOP or
' the rate of change of the normalized channel vector. Records come from device memory or from a
' file through Form1. Data_Reload or the memory-block control copies them into
' LocalDataParameters. Every zoom, shift, reload and curve change ends in Data_Replot_zoom. The
' view is set by MemoryZoomLevel and MemoryDataCenter: the window spans 2^(25 - zoom) samples
' around the center, so zoom 25 minus the memory exponent shows the whole record.
Imports MathNet.Numerics
Imports System.Math

Public Class Oscilloscope

    ' Mouse handling
    Dim MouseIsMoving As Boolean = False
    Dim MouseHasMoved As Boolean = False
    Dim MouseStart As Point
    Dim MouseStartPB As Point

    ''' <summary>
    ''' Kept in screen coordinates because ControlPaint.DrawReversibleFrame draws on the screen, and
    ''' drawing the same rectangle a second time erases it.
    ''' </summary>
    Dim theRectangle As Rectangle = New Rectangle(New Point(0, 0), New Size(0, 0))
    Dim startPoint As Point
    Dim endPoint As Point
    Dim XStart As Integer
    Dim YStart As Integer
    Dim XStop As Integer
    Dim YStop As Integer

    ' Create a image object containing a 700*200 pixels
    Dim output As New Bitmap(700, 200)
    ' Create a graphics object from the image object supporting
    ' programming elements on the image:
    Dim gfx As Graphics = Graphics.FromImage(output)

    ''' <summary>
    ''' The record being plotted; every reload replaces it with Form1's current file or memory
    ''' parameters, and all plotting reads from it.
    ''' </summary>
    Public LocalDataParameters As FileParams = New FileParams

    ''' <summary>
    ''' Center sample index of the visible window, which reaches 2^(24 - MemoryZoomLevel) samples to
    ''' each side.
    ''' </summary>
    Public MemoryDataCenter As Integer
    ''' <summary>
    ''' Ranges from 25 minus the memory exponent, which shows the whole record, up to 20, where the
    ''' window is 32 samples wide.
    ''' </summary>
    Public MemoryZoomLevel As Integer

    ' Array to store the grid labels as strings
    Dim GridArray(0 To 40) As String, GridArrayNs(0 To 40) As Single

    ' Declare the Pens
    Dim PenPower As New Pen(Color.Black, 2)
    Dim PenStokes1 As New Pen(Color.Red, 2)
    Dim PenStokes2 As New Pen(Color.Blue, 2)
    Dim PenStokes3 As New Pen(Color.Green, 2)

    Private Sub Oscilloscope_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MaximizeBox = False
        PictureBox1.Image = output
        PictureBox1.BackColor = Color.White
        ' Fill in the array of strings for the grid with the
        ' appropriate numbers:
        GridArray(0) = "50000 s"
        GridArray(1) = "40000 s"
        GridArray(2) = "20000 s"
        GridArray(3) = "10000 s"
        GridArray(4) = "5000 s"
        GridArray(5) = "2000 s"
        GridArray(6) = "1000 s"
        GridArray(7) = "500 s"
        GridArray(8) = "200 s"
        GridArray(9) = "100 s"
        GridArray(10) = "50 s"
        GridArray(11) = "40 s"
        GridArray(12) = "20 s"
        GridArray(13) = "10 s"
        GridArray(14) = "5 s"
        GridArray(15) = "2 s"
        GridArray(16) = "1 s"
        GridArray(17) = "500 ms"
        GridArray(18) = "200 ms"
        GridArray(19) = "100 ms"
        GridArray(20) = "50 ms"
        GridArray(21) = "40 ms"
        GridArray(22) = "20 ms"
        GridArray(23) = "10 ms"
        GridArray(24) = "5 ms"
        GridArray(25) = "2 ms"
        GridArray(26) = "1 ms"
        GridArray(27) = "500 µs"
        GridArray(28) = "200 µs"
        GridArray(29) = "100 µs"
        GridArray(30) = "50 µs"
        GridArray(31) = "40 µs"
        GridArray(32) = "20 µs"
        GridArray(33) = "10 µs"
        GridArray(34) = "5 µs"
        GridArray(35) = "2 µs"
        GridArray(36) = "1 µs"
        GridArray(37) = "500 ns"
        GridArray(38) = "200 ns"
        GridArray(39) = "100 ns"
        GridArray(40) = "50 ns"

        ' Holds the same divisions as GridArray in nanoseconds, index for index, and is used to
        ' space the vertical grid lines.
        GridArrayNs(0) = 5 * 10 ^ 13
        GridArrayNs(1) = 4 * 10 ^ 13
        GridArrayNs(2) = 2 * 10 ^ 13
        GridArrayNs(3) = (10 ^ 13)
        GridArrayNs(4) = 5 * 10 ^ 12
        GridArrayNs(5) = 2 * 10 ^ 12
        GridArrayNs(6) = (10 ^ 12)
        GridArrayNs(7) = 5 * 10 ^ 11
        GridArrayNs(8) = 2 * 10 ^ 11
        GridArrayNs(9) = (10 ^ 11)
        GridArrayNs(10) = 5 * 10 ^ 10
        GridArrayNs(11) = 4 * 10 ^ 10
        GridArrayNs(12) = 2 * 10 ^ 10
        GridArrayNs(13) = (10 ^ 10)
        GridArrayNs(14) = 5 * (10 ^ 9)
        GridArrayNs(15) = 2 * (10 ^ 9)
        GridArrayNs(16) = (10 ^ 9)
        GridArrayNs(17) = 500000000
        GridArrayNs(18) = 200000000
        GridArrayNs(19) = 100000000
        GridArrayNs(20) = 50000000
        GridArrayNs(21) = 40000000
        GridArrayNs(22) = 20000000
        GridArrayNs(23) = 10000000
        GridArrayNs(24) = 5000000
        GridArrayNs(25) = 2000000
        GridArrayNs(26) = 1000000
        GridArrayNs(27) = 500000
        GridArrayNs(28) = 200000
        GridArrayNs(29) = 100000
        GridArrayNs(30) = 50000
        GridArrayNs(31) = 40000
        GridArrayNs(32) = 20000
        GridArrayNs(33) = 10000
        GridArrayNs(34) = 5000
        GridArrayNs(35) = 2000
        GridArrayNs(36) = 1000
        GridArrayNs(37) = 500
        GridArrayNs(38) = 200
        GridArrayNs(39) = 100
        GridArrayNs(40) = 50

        ' Ensure correct start of scope
        MemoryZoomLevel = 25 - Form1.LastMeasMemoryExponent
        ' Starts fully zoomed out: with exponent 20 this gives zoom 5 and center 524288, so the
        ' window covers indices 0 to 1048575.
        MemoryDataCenter = (2 ^ Form1.LastMeasMemoryExponent) / 2

        ' Changing the index raises SelectedIndexChanged, which replots unless Form1 reports SDRAM
        ' activity.
        ComboBoxBlackCurve.SelectedIndex = 0
    End Sub

    Private Sub Oscilloscope_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is cancelled and turned into a hide, so the form keeps its view state;
        ' other close reasons proceed.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Form1.OscilloscopeIsShown = False
            Me.Hide()
            Form1.Activate()
        End If
    End Sub

    Private Sub Oscilloscope_MouseDown(sender As Object, e As MouseEventArgs)
        If MouseIsMoving = False Then
            XStart = e.X
            YStart = e.Y
            ' Converted to screen coordinates to match the reversible frame.
            startPoint = PictureBox1.PointToScreen(New Point(e.X, e.Y))
            MouseIsMoving = True
        End If
    End Sub

    Private Sub Oscilloscope_MouseMove(sender As Object, e As MouseEventArgs)
        If MouseIsMoving = True Then
            If MouseHasMoved = True Then
                ' Redrawing the previous frame erases it before the new one is drawn.
                ControlPaint.DrawReversibleFrame(theRectangle, Me.BackColor, FrameStyle.Dashed)
            End If
            MouseHasMoved = True
            endPoint = PictureBox1.PointToScreen(New Point(e.X, e.Y))
            theRectangle = New Rectangle(startPoint.X, startPoint.Y, endPoint.X - startPoint.X, endPoint.Y - startPoint.Y)
            ControlPaint.DrawReversibleFrame(theRectangle, Me.BackColor, FrameStyle.Dashed)
        End If

    End Sub

    Private Sub Oscilloscope_MouseUp(sender As Object, e As MouseEventArgs)
        If MouseHasMoved = True Then ControlPaint.DrawReversibleFrame(theRectangle, Me.BackColor, FrameStyle.Dashed)
        MouseIsMoving = False
        MouseHasMoved = False

        ' The stop point is the press point in picture-box coordinates plus the drag distance
        ' measured on screen, floored at 0.
        XStop = Max(0, XStart + endPoint.X - startPoint.X)
        YStop = Max(0, YStart + endPoint.Y - startPoint.Y)
    End Sub

    ''' <summary>
    ''' Redraws the whole bitmap for the current window. It picks a sample step and fills the black
    ''' curve with values from 0 to -1. It draws each channel as segments between consecutive
    ''' sampled indices, then adds the horizontal and time grid lines.
    ''' </summary>
    Public Function Data_Replot_zoom()

        Dim punkt_alt As Point
        Dim punkt_neu As Point

        Me.Cursor = Cursors.WaitCursor

        ' Sized for the full record, but only indices on the sampled step are written and read.
        Dim ArrayPowerDOP(0 To LocalDataParameters.DataMaxIndex) As Single

        gfx.FillRectangle(Brushes.White, New Rectangle(New Point(0, 0), New Size(700, 200)))

        ' Example: zoom 10 and center 524288 give start 507904 and stop 540671. The step is then
        ' max(1, 32767/32768), which rounds to 1. A full view of 2^20 samples gives step 32, so
        ' about 32768 segments are drawn at most.
        Dim IndexStart As Integer = Max(0, MemoryDataCenter - 2 ^ (24 - MemoryZoomLevel))
        Dim IndexStop As Integer = Min(LocalDataParameters.DataMaxIndex + 1, MemoryDataCenter + 2 ^ (24 - MemoryZoomLevel)) - 1
        Dim IndexDelta As Integer = 0
        IndexDelta = Max(1, (IndexStop - IndexStart) / 2 ^ 15)

        If ComboBoxBlackCurve.SelectedIndex = 0 Then
            If LocalDataParameters.Data1PowerDOP = 0 Then
                ' Starting at 1 means an all-zero window divides by 1 rather than 0.
                Dim DataMaxPower As Int32 = 1
                For n As Int32 = IndexStart To IndexStop Step IndexDelta
                    If LocalDataParameters.Data1(n) > DataMaxPower Then DataMaxPower = LocalDataParameters.Data1(n)
                Next
                For n As Int32 = IndexStart To IndexStop Step IndexDelta
                    ' Negated so that the mapping y = v*200 + 199 puts the maximum (-1) at the top
                    ' edge and zero on the bottom row.
                    ArrayPowerDOP(n) = -LocalDataParameters.Data1(n) / DataMaxPower
                Next
                ' The label gives the full-scale value: the raw maximum divided by 1000 and by
                ' 2^PowerLeftShift, in mW.
                LabelPower.Text = "Power / " & Format(DataMaxPower / 1000 / 2 ^ LocalDataParameters.PowerLeftShift, " 0.000") & " mW"
            Else
                For n As Int32 = IndexStart To IndexStop Step IndexDelta
                    ' Fixed scale instead of a maximum: a raw value of 65536 would map to -1, the
                    ' top edge.
                    ArrayPowerDOP(n) = -LocalDataParameters.Data1(n) / 65536
                Next
                LabelPower.Text = "DOP / 2"
            End If
        Else
            Dim ArraySpeed(0 To LocalDataParameters.DataMaxIndex) As Single
            Dim DataMaxSpeed As Single = 0

            ' Stops one step early because each point is compared with the next sampled point.
            For N As Int32 = IndexStart To IndexStop - IndexDelta Step IndexDelta
                Dim Sx As Double = LocalDataParameters.Data2(N) - 32768
                Dim Sy As Double = LocalDataParameters.Data3(N) - 32768
                Dim Sz As Double = LocalDataParameters.Data4(N) - 32768
                Dim L As Double = Sqrt(Sx ^ 2 + Sy ^ 2 + Sz ^ 2)
                Sx = Sx / L
                Sy = Sy / L
                Sz = Sz / L

                Dim Tx As Double = LocalDataParameters.Data2(N + IndexDelta) - 32768
                Dim Ty As Double = LocalDataParameters.Data3(N + IndexDelta) - 32768
                Dim Tz As Double = LocalDataParameters.Data4(N + IndexDelta) - 32768
                Dim LT As Double = Sqrt(Tx ^ 2 + Ty ^ 2 + Tz ^ 2)
                Tx = Tx / LT
                Ty = Ty / LT
                Tz = Tz / LT

                Dim vDirection(0 To 2) As Double
                vDirection(0) = Sx - Tx
                vDirection(1) = Sy - Ty
                vDirection(2) = Sz - Tz

                Dim vLength As Double = Math.Sqrt(vDirection(0) ^ 2 + vDirection(1) ^ 2 + vDirection(2) ^ 2)

                ' For unit vectors, the chord length c between them gives the angle 2·asin(c/2).
                ' For example, orthogonal vectors give c = √2 and an angle of π/2.
                Dim vAngle As Double = 2 * Math.Asin(vLength / 2)

                ' Divides by the time between the two samples, taken as 10 ns × 2^ATE per raw
                ' sample times the step; ATE 0 with step 32 gives 320 ns.
                ArraySpeed(N) = vAngle / (10 ^ -8 * 2 ^ LocalDataParameters.ATE * IndexDelta)
                If ArraySpeed(N) > DataMaxSpeed Then
                    DataMaxSpeed = ArraySpeed(N)
                End If
            Next

            ' The loop never fills the last grid point, so it repeats the previous speed.
            Dim IndexLast As Integer = IndexStart + ((IndexStop - IndexStart) \ IndexDelta) * IndexDelta
            ' Example: start 0, stop 100 and step 32 give IndexLast 96. The loop filled 0, 32 and
            ' 64, so 96 takes the speed at 64.
            ArraySpeed(IndexLast) = ArraySpeed(IndexLast - IndexDelta)
            For n As Int32 = IndexStart To IndexStop Step IndexDelta
                ' A constant SOP has no speed at all; its curve stays at the bottom.
                If DataMaxSpeed > 0 Then ArrayPowerDOP(n) = -ArraySpeed(n) / DataMaxSpeed
            Next

            ' Above 10000 rad/s the label switches to krad/s.
            If DataMaxSpeed > 10000 Then
                LabelPower.Text = "Speed /" & Format(DataMaxSpeed / 1000, " 0.00") & " krad/s"
            Else
                LabelPower.Text = "Speed /" & Format(DataMaxSpeed, " 0.00") & " rad/s"
            End If
        End If
        ' Keeps the label's right edge at x 726 whatever its text length.
        LabelPower.Location = New Point(726 - LabelPower.Size.Width, LabelPower.Location.Y)

        ' Example: zoom 5 and ATE 0 give entry 25, "2 ms". Each zoom-in step moves one entry finer
        ' and each ATE step one entry coarser.
        LabelSpan.Text = "Grid: " & GridArray(Max(0, 20 + MemoryZoomLevel - LocalDataParameters.ATE)) & "/Div"

        For n As Int32 = IndexStart To IndexStop - IndexDelta Step IndexDelta

            ' Scales the sample offset within the window onto 0..700 with floating division, then
            ' rounds to Int32.
            Dim XIndex1 As Int32 = (n - IndexStart) / (IndexStop - IndexStart) * 700
            Dim XIndex2 As Int32 = (n - IndexStart + IndexDelta) / (IndexStop - IndexStart) * 700

            ' Channel values map so that 32768 lands on y 100 and 0 lands on y 200, clamped to
            ' 198; the maximum lands near the top.
            punkt_alt = New Point(XIndex1, Min(198, Max(0, -(LocalDataParameters.Data2(n) - 32768) / 65536 * 200 + 100)))
            punkt_neu = New Point(XIndex2, Min(198, Max(0, -(LocalDataParameters.Data2(n + IndexDelta) - 32768) / 65536 * 200 + 100)))
            gfx.DrawLine(PenStokes1, punkt_alt, punkt_neu)

            punkt_alt = New Point(XIndex1, Min(198, Max(0, -(LocalDataParameters.Data3(n) - 32768) / 65536 * 200 + 100)))
            punkt_neu = New Point(XIndex2, Min(198, Max(0, -(LocalDataParameters.Data3(n + IndexDelta) - 32768) / 65536 * 200 + 100)))
            gfx.DrawLine(PenStokes2, punkt_alt, punkt_neu)

            punkt_alt = New Point(XIndex1, Min(198, Max(0, -(LocalDataParameters.Data4(n) - 32768) / 65536 * 200 + 100)))
            punkt_neu = New Point(XIndex2, Min(198, Max(0, -(LocalDataParameters.Data4(n + IndexDelta) - 32768) / 65536 * 200 + 100)))
            gfx.DrawLine(PenStokes3, punkt_alt, punkt_neu)

            ' The black curve's 0..-1 values map from the bottom row (199, clamped to 198) up to
            ' the top.
            punkt_alt = New Point(XIndex1, Min(198, Max(0, ArrayPowerDOP(n) * 200 + 199)))
            punkt_neu = New Point(XIndex2, Min(198, Max(0, ArrayPowerDOP(n + IndexDelta) * 200 + 199)))
            gfx.DrawLine(PenPower, punkt_alt, punkt_neu)

        Next

        ' Reference lines at the center and at the quarter heights.
        gfx.DrawLine(Pens.Gray, New Point(0, 100), New Point(700, 100))
        gfx.DrawLine(Pens.Gray, New Point(0, 50), New Point(700, 50))
        gfx.DrawLine(Pens.Gray, New Point(0, 150), New Point(700, 150))

        ' Next, find gridline locations right and left of time zero on the plot:
        ' Range displayed in one division:
        Dim DivisionRange As Double = 10 * (2 ^ LocalDataParameters.ATE) * 1024 * 2 ^ (15 - MemoryZoomLevel)
        Dim GridPointer As Int32 = 1  ' Correspond to 1 division
        ' Calculates number of pixels for one division (horizonatlly)
        Dim DeltaPixel As Int32 = GridArrayNs(Max(0, 20 + MemoryZoomLevel - LocalDataParameters.ATE)) * 700 / DivisionRange
        Dim gRight As Int32 = 0
        ' Indicate the location of time zero (t = 0) with vertical,
        ' black, axis:
        gfx.DrawLine(Pens.Black, New Point(350, 0), New Point(350, 200))
        ' Finds pixels for nth gridline to the right:
        While DeltaPixel < 350
            ' Steps to the first multiple of the division width at or beyond x 350; with width 134
            ' this ends at 402.
            GridPointer += 1
            DeltaPixel = GridPointer * GridArrayNs(Max(0, 20 + MemoryZoomLevel - LocalDataParameters.ATE)) * 700 / DivisionRange
        End While
        ' Sets gRight as the x coordinate to the right far enough
        ' away from zero time axis:
        gRight = DeltaPixel - 350

        ' Then draw the gridlines:
        GridPointer = 0
        ' Lines fall at multiples of the width shifted left by gRight, so one lands on the zero
        ' axis at 350. With width 134 and gRight 52 they land at 82, 216, 350, 484 and 618.
        While DeltaPixel - gRight < 700
            If DeltaPixel - gRight > 0 Then gfx.DrawLine(Pens.Gray, New Point(DeltaPixel - gRight, 0), New Point(DeltaPixel - gRight, 200))
            GridPointer += 1
            DeltaPixel = GridPointer * GridArrayNs(Max(0, 20 + MemoryZoomLevel - LocalDataParameters.ATE)) * 700 / DivisionRange
        End While

        ' Display to the Picture Box:
        PictureBox1.Image = output

        Me.Cursor = Cursors.Default

    End Function

    '-----------------
    '-----------------
    Private Sub Button_Save_Data_Grid_Click(sender As Object, e As EventArgs) Handles Button_Save_Data_Grid.Click

        ' The status counter reads 000 until a save goes through, then 001.
        Form1.Label_CurFile.Text = Format(0, "000") & " Files saved."

        Dim mydia As New System.Windows.Forms.SaveFileDialog
        If Form1.ComboBoxBinary.SelectedIndex = 0 Then
            mydia.Filter = "Binary Files (*.bin)|*.bin"
        Else
            mydia.Filter = "Text Files (*.txt)|*.txt"
        End If
        mydia.Title = "Save Data As"
        If mydia.ShowDialog() = System.Windows.Forms.DialogResult.OK And mydia.FileName.Length > 0 Then

            ' The path goes through Form1.System_Filename before Form1.FileIO saves either the
            ' memory record or the file record, depending on the radio buttons.
            Form1.System_Filename = mydia.FileName
            If RadioButtonMemory.Checked Then
                Form1.FileIO.SaveData(Form1.CurrentMemoryParameters)
            Else
                Form1.FileIO.SaveData(Form1.CurrentFileParametersFile)
            End If
            Form1.Label_CurFile.Text = Format(1, "000") & " Files saved."

        End If

    End Sub

    Private Sub ComboBoxBlackCurve_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxBlackCurve.SelectedIndexChanged
        ' No replot while Form1 reports GUI_SDRAM_IsActive.
        If Form1.GUI_SDRAM_IsActive = False Then
            Data_Replot_zoom()
        End If
    End Sub

    ''' <summary>
    ''' If the file radio is off and no device is connected, LocalDataParameters stays as it is, and
    ''' only the view is reset to the full record.
    ''' </summary>
    Private Sub Data_Reload()
        If RadioButtonFile.Checked Then
            Form1.Daten_laden_FromFile()
            LocalDataParameters = Form1.CurrentFileParametersFile
        ElseIf Form1.DevPM.IsConnectedByUSB Or Form1.DevPM.IsConnectedByLAN Then
            Form1.Daten_laden_ts(CInt(NumericUpDown_MemoryBlock.Value) - 1)
            LocalDataParameters = Form1.CurrentMemoryParameters
        End If
        MemoryZoomLevel = 25 - LocalDataParameters.MemoryExponent
        MemoryDataCenter = 2 ^ (LocalDataParameters.MemoryExponent - 1)
        Data_Replot_zoom()
    End Sub

    Private Sub ButtonZoomOut_Click(sender As Object, e As EventArgs) Handles ButtonZoomOut.Click
        ' The lower bound uses Form1.LastMeasMemoryExponent, not the exponent of the loaded
        ' record.
        If MemoryZoomLevel > 25 - Form1.LastMeasMemoryExponent Then
            MemoryZoomLevel -= 1
            Data_Replot_zoom()
        End If

    End Sub

    Private Sub ButtonZoomIn_Click(sender As Object, e As EventArgs) Handles ButtonZoomIn.Click
        ' At zoom 20 the window keeps 16 samples on each side.
        If MemoryZoomLevel < 20 Then
            MemoryZoomLevel += 1
            Data_Replot_zoom()
        End If
    End Sub

    Private Sub ButtonZoomFit_Click(sender As Object, e As EventArgs) Handles ButtonZoomFit.Click
        Data_Reload()
    End Sub

    Private Sub ButtonShiftLeft_Click(sender As Object, e As EventArgs) Handles ButtonShiftLeft.Click
        ' The shift is 2^(22 - zoom), an eighth of the window. The clamp keeps the center at least
        ' one half-width from 0, so IndexStart never drops below 0. At zoom 10 the step is 4096
        ' and the minimum is 16384.
        MemoryDataCenter -= 2 ^ (22 - MemoryZoomLevel)
        MemoryDataCenter = Max(MemoryDataCenter, 2 ^ (24 - MemoryZoomLevel))
        Data_Replot_zoom()
    End Sub

    Private Sub ButtonShiftRight_Click(sender As Object, e As EventArgs) Handles ButtonShiftRight.Click
        MemoryDataCenter += 2 ^ (22 - MemoryZoomLevel)
        ' The upper clamp keeps the window inside 2^MemoryExponent samples. Fully zoomed out, both
        ' bounds equal 2^(e-1), so the center cannot move.
        MemoryDataCenter = Min(MemoryDataCenter, 2 ^ (LocalDataParameters.MemoryExponent) - 2 ^ (24 - MemoryZoomLevel))
        Data_Replot_zoom()
    End Sub

    Private Sub NumericUpDown_MemoryBlock_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_MemoryBlock.ValueChanged
        If NumericUpDown_MemoryBlock.Enabled = True And Form1.GUI_SDRAM_IsActive = False Then
            Form1.Daten_laden_ts(CInt(NumericUpDown_MemoryBlock.Value) - 1)
            LocalDataParameters = Form1.CurrentMemoryParameters
            ' Keeps the current center but clamps the zoom into the range valid for the new block.
            MemoryZoomLevel = Min(MemoryZoomLevel, 20)
            MemoryZoomLevel = Max(MemoryZoomLevel, 25 - Form1.CurrentMemoryParameters.MemoryExponent)
            Data_Replot_zoom()
        End If
    End Sub

    ''' <summary>
    ''' Only stores the chosen path and checks the file radio; loading happens in Data_Reload.
    ''' CheckFileExists False lets a name that does not exist through.
    ''' </summary>
    Private Sub SelectFile()
        Dim DialogOpen2 = New OpenFileDialog()
        With DialogOpen2
            .CheckFileExists = False
            .CheckPathExists = True
            .AddExtension = True
            .FilterIndex = 1
            If Form1.ComboBoxBinary.SelectedIndex = 0 Then
                .Filter = "Binary Files (*.bin)|*.bin|Text Files (*.txt)|*.txt"
            Else
                .Filter = "Text Files (*.txt)|*.txt|Binary Files (*.bin)|*.bin"
            End If
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK And .FileName.Length > 0 Then
                Form1.System_Filename = .FileName
                RadioButtonFile.Checked = True
            End If
        End With
    End Sub

    Private Sub Button_Load_Data_Click(sender As Object, e As EventArgs) Handles Button_Load_Data.Click
        ' The file radio's own handler would open a second dialog and load the file once more.
        RemoveHandler RadioButtonFile.CheckedChanged, AddressOf RadioButtonFile_CheckedChanged
        SelectFile()
        AddHandler RadioButtonFile.CheckedChanged, AddressOf RadioButtonFile_CheckedChanged
        ' Data_Reload then loads the file, or device memory if the dialog was cancelled and a
        ' device is connected.
        If RadioButtonFile.Checked Then NumericUpDown_MemoryBlock.Enabled = False
        Data_Reload()
    End Sub

    Private Sub RadioButtonMemory_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonMemory.CheckedChanged
        ' The handle check keeps changes during form setup from reloading data.
        If Me.IsHandleCreated Then
            If RadioButtonMemory.Checked Then
                Data_Reload()
                Button_Save_Data_Grid.Enabled = True
                NumericUpDown_MemoryBlock.Enabled = True
            End If
        End If
    End Sub

    Private Sub RadioButtonFile_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonFile.CheckedChanged
        If Me.IsHandleCreated Then
            If RadioButtonFile.Checked Then
                NumericUpDown_MemoryBlock.Enabled = False
                SelectFile()
                Data_Reload()
                NumericUpDown_MemoryBlock.Enabled = False
            End If
        Else
            ' Before the handle exists, any change re-enables the memory-block selector.
            NumericUpDown_MemoryBlock.Enabled = True
        End If
    End Sub

End Class
