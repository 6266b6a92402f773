<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Oscilloscope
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Oscilloscope))
        Me.LabelSpan = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.LabelPower = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button_Save_Data_Grid = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxBlackCurve = New System.Windows.Forms.ComboBox()
        Me.ButtonZoomFit = New System.Windows.Forms.Button()
        Me.ButtonZoomIn = New System.Windows.Forms.Button()
        Me.ButtonZoomOut = New System.Windows.Forms.Button()
        Me.ButtonShiftLeft = New System.Windows.Forms.Button()
        Me.ButtonShiftRight = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_MemoryBlock = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxScopeControls2 = New System.Windows.Forms.GroupBox()
        Me.Button_Load_Data = New System.Windows.Forms.Button()
        Me.RadioButtonFile = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMemory = New System.Windows.Forms.RadioButton()
        Me.GroupBoxScopeControls1 = New System.Windows.Forms.GroupBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_MemoryBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxScopeControls2.SuspendLayout()
        Me.GroupBoxScopeControls1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelSpan
        '
        Me.LabelSpan.AutoSize = True
        Me.LabelSpan.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpan.Location = New System.Drawing.Point(21, 230)
        Me.LabelSpan.Name = "LabelSpan"
        Me.LabelSpan.Size = New System.Drawing.Size(107, 19)
        Me.LabelSpan.TabIndex = 92
        Me.LabelSpan.Text = "Grid: XXX ns"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 19)
        Me.Label7.TabIndex = 91
        Me.Label7.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 19)
        Me.Label8.TabIndex = 90
        Me.Label8.Text = "1"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(-1, 214)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 19)
        Me.Label12.TabIndex = 89
        Me.Label12.Text = "-1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(726, 21)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(18, 19)
        Me.Label13.TabIndex = 88
        Me.Label13.Text = "1"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(723, 216)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(18, 19)
        Me.Label14.TabIndex = 87
        Me.Label14.Text = "0"
        '
        'LabelPower
        '
        Me.LabelPower.AutoSize = True
        Me.LabelPower.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPower.Location = New System.Drawing.Point(670, 8)
        Me.LabelPower.Name = "LabelPower"
        Me.LabelPower.Size = New System.Drawing.Size(58, 19)
        Me.LabelPower.TabIndex = 86
        Me.LabelPower.Text = "Power"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Green
        Me.Label16.Location = New System.Drawing.Point(179, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 19)
        Me.Label16.TabIndex = 85
        Me.Label16.Text = "Stokes 3"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(99, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 19)
        Me.Label17.TabIndex = 84
        Me.Label17.Text = "Stokes 2"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(19, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 19)
        Me.Label18.TabIndex = 83
        Me.Label18.Text = "Stokes 1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(23, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(700, 200)
        Me.PictureBox1.TabIndex = 82
        Me.PictureBox1.TabStop = False
        '
        'Button_Save_Data_Grid
        '
        Me.Button_Save_Data_Grid.Location = New System.Drawing.Point(410, 17)
        Me.Button_Save_Data_Grid.Name = "Button_Save_Data_Grid"
        Me.Button_Save_Data_Grid.Size = New System.Drawing.Size(100, 23)
        Me.Button_Save_Data_Grid.TabIndex = 114
        Me.Button_Save_Data_Grid.Text = "Save data to file"
        Me.Button_Save_Data_Grid.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 115
        Me.Label1.Text = "Black curve:"
        '
        'ComboBoxBlackCurve
        '
        Me.ComboBoxBlackCurve.FormattingEnabled = True
        Me.ComboBoxBlackCurve.Items.AddRange(New Object() {"Power/DOP", "Speed"})
        Me.ComboBoxBlackCurve.Location = New System.Drawing.Point(72, 9)
        Me.ComboBoxBlackCurve.Name = "ComboBoxBlackCurve"
        Me.ComboBoxBlackCurve.Size = New System.Drawing.Size(83, 21)
        Me.ComboBoxBlackCurve.TabIndex = 116
        '
        'ButtonZoomFit
        '
        Me.ButtonZoomFit.BackgroundImage = CType(resources.GetObject("ButtonZoomFit.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomFit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomFit.Location = New System.Drawing.Point(186, 16)
        Me.ButtonZoomFit.Name = "ButtonZoomFit"
        Me.ButtonZoomFit.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomFit.TabIndex = 122
        Me.ButtonZoomFit.UseVisualStyleBackColor = True
        '
        'ButtonZoomIn
        '
        Me.ButtonZoomIn.BackgroundImage = CType(resources.GetObject("ButtonZoomIn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomIn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomIn.Location = New System.Drawing.Point(238, 16)
        Me.ButtonZoomIn.Name = "ButtonZoomIn"
        Me.ButtonZoomIn.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomIn.TabIndex = 123
        Me.ButtonZoomIn.UseVisualStyleBackColor = True
        '
        'ButtonZoomOut
        '
        Me.ButtonZoomOut.BackgroundImage = CType(resources.GetObject("ButtonZoomOut.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomOut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomOut.Location = New System.Drawing.Point(212, 16)
        Me.ButtonZoomOut.Name = "ButtonZoomOut"
        Me.ButtonZoomOut.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomOut.TabIndex = 124
        Me.ButtonZoomOut.UseVisualStyleBackColor = True
        '
        'ButtonShiftLeft
        '
        Me.ButtonShiftLeft.BackgroundImage = CType(resources.GetObject("ButtonShiftLeft.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShiftLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonShiftLeft.Location = New System.Drawing.Point(277, 16)
        Me.ButtonShiftLeft.Name = "ButtonShiftLeft"
        Me.ButtonShiftLeft.Size = New System.Drawing.Size(24, 24)
        Me.ButtonShiftLeft.TabIndex = 125
        Me.ButtonShiftLeft.UseVisualStyleBackColor = True
        '
        'ButtonShiftRight
        '
        Me.ButtonShiftRight.BackgroundImage = CType(resources.GetObject("ButtonShiftRight.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShiftRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonShiftRight.Location = New System.Drawing.Point(303, 16)
        Me.ButtonShiftRight.Name = "ButtonShiftRight"
        Me.ButtonShiftRight.Size = New System.Drawing.Size(24, 24)
        Me.ButtonShiftRight.TabIndex = 126
        Me.ButtonShiftRight.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(162, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 127
        Me.Label2.Text = "Event Nr.:"
        '
        'NumericUpDown_MemoryBlock
        '
        Me.NumericUpDown_MemoryBlock.Enabled = False
        Me.NumericUpDown_MemoryBlock.Location = New System.Drawing.Point(217, 11)
        Me.NumericUpDown_MemoryBlock.Maximum = New Decimal(New Integer() {512, 0, 0, 0})
        Me.NumericUpDown_MemoryBlock.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_MemoryBlock.Name = "NumericUpDown_MemoryBlock"
        Me.NumericUpDown_MemoryBlock.Size = New System.Drawing.Size(40, 20)
        Me.NumericUpDown_MemoryBlock.TabIndex = 128
        Me.NumericUpDown_MemoryBlock.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupBoxScopeControls2
        '
        Me.GroupBoxScopeControls2.Controls.Add(Me.Button_Load_Data)
        Me.GroupBoxScopeControls2.Controls.Add(Me.RadioButtonFile)
        Me.GroupBoxScopeControls2.Controls.Add(Me.RadioButtonMemory)
        Me.GroupBoxScopeControls2.Controls.Add(Me.ButtonShiftRight)
        Me.GroupBoxScopeControls2.Controls.Add(Me.ButtonShiftLeft)
        Me.GroupBoxScopeControls2.Controls.Add(Me.ButtonZoomOut)
        Me.GroupBoxScopeControls2.Controls.Add(Me.ButtonZoomFit)
        Me.GroupBoxScopeControls2.Controls.Add(Me.ButtonZoomIn)
        Me.GroupBoxScopeControls2.Controls.Add(Me.Button_Save_Data_Grid)
        Me.GroupBoxScopeControls2.Location = New System.Drawing.Point(209, 214)
        Me.GroupBoxScopeControls2.Name = "GroupBoxScopeControls2"
        Me.GroupBoxScopeControls2.Size = New System.Drawing.Size(514, 65)
        Me.GroupBoxScopeControls2.TabIndex = 129
        Me.GroupBoxScopeControls2.TabStop = False
        '
        'Button_Load_Data
        '
        Me.Button_Load_Data.Location = New System.Drawing.Point(66, 40)
        Me.Button_Load_Data.Name = "Button_Load_Data"
        Me.Button_Load_Data.Size = New System.Drawing.Size(54, 20)
        Me.Button_Load_Data.TabIndex = 127
        Me.Button_Load_Data.Text = "Select..."
        Me.Button_Load_Data.UseVisualStyleBackColor = True
        '
        'RadioButtonFile
        '
        Me.RadioButtonFile.AutoSize = True
        Me.RadioButtonFile.Location = New System.Drawing.Point(4, 41)
        Me.RadioButtonFile.Name = "RadioButtonFile"
        Me.RadioButtonFile.Size = New System.Drawing.Size(64, 17)
        Me.RadioButtonFile.TabIndex = 129
        Me.RadioButtonFile.Text = "Data file"
        Me.RadioButtonFile.UseVisualStyleBackColor = True
        '
        'RadioButtonMemory
        '
        Me.RadioButtonMemory.AutoSize = True
        Me.RadioButtonMemory.Checked = True
        Me.RadioButtonMemory.Location = New System.Drawing.Point(4, 21)
        Me.RadioButtonMemory.Name = "RadioButtonMemory"
        Me.RadioButtonMemory.Size = New System.Drawing.Size(105, 17)
        Me.RadioButtonMemory.TabIndex = 128
        Me.RadioButtonMemory.TabStop = True
        Me.RadioButtonMemory.Text = "PM1000 Memory"
        Me.RadioButtonMemory.UseVisualStyleBackColor = True
        '
        'GroupBoxScopeControls1
        '
        Me.GroupBoxScopeControls1.Controls.Add(Me.NumericUpDown_MemoryBlock)
        Me.GroupBoxScopeControls1.Controls.Add(Me.Label2)
        Me.GroupBoxScopeControls1.Controls.Add(Me.ComboBoxBlackCurve)
        Me.GroupBoxScopeControls1.Controls.Add(Me.Label1)
        Me.GroupBoxScopeControls1.Location = New System.Drawing.Point(283, -6)
        Me.GroupBoxScopeControls1.Name = "GroupBoxScopeControls1"
        Me.GroupBoxScopeControls1.Size = New System.Drawing.Size(266, 46)
        Me.GroupBoxScopeControls1.TabIndex = 130
        Me.GroupBoxScopeControls1.TabStop = False
        '
        'Oscilloscope
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 278)
        Me.Controls.Add(Me.LabelSpan)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.LabelPower)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBoxScopeControls2)
        Me.Controls.Add(Me.GroupBoxScopeControls1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(766, 350)
        Me.MinimumSize = New System.Drawing.Size(766, 298)
        Me.Name = "Oscilloscope"
        Me.Text = "Privaren PM1000: Scope"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_MemoryBlock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxScopeControls2.ResumeLayout(False)
        Me.GroupBoxScopeControls2.PerformLayout()
        Me.GroupBoxScopeControls1.ResumeLayout(False)
        Me.GroupBoxScopeControls1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelSpan As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents LabelPower As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button_Save_Data_Grid As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBoxBlackCurve As ComboBox
    Friend WithEvents ButtonZoomFit As Button
    Friend WithEvents ButtonZoomIn As Button
    Friend WithEvents ButtonZoomOut As Button
    Friend WithEvents ButtonShiftLeft As Button
    Friend WithEvents ButtonShiftRight As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown_MemoryBlock As NumericUpDown
    Friend WithEvents GroupBoxScopeControls2 As GroupBox
    Friend WithEvents GroupBoxScopeControls1 As GroupBox
    Friend WithEvents Button_Load_Data As Button
    Friend WithEvents RadioButtonFile As RadioButton
    Friend WithEvents RadioButtonMemory As RadioButton
End Class
