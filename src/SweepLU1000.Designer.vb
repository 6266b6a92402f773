<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SweepLU1000
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SweepLU1000))
        Me.Button_LU_Connect = New System.Windows.Forms.Button()
        Me.Button_LU_Refresh = New System.Windows.Forms.Button()
        Me.ComboBox_LU_List = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxSweepSettings = New System.Windows.Forms.GroupBox()
        Me.ButtonSweepStart = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDownPauseTime = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDownChannelStep = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownLastChannel = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDownFirstChannel = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.GroupBoxSweepSettings.SuspendLayout()
        CType(Me.NumericUpDownPauseTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownChannelStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownLastChannel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownFirstChannel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_LU_Connect
        '
        Me.Button_LU_Connect.Location = New System.Drawing.Point(202, 29)
        Me.Button_LU_Connect.Name = "Button_LU_Connect"
        Me.Button_LU_Connect.Size = New System.Drawing.Size(75, 23)
        Me.Button_LU_Connect.TabIndex = 96
        Me.Button_LU_Connect.Text = "Connect"
        Me.Button_LU_Connect.UseVisualStyleBackColor = True
        '
        'Button_LU_Refresh
        '
        Me.Button_LU_Refresh.Location = New System.Drawing.Point(283, 29)
        Me.Button_LU_Refresh.Name = "Button_LU_Refresh"
        Me.Button_LU_Refresh.Size = New System.Drawing.Size(75, 23)
        Me.Button_LU_Refresh.TabIndex = 95
        Me.Button_LU_Refresh.Text = "Refresh..."
        Me.Button_LU_Refresh.UseVisualStyleBackColor = True
        '
        'ComboBox_LU_List
        '
        Me.ComboBox_LU_List.FormattingEnabled = True
        Me.ComboBox_LU_List.Items.AddRange(New Object() {"Please select device"})
        Me.ComboBox_LU_List.Location = New System.Drawing.Point(12, 31)
        Me.ComboBox_LU_List.Name = "ComboBox_LU_List"
        Me.ComboBox_LU_List.Size = New System.Drawing.Size(184, 21)
        Me.ComboBox_LU_List.TabIndex = 94
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(4, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(200, 13)
        Me.Label14.TabIndex = 97
        Me.Label14.Text = "Connect to Privaren LU1000 Laser Unit:"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 91)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(184, 103)
        Me.RichTextBox1.TabIndex = 99
        Me.RichTextBox1.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "LU1000 Properties:"
        '
        'GroupBoxSweepSettings
        '
        Me.GroupBoxSweepSettings.Controls.Add(Me.ButtonSweepStart)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label5)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownPauseTime)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label3)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownChannelStep)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label2)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownLastChannel)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label4)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownFirstChannel)
        Me.GroupBoxSweepSettings.Location = New System.Drawing.Point(219, 86)
        Me.GroupBoxSweepSettings.Name = "GroupBoxSweepSettings"
        Me.GroupBoxSweepSettings.Size = New System.Drawing.Size(270, 108)
        Me.GroupBoxSweepSettings.TabIndex = 101
        Me.GroupBoxSweepSettings.TabStop = False
        '
        'ButtonSweepStart
        '
        Me.ButtonSweepStart.Location = New System.Drawing.Point(189, 19)
        Me.ButtonSweepStart.Name = "ButtonSweepStart"
        Me.ButtonSweepStart.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSweepStart.TabIndex = 102
        Me.ButtonSweepStart.Text = "Start"
        Me.ButtonSweepStart.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(139, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Pause Time [s]:"
        '
        'NumericUpDownPauseTime
        '
        Me.NumericUpDownPauseTime.DecimalPlaces = 1
        Me.NumericUpDownPauseTime.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDownPauseTime.Location = New System.Drawing.Point(220, 79)
        Me.NumericUpDownPauseTime.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownPauseTime.Name = "NumericUpDownPauseTime"
        Me.NumericUpDownPauseTime.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDownPauseTime.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(139, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Channel Step:"
        '
        'NumericUpDownChannelStep
        '
        Me.NumericUpDownChannelStep.Location = New System.Drawing.Point(220, 56)
        Me.NumericUpDownChannelStep.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownChannelStep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownChannelStep.Name = "NumericUpDownChannelStep"
        Me.NumericUpDownChannelStep.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDownChannelStep.TabIndex = 49
        Me.NumericUpDownChannelStep.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Last Channel:"
        '
        'NumericUpDownLastChannel
        '
        Me.NumericUpDownLastChannel.Location = New System.Drawing.Point(86, 80)
        Me.NumericUpDownLastChannel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownLastChannel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownLastChannel.Name = "NumericUpDownLastChannel"
        Me.NumericUpDownLastChannel.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownLastChannel.TabIndex = 47
        Me.NumericUpDownLastChannel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "First Channel:"
        '
        'NumericUpDownFirstChannel
        '
        Me.NumericUpDownFirstChannel.Location = New System.Drawing.Point(86, 58)
        Me.NumericUpDownFirstChannel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownFirstChannel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownFirstChannel.Name = "NumericUpDownFirstChannel"
        Me.NumericUpDownFirstChannel.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownFirstChannel.TabIndex = 45
        Me.NumericUpDownFirstChannel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "Sweep Settings:"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(414, 201)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 103
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'SweepLU1000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 229)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBoxSweepSettings)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Button_LU_Connect)
        Me.Controls.Add(Me.Button_LU_Refresh)
        Me.Controls.Add(Me.ComboBox_LU_List)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SweepLU1000"
        Me.Text = "Wavelength Sweep"
        Me.GroupBoxSweepSettings.ResumeLayout(False)
        Me.GroupBoxSweepSettings.PerformLayout()
        CType(Me.NumericUpDownPauseTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownChannelStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownLastChannel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownFirstChannel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_LU_Connect As Button
    Friend WithEvents Button_LU_Refresh As Button
    Friend WithEvents ComboBox_LU_List As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBoxSweepSettings As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDownLastChannel As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents NumericUpDownFirstChannel As NumericUpDown
    Friend WithEvents ButtonSweepStart As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents NumericUpDownPauseTime As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents NumericUpDownChannelStep As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents ButtonClose As Button
End Class
