Imports MathNet.Numerics.LinearAlgebra.Single

''' <summary>
''' The Poincaré sphere window. Form1's timer paints the SOP traces into <c>output</c> (tiles from
''' the device, or the samples of a file) and fills the labels; this form draws the sphere for the
''' display orientation GMat, chooses live, memory or file view, and starts recalibration,
''' rotate-to-centre, pause, auto-clear and power averaging.
''' Screen coordinates of a Stokes vector s: g = GMat·(-S2, -S1, -S3), x = -g(1), y = g(0), and the
''' front half (toward the viewer) is g(2) &lt;= 0, as the timer plots file samples.
''' </summary>
Public Class SphereFR
    Public GMat As DenseMatrix = DenseMatrix.CreateIdentity(3)
    Public NewG As Boolean = True
    Public IsPaused As Boolean = False
    Public radius As Integer = 300
    Public osx As Integer = 320
    Public osy As Integer = 320
    Public ToCenter As Integer = 0
    Public output As New Bitmap(640, 640, Imaging.PixelFormat.Format32bppArgb)
    Public overlay As New Bitmap(640, 640, Imaging.PixelFormat.Format32bppArgb)

    ''' <summary>Screen from display space: x = -g(1), y = g(0), z (toward the viewer) = -g(2).</summary>
    Private Shared ReadOnly ScreenFromDisplay As DenseMatrix = DenseMatrix.OfArray(New Single(,) {{0, -1, 0}, {1, 0, 0}, {0, 0, -1}})

    Private Function ToScreen(ByVal S1 As Single, ByVal S2 As Single, ByVal S3 As Single) As MathNet.Numerics.LinearAlgebra.Vector(Of Single)
        Return ScreenFromDisplay * (GMat * DenseVector.OfArray(New Single() {-S2, -S1, -S3}))
    End Function

    ''' <summary>Clears the traces and draws the sphere outline, its three great circles and axes.</summary>
    Public Sub RedrawSphere()
        Using g As Graphics = Graphics.FromImage(output)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawEllipse(Pens.Black, osx - radius, osy - radius, 2 * radius, 2 * radius)
            For Axis As Integer = 0 To 2
                Dim Last As PointF = Nothing
                Dim LastFront As Boolean = False
                For Step_ As Integer = 0 To 360 Step 3
                    Dim a As Double = Step_ * Math.PI / 180
                    Dim c As Single = CSng(Math.Cos(a)), s As Single = CSng(Math.Sin(a))
                    Dim p As MathNet.Numerics.LinearAlgebra.Vector(Of Single) = If(Axis = 0, ToScreen(0, c, s), If(Axis = 1, ToScreen(c, 0, s), ToScreen(c, s, 0)))
                    Dim Here As New PointF(osx + p(0) * radius, osy + p(1) * radius)
                    Dim Front As Boolean = p(2) >= 0
                    If Step_ > 0 Then g.DrawLine(If(Front And LastFront, Pens.Gray, Pens.Gainsboro), Last, Here)
                    Last = Here
                    LastFront = Front
                Next
            Next
            Dim Names() As String = {"S1", "S2", "S3"}
            For Axis As Integer = 0 To 2
                Dim p As MathNet.Numerics.LinearAlgebra.Vector(Of Single) = ToScreen(If(Axis = 0, 1, 0), If(Axis = 1, 1, 0), If(Axis = 2, 1, 0))
                g.DrawString(Names(Axis), Font, If(p(2) >= 0, Brushes.Black, Brushes.Silver), osx + p(0) * (radius + 10) - 8, osy + p(1) * (radius + 10) - 6)
            Next
        End Using
        Using g As Graphics = Graphics.FromImage(overlay)
            g.Clear(Color.Transparent)
        End Using
    End Sub

    ''' <summary>Shows output with the overlay on top.</summary>
    Public Sub DisplayUpdate()
        Dim Shown As New Bitmap(output)
        Using g As Graphics = Graphics.FromImage(Shown)
            g.DrawImage(overlay, 0, 0)
        End Using
        Dim Old As Image = PictureBoxSphere.Image
        PictureBoxSphere.Image = Shown
        If Old IsNot Nothing Then Old.Dispose()
    End Sub

    ''' <summary>
    ''' Turns the view so that the screen point that the rotation by th about the screen axis
    ''' (x, y, 0) brings from the centre comes back to the centre, and redraws.
    ''' </summary>
    Public Sub RotToCenter(ByVal x As Single, ByVal y As Single, ByVal th As Single)
        Dim n As Single = CSng(Math.Sqrt(x * x + y * y))
        If n = 0 Then Exit Sub
        x /= n
        y /= n
        Dim c As Single = CSng(Math.Cos(-th)), s As Single = CSng(Math.Sin(-th))
        ' Rodrigues' rotation about the unit axis (x, y, 0) by -th, in screen space.
        Dim R As DenseMatrix = DenseMatrix.OfArray(New Single(,) {
            {c + x * x * (1 - c), x * y * (1 - c), y * s},
            {x * y * (1 - c), c + y * y * (1 - c), -x * s},
            {-y * s, x * s, c}})
        GMat = DenseMatrix.OfMatrix(ScreenFromDisplay.Transpose() * R * ScreenFromDisplay * GMat)
        NewG = True
    End Sub

    ''' <summary>
    ''' Bars for power and S1..S3: values(0) is the integer µW times 65536, values(1) the fraction in
    ''' 1/65536 µW, values(2..4) the Stokes words (32768 = 0, 65536 = 1).
    ''' </summary>
    Public Sub PlotBars(ByVal values() As Double)
        Dim Plot As New Bitmap(Math.Max(1, PictureBoxBars.Width), Math.Max(1, PictureBoxBars.Height))
        Dim PowerdBm As Double = 10 * Math.Log10(Math.Max(0.000001, (values(0) + values(1)) / 65536 / 1000))
        Dim Level() As Double = {(PowerdBm + 60) / 70, (values(2) - 32768) / 32768, (values(3) - 32768) / 32768, (values(4) - 32768) / 32768}
        Dim Names() As String = {"P", "S1", "S2", "S3"}
        Dim BarColors() As Brush = {Brushes.Black, Brushes.Red, Brushes.Blue, Brushes.Green}
        Dim Width As Integer = Plot.Width \ 4, Middle As Integer = (Plot.Height - 15) \ 2
        Using g As Graphics = Graphics.FromImage(Plot)
            g.Clear(Color.White)
            For i As Integer = 0 To 3
                Dim v As Double = Math.Max(-1, Math.Min(1, Level(i)))
                Dim h As Integer = CInt(Math.Abs(v) * Middle)
                Dim Top As Integer = If(i = 0, 2 * Middle - CInt(Math.Max(0, v) * 2 * Middle), If(v >= 0, Middle - h, Middle))
                g.FillRectangle(BarColors(i), i * Width + 8, Top, Width - 16, If(i = 0, 2 * Middle - Top, h))
                g.DrawString(Names(i), Font, Brushes.Black, i * Width + Width \ 2 - 8, 2 * Middle + 1)
            Next
            g.DrawLine(Pens.Gray, Width, Middle, Plot.Width, Middle)
        End Using
        Dim Old As Image = PictureBoxBars.Image
        PictureBoxBars.Image = Plot
        If Old IsNot Nothing Then Old.Dispose()
    End Sub

    Private Sub RadioButtonSource_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonLive.CheckedChanged, RadioButtonMemory.CheckedChanged, RadioButtonFile.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        Form1.SphereLive = RadioButtonLive.Checked
        Form1.SphereFile = RadioButtonFile.Checked
        If Not RadioButtonFile.Checked And (Form1.DevPM.IsConnectedByLAN Or Form1.DevPM.IsConnectedByUSB) Then
            ' Register 698 chooses what the device draws: 0 the live SOP, 1 the recorded memory.
            Form1.Comm.WriteRegister(Form1.DevPM, 698, If(RadioButtonLive.Checked, 0, 1))
        End If
        NewG = True
    End Sub

    Private Sub ButtonLoadFile_Click(sender As Object, e As EventArgs) Handles ButtonLoadFile.Click
        Dim Dialog As New OpenFileDialog With {.Filter = "Data files (*.bin;*.txt)|*.bin;*.txt"}
        If Dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        Form1.System_Filename = Dialog.FileName
        RadioButtonFile.Checked = True
        Form1.SphereFile = True
        NewG = True
    End Sub

    Private Sub Button_Recal_Click(sender As Object, e As EventArgs) Handles Button_Recal_Horizontal.Click, Button_Recal_Linear.Click, Button_Recal_Reset.Click, Button_Recal_Vertical.Click
        ' The timer's recalibration modes: 1 to S1, 2 to the linear equator, 3 reset, 4 to -S1.
        If sender Is Button_Recal_Horizontal Then Form1.Recal_Rotation = 1
        If sender Is Button_Recal_Linear Then Form1.Recal_Rotation = 2
        If sender Is Button_Recal_Reset Then Form1.Recal_Rotation = 3
        If sender Is Button_Recal_Vertical Then Form1.Recal_Rotation = 4
    End Sub

    Private Sub ButtonToCenter_Click(sender As Object, e As EventArgs) Handles ButtonToCenter.Click
        ToCenter = 1
    End Sub

    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
        NewG = True
    End Sub

    Private Sub CheckBoxPause_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPause.CheckedChanged
        IsPaused = CheckBoxPause.Checked
    End Sub

    Private Sub NumericUpDownPowerAveraging_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownPowerAveraging.ValueChanged
        Form1.GUI_PowerExtraATE = NumericUpDownPowerAveraging.Value
    End Sub

    Private Sub SphereFR_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Form1.CloseSphereFr()
        End If
    End Sub
End Class
