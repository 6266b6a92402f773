<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PDL_Extinction_Form
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PDL_Extinction_Form))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Labelxxx = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PDL_Extinction_Start = New System.Windows.Forms.Button()
        Me.PDL_Extinction_Cancel = New System.Windows.Forms.Button()
        Me.PDL_Extinction_Close = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LabelMinADC = New System.Windows.Forms.Label()
        Me.LabelMaxADC = New System.Windows.Forms.Label()
        Me.LabelCurADC = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.LabelU01 = New System.Windows.Forms.Label()
        Me.LabelU11 = New System.Windows.Forms.Label()
        Me.LabelU21 = New System.Windows.Forms.Label()
        Me.LabelU31 = New System.Windows.Forms.Label()
        Me.LabelU41 = New System.Windows.Forms.Label()
        Me.LabelU51 = New System.Windows.Forms.Label()
        Me.LabelU61 = New System.Windows.Forms.Label()
        Me.LabelU71 = New System.Windows.Forms.Label()
        Me.LabelU02 = New System.Windows.Forms.Label()
        Me.LabelU12 = New System.Windows.Forms.Label()
        Me.LabelU22 = New System.Windows.Forms.Label()
        Me.LabelU32 = New System.Windows.Forms.Label()
        Me.LabelU42 = New System.Windows.Forms.Label()
        Me.LabelU52 = New System.Windows.Forms.Label()
        Me.LabelU62 = New System.Windows.Forms.Label()
        Me.LabelU72 = New System.Windows.Forms.Label()
        Me.NumBox_ATE1 = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.NumBox_Step1 = New System.Windows.Forms.NumericUpDown()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.NumBox_Step2 = New System.Windows.Forms.NumericUpDown()
        Me.Label_PDL_Extinction_Status = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumBox_ATE2 = New System.Windows.Forms.NumericUpDown()
        CType(Me.NumBox_ATE1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Step1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Step2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_ATE2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Min. Power:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Max. Power:"
        '
        'Labelxxx
        '
        Me.Labelxxx.AutoSize = True
        Me.Labelxxx.Location = New System.Drawing.Point(188, 9)
        Me.Labelxxx.Name = "Labelxxx"
        Me.Labelxxx.Size = New System.Drawing.Size(30, 13)
        Me.Labelxxx.TabIndex = 2
        Me.Labelxxx.Text = "U01:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(276, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "U02:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(188, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "U11:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(188, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "U21:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(188, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "U31:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(188, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "U41:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(188, 89)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(30, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "U51:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(188, 105)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(30, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "U61:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(188, 121)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "U71:"
        '
        'PDL_Extinction_Start
        '
        Me.PDL_Extinction_Start.Location = New System.Drawing.Point(171, 151)
        Me.PDL_Extinction_Start.Name = "PDL_Extinction_Start"
        Me.PDL_Extinction_Start.Size = New System.Drawing.Size(47, 23)
        Me.PDL_Extinction_Start.TabIndex = 11
        Me.PDL_Extinction_Start.Text = "Start"
        Me.PDL_Extinction_Start.UseVisualStyleBackColor = True
        '
        'PDL_Extinction_Cancel
        '
        Me.PDL_Extinction_Cancel.Location = New System.Drawing.Point(230, 151)
        Me.PDL_Extinction_Cancel.Name = "PDL_Extinction_Cancel"
        Me.PDL_Extinction_Cancel.Size = New System.Drawing.Size(56, 23)
        Me.PDL_Extinction_Cancel.TabIndex = 12
        Me.PDL_Extinction_Cancel.Text = "Cancel"
        Me.PDL_Extinction_Cancel.UseVisualStyleBackColor = True
        '
        'PDL_Extinction_Close
        '
        Me.PDL_Extinction_Close.Location = New System.Drawing.Point(295, 151)
        Me.PDL_Extinction_Close.Name = "PDL_Extinction_Close"
        Me.PDL_Extinction_Close.Size = New System.Drawing.Size(58, 23)
        Me.PDL_Extinction_Close.TabIndex = 13
        Me.PDL_Extinction_Close.Text = "Close"
        Me.PDL_Extinction_Close.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(276, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "U12:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(276, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "U22:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(276, 57)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 13)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "U32:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(276, 73)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(30, 13)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "U42:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(276, 89)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(30, 13)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "U52:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(276, 105)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(30, 13)
        Me.Label17.TabIndex = 19
        Me.Label17.Text = "U62:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(276, 121)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(30, 13)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "U72:"
        '
        'LabelMinADC
        '
        Me.LabelMinADC.AutoSize = True
        Me.LabelMinADC.Location = New System.Drawing.Point(111, 9)
        Me.LabelMinADC.Name = "LabelMinADC"
        Me.LabelMinADC.Size = New System.Drawing.Size(60, 13)
        Me.LabelMinADC.TabIndex = 21
        Me.LabelMinADC.Text = "000.00 µW"
        '
        'LabelMaxADC
        '
        Me.LabelMaxADC.AutoSize = True
        Me.LabelMaxADC.Location = New System.Drawing.Point(111, 25)
        Me.LabelMaxADC.Name = "LabelMaxADC"
        Me.LabelMaxADC.Size = New System.Drawing.Size(60, 13)
        Me.LabelMaxADC.TabIndex = 22
        Me.LabelMaxADC.Text = "000.00 µW"
        '
        'LabelCurADC
        '
        Me.LabelCurADC.AutoSize = True
        Me.LabelCurADC.Location = New System.Drawing.Point(111, 41)
        Me.LabelCurADC.Name = "LabelCurADC"
        Me.LabelCurADC.Size = New System.Drawing.Size(60, 13)
        Me.LabelCurADC.TabIndex = 24
        Me.LabelCurADC.Text = "000.00 µW"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 41)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(62, 13)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "Cur. Power:"
        '
        'LabelU01
        '
        Me.LabelU01.AutoSize = True
        Me.LabelU01.Location = New System.Drawing.Point(227, 9)
        Me.LabelU01.Name = "LabelU01"
        Me.LabelU01.Size = New System.Drawing.Size(31, 13)
        Me.LabelU01.TabIndex = 25
        Me.LabelU01.Text = "0000"
        '
        'LabelU11
        '
        Me.LabelU11.AutoSize = True
        Me.LabelU11.Location = New System.Drawing.Point(227, 25)
        Me.LabelU11.Name = "LabelU11"
        Me.LabelU11.Size = New System.Drawing.Size(31, 13)
        Me.LabelU11.TabIndex = 26
        Me.LabelU11.Text = "0000"
        '
        'LabelU21
        '
        Me.LabelU21.AutoSize = True
        Me.LabelU21.Location = New System.Drawing.Point(227, 41)
        Me.LabelU21.Name = "LabelU21"
        Me.LabelU21.Size = New System.Drawing.Size(31, 13)
        Me.LabelU21.TabIndex = 27
        Me.LabelU21.Text = "0000"
        '
        'LabelU31
        '
        Me.LabelU31.AutoSize = True
        Me.LabelU31.Location = New System.Drawing.Point(227, 57)
        Me.LabelU31.Name = "LabelU31"
        Me.LabelU31.Size = New System.Drawing.Size(31, 13)
        Me.LabelU31.TabIndex = 28
        Me.LabelU31.Text = "0000"
        '
        'LabelU41
        '
        Me.LabelU41.AutoSize = True
        Me.LabelU41.Location = New System.Drawing.Point(227, 73)
        Me.LabelU41.Name = "LabelU41"
        Me.LabelU41.Size = New System.Drawing.Size(31, 13)
        Me.LabelU41.TabIndex = 29
        Me.LabelU41.Text = "0000"
        '
        'LabelU51
        '
        Me.LabelU51.AutoSize = True
        Me.LabelU51.Location = New System.Drawing.Point(227, 89)
        Me.LabelU51.Name = "LabelU51"
        Me.LabelU51.Size = New System.Drawing.Size(31, 13)
        Me.LabelU51.TabIndex = 30
        Me.LabelU51.Text = "0000"
        '
        'LabelU61
        '
        Me.LabelU61.AutoSize = True
        Me.LabelU61.Location = New System.Drawing.Point(227, 105)
        Me.LabelU61.Name = "LabelU61"
        Me.LabelU61.Size = New System.Drawing.Size(31, 13)
        Me.LabelU61.TabIndex = 31
        Me.LabelU61.Text = "0000"
        '
        'LabelU71
        '
        Me.LabelU71.AutoSize = True
        Me.LabelU71.Location = New System.Drawing.Point(227, 121)
        Me.LabelU71.Name = "LabelU71"
        Me.LabelU71.Size = New System.Drawing.Size(31, 13)
        Me.LabelU71.TabIndex = 32
        Me.LabelU71.Text = "0000"
        '
        'LabelU02
        '
        Me.LabelU02.AutoSize = True
        Me.LabelU02.Location = New System.Drawing.Point(312, 9)
        Me.LabelU02.Name = "LabelU02"
        Me.LabelU02.Size = New System.Drawing.Size(31, 13)
        Me.LabelU02.TabIndex = 33
        Me.LabelU02.Text = "0000"
        '
        'LabelU12
        '
        Me.LabelU12.AutoSize = True
        Me.LabelU12.Location = New System.Drawing.Point(312, 25)
        Me.LabelU12.Name = "LabelU12"
        Me.LabelU12.Size = New System.Drawing.Size(31, 13)
        Me.LabelU12.TabIndex = 34
        Me.LabelU12.Text = "0000"
        '
        'LabelU22
        '
        Me.LabelU22.AutoSize = True
        Me.LabelU22.Location = New System.Drawing.Point(312, 41)
        Me.LabelU22.Name = "LabelU22"
        Me.LabelU22.Size = New System.Drawing.Size(31, 13)
        Me.LabelU22.TabIndex = 35
        Me.LabelU22.Text = "0000"
        '
        'LabelU32
        '
        Me.LabelU32.AutoSize = True
        Me.LabelU32.Location = New System.Drawing.Point(312, 57)
        Me.LabelU32.Name = "LabelU32"
        Me.LabelU32.Size = New System.Drawing.Size(31, 13)
        Me.LabelU32.TabIndex = 36
        Me.LabelU32.Text = "0000"
        '
        'LabelU42
        '
        Me.LabelU42.AutoSize = True
        Me.LabelU42.Location = New System.Drawing.Point(312, 73)
        Me.LabelU42.Name = "LabelU42"
        Me.LabelU42.Size = New System.Drawing.Size(31, 13)
        Me.LabelU42.TabIndex = 37
        Me.LabelU42.Text = "0000"
        '
        'LabelU52
        '
        Me.LabelU52.AutoSize = True
        Me.LabelU52.Location = New System.Drawing.Point(312, 89)
        Me.LabelU52.Name = "LabelU52"
        Me.LabelU52.Size = New System.Drawing.Size(31, 13)
        Me.LabelU52.TabIndex = 38
        Me.LabelU52.Text = "0000"
        '
        'LabelU62
        '
        Me.LabelU62.AutoSize = True
        Me.LabelU62.Location = New System.Drawing.Point(312, 105)
        Me.LabelU62.Name = "LabelU62"
        Me.LabelU62.Size = New System.Drawing.Size(31, 13)
        Me.LabelU62.TabIndex = 39
        Me.LabelU62.Text = "0000"
        '
        'LabelU72
        '
        Me.LabelU72.AutoSize = True
        Me.LabelU72.Location = New System.Drawing.Point(312, 121)
        Me.LabelU72.Name = "LabelU72"
        Me.LabelU72.Size = New System.Drawing.Size(31, 13)
        Me.LabelU72.TabIndex = 40
        Me.LabelU72.Text = "0000"
        '
        'NumBox_ATE1
        '
        Me.NumBox_ATE1.Location = New System.Drawing.Point(138, 71)
        Me.NumBox_ATE1.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumBox_ATE1.Name = "NumBox_ATE1"
        Me.NumBox_ATE1.Size = New System.Drawing.Size(35, 20)
        Me.NumBox_ATE1.TabIndex = 41
        Me.NumBox_ATE1.Value = New Decimal(New Integer() {17, 0, 0, 0})
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(101, 73)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(37, 13)
        Me.Label39.TabIndex = 42
        Me.Label39.Text = "ATE1:"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(12, 73)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(38, 13)
        Me.Label40.TabIndex = 44
        Me.Label40.Text = "Step1:"
        '
        'NumBox_Step1
        '
        Me.NumBox_Step1.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumBox_Step1.Location = New System.Drawing.Point(51, 71)
        Me.NumBox_Step1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumBox_Step1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumBox_Step1.Name = "NumBox_Step1"
        Me.NumBox_Step1.Size = New System.Drawing.Size(43, 20)
        Me.NumBox_Step1.TabIndex = 43
        Me.NumBox_Step1.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(12, 99)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(38, 13)
        Me.Label41.TabIndex = 46
        Me.Label41.Text = "Step2:"
        '
        'NumBox_Step2
        '
        Me.NumBox_Step2.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumBox_Step2.Location = New System.Drawing.Point(51, 97)
        Me.NumBox_Step2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumBox_Step2.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumBox_Step2.Name = "NumBox_Step2"
        Me.NumBox_Step2.Size = New System.Drawing.Size(43, 20)
        Me.NumBox_Step2.TabIndex = 45
        Me.NumBox_Step2.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label_PDL_Extinction_Status
        '
        Me.Label_PDL_Extinction_Status.AutoSize = True
        Me.Label_PDL_Extinction_Status.Location = New System.Drawing.Point(9, 155)
        Me.Label_PDL_Extinction_Status.Name = "Label_PDL_Extinction_Status"
        Me.Label_PDL_Extinction_Status.Size = New System.Drawing.Size(24, 13)
        Me.Label_PDL_Extinction_Status.TabIndex = 47
        Me.Label_PDL_Extinction_Status.Text = "Idle"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(9, 139)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(40, 13)
        Me.Label43.TabIndex = 48
        Me.Label43.Text = "Status:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(101, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "ATE2:"
        '
        'NumBox_ATE2
        '
        Me.NumBox_ATE2.Location = New System.Drawing.Point(138, 97)
        Me.NumBox_ATE2.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumBox_ATE2.Name = "NumBox_ATE2"
        Me.NumBox_ATE2.Size = New System.Drawing.Size(35, 20)
        Me.NumBox_ATE2.TabIndex = 49
        Me.NumBox_ATE2.Value = New Decimal(New Integer() {19, 0, 0, 0})
        '
        'PDL_Extinction_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 183)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumBox_ATE2)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.Label_PDL_Extinction_Status)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.NumBox_Step2)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.NumBox_Step1)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.NumBox_ATE1)
        Me.Controls.Add(Me.LabelU72)
        Me.Controls.Add(Me.LabelU62)
        Me.Controls.Add(Me.LabelU52)
        Me.Controls.Add(Me.LabelU42)
        Me.Controls.Add(Me.LabelU32)
        Me.Controls.Add(Me.LabelU22)
        Me.Controls.Add(Me.LabelU12)
        Me.Controls.Add(Me.LabelU02)
        Me.Controls.Add(Me.LabelU71)
        Me.Controls.Add(Me.LabelU61)
        Me.Controls.Add(Me.LabelU51)
        Me.Controls.Add(Me.LabelU41)
        Me.Controls.Add(Me.LabelU31)
        Me.Controls.Add(Me.LabelU21)
        Me.Controls.Add(Me.LabelU11)
        Me.Controls.Add(Me.LabelU01)
        Me.Controls.Add(Me.LabelCurADC)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.LabelMaxADC)
        Me.Controls.Add(Me.LabelMinADC)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.PDL_Extinction_Close)
        Me.Controls.Add(Me.PDL_Extinction_Cancel)
        Me.Controls.Add(Me.PDL_Extinction_Start)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Labelxxx)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PDL_Extinction_Form"
        Me.Text = "PDL Measurement: Extinction Method"
        CType(Me.NumBox_ATE1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Step1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Step2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_ATE2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Labelxxx As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents PDL_Extinction_Start As Button
    Friend WithEvents PDL_Extinction_Cancel As Button
    Friend WithEvents PDL_Extinction_Close As Button
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents LabelMinADC As Label
    Friend WithEvents LabelMaxADC As Label
    Friend WithEvents LabelCurADC As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents LabelU01 As Label
    Friend WithEvents LabelU11 As Label
    Friend WithEvents LabelU21 As Label
    Friend WithEvents LabelU31 As Label
    Friend WithEvents LabelU41 As Label
    Friend WithEvents LabelU51 As Label
    Friend WithEvents LabelU61 As Label
    Friend WithEvents LabelU71 As Label
    Friend WithEvents LabelU02 As Label
    Friend WithEvents LabelU12 As Label
    Friend WithEvents LabelU22 As Label
    Friend WithEvents LabelU32 As Label
    Friend WithEvents LabelU42 As Label
    Friend WithEvents LabelU52 As Label
    Friend WithEvents LabelU62 As Label
    Friend WithEvents LabelU72 As Label
    Friend WithEvents NumBox_ATE1 As NumericUpDown
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents NumBox_Step1 As NumericUpDown
    Friend WithEvents Label41 As Label
    Friend WithEvents NumBox_Step2 As NumericUpDown
    Friend WithEvents Label_PDL_Extinction_Status As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents NumBox_ATE2 As NumericUpDown
End Class
