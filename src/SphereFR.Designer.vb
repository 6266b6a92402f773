<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SphereFR
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBoxSphere = New System.Windows.Forms.PictureBox()
        Me.RadioButtonLive = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMemory = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFile = New System.Windows.Forms.RadioButton()
        Me.ButtonLoadFile = New System.Windows.Forms.Button()
        Me.LabelTitle0 = New System.Windows.Forms.Label()
        Me.LabelPower_mW = New System.Windows.Forms.Label()
        Me.LabelTitle1 = New System.Windows.Forms.Label()
        Me.LabelPower_dB = New System.Windows.Forms.Label()
        Me.LabelTitle2 = New System.Windows.Forms.Label()
        Me.LabelDOPValue = New System.Windows.Forms.Label()
        Me.LabelTitle3 = New System.Windows.Forms.Label()
        Me.LabelStokes1Value = New System.Windows.Forms.Label()
        Me.LabelTitle4 = New System.Windows.Forms.Label()
        Me.LabelStokes2Value = New System.Windows.Forms.Label()
        Me.LabelTitle5 = New System.Windows.Forms.Label()
        Me.LabelStokes3Value = New System.Windows.Forms.Label()
        Me.LabelNormalizationTitle = New System.Windows.Forms.Label()
        Me.LabelNormalizationMode = New System.Windows.Forms.Label()
        Me.PictureBoxBars = New System.Windows.Forms.PictureBox()
        Me.LabelObjectSize = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxPER = New System.Windows.Forms.CheckBox()
        Me.ButtonToCenter = New System.Windows.Forms.Button()
        Me.CheckBoxPause = New System.Windows.Forms.CheckBox()
        Me.ButtonClear = New System.Windows.Forms.Button()
        Me.LabelAutoClear = New System.Windows.Forms.Label()
        Me.NumericUpDownAutoClear = New System.Windows.Forms.NumericUpDown()
        Me.LabelPowerAveraging = New System.Windows.Forms.Label()
        Me.NumericUpDownPowerAveraging = New System.Windows.Forms.NumericUpDown()
        Me.LabelRecal = New System.Windows.Forms.Label()
        Me.Button_Recal_Horizontal = New System.Windows.Forms.Button()
        Me.Button_Recal_Vertical = New System.Windows.Forms.Button()
        Me.Button_Recal_Linear = New System.Windows.Forms.Button()
        Me.Button_Recal_Reset = New System.Windows.Forms.Button()
        Me.LabelLoading = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PictureBoxSphere
        '
        Me.PictureBoxSphere.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxSphere.Size = New System.Drawing.Size(640, 640)
        Me.PictureBoxSphere.BackColor = System.Drawing.Color.White
        Me.PictureBoxSphere.Name = "PictureBoxSphere"
        '
        'RadioButtonLive
        '
        Me.RadioButtonLive.Location = New System.Drawing.Point(650, 10)
        Me.RadioButtonLive.Text = "Live"
        Me.RadioButtonLive.AutoSize = True
        Me.RadioButtonLive.Checked = True
        Me.RadioButtonLive.Name = "RadioButtonLive"
        '
        'RadioButtonMemory
        '
        Me.RadioButtonMemory.Location = New System.Drawing.Point(710, 10)
        Me.RadioButtonMemory.Text = "Memory"
        Me.RadioButtonMemory.AutoSize = True
        Me.RadioButtonMemory.Name = "RadioButtonMemory"
        '
        'RadioButtonFile
        '
        Me.RadioButtonFile.Location = New System.Drawing.Point(790, 10)
        Me.RadioButtonFile.Text = "File"
        Me.RadioButtonFile.AutoSize = True
        Me.RadioButtonFile.Name = "RadioButtonFile"
        '
        'ButtonLoadFile
        '
        Me.ButtonLoadFile.Location = New System.Drawing.Point(840, 7)
        Me.ButtonLoadFile.Size = New System.Drawing.Size(70, 23)
        Me.ButtonLoadFile.Text = "Load..."
        Me.ButtonLoadFile.Name = "ButtonLoadFile"
        '
        'LabelTitle0
        '
        Me.LabelTitle0.Location = New System.Drawing.Point(650, 45)
        Me.LabelTitle0.Text = "Power [mW]"
        Me.LabelTitle0.AutoSize = True
        Me.LabelTitle0.Name = "LabelTitle0"
        '
        'LabelPower_mW
        '
        Me.LabelPower_mW.Location = New System.Drawing.Point(740, 45)
        Me.LabelPower_mW.Text = "-"
        Me.LabelPower_mW.AutoSize = True
        Me.LabelPower_mW.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelPower_mW.Name = "LabelPower_mW"
        '
        'LabelTitle1
        '
        Me.LabelTitle1.Location = New System.Drawing.Point(650, 67)
        Me.LabelTitle1.Text = "Power [dBm]"
        Me.LabelTitle1.AutoSize = True
        Me.LabelTitle1.Name = "LabelTitle1"
        '
        'LabelPower_dB
        '
        Me.LabelPower_dB.Location = New System.Drawing.Point(740, 67)
        Me.LabelPower_dB.Text = "-"
        Me.LabelPower_dB.AutoSize = True
        Me.LabelPower_dB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelPower_dB.Name = "LabelPower_dB"
        '
        'LabelTitle2
        '
        Me.LabelTitle2.Location = New System.Drawing.Point(650, 89)
        Me.LabelTitle2.Text = "DOP"
        Me.LabelTitle2.AutoSize = True
        Me.LabelTitle2.Name = "LabelTitle2"
        '
        'LabelDOPValue
        '
        Me.LabelDOPValue.Location = New System.Drawing.Point(740, 89)
        Me.LabelDOPValue.Text = "-"
        Me.LabelDOPValue.AutoSize = True
        Me.LabelDOPValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelDOPValue.Name = "LabelDOPValue"
        '
        'LabelTitle3
        '
        Me.LabelTitle3.Location = New System.Drawing.Point(650, 111)
        Me.LabelTitle3.Text = "S1"
        Me.LabelTitle3.AutoSize = True
        Me.LabelTitle3.Name = "LabelTitle3"
        '
        'LabelStokes1Value
        '
        Me.LabelStokes1Value.Location = New System.Drawing.Point(740, 111)
        Me.LabelStokes1Value.Text = "-"
        Me.LabelStokes1Value.AutoSize = True
        Me.LabelStokes1Value.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelStokes1Value.Name = "LabelStokes1Value"
        '
        'LabelTitle4
        '
        Me.LabelTitle4.Location = New System.Drawing.Point(650, 133)
        Me.LabelTitle4.Text = "S2"
        Me.LabelTitle4.AutoSize = True
        Me.LabelTitle4.Name = "LabelTitle4"
        '
        'LabelStokes2Value
        '
        Me.LabelStokes2Value.Location = New System.Drawing.Point(740, 133)
        Me.LabelStokes2Value.Text = "-"
        Me.LabelStokes2Value.AutoSize = True
        Me.LabelStokes2Value.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelStokes2Value.Name = "LabelStokes2Value"
        '
        'LabelTitle5
        '
        Me.LabelTitle5.Location = New System.Drawing.Point(650, 155)
        Me.LabelTitle5.Text = "S3"
        Me.LabelTitle5.AutoSize = True
        Me.LabelTitle5.Name = "LabelTitle5"
        '
        'LabelStokes3Value
        '
        Me.LabelStokes3Value.Location = New System.Drawing.Point(740, 155)
        Me.LabelStokes3Value.Text = "-"
        Me.LabelStokes3Value.AutoSize = True
        Me.LabelStokes3Value.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelStokes3Value.Name = "LabelStokes3Value"
        '
        'LabelNormalizationTitle
        '
        Me.LabelNormalizationTitle.Location = New System.Drawing.Point(650, 185)
        Me.LabelNormalizationTitle.Text = "Normalization:"
        Me.LabelNormalizationTitle.AutoSize = True
        Me.LabelNormalizationTitle.Name = "LabelNormalizationTitle"
        '
        'LabelNormalizationMode
        '
        Me.LabelNormalizationMode.Location = New System.Drawing.Point(770, 185)
        Me.LabelNormalizationMode.Text = "-"
        Me.LabelNormalizationMode.AutoSize = True
        Me.LabelNormalizationMode.Name = "LabelNormalizationMode"
        '
        'PictureBoxBars
        '
        Me.PictureBoxBars.Location = New System.Drawing.Point(650, 210)
        Me.PictureBoxBars.Size = New System.Drawing.Size(260, 150)
        Me.PictureBoxBars.BackColor = System.Drawing.Color.White
        Me.PictureBoxBars.Name = "PictureBoxBars"
        '
        'LabelObjectSize
        '
        Me.LabelObjectSize.Location = New System.Drawing.Point(650, 390)
        Me.LabelObjectSize.Text = "Object size [rad]:"
        Me.LabelObjectSize.AutoSize = True
        Me.LabelObjectSize.Name = "LabelObjectSize"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(760, 390)
        Me.Label1.Text = "0.000"
        Me.Label1.AutoSize = True
        Me.Label1.Name = "Label1"
        '
        'CheckBoxPER
        '
        Me.CheckBoxPER.Location = New System.Drawing.Point(650, 412)
        Me.CheckBoxPER.Text = "PER"
        Me.CheckBoxPER.AutoSize = True
        Me.CheckBoxPER.Name = "CheckBoxPER"
        '
        'ButtonToCenter
        '
        Me.ButtonToCenter.Location = New System.Drawing.Point(780, 410)
        Me.ButtonToCenter.Size = New System.Drawing.Size(120, 23)
        Me.ButtonToCenter.Text = "Rotate to Center"
        Me.ButtonToCenter.Name = "ButtonToCenter"
        '
        'CheckBoxPause
        '
        Me.CheckBoxPause.Location = New System.Drawing.Point(650, 440)
        Me.CheckBoxPause.Text = "Pause"
        Me.CheckBoxPause.AutoSize = True
        Me.CheckBoxPause.Name = "CheckBoxPause"
        '
        'ButtonClear
        '
        Me.ButtonClear.Location = New System.Drawing.Point(780, 438)
        Me.ButtonClear.Size = New System.Drawing.Size(120, 23)
        Me.ButtonClear.Text = "Clear"
        Me.ButtonClear.Name = "ButtonClear"
        '
        'LabelAutoClear
        '
        Me.LabelAutoClear.Location = New System.Drawing.Point(650, 472)
        Me.LabelAutoClear.Text = "Auto clear [s]:"
        Me.LabelAutoClear.AutoSize = True
        Me.LabelAutoClear.Name = "LabelAutoClear"
        '
        'NumericUpDownAutoClear
        '
        Me.NumericUpDownAutoClear.Location = New System.Drawing.Point(780, 470)
        Me.NumericUpDownAutoClear.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownAutoClear.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.NumericUpDownAutoClear.Name = "NumericUpDownAutoClear"
        '
        'LabelPowerAveraging
        '
        Me.LabelPowerAveraging.Location = New System.Drawing.Point(650, 498)
        Me.LabelPowerAveraging.Text = "Power averaging:"
        Me.LabelPowerAveraging.AutoSize = True
        Me.LabelPowerAveraging.Name = "LabelPowerAveraging"
        '
        'NumericUpDownPowerAveraging
        '
        Me.NumericUpDownPowerAveraging.Location = New System.Drawing.Point(780, 496)
        Me.NumericUpDownPowerAveraging.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownPowerAveraging.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericUpDownPowerAveraging.Name = "NumericUpDownPowerAveraging"
        '
        'LabelRecal
        '
        Me.LabelRecal.Location = New System.Drawing.Point(650, 530)
        Me.LabelRecal.Text = "Display recalibration:"
        Me.LabelRecal.AutoSize = True
        Me.LabelRecal.Name = "LabelRecal"
        '
        'Button_Recal_Horizontal
        '
        Me.Button_Recal_Horizontal.Location = New System.Drawing.Point(650, 550)
        Me.Button_Recal_Horizontal.Size = New System.Drawing.Size(120, 23)
        Me.Button_Recal_Horizontal.Text = "Horizontal"
        Me.Button_Recal_Horizontal.Name = "Button_Recal_Horizontal"
        '
        'Button_Recal_Vertical
        '
        Me.Button_Recal_Vertical.Location = New System.Drawing.Point(780, 550)
        Me.Button_Recal_Vertical.Size = New System.Drawing.Size(120, 23)
        Me.Button_Recal_Vertical.Text = "Vertical"
        Me.Button_Recal_Vertical.Name = "Button_Recal_Vertical"
        '
        'Button_Recal_Linear
        '
        Me.Button_Recal_Linear.Location = New System.Drawing.Point(650, 578)
        Me.Button_Recal_Linear.Size = New System.Drawing.Size(120, 23)
        Me.Button_Recal_Linear.Text = "Linear"
        Me.Button_Recal_Linear.Name = "Button_Recal_Linear"
        '
        'Button_Recal_Reset
        '
        Me.Button_Recal_Reset.Location = New System.Drawing.Point(780, 578)
        Me.Button_Recal_Reset.Size = New System.Drawing.Size(120, 23)
        Me.Button_Recal_Reset.Text = "Reset"
        Me.Button_Recal_Reset.Name = "Button_Recal_Reset"
        '
        'LabelLoading
        '
        Me.LabelLoading.Location = New System.Drawing.Point(270, 10)
        Me.LabelLoading.Text = "Loading..."
        Me.LabelLoading.AutoSize = True
        Me.LabelLoading.Visible = False
        Me.LabelLoading.Name = "LabelLoading"
        '
        'SphereFR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 640)
        Me.Controls.Add(Me.LabelLoading)
        Me.Controls.Add(Me.Button_Recal_Reset)
        Me.Controls.Add(Me.Button_Recal_Linear)
        Me.Controls.Add(Me.Button_Recal_Vertical)
        Me.Controls.Add(Me.Button_Recal_Horizontal)
        Me.Controls.Add(Me.LabelRecal)
        Me.Controls.Add(Me.NumericUpDownPowerAveraging)
        Me.Controls.Add(Me.LabelPowerAveraging)
        Me.Controls.Add(Me.NumericUpDownAutoClear)
        Me.Controls.Add(Me.LabelAutoClear)
        Me.Controls.Add(Me.ButtonClear)
        Me.Controls.Add(Me.CheckBoxPause)
        Me.Controls.Add(Me.ButtonToCenter)
        Me.Controls.Add(Me.CheckBoxPER)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelObjectSize)
        Me.Controls.Add(Me.PictureBoxBars)
        Me.Controls.Add(Me.LabelNormalizationMode)
        Me.Controls.Add(Me.LabelNormalizationTitle)
        Me.Controls.Add(Me.LabelStokes3Value)
        Me.Controls.Add(Me.LabelTitle5)
        Me.Controls.Add(Me.LabelStokes2Value)
        Me.Controls.Add(Me.LabelTitle4)
        Me.Controls.Add(Me.LabelStokes1Value)
        Me.Controls.Add(Me.LabelTitle3)
        Me.Controls.Add(Me.LabelDOPValue)
        Me.Controls.Add(Me.LabelTitle2)
        Me.Controls.Add(Me.LabelPower_dB)
        Me.Controls.Add(Me.LabelTitle1)
        Me.Controls.Add(Me.LabelPower_mW)
        Me.Controls.Add(Me.LabelTitle0)
        Me.Controls.Add(Me.ButtonLoadFile)
        Me.Controls.Add(Me.RadioButtonFile)
        Me.Controls.Add(Me.RadioButtonMemory)
        Me.Controls.Add(Me.RadioButtonLive)
        Me.Controls.Add(Me.PictureBoxSphere)
        Me.Name = "SphereFR"
        Me.Text = "Poincare Sphere"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBoxSphere As PictureBox
    Friend WithEvents RadioButtonLive As RadioButton
    Friend WithEvents RadioButtonMemory As RadioButton
    Friend WithEvents RadioButtonFile As RadioButton
    Friend WithEvents ButtonLoadFile As Button
    Friend WithEvents LabelTitle0 As Label
    Friend WithEvents LabelPower_mW As Label
    Friend WithEvents LabelTitle1 As Label
    Friend WithEvents LabelPower_dB As Label
    Friend WithEvents LabelTitle2 As Label
    Friend WithEvents LabelDOPValue As Label
    Friend WithEvents LabelTitle3 As Label
    Friend WithEvents LabelStokes1Value As Label
    Friend WithEvents LabelTitle4 As Label
    Friend WithEvents LabelStokes2Value As Label
    Friend WithEvents LabelTitle5 As Label
    Friend WithEvents LabelStokes3Value As Label
    Friend WithEvents LabelNormalizationTitle As Label
    Friend WithEvents LabelNormalizationMode As Label
    Friend WithEvents PictureBoxBars As PictureBox
    Friend WithEvents LabelObjectSize As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents CheckBoxPER As CheckBox
    Friend WithEvents ButtonToCenter As Button
    Friend WithEvents CheckBoxPause As CheckBox
    Friend WithEvents ButtonClear As Button
    Friend WithEvents LabelAutoClear As Label
    Friend WithEvents NumericUpDownAutoClear As NumericUpDown
    Friend WithEvents LabelPowerAveraging As Label
    Friend WithEvents NumericUpDownPowerAveraging As NumericUpDown
    Friend WithEvents LabelRecal As Label
    Friend WithEvents Button_Recal_Horizontal As Button
    Friend WithEvents Button_Recal_Vertical As Button
    Friend WithEvents Button_Recal_Linear As Button
    Friend WithEvents Button_Recal_Reset As Button
    Friend WithEvents LabelLoading As Label
End Class
