Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_Current_Trigger_Signal = New System.Windows.Forms.Label()
        Me.Numbox_Memory_Exponent = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton_Delayed_Reference = New System.Windows.Forms.RadioButton()
        Me.RadioButton_External_Reference = New System.Windows.Forms.RadioButton()
        Me.NumBox_Reference_Tau = New System.Windows.Forms.NumericUpDown()
        Me.NumBox_Reference_ClkExp = New System.Windows.Forms.NumericUpDown()
        Me.Numbox_Trigger_Threshold = New System.Windows.Forms.NumericUpDown()
        Me.Button_Activate_Int_Trigger = New System.Windows.Forms.Button()
        Me.Label_Reference_Delay = New System.Windows.Forms.Label()
        Me.ComboBox_Reference_SOP = New System.Windows.Forms.ComboBox()
        Me.Button_Set_Current_SOP = New System.Windows.Forms.Button()
        Me.Button_Set_Reference_SOP = New System.Windows.Forms.Button()
        Me.Label_Samples_Per_Block = New System.Windows.Forms.Label()
        Me.Label_ReferenceSOP = New System.Windows.Forms.Label()
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label_Threshold_In_Radians = New System.Windows.Forms.Label()
        Me.NumBox_Frequency = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox_MultipleEvents = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Connected = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumBox_ATE = New System.Windows.Forms.NumericUpDown()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Button_Show_Sphere_Live = New System.Windows.Forms.Button()
        Me.LabelSamplingRate = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label_RecordingTime = New System.Windows.Forms.Label()
        Me.ComboBoxNormalization = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBoxMemory = New System.Windows.Forms.GroupBox()
        Me.ProgressBarMemory = New System.Windows.Forms.ProgressBar()
        Me.Label_CurBlock = New System.Windows.Forms.Label()
        Me.CheckBoxTriggerEvent = New System.Windows.Forms.CheckBox()
        Me.GroupBoxSaveToDisk = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ProgressBarFile = New System.Windows.Forms.ProgressBar()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ProgressBarTransfer = New System.Windows.Forms.ProgressBar()
        Me.ButtonStartSaving = New System.Windows.Forms.Button()
        Me.Label_CurFile = New System.Windows.Forms.Label()
        Me.ComboBoxRecordStokesDOP = New System.Windows.Forms.ComboBox()
        Me.NumBox_PowerLeftShift = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBoxAutoPowerLeftShift = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBoxDispGating = New System.Windows.Forms.GroupBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.CheckBoxExclDispFromGating = New System.Windows.Forms.CheckBox()
        Me.GroupBoxGateTrigRisFal = New System.Windows.Forms.GroupBox()
        Me.RadioButtonIntGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.GroupBoxPowerEventEdge = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.GroupBoxPowerEventTrigGat = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LabelBNCDelay = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.NumBoxBNCDelayClkExp = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.NumBoxBNCDelayTau = New System.Windows.Forms.NumericUpDown()
        Me.RadioButtonExtGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonExtGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonIntGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.LabelWarningDelay = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.PowerThreshForSOPTRig = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LabelThresKrads = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBoxPowerTransients = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowTrans = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown_PowTransFact = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.NumBox_PowThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.RadioButtonPowThresh = New System.Windows.Forms.RadioButton()
        Me.Button_Set_Current_Pow = New System.Windows.Forms.Button()
        Me.NumBox_PowTarget = New System.Windows.Forms.NumericUpDown()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ButtonResetDarkCurrent = New System.Windows.Forms.Button()
        Me.ButtonWriteCalToFlash = New System.Windows.Forms.Button()
        Me.GroupBoxUserCalibration = New System.Windows.Forms.GroupBox()
        Me.ButtonSaveCalToFile = New System.Windows.Forms.Button()
        Me.ButtonLoadCalFromFile = New System.Windows.Forms.Button()
        Me.RadioButtonExtCalibration = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFactoryCalibration = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxSwitch2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSwitch1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox_Mueller = New System.Windows.Forms.GroupBox()
        Me.ComboBoxIStates = New System.Windows.Forms.ComboBox()
        Me.Button_Sweep_LU1000 = New System.Windows.Forms.Button()
        Me.Button_Mueller_Ref_OldTable = New System.Windows.Forms.Button()
        Me.ButtonDUTDelayMeas = New System.Windows.Forms.Button()
        Me.CheckBoxDispTable = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSyncBNC1 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Button_Mueller_DUT = New System.Windows.Forms.Button()
        Me.Button_Mueller_Ref = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox_PDL = New System.Windows.Forms.GroupBox()
        Me.Button_Extinction_PDL_Measurement = New System.Windows.Forms.Button()
        Me.Button_EPS_Connect = New System.Windows.Forms.Button()
        Me.Button_EPS_Refresh = New System.Windows.Forms.Button()
        Me.ComboBox_EPS_List = New System.Windows.Forms.ComboBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.LabelCurrentModulationDepth = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GroupBoxDemodulation = New System.Windows.Forms.GroupBox()
        Me.LabelMeasurementDelay = New System.Windows.Forms.Label()
        Me.NumericUpDownMeasDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.CheckBoxDifferentialMeas = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.GroupBoxModulation = New System.Windows.Forms.GroupBox()
        Me.LabelModulationPeriod = New System.Windows.Forms.Label()
        Me.NumericUpDownModulationPeriod = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.NumericUpDownModulationDepth = New System.Windows.Forms.NumericUpDown()
        Me.Button_ShowOscilloscope = New System.Windows.Forms.Button()
        Me.Button_SOP_Speed = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDataFullMemoryBlocksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HighSensitivityModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxHighSensitivityMode = New System.Windows.Forms.ToolStripComboBox()
        Me.OrientationOfS3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxS3Orientation = New System.Windows.Forms.ToolStripComboBox()
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxAutoAveraging = New System.Windows.Forms.ToolStripComboBox()
        Me.NonnormalizedSOPSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripPowerReference = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLogFileDirectory = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxBinary = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripTimestamp8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTimestamp = New System.Windows.Forms.ToolStripComboBox()
        Me.AutoSaveFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxSaveIndexFile = New System.Windows.Forms.ToolStripComboBox()
        Me.AutoSaveFilesSubdirectoriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxSubDirs = New System.Windows.Forms.ToolStripComboBox()
        Me.PreTriggerDataRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxPreTriggerDataRatio = New System.Windows.Forms.ToolStripComboBox()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxControls = New System.Windows.Forms.GroupBox()
        Me.ComboBoxOptBand = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LabelSensitiveModeEn = New System.Windows.Forms.Label()
        Me.LabelFreqWarning = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Button_Power_Distribution = New System.Windows.Forms.Button()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ButtonShowDeviceInfo = New System.Windows.Forms.Button()
        Me.RadioButtonUsbDevice = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLanDevice = New System.Windows.Forms.RadioButton()
        Me.TextBoxLanDevice = New System.Windows.Forms.TextBox()
        Me.ButtonLanConnect = New System.Windows.Forms.Button()
        Me.ComPortBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ProgressBarTrigger = New System.Windows.Forms.ProgressBar()
        Me.ProgressBarModulationDepth = New System.Windows.Forms.ProgressBar()
        CType(Me.Numbox_Memory_Exponent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Reference_Tau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Reference_ClkExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Numbox_Trigger_Threshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Frequency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_ATE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBoxMemory.SuspendLayout()
        Me.GroupBoxSaveToDisk.SuspendLayout()
        CType(Me.NumBox_PowerLeftShift, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBoxDispGating.SuspendLayout()
        Me.GroupBoxGateTrigRisFal.SuspendLayout()
        Me.GroupBoxPowerEventEdge.SuspendLayout()
        Me.GroupBoxPowerEventTrigGat.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumBoxBNCDelayClkExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBoxBNCDelayTau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        CType(Me.PowerThreshForSOPTRig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.GroupBoxPowerTransients.SuspendLayout()
        CType(Me.NumericUpDown_PowTransFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_PowThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_PowTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBoxUserCalibration.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox_Mueller.SuspendLayout()
        Me.GroupBox_PDL.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBoxDemodulation.SuspendLayout()
        CType(Me.NumericUpDownMeasDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxModulation.SuspendLayout()
        CType(Me.NumericUpDownModulationPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownModulationDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBoxControls.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(208, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Trigger Threshold:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(190, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "tau:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(257, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "clkexp:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(137, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Current SOP Trigger Signal:"
        '
        'Label_Current_Trigger_Signal
        '
        Me.Label_Current_Trigger_Signal.AutoSize = True
        Me.Label_Current_Trigger_Signal.Location = New System.Drawing.Point(142, 38)
        Me.Label_Current_Trigger_Signal.Name = "Label_Current_Trigger_Signal"
        Me.Label_Current_Trigger_Signal.Size = New System.Drawing.Size(39, 13)
        Me.Label_Current_Trigger_Signal.TabIndex = 14
        Me.Label_Current_Trigger_Signal.Text = "00.0 %"
        '
        'Numbox_Memory_Exponent
        '
        Me.Numbox_Memory_Exponent.Location = New System.Drawing.Point(40, 54)
        Me.Numbox_Memory_Exponent.Maximum = New Decimal(New Integer() {26, 0, 0, 0})
        Me.Numbox_Memory_Exponent.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Numbox_Memory_Exponent.Name = "Numbox_Memory_Exponent"
        Me.Numbox_Memory_Exponent.Size = New System.Drawing.Size(33, 20)
        Me.Numbox_Memory_Exponent.TabIndex = 18
        Me.Numbox_Memory_Exponent.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'RadioButton_Delayed_Reference
        '
        Me.RadioButton_Delayed_Reference.AutoSize = True
        Me.RadioButton_Delayed_Reference.Location = New System.Drawing.Point(20, 100)
        Me.RadioButton_Delayed_Reference.Name = "RadioButton_Delayed_Reference"
        Me.RadioButton_Delayed_Reference.Size = New System.Drawing.Size(139, 17)
        Me.RadioButton_Delayed_Reference.TabIndex = 19
        Me.RadioButton_Delayed_Reference.Text = "Delayed Measured SOP"
        Me.RadioButton_Delayed_Reference.UseVisualStyleBackColor = True
        '
        'RadioButton_External_Reference
        '
        Me.RadioButton_External_Reference.AutoSize = True
        Me.RadioButton_External_Reference.Checked = True
        Me.RadioButton_External_Reference.Location = New System.Drawing.Point(20, 123)
        Me.RadioButton_External_Reference.Name = "RadioButton_External_Reference"
        Me.RadioButton_External_Reference.Size = New System.Drawing.Size(144, 17)
        Me.RadioButton_External_Reference.TabIndex = 20
        Me.RadioButton_External_Reference.TabStop = True
        Me.RadioButton_External_Reference.Text = "External SOP Reference:"
        Me.RadioButton_External_Reference.UseVisualStyleBackColor = True
        '
        'NumBox_Reference_Tau
        '
        Me.NumBox_Reference_Tau.Location = New System.Drawing.Point(217, 7)
        Me.NumBox_Reference_Tau.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumBox_Reference_Tau.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumBox_Reference_Tau.Name = "NumBox_Reference_Tau"
        Me.NumBox_Reference_Tau.Size = New System.Drawing.Size(37, 20)
        Me.NumBox_Reference_Tau.TabIndex = 21
        Me.NumBox_Reference_Tau.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'NumBox_Reference_ClkExp
        '
        Me.NumBox_Reference_ClkExp.Location = New System.Drawing.Point(299, 7)
        Me.NumBox_Reference_ClkExp.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBox_Reference_ClkExp.Name = "NumBox_Reference_ClkExp"
        Me.NumBox_Reference_ClkExp.Size = New System.Drawing.Size(37, 20)
        Me.NumBox_Reference_ClkExp.TabIndex = 22
        '
        'Numbox_Trigger_Threshold
        '
        Me.Numbox_Trigger_Threshold.DecimalPlaces = 2
        Me.Numbox_Trigger_Threshold.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Numbox_Trigger_Threshold.Location = New System.Drawing.Point(305, 31)
        Me.Numbox_Trigger_Threshold.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Numbox_Trigger_Threshold.Name = "Numbox_Trigger_Threshold"
        Me.Numbox_Trigger_Threshold.Size = New System.Drawing.Size(46, 20)
        Me.Numbox_Trigger_Threshold.TabIndex = 23
        Me.Numbox_Trigger_Threshold.Tag = ""
        Me.Numbox_Trigger_Threshold.Value = New Decimal(New Integer() {10, 0, 0, 131072})
        '
        'Button_Activate_Int_Trigger
        '
        Me.Button_Activate_Int_Trigger.Location = New System.Drawing.Point(6, 30)
        Me.Button_Activate_Int_Trigger.Name = "Button_Activate_Int_Trigger"
        Me.Button_Activate_Int_Trigger.Size = New System.Drawing.Size(64, 41)
        Me.Button_Activate_Int_Trigger.TabIndex = 26
        Me.Button_Activate_Int_Trigger.Text = "Start Recording"
        Me.Button_Activate_Int_Trigger.UseVisualStyleBackColor = True
        '
        'Label_Reference_Delay
        '
        Me.Label_Reference_Delay.AutoSize = True
        Me.Label_Reference_Delay.Location = New System.Drawing.Point(340, 10)
        Me.Label_Reference_Delay.Name = "Label_Reference_Delay"
        Me.Label_Reference_Delay.Size = New System.Drawing.Size(42, 13)
        Me.Label_Reference_Delay.TabIndex = 27
        Me.Label_Reference_Delay.Text = "= 10 ns"
        '
        'ComboBox_Reference_SOP
        '
        Me.ComboBox_Reference_SOP.FormattingEnabled = True
        Me.ComboBox_Reference_SOP.Items.AddRange(New Object() {"1; 0; 0", "-1; 0; 0", "0; 1; 0", "0; -1; 0", "0; 0; 1", "0; 0; -1"})
        Me.ComboBox_Reference_SOP.Location = New System.Drawing.Point(186, 144)
        Me.ComboBox_Reference_SOP.Name = "ComboBox_Reference_SOP"
        Me.ComboBox_Reference_SOP.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_Reference_SOP.TabIndex = 28
        '
        'Button_Set_Current_SOP
        '
        Me.Button_Set_Current_SOP.Location = New System.Drawing.Point(318, 143)
        Me.Button_Set_Current_SOP.Name = "Button_Set_Current_SOP"
        Me.Button_Set_Current_SOP.Size = New System.Drawing.Size(84, 23)
        Me.Button_Set_Current_SOP.TabIndex = 29
        Me.Button_Set_Current_SOP.Text = "Set Cur. SOP"
        Me.Button_Set_Current_SOP.UseVisualStyleBackColor = True
        '
        'Button_Set_Reference_SOP
        '
        Me.Button_Set_Reference_SOP.Location = New System.Drawing.Point(275, 143)
        Me.Button_Set_Reference_SOP.Name = "Button_Set_Reference_SOP"
        Me.Button_Set_Reference_SOP.Size = New System.Drawing.Size(37, 23)
        Me.Button_Set_Reference_SOP.TabIndex = 30
        Me.Button_Set_Reference_SOP.Text = "Set"
        Me.Button_Set_Reference_SOP.UseVisualStyleBackColor = True
        '
        'Label_Samples_Per_Block
        '
        Me.Label_Samples_Per_Block.AutoSize = True
        Me.Label_Samples_Per_Block.Location = New System.Drawing.Point(77, 57)
        Me.Label_Samples_Per_Block.Name = "Label_Samples_Per_Block"
        Me.Label_Samples_Per_Block.Size = New System.Drawing.Size(76, 13)
        Me.Label_Samples_Per_Block.TabIndex = 31
        Me.Label_Samples_Per_Block.Text = "(64 KiS/Block)"
        '
        'Label_ReferenceSOP
        '
        Me.Label_ReferenceSOP.AutoSize = True
        Me.Label_ReferenceSOP.Location = New System.Drawing.Point(183, 125)
        Me.Label_ReferenceSOP.Name = "Label_ReferenceSOP"
        Me.Label_ReferenceSOP.Size = New System.Drawing.Size(43, 13)
        Me.Label_ReferenceSOP.TabIndex = 32
        Me.Label_ReferenceSOP.Text = "[1; 0; 0]"
        '
        'Label_Threshold_In_Radians
        '
        Me.Label_Threshold_In_Radians.AutoSize = True
        Me.Label_Threshold_In_Radians.Location = New System.Drawing.Point(355, 34)
        Me.Label_Threshold_In_Radians.Name = "Label_Threshold_In_Radians"
        Me.Label_Threshold_In_Radians.Size = New System.Drawing.Size(46, 13)
        Me.Label_Threshold_In_Radians.TabIndex = 33
        Me.Label_Threshold_In_Radians.Text = "(0,1 rad)"
        '
        'NumBox_Frequency
        '
        Me.NumBox_Frequency.DecimalPlaces = 2
        Me.NumBox_Frequency.Increment = New Decimal(New Integer() {10, 0, 0, 131072})
        Me.NumBox_Frequency.Location = New System.Drawing.Point(99, 38)
        Me.NumBox_Frequency.Maximum = New Decimal(New Integer() {198, 0, 0, 0})
        Me.NumBox_Frequency.Minimum = New Decimal(New Integer() {191, 0, 0, 0})
        Me.NumBox_Frequency.Name = "NumBox_Frequency"
        Me.NumBox_Frequency.Size = New System.Drawing.Size(55, 20)
        Me.NumBox_Frequency.TabIndex = 34
        Me.NumBox_Frequency.Value = New Decimal(New Integer() {191, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Frequency (THz):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Reference Vector:"
        '
        'CheckBox_MultipleEvents
        '
        Me.CheckBox_MultipleEvents.AutoSize = True
        Me.CheckBox_MultipleEvents.Location = New System.Drawing.Point(237, 20)
        Me.CheckBox_MultipleEvents.Name = "CheckBox_MultipleEvents"
        Me.CheckBox_MultipleEvents.Size = New System.Drawing.Size(98, 17)
        Me.CheckBox_MultipleEvents.TabIndex = 35
        Me.CheckBox_MultipleEvents.Text = "Multiple Events"
        Me.CheckBox_MultipleEvents.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(503, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Status: "
        '
        'Label_Connected
        '
        Me.Label_Connected.AutoSize = True
        Me.Label_Connected.Location = New System.Drawing.Point(541, 14)
        Me.Label_Connected.Name = "Label_Connected"
        Me.Label_Connected.Size = New System.Drawing.Size(73, 13)
        Me.Label_Connected.TabIndex = 40
        Me.Label_Connected.Text = "Disconnected"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "ATE:"
        '
        'NumBox_ATE
        '
        Me.NumBox_ATE.Location = New System.Drawing.Point(40, 60)
        Me.NumBox_ATE.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumBox_ATE.Name = "NumBox_ATE"
        Me.NumBox_ATE.Size = New System.Drawing.Size(35, 20)
        Me.NumBox_ATE.TabIndex = 42
        Me.NumBox_ATE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(544, 367)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(79, 23)
        Me.CloseButton.TabIndex = 44
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Button_Show_Sphere_Live
        '
        Me.Button_Show_Sphere_Live.Location = New System.Drawing.Point(43, 306)
        Me.Button_Show_Sphere_Live.Name = "Button_Show_Sphere_Live"
        Me.Button_Show_Sphere_Live.Size = New System.Drawing.Size(131, 23)
        Me.Button_Show_Sphere_Live.TabIndex = 45
        Me.Button_Show_Sphere_Live.Text = "Poincare Sphere"
        Me.Button_Show_Sphere_Live.UseVisualStyleBackColor = True
        '
        'LabelSamplingRate
        '
        Me.LabelSamplingRate.AutoSize = True
        Me.LabelSamplingRate.Location = New System.Drawing.Point(79, 62)
        Me.LabelSamplingRate.Name = "LabelSamplingRate"
        Me.LabelSamplingRate.Size = New System.Drawing.Size(60, 13)
        Me.LabelSamplingRate.TabIndex = 76
        Me.LabelSamplingRate.Text = "(100 MS/s)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(159, 57)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(115, 13)
        Me.Label15.TabIndex = 77
        Me.Label15.Text = "Block Recording Time:"
        '
        'Label_RecordingTime
        '
        Me.Label_RecordingTime.AutoSize = True
        Me.Label_RecordingTime.Location = New System.Drawing.Point(273, 57)
        Me.Label_RecordingTime.Name = "Label_RecordingTime"
        Me.Label_RecordingTime.Size = New System.Drawing.Size(42, 13)
        Me.Label_RecordingTime.TabIndex = 78
        Me.Label_RecordingTime.Text = "10.2 µs"
        '
        'ComboBoxNormalization
        '
        Me.ComboBoxNormalization.FormattingEnabled = True
        Me.ComboBoxNormalization.Items.AddRange(New Object() {"Non-normalized", "Standard norm.", "Exact norm"})
        Me.ComboBoxNormalization.Location = New System.Drawing.Point(5, 118)
        Me.ComboBoxNormalization.Name = "ComboBoxNormalization"
        Me.ComboBoxNormalization.Size = New System.Drawing.Size(166, 21)
        Me.ComboBoxNormalization.TabIndex = 36
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 103)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(143, 13)
        Me.Label22.TabIndex = 83
        Me.Label22.Text = "Stokes Vector Normalization:"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(183, 93)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(441, 268)
        Me.TabControl1.TabIndex = 88
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBoxMemory)
        Me.TabPage1.Controls.Add(Me.GroupBoxSaveToDisk)
        Me.TabPage1.Controls.Add(Me.ComboBoxRecordStokesDOP)
        Me.TabPage1.Controls.Add(Me.NumBox_PowerLeftShift)
        Me.TabPage1.Controls.Add(Me.Numbox_Memory_Exponent)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label_Samples_Per_Block)
        Me.TabPage1.Controls.Add(Me.CheckBoxAutoPowerLeftShift)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label_RecordingTime)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(433, 242)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Memory"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBoxMemory
        '
        Me.GroupBoxMemory.Controls.Add(Me.ProgressBarMemory)
        Me.GroupBoxMemory.Controls.Add(Me.Button_Activate_Int_Trigger)
        Me.GroupBoxMemory.Controls.Add(Me.Label_CurBlock)
        Me.GroupBoxMemory.Controls.Add(Me.CheckBoxTriggerEvent)
        Me.GroupBoxMemory.Controls.Add(Me.CheckBox_MultipleEvents)
        Me.GroupBoxMemory.Location = New System.Drawing.Point(3, 86)
        Me.GroupBoxMemory.Name = "GroupBoxMemory"
        Me.GroupBoxMemory.Size = New System.Drawing.Size(423, 75)
        Me.GroupBoxMemory.TabIndex = 108
        Me.GroupBoxMemory.TabStop = False
        Me.GroupBoxMemory.Text = "Recording to Memory:"
        '
        'ProgressBarMemory
        '
        Me.ProgressBarMemory.Location = New System.Drawing.Point(82, 43)
        Me.ProgressBarMemory.Name = "ProgressBarMemory"
        Me.ProgressBarMemory.Size = New System.Drawing.Size(330, 12)
        Me.ProgressBarMemory.TabIndex = 105
        '
        'Label_CurBlock
        '
        Me.Label_CurBlock.AutoSize = True
        Me.Label_CurBlock.Location = New System.Drawing.Point(79, 58)
        Me.Label_CurBlock.Name = "Label_CurBlock"
        Me.Label_CurBlock.Size = New System.Drawing.Size(106, 13)
        Me.Label_CurBlock.TabIndex = 104
        Me.Label_CurBlock.Text = "000 Events recorded"
        '
        'CheckBoxTriggerEvent
        '
        Me.CheckBoxTriggerEvent.AutoSize = True
        Me.CheckBoxTriggerEvent.Location = New System.Drawing.Point(83, 20)
        Me.CheckBoxTriggerEvent.Name = "CheckBoxTriggerEvent"
        Me.CheckBoxTriggerEvent.Size = New System.Drawing.Size(142, 17)
        Me.CheckBoxTriggerEvent.TabIndex = 89
        Me.CheckBoxTriggerEvent.Text = "Trigger-Event Recording"
        Me.CheckBoxTriggerEvent.UseVisualStyleBackColor = True
        '
        'GroupBoxSaveToDisk
        '
        Me.GroupBoxSaveToDisk.Controls.Add(Me.Label13)
        Me.GroupBoxSaveToDisk.Controls.Add(Me.ProgressBarFile)
        Me.GroupBoxSaveToDisk.Controls.Add(Me.Label12)
        Me.GroupBoxSaveToDisk.Controls.Add(Me.ProgressBarTransfer)
        Me.GroupBoxSaveToDisk.Controls.Add(Me.ButtonStartSaving)
        Me.GroupBoxSaveToDisk.Controls.Add(Me.Label_CurFile)
        Me.GroupBoxSaveToDisk.Location = New System.Drawing.Point(3, 167)
        Me.GroupBoxSaveToDisk.Name = "GroupBoxSaveToDisk"
        Me.GroupBoxSaveToDisk.Size = New System.Drawing.Size(423, 70)
        Me.GroupBoxSaveToDisk.TabIndex = 109
        Me.GroupBoxSaveToDisk.TabStop = False
        Me.GroupBoxSaveToDisk.Text = "Saving to Disk:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(244, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(87, 13)
        Me.Label13.TabIndex = 114
        Me.Label13.Text = "Saving Progress:"
        '
        'ProgressBarFile
        '
        Me.ProgressBarFile.Location = New System.Drawing.Point(247, 36)
        Me.ProgressBarFile.Name = "ProgressBarFile"
        Me.ProgressBarFile.Size = New System.Drawing.Size(150, 12)
        Me.ProgressBarFile.TabIndex = 113
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(80, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(93, 13)
        Me.Label12.TabIndex = 112
        Me.Label12.Text = "Transfer Progress:"
        '
        'ProgressBarTransfer
        '
        Me.ProgressBarTransfer.Location = New System.Drawing.Point(81, 36)
        Me.ProgressBarTransfer.Name = "ProgressBarTransfer"
        Me.ProgressBarTransfer.Size = New System.Drawing.Size(150, 12)
        Me.ProgressBarTransfer.TabIndex = 111
        '
        'ButtonStartSaving
        '
        Me.ButtonStartSaving.Location = New System.Drawing.Point(6, 24)
        Me.ButtonStartSaving.Name = "ButtonStartSaving"
        Me.ButtonStartSaving.Size = New System.Drawing.Size(64, 41)
        Me.ButtonStartSaving.TabIndex = 110
        Me.ButtonStartSaving.Text = "Start Saving"
        Me.ButtonStartSaving.UseVisualStyleBackColor = True
        '
        'Label_CurFile
        '
        Me.Label_CurFile.AutoSize = True
        Me.Label_CurFile.Location = New System.Drawing.Point(80, 52)
        Me.Label_CurFile.Name = "Label_CurFile"
        Me.Label_CurFile.Size = New System.Drawing.Size(81, 13)
        Me.Label_CurFile.TabIndex = 109
        Me.Label_CurFile.Text = "000 Files saved"
        '
        'ComboBoxRecordStokesDOP
        '
        Me.ComboBoxRecordStokesDOP.FormattingEnabled = True
        Me.ComboBoxRecordStokesDOP.Items.AddRange(New Object() {"Stokes + Power", "Stokes + DOP"})
        Me.ComboBoxRecordStokesDOP.Location = New System.Drawing.Point(9, 20)
        Me.ComboBoxRecordStokesDOP.Name = "ComboBoxRecordStokesDOP"
        Me.ComboBoxRecordStokesDOP.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRecordStokesDOP.TabIndex = 91
        '
        'NumBox_PowerLeftShift
        '
        Me.NumBox_PowerLeftShift.Location = New System.Drawing.Point(273, 20)
        Me.NumBox_PowerLeftShift.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBox_PowerLeftShift.Name = "NumBox_PowerLeftShift"
        Me.NumBox_PowerLeftShift.Size = New System.Drawing.Size(33, 20)
        Me.NumBox_PowerLeftShift.TabIndex = 92
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(118, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 13)
        Me.Label7.TabIndex = 93
        Me.Label7.Text = "Power (in µW) fractional bits:"
        '
        'CheckBoxAutoPowerLeftShift
        '
        Me.CheckBoxAutoPowerLeftShift.AutoSize = True
        Me.CheckBoxAutoPowerLeftShift.Checked = True
        Me.CheckBoxAutoPowerLeftShift.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAutoPowerLeftShift.Location = New System.Drawing.Point(310, 22)
        Me.CheckBoxAutoPowerLeftShift.Name = "CheckBoxAutoPowerLeftShift"
        Me.CheckBoxAutoPowerLeftShift.Size = New System.Drawing.Size(47, 17)
        Me.CheckBoxAutoPowerLeftShift.TabIndex = 94
        Me.CheckBoxAutoPowerLeftShift.Text = "auto"
        Me.CheckBoxAutoPowerLeftShift.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = "ME:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBoxDispGating)
        Me.TabPage2.Controls.Add(Me.GroupBoxGateTrigRisFal)
        Me.TabPage2.Controls.Add(Me.GroupBoxPowerEventEdge)
        Me.TabPage2.Controls.Add(Me.GroupBoxPowerEventTrigGat)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(433, 242)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Triggering / Gating"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBoxDispGating
        '
        Me.GroupBoxDispGating.Controls.Add(Me.Label28)
        Me.GroupBoxDispGating.Controls.Add(Me.Label27)
        Me.GroupBoxDispGating.Controls.Add(Me.CheckBoxExclDispFromGating)
        Me.GroupBoxDispGating.Enabled = False
        Me.GroupBoxDispGating.Location = New System.Drawing.Point(303, 45)
        Me.GroupBoxDispGating.Name = "GroupBoxDispGating"
        Me.GroupBoxDispGating.Size = New System.Drawing.Size(112, 70)
        Me.GroupBoxDispGating.TabIndex = 90
        Me.GroupBoxDispGating.TabStop = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(23, 46)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(38, 13)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "Gating"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(23, 30)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(67, 13)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Display from "
        '
        'CheckBoxExclDispFromGating
        '
        Me.CheckBoxExclDispFromGating.AutoSize = True
        Me.CheckBoxExclDispFromGating.Checked = True
        Me.CheckBoxExclDispFromGating.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxExclDispFromGating.Location = New System.Drawing.Point(6, 14)
        Me.CheckBoxExclDispFromGating.Name = "CheckBoxExclDispFromGating"
        Me.CheckBoxExclDispFromGating.Size = New System.Drawing.Size(101, 17)
        Me.CheckBoxExclDispFromGating.TabIndex = 0
        Me.CheckBoxExclDispFromGating.Text = "Exclude Sphere"
        Me.CheckBoxExclDispFromGating.UseVisualStyleBackColor = True
        '
        'GroupBoxGateTrigRisFal
        '
        Me.GroupBoxGateTrigRisFal.Controls.Add(Me.RadioButtonIntGateTrigActLow1)
        Me.GroupBoxGateTrigRisFal.Controls.Add(Me.RadioButtonIntGateTrigActLow0)
        Me.GroupBoxGateTrigRisFal.Location = New System.Drawing.Point(137, 23)
        Me.GroupBoxGateTrigRisFal.Name = "GroupBoxGateTrigRisFal"
        Me.GroupBoxGateTrigRisFal.Size = New System.Drawing.Size(149, 53)
        Me.GroupBoxGateTrigRisFal.TabIndex = 87
        Me.GroupBoxGateTrigRisFal.TabStop = False
        '
        'RadioButtonIntGateTrigActLow1
        '
        Me.RadioButtonIntGateTrigActLow1.AutoSize = True
        Me.RadioButtonIntGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonIntGateTrigActLow1.Name = "RadioButtonIntGateTrigActLow1"
        Me.RadioButtonIntGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonIntGateTrigActLow1.TabIndex = 1
        Me.RadioButtonIntGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonIntGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrigActLow0
        '
        Me.RadioButtonIntGateTrigActLow0.AutoSize = True
        Me.RadioButtonIntGateTrigActLow0.Checked = True
        Me.RadioButtonIntGateTrigActLow0.Location = New System.Drawing.Point(5, 10)
        Me.RadioButtonIntGateTrigActLow0.Name = "RadioButtonIntGateTrigActLow0"
        Me.RadioButtonIntGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonIntGateTrigActLow0.TabIndex = 0
        Me.RadioButtonIntGateTrigActLow0.TabStop = True
        Me.RadioButtonIntGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonIntGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerEventEdge
        '
        Me.GroupBoxPowerEventEdge.Controls.Add(Me.RadioButtonPowGateTrigActLow1)
        Me.GroupBoxPowerEventEdge.Controls.Add(Me.RadioButtonPowGateTrigActLow0)
        Me.GroupBoxPowerEventEdge.Enabled = False
        Me.GroupBoxPowerEventEdge.Location = New System.Drawing.Point(137, 97)
        Me.GroupBoxPowerEventEdge.Name = "GroupBoxPowerEventEdge"
        Me.GroupBoxPowerEventEdge.Size = New System.Drawing.Size(149, 49)
        Me.GroupBoxPowerEventEdge.TabIndex = 89
        Me.GroupBoxPowerEventEdge.TabStop = False
        '
        'RadioButtonPowGateTrigActLow1
        '
        Me.RadioButtonPowGateTrigActLow1.AutoSize = True
        Me.RadioButtonPowGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonPowGateTrigActLow1.Name = "RadioButtonPowGateTrigActLow1"
        Me.RadioButtonPowGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonPowGateTrigActLow1.TabIndex = 1
        Me.RadioButtonPowGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonPowGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrigActLow0
        '
        Me.RadioButtonPowGateTrigActLow0.AutoSize = True
        Me.RadioButtonPowGateTrigActLow0.Checked = True
        Me.RadioButtonPowGateTrigActLow0.Location = New System.Drawing.Point(5, 10)
        Me.RadioButtonPowGateTrigActLow0.Name = "RadioButtonPowGateTrigActLow0"
        Me.RadioButtonPowGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonPowGateTrigActLow0.TabIndex = 0
        Me.RadioButtonPowGateTrigActLow0.TabStop = True
        Me.RadioButtonPowGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonPowGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerEventTrigGat
        '
        Me.GroupBoxPowerEventTrigGat.Controls.Add(Me.RadioButtonPowGateTrig0)
        Me.GroupBoxPowerEventTrigGat.Controls.Add(Me.RadioButtonPowGateTrig1)
        Me.GroupBoxPowerEventTrigGat.Controls.Add(Me.RadioButtonPowGateTrig2)
        Me.GroupBoxPowerEventTrigGat.Enabled = False
        Me.GroupBoxPowerEventTrigGat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxPowerEventTrigGat.Location = New System.Drawing.Point(16, 83)
        Me.GroupBoxPowerEventTrigGat.Name = "GroupBoxPowerEventTrigGat"
        Me.GroupBoxPowerEventTrigGat.Size = New System.Drawing.Size(127, 69)
        Me.GroupBoxPowerEventTrigGat.TabIndex = 89
        Me.GroupBoxPowerEventTrigGat.TabStop = False
        Me.GroupBoxPowerEventTrigGat.Text = "Internal: Power event"
        '
        'RadioButtonPowGateTrig0
        '
        Me.RadioButtonPowGateTrig0.AutoSize = True
        Me.RadioButtonPowGateTrig0.Checked = True
        Me.RadioButtonPowGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonPowGateTrig0.Name = "RadioButtonPowGateTrig0"
        Me.RadioButtonPowGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonPowGateTrig0.TabIndex = 87
        Me.RadioButtonPowGateTrig0.TabStop = True
        Me.RadioButtonPowGateTrig0.Text = "Disabled"
        Me.RadioButtonPowGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrig1
        '
        Me.RadioButtonPowGateTrig1.AutoSize = True
        Me.RadioButtonPowGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonPowGateTrig1.Name = "RadioButtonPowGateTrig1"
        Me.RadioButtonPowGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonPowGateTrig1.TabIndex = 84
        Me.RadioButtonPowGateTrig1.Text = "Triggering"
        Me.RadioButtonPowGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrig2
        '
        Me.RadioButtonPowGateTrig2.AutoSize = True
        Me.RadioButtonPowGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig2.Location = New System.Drawing.Point(7, 51)
        Me.RadioButtonPowGateTrig2.Name = "RadioButtonPowGateTrig2"
        Me.RadioButtonPowGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonPowGateTrig2.TabIndex = 85
        Me.RadioButtonPowGateTrig2.Text = "Gating"
        Me.RadioButtonPowGateTrig2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.LabelBNCDelay)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.NumBoxBNCDelayClkExp)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.NumBoxBNCDelayTau)
        Me.GroupBox3.Controls.Add(Me.RadioButtonExtGateTrigActLow1)
        Me.GroupBox3.Controls.Add(Me.RadioButtonExtGateTrigActLow0)
        Me.GroupBox3.Location = New System.Drawing.Point(137, 158)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(247, 77)
        Me.GroupBox3.TabIndex = 88
        Me.GroupBox3.TabStop = False
        '
        'LabelBNCDelay
        '
        Me.LabelBNCDelay.AutoSize = True
        Me.LabelBNCDelay.Location = New System.Drawing.Point(200, 50)
        Me.LabelBNCDelay.Name = "LabelBNCDelay"
        Me.LabelBNCDelay.Size = New System.Drawing.Size(27, 13)
        Me.LabelBNCDelay.TabIndex = 9
        Me.LabelBNCDelay.Text = "0 ns"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(150, 50)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(50, 13)
        Me.Label30.TabIndex = 6
        Me.Label30.Text = "x 10 ns ="
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(83, 50)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(27, 13)
        Me.Label29.TabIndex = 5
        Me.Label29.Text = "x 2^"
        '
        'NumBoxBNCDelayClkExp
        '
        Me.NumBoxBNCDelayClkExp.Location = New System.Drawing.Point(110, 47)
        Me.NumBoxBNCDelayClkExp.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBoxBNCDelayClkExp.Name = "NumBoxBNCDelayClkExp"
        Me.NumBoxBNCDelayClkExp.Size = New System.Drawing.Size(36, 20)
        Me.NumBoxBNCDelayClkExp.TabIndex = 4
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 50)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(37, 13)
        Me.Label26.TabIndex = 3
        Me.Label26.Text = "Delay:"
        '
        'NumBoxBNCDelayTau
        '
        Me.NumBoxBNCDelayTau.Location = New System.Drawing.Point(44, 47)
        Me.NumBoxBNCDelayTau.Maximum = New Decimal(New Integer() {140, 0, 0, 0})
        Me.NumBoxBNCDelayTau.Minimum = New Decimal(New Integer() {13, 0, 0, 0})
        Me.NumBoxBNCDelayTau.Name = "NumBoxBNCDelayTau"
        Me.NumBoxBNCDelayTau.Size = New System.Drawing.Size(38, 20)
        Me.NumBoxBNCDelayTau.TabIndex = 2
        Me.NumBoxBNCDelayTau.Value = New Decimal(New Integer() {13, 0, 0, 0})
        '
        'RadioButtonExtGateTrigActLow1
        '
        Me.RadioButtonExtGateTrigActLow1.AutoSize = True
        Me.RadioButtonExtGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonExtGateTrigActLow1.Name = "RadioButtonExtGateTrigActLow1"
        Me.RadioButtonExtGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonExtGateTrigActLow1.TabIndex = 1
        Me.RadioButtonExtGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonExtGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrigActLow0
        '
        Me.RadioButtonExtGateTrigActLow0.AutoSize = True
        Me.RadioButtonExtGateTrigActLow0.Checked = True
        Me.RadioButtonExtGateTrigActLow0.Location = New System.Drawing.Point(5, 10)
        Me.RadioButtonExtGateTrigActLow0.Name = "RadioButtonExtGateTrigActLow0"
        Me.RadioButtonExtGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonExtGateTrigActLow0.TabIndex = 0
        Me.RadioButtonExtGateTrigActLow0.TabStop = True
        Me.RadioButtonExtGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonExtGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig0)
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig1)
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig2)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 161)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(127, 72)
        Me.GroupBox2.TabIndex = 88
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "External signal (BNC)"
        '
        'RadioButtonExtGateTrig0
        '
        Me.RadioButtonExtGateTrig0.AutoSize = True
        Me.RadioButtonExtGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonExtGateTrig0.Name = "RadioButtonExtGateTrig0"
        Me.RadioButtonExtGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonExtGateTrig0.TabIndex = 87
        Me.RadioButtonExtGateTrig0.Text = "Disabled"
        Me.RadioButtonExtGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrig1
        '
        Me.RadioButtonExtGateTrig1.AutoSize = True
        Me.RadioButtonExtGateTrig1.Checked = True
        Me.RadioButtonExtGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonExtGateTrig1.Name = "RadioButtonExtGateTrig1"
        Me.RadioButtonExtGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonExtGateTrig1.TabIndex = 84
        Me.RadioButtonExtGateTrig1.TabStop = True
        Me.RadioButtonExtGateTrig1.Text = "Triggering"
        Me.RadioButtonExtGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrig2
        '
        Me.RadioButtonExtGateTrig2.AutoSize = True
        Me.RadioButtonExtGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig2.Location = New System.Drawing.Point(7, 51)
        Me.RadioButtonExtGateTrig2.Name = "RadioButtonExtGateTrig2"
        Me.RadioButtonExtGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonExtGateTrig2.TabIndex = 85
        Me.RadioButtonExtGateTrig2.Text = "Gating"
        Me.RadioButtonExtGateTrig2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig0)
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(127, 69)
        Me.GroupBox1.TabIndex = 87
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Internal: SOP event"
        '
        'RadioButtonIntGateTrig0
        '
        Me.RadioButtonIntGateTrig0.AutoSize = True
        Me.RadioButtonIntGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonIntGateTrig0.Name = "RadioButtonIntGateTrig0"
        Me.RadioButtonIntGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonIntGateTrig0.TabIndex = 87
        Me.RadioButtonIntGateTrig0.Text = "Disabled"
        Me.RadioButtonIntGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrig1
        '
        Me.RadioButtonIntGateTrig1.AutoSize = True
        Me.RadioButtonIntGateTrig1.Checked = True
        Me.RadioButtonIntGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonIntGateTrig1.Name = "RadioButtonIntGateTrig1"
        Me.RadioButtonIntGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonIntGateTrig1.TabIndex = 84
        Me.RadioButtonIntGateTrig1.TabStop = True
        Me.RadioButtonIntGateTrig1.Text = "Triggering"
        Me.RadioButtonIntGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrig2
        '
        Me.RadioButtonIntGateTrig2.AutoSize = True
        Me.RadioButtonIntGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig2.Location = New System.Drawing.Point(7, 51)
        Me.RadioButtonIntGateTrig2.Name = "RadioButtonIntGateTrig2"
        Me.RadioButtonIntGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonIntGateTrig2.TabIndex = 85
        Me.RadioButtonIntGateTrig2.Text = "Gating"
        Me.RadioButtonIntGateTrig2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.LabelWarningDelay)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.NumBox_Reference_Tau)
        Me.TabPage3.Controls.Add(Me.NumBox_Reference_ClkExp)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.Label_Reference_Delay)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.TabControl2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(433, 242)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Internal Trigger"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LabelWarningDelay
        '
        Me.LabelWarningDelay.AutoSize = True
        Me.LabelWarningDelay.ForeColor = System.Drawing.Color.Red
        Me.LabelWarningDelay.Location = New System.Drawing.Point(179, 29)
        Me.LabelWarningDelay.Name = "LabelWarningDelay"
        Me.LabelWarningDelay.Size = New System.Drawing.Size(196, 13)
        Me.LabelWarningDelay.TabIndex = 40
        Me.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(71, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(108, 13)
        Me.Label19.TabIndex = 52
        Me.Label19.Text = "Delay Time Constant:"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Controls.Add(Me.TabPage8)
        Me.TabControl2.Location = New System.Drawing.Point(6, 38)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(424, 201)
        Me.TabControl2.TabIndex = 51
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.ProgressBarTrigger)
        Me.TabPage7.Controls.Add(Me.Label11)
        Me.TabPage7.Controls.Add(Me.Label_Current_Trigger_Signal)
        Me.TabPage7.Controls.Add(Me.RadioButton_Delayed_Reference)
        Me.TabPage7.Controls.Add(Me.Label32)
        Me.TabPage7.Controls.Add(Me.ComboBox_Reference_SOP)
        Me.TabPage7.Controls.Add(Me.PowerThreshForSOPTRig)
        Me.TabPage7.Controls.Add(Me.Label5)
        Me.TabPage7.Controls.Add(Me.Label8)
        Me.TabPage7.Controls.Add(Me.Button_Set_Current_SOP)
        Me.TabPage7.Controls.Add(Me.Label6)
        Me.TabPage7.Controls.Add(Me.Numbox_Trigger_Threshold)
        Me.TabPage7.Controls.Add(Me.Label16)
        Me.TabPage7.Controls.Add(Me.Label_Threshold_In_Radians)
        Me.TabPage7.Controls.Add(Me.RadioButton_External_Reference)
        Me.TabPage7.Controls.Add(Me.LabelThresKrads)
        Me.TabPage7.Controls.Add(Me.Label_ReferenceSOP)
        Me.TabPage7.Controls.Add(Me.Button_Set_Reference_SOP)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(416, 175)
        Me.TabPage7.TabIndex = 0
        Me.TabPage7.Text = "SOP Event"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(369, 10)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(24, 13)
        Me.Label32.TabIndex = 50
        Me.Label32.Text = "µW"
        '
        'PowerThreshForSOPTRig
        '
        Me.PowerThreshForSOPTRig.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.PowerThreshForSOPTRig.Location = New System.Drawing.Point(305, 6)
        Me.PowerThreshForSOPTRig.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.PowerThreshForSOPTRig.Name = "PowerThreshForSOPTRig"
        Me.PowerThreshForSOPTRig.Size = New System.Drawing.Size(60, 20)
        Me.PowerThreshForSOPTRig.TabIndex = 48
        Me.PowerThreshForSOPTRig.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PowerThreshForSOPTRig.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(154, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(147, 13)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Trigger Signal Power Thresh.:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(166, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(117, 13)
        Me.Label16.TabIndex = 39
        Me.Label16.Text = "Corresp. SOP variation:"
        '
        'LabelThresKrads
        '
        Me.LabelThresKrads.AutoSize = True
        Me.LabelThresKrads.Location = New System.Drawing.Point(286, 102)
        Me.LabelThresKrads.Name = "LabelThresKrads"
        Me.LabelThresKrads.Size = New System.Drawing.Size(65, 13)
        Me.LabelThresKrads.TabIndex = 38
        Me.LabelThresKrads.Text = "1000 krad/s"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBoxPowerTransients)
        Me.TabPage8.Controls.Add(Me.NumBox_PowThreshold)
        Me.TabPage8.Controls.Add(Me.Label25)
        Me.TabPage8.Controls.Add(Me.Label24)
        Me.TabPage8.Controls.Add(Me.Label23)
        Me.TabPage8.Controls.Add(Me.Label21)
        Me.TabPage8.Controls.Add(Me.RadioButtonPowThresh)
        Me.TabPage8.Controls.Add(Me.Button_Set_Current_Pow)
        Me.TabPage8.Controls.Add(Me.NumBox_PowTarget)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(416, 175)
        Me.TabPage8.TabIndex = 1
        Me.TabPage8.Text = "Power Event"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerTransients
        '
        Me.GroupBoxPowerTransients.Controls.Add(Me.RadioButtonPowTrans)
        Me.GroupBoxPowerTransients.Controls.Add(Me.NumericUpDown_PowTransFact)
        Me.GroupBoxPowerTransients.Controls.Add(Me.Label20)
        Me.GroupBoxPowerTransients.Location = New System.Drawing.Point(6, 19)
        Me.GroupBoxPowerTransients.Name = "GroupBoxPowerTransients"
        Me.GroupBoxPowerTransients.Size = New System.Drawing.Size(404, 44)
        Me.GroupBoxPowerTransients.TabIndex = 52
        Me.GroupBoxPowerTransients.TabStop = False
        '
        'RadioButtonPowTrans
        '
        Me.RadioButtonPowTrans.AutoSize = True
        Me.RadioButtonPowTrans.Location = New System.Drawing.Point(13, 13)
        Me.RadioButtonPowTrans.Name = "RadioButtonPowTrans"
        Me.RadioButtonPowTrans.Size = New System.Drawing.Size(126, 17)
        Me.RadioButtonPowTrans.TabIndex = 48
        Me.RadioButtonPowTrans.Text = "Gradient Detection: ±"
        Me.RadioButtonPowTrans.UseVisualStyleBackColor = True
        '
        'NumericUpDown_PowTransFact
        '
        Me.NumericUpDown_PowTransFact.DecimalPlaces = 2
        Me.NumericUpDown_PowTransFact.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericUpDown_PowTransFact.Location = New System.Drawing.Point(140, 13)
        Me.NumericUpDown_PowTransFact.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumericUpDown_PowTransFact.Name = "NumericUpDown_PowTransFact"
        Me.NumericUpDown_PowTransFact.Size = New System.Drawing.Size(52, 20)
        Me.NumericUpDown_PowTransFact.TabIndex = 50
        Me.NumericUpDown_PowTransFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_PowTransFact.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(198, 15)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(151, 13)
        Me.Label20.TabIndex = 51
        Me.Label20.Text = "dB within Delay Time Constant"
        '
        'NumBox_PowThreshold
        '
        Me.NumBox_PowThreshold.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumBox_PowThreshold.Location = New System.Drawing.Point(172, 91)
        Me.NumBox_PowThreshold.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumBox_PowThreshold.Name = "NumBox_PowThreshold"
        Me.NumBox_PowThreshold.Size = New System.Drawing.Size(59, 20)
        Me.NumBox_PowThreshold.TabIndex = 0
        Me.NumBox_PowThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumBox_PowThreshold.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(55, 94)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(115, 13)
        Me.Label25.TabIndex = 43
        Me.Label25.Text = "Deviation Tolerance: ±"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(126, 119)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(41, 13)
        Me.Label24.TabIndex = 42
        Me.Label24.Text = "Target:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(236, 119)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(24, 13)
        Me.Label23.TabIndex = 41
        Me.Label23.Text = "µW"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(236, 94)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(24, 13)
        Me.Label21.TabIndex = 40
        Me.Label21.Text = "µW"
        '
        'RadioButtonPowThresh
        '
        Me.RadioButtonPowThresh.AutoSize = True
        Me.RadioButtonPowThresh.Checked = True
        Me.RadioButtonPowThresh.Location = New System.Drawing.Point(19, 69)
        Me.RadioButtonPowThresh.Name = "RadioButtonPowThresh"
        Me.RadioButtonPowThresh.Size = New System.Drawing.Size(122, 17)
        Me.RadioButtonPowThresh.TabIndex = 49
        Me.RadioButtonPowThresh.TabStop = True
        Me.RadioButtonPowThresh.Text = "Deviation Detection:"
        Me.RadioButtonPowThresh.UseVisualStyleBackColor = True
        '
        'Button_Set_Current_Pow
        '
        Me.Button_Set_Current_Pow.Location = New System.Drawing.Point(262, 113)
        Me.Button_Set_Current_Pow.Name = "Button_Set_Current_Pow"
        Me.Button_Set_Current_Pow.Size = New System.Drawing.Size(84, 23)
        Me.Button_Set_Current_Pow.TabIndex = 31
        Me.Button_Set_Current_Pow.Text = "Set Curr. Pow."
        Me.Button_Set_Current_Pow.UseVisualStyleBackColor = True
        '
        'NumBox_PowTarget
        '
        Me.NumBox_PowTarget.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumBox_PowTarget.Location = New System.Drawing.Point(171, 116)
        Me.NumBox_PowTarget.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumBox_PowTarget.Name = "NumBox_PowTarget"
        Me.NumBox_PowTarget.Size = New System.Drawing.Size(60, 20)
        Me.NumBox_PowTarget.TabIndex = 1
        Me.NumBox_PowTarget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumBox_PowTarget.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ButtonResetDarkCurrent)
        Me.TabPage4.Controls.Add(Me.ButtonWriteCalToFlash)
        Me.TabPage4.Controls.Add(Me.GroupBoxUserCalibration)
        Me.TabPage4.Controls.Add(Me.RadioButtonExtCalibration)
        Me.TabPage4.Controls.Add(Me.RadioButtonFactoryCalibration)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(433, 242)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Calibration"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ButtonResetDarkCurrent
        '
        Me.ButtonResetDarkCurrent.Location = New System.Drawing.Point(14, 152)
        Me.ButtonResetDarkCurrent.Name = "ButtonResetDarkCurrent"
        Me.ButtonResetDarkCurrent.Size = New System.Drawing.Size(176, 23)
        Me.ButtonResetDarkCurrent.TabIndex = 93
        Me.ButtonResetDarkCurrent.Text = "Reset Dark Current"
        Me.ButtonResetDarkCurrent.UseVisualStyleBackColor = True
        '
        'ButtonWriteCalToFlash
        '
        Me.ButtonWriteCalToFlash.Location = New System.Drawing.Point(14, 181)
        Me.ButtonWriteCalToFlash.Name = "ButtonWriteCalToFlash"
        Me.ButtonWriteCalToFlash.Size = New System.Drawing.Size(176, 23)
        Me.ButtonWriteCalToFlash.TabIndex = 92
        Me.ButtonWriteCalToFlash.Text = "Rewrite PM1000 Flash Memory"
        Me.ButtonWriteCalToFlash.UseVisualStyleBackColor = True
        '
        'GroupBoxUserCalibration
        '
        Me.GroupBoxUserCalibration.Controls.Add(Me.ButtonSaveCalToFile)
        Me.GroupBoxUserCalibration.Controls.Add(Me.ButtonLoadCalFromFile)
        Me.GroupBoxUserCalibration.Enabled = False
        Me.GroupBoxUserCalibration.Location = New System.Drawing.Point(129, 46)
        Me.GroupBoxUserCalibration.Name = "GroupBoxUserCalibration"
        Me.GroupBoxUserCalibration.Size = New System.Drawing.Size(220, 91)
        Me.GroupBoxUserCalibration.TabIndex = 2
        Me.GroupBoxUserCalibration.TabStop = False
        Me.GroupBoxUserCalibration.Text = "User Calibration Options:"
        '
        'ButtonSaveCalToFile
        '
        Me.ButtonSaveCalToFile.Location = New System.Drawing.Point(6, 26)
        Me.ButtonSaveCalToFile.Name = "ButtonSaveCalToFile"
        Me.ButtonSaveCalToFile.Size = New System.Drawing.Size(203, 23)
        Me.ButtonSaveCalToFile.TabIndex = 91
        Me.ButtonSaveCalToFile.Text = "Save from PM1000 to PC File"
        Me.ButtonSaveCalToFile.UseVisualStyleBackColor = True
        '
        'ButtonLoadCalFromFile
        '
        Me.ButtonLoadCalFromFile.Location = New System.Drawing.Point(6, 55)
        Me.ButtonLoadCalFromFile.Name = "ButtonLoadCalFromFile"
        Me.ButtonLoadCalFromFile.Size = New System.Drawing.Size(203, 23)
        Me.ButtonLoadCalFromFile.TabIndex = 90
        Me.ButtonLoadCalFromFile.Text = "Load from PC File to PM1000"
        Me.ButtonLoadCalFromFile.UseVisualStyleBackColor = True
        '
        'RadioButtonExtCalibration
        '
        Me.RadioButtonExtCalibration.AutoSize = True
        Me.RadioButtonExtCalibration.Location = New System.Drawing.Point(14, 46)
        Me.RadioButtonExtCalibration.Name = "RadioButtonExtCalibration"
        Me.RadioButtonExtCalibration.Size = New System.Drawing.Size(99, 17)
        Me.RadioButtonExtCalibration.TabIndex = 1
        Me.RadioButtonExtCalibration.Text = "User Calibration"
        Me.RadioButtonExtCalibration.UseVisualStyleBackColor = True
        '
        'RadioButtonFactoryCalibration
        '
        Me.RadioButtonFactoryCalibration.AutoSize = True
        Me.RadioButtonFactoryCalibration.Checked = True
        Me.RadioButtonFactoryCalibration.Location = New System.Drawing.Point(14, 20)
        Me.RadioButtonFactoryCalibration.Name = "RadioButtonFactoryCalibration"
        Me.RadioButtonFactoryCalibration.Size = New System.Drawing.Size(112, 17)
        Me.RadioButtonFactoryCalibration.TabIndex = 0
        Me.RadioButtonFactoryCalibration.TabStop = True
        Me.RadioButtonFactoryCalibration.Text = "Factory Calibration"
        Me.RadioButtonFactoryCalibration.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.GroupBox_Mueller)
        Me.TabPage5.Controls.Add(Me.Label14)
        Me.TabPage5.Controls.Add(Me.GroupBox_PDL)
        Me.TabPage5.Controls.Add(Me.Button_EPS_Connect)
        Me.TabPage5.Controls.Add(Me.Button_EPS_Refresh)
        Me.TabPage5.Controls.Add(Me.ComboBox_EPS_List)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(433, 242)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Device Test"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBoxSwitch2)
        Me.GroupBox4.Controls.Add(Me.CheckBoxSwitch1)
        Me.GroupBox4.Location = New System.Drawing.Point(199, 65)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(168, 71)
        Me.GroupBox4.TabIndex = 96
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Optional Optical Switches"
        '
        'CheckBoxSwitch2
        '
        Me.CheckBoxSwitch2.AutoSize = True
        Me.CheckBoxSwitch2.Location = New System.Drawing.Point(12, 44)
        Me.CheckBoxSwitch2.Name = "CheckBoxSwitch2"
        Me.CheckBoxSwitch2.Size = New System.Drawing.Size(134, 17)
        Me.CheckBoxSwitch2.TabIndex = 1
        Me.CheckBoxSwitch2.Text = "Switch2 (Forw/Backw)"
        Me.CheckBoxSwitch2.UseVisualStyleBackColor = True
        '
        'CheckBoxSwitch1
        '
        Me.CheckBoxSwitch1.AutoSize = True
        Me.CheckBoxSwitch1.Location = New System.Drawing.Point(12, 21)
        Me.CheckBoxSwitch1.Name = "CheckBoxSwitch1"
        Me.CheckBoxSwitch1.Size = New System.Drawing.Size(118, 17)
        Me.CheckBoxSwitch1.TabIndex = 0
        Me.CheckBoxSwitch1.Text = "Switch1 (Ref/DUT)"
        Me.CheckBoxSwitch1.UseVisualStyleBackColor = True
        '
        'GroupBox_Mueller
        '
        Me.GroupBox_Mueller.Controls.Add(Me.ComboBoxIStates)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Sweep_LU1000)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_Ref_OldTable)
        Me.GroupBox_Mueller.Controls.Add(Me.ButtonDUTDelayMeas)
        Me.GroupBox_Mueller.Controls.Add(Me.CheckBoxDispTable)
        Me.GroupBox_Mueller.Controls.Add(Me.CheckBoxSyncBNC1)
        Me.GroupBox_Mueller.Controls.Add(Me.Label17)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_DUT)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_Ref)
        Me.GroupBox_Mueller.Enabled = False
        Me.GroupBox_Mueller.Location = New System.Drawing.Point(16, 132)
        Me.GroupBox_Mueller.Name = "GroupBox_Mueller"
        Me.GroupBox_Mueller.Size = New System.Drawing.Size(385, 107)
        Me.GroupBox_Mueller.TabIndex = 95
        Me.GroupBox_Mueller.TabStop = False
        Me.GroupBox_Mueller.Text = "PDL by Mueller-Matrix"
        '
        'ComboBoxIStates
        '
        Me.ComboBoxIStates.FormattingEnabled = True
        Me.ComboBoxIStates.Items.AddRange(New Object() {"20 (dodecahedron)", "14 (cube+diamond)", "8 (cube)", "6 (diamond)", "4 (tetrahedron)"})
        Me.ComboBoxIStates.Location = New System.Drawing.Point(4, 35)
        Me.ComboBoxIStates.Name = "ComboBoxIStates"
        Me.ComboBoxIStates.Size = New System.Drawing.Size(115, 21)
        Me.ComboBoxIStates.TabIndex = 108
        '
        'Button_Sweep_LU1000
        '
        Me.Button_Sweep_LU1000.Location = New System.Drawing.Point(313, 64)
        Me.Button_Sweep_LU1000.Name = "Button_Sweep_LU1000"
        Me.Button_Sweep_LU1000.Size = New System.Drawing.Size(62, 36)
        Me.Button_Sweep_LU1000.TabIndex = 107
        Me.Button_Sweep_LU1000.Text = "Sweep LU1000"
        Me.Button_Sweep_LU1000.UseVisualStyleBackColor = True
        '
        'Button_Mueller_Ref_OldTable
        '
        Me.Button_Mueller_Ref_OldTable.Location = New System.Drawing.Point(180, 65)
        Me.Button_Mueller_Ref_OldTable.Name = "Button_Mueller_Ref_OldTable"
        Me.Button_Mueller_Ref_OldTable.Size = New System.Drawing.Size(62, 36)
        Me.Button_Mueller_Ref_OldTable.TabIndex = 106
        Me.Button_Mueller_Ref_OldTable.Text = "Run Ref. Meas."
        Me.Button_Mueller_Ref_OldTable.UseVisualStyleBackColor = True
        '
        'ButtonDUTDelayMeas
        '
        Me.ButtonDUTDelayMeas.Enabled = False
        Me.ButtonDUTDelayMeas.Location = New System.Drawing.Point(4, 65)
        Me.ButtonDUTDelayMeas.Name = "ButtonDUTDelayMeas"
        Me.ButtonDUTDelayMeas.Size = New System.Drawing.Size(83, 36)
        Me.ButtonDUTDelayMeas.TabIndex = 105
        Me.ButtonDUTDelayMeas.Text = "Configure for Delay Meas."
        Me.ButtonDUTDelayMeas.UseVisualStyleBackColor = True
        '
        'CheckBoxDispTable
        '
        Me.CheckBoxDispTable.AutoSize = True
        Me.CheckBoxDispTable.Location = New System.Drawing.Point(128, 41)
        Me.CheckBoxDispTable.Name = "CheckBoxDispTable"
        Me.CheckBoxDispTable.Size = New System.Drawing.Size(215, 17)
        Me.CheckBoxDispTable.TabIndex = 104
        Me.CheckBoxDispTable.Text = "Display voltage table / measured values"
        Me.CheckBoxDispTable.UseVisualStyleBackColor = True
        '
        'CheckBoxSyncBNC1
        '
        Me.CheckBoxSyncBNC1.AutoSize = True
        Me.CheckBoxSyncBNC1.Checked = True
        Me.CheckBoxSyncBNC1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSyncBNC1.Location = New System.Drawing.Point(128, 21)
        Me.CheckBoxSyncBNC1.Name = "CheckBoxSyncBNC1"
        Me.CheckBoxSyncBNC1.Size = New System.Drawing.Size(227, 17)
        Me.CheckBoxSyncBNC1.TabIndex = 103
        Me.CheckBoxSyncBNC1.Text = "PM and EPS are connected by BNC cable"
        Me.CheckBoxSyncBNC1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 13)
        Me.Label17.TabIndex = 96
        Me.Label17.Text = "Nr. of SOPs:"
        '
        'Button_Mueller_DUT
        '
        Me.Button_Mueller_DUT.Enabled = False
        Me.Button_Mueller_DUT.Location = New System.Drawing.Point(246, 65)
        Me.Button_Mueller_DUT.Name = "Button_Mueller_DUT"
        Me.Button_Mueller_DUT.Size = New System.Drawing.Size(62, 36)
        Me.Button_Mueller_DUT.TabIndex = 43
        Me.Button_Mueller_DUT.Text = "Run DUT Meas."
        Me.Button_Mueller_DUT.UseVisualStyleBackColor = True
        '
        'Button_Mueller_Ref
        '
        Me.Button_Mueller_Ref.Location = New System.Drawing.Point(114, 65)
        Me.Button_Mueller_Ref.Name = "Button_Mueller_Ref"
        Me.Button_Mueller_Ref.Size = New System.Drawing.Size(62, 36)
        Me.Button_Mueller_Ref.TabIndex = 42
        Me.Button_Mueller_Ref.Text = "Generate Table"
        Me.Button_Mueller_Ref.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(17, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(264, 13)
        Me.Label14.TabIndex = 95
        Me.Label14.Text = "Connect Privaren Polarization Scrambler/Transformer:"
        '
        'GroupBox_PDL
        '
        Me.GroupBox_PDL.Controls.Add(Me.Button_Extinction_PDL_Measurement)
        Me.GroupBox_PDL.Enabled = False
        Me.GroupBox_PDL.Location = New System.Drawing.Point(16, 65)
        Me.GroupBox_PDL.Name = "GroupBox_PDL"
        Me.GroupBox_PDL.Size = New System.Drawing.Size(155, 57)
        Me.GroupBox_PDL.TabIndex = 94
        Me.GroupBox_PDL.TabStop = False
        Me.GroupBox_PDL.Text = "PDL by ""Extinction Method"""
        '
        'Button_Extinction_PDL_Measurement
        '
        Me.Button_Extinction_PDL_Measurement.Location = New System.Drawing.Point(7, 26)
        Me.Button_Extinction_PDL_Measurement.Name = "Button_Extinction_PDL_Measurement"
        Me.Button_Extinction_PDL_Measurement.Size = New System.Drawing.Size(139, 23)
        Me.Button_Extinction_PDL_Measurement.TabIndex = 42
        Me.Button_Extinction_PDL_Measurement.Text = "Run PDL Measurement"
        Me.Button_Extinction_PDL_Measurement.UseVisualStyleBackColor = True
        '
        'Button_EPS_Connect
        '
        Me.Button_EPS_Connect.Location = New System.Drawing.Point(211, 27)
        Me.Button_EPS_Connect.Name = "Button_EPS_Connect"
        Me.Button_EPS_Connect.Size = New System.Drawing.Size(75, 23)
        Me.Button_EPS_Connect.TabIndex = 93
        Me.Button_EPS_Connect.Text = "Connect"
        Me.Button_EPS_Connect.UseVisualStyleBackColor = True
        '
        'Button_EPS_Refresh
        '
        Me.Button_EPS_Refresh.Location = New System.Drawing.Point(292, 27)
        Me.Button_EPS_Refresh.Name = "Button_EPS_Refresh"
        Me.Button_EPS_Refresh.Size = New System.Drawing.Size(75, 23)
        Me.Button_EPS_Refresh.TabIndex = 92
        Me.Button_EPS_Refresh.Text = "Refresh..."
        Me.Button_EPS_Refresh.UseVisualStyleBackColor = True
        '
        'ComboBox_EPS_List
        '
        Me.ComboBox_EPS_List.FormattingEnabled = True
        Me.ComboBox_EPS_List.Items.AddRange(New Object() {"Please select device"})
        Me.ComboBox_EPS_List.Location = New System.Drawing.Point(16, 29)
        Me.ComboBox_EPS_List.Name = "ComboBox_EPS_List"
        Me.ComboBox_EPS_List.Size = New System.Drawing.Size(189, 21)
        Me.ComboBox_EPS_List.TabIndex = 37
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ProgressBarModulationDepth)
        Me.TabPage6.Controls.Add(Me.LabelCurrentModulationDepth)
        Me.TabPage6.Controls.Add(Me.Label37)
        Me.TabPage6.Controls.Add(Me.GroupBoxDemodulation)
        Me.TabPage6.Controls.Add(Me.GroupBoxModulation)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(433, 242)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Mod/Demod"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'LabelCurrentModulationDepth
        '
        Me.LabelCurrentModulationDepth.AutoSize = True
        Me.LabelCurrentModulationDepth.Location = New System.Drawing.Point(166, 11)
        Me.LabelCurrentModulationDepth.Name = "LabelCurrentModulationDepth"
        Me.LabelCurrentModulationDepth.Size = New System.Drawing.Size(39, 13)
        Me.LabelCurrentModulationDepth.TabIndex = 16
        Me.LabelCurrentModulationDepth.Text = "00.0 %"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(26, 11)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(131, 13)
        Me.Label37.TabIndex = 15
        Me.Label37.Text = "Current Modulation Depth:"
        '
        'GroupBoxDemodulation
        '
        Me.GroupBoxDemodulation.Controls.Add(Me.LabelMeasurementDelay)
        Me.GroupBoxDemodulation.Controls.Add(Me.NumericUpDownMeasDelay)
        Me.GroupBoxDemodulation.Controls.Add(Me.Label36)
        Me.GroupBoxDemodulation.Controls.Add(Me.CheckBoxDifferentialMeas)
        Me.GroupBoxDemodulation.Controls.Add(Me.Label35)
        Me.GroupBoxDemodulation.Location = New System.Drawing.Point(23, 148)
        Me.GroupBoxDemodulation.Name = "GroupBoxDemodulation"
        Me.GroupBoxDemodulation.Size = New System.Drawing.Size(352, 88)
        Me.GroupBoxDemodulation.TabIndex = 1
        Me.GroupBoxDemodulation.TabStop = False
        Me.GroupBoxDemodulation.Text = "Demodulation"
        '
        'LabelMeasurementDelay
        '
        Me.LabelMeasurementDelay.AutoSize = True
        Me.LabelMeasurementDelay.Location = New System.Drawing.Point(211, 52)
        Me.LabelMeasurementDelay.Name = "LabelMeasurementDelay"
        Me.LabelMeasurementDelay.Size = New System.Drawing.Size(27, 13)
        Me.LabelMeasurementDelay.TabIndex = 7
        Me.LabelMeasurementDelay.Text = "0 ns"
        '
        'NumericUpDownMeasDelay
        '
        Me.NumericUpDownMeasDelay.Location = New System.Drawing.Point(159, 49)
        Me.NumericUpDownMeasDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDownMeasDelay.Name = "NumericUpDownMeasDelay"
        Me.NumericUpDownMeasDelay.Size = New System.Drawing.Size(47, 20)
        Me.NumericUpDownMeasDelay.TabIndex = 6
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(52, 52)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(104, 13)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "Measurement Delay:"
        '
        'CheckBoxDifferentialMeas
        '
        Me.CheckBoxDifferentialMeas.AutoSize = True
        Me.CheckBoxDifferentialMeas.Location = New System.Drawing.Point(159, 22)
        Me.CheckBoxDifferentialMeas.Name = "CheckBoxDifferentialMeas"
        Me.CheckBoxDifferentialMeas.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxDifferentialMeas.TabIndex = 3
        Me.CheckBoxDifferentialMeas.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(29, 22)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(127, 13)
        Me.Label35.TabIndex = 2
        Me.Label35.Text = "Differential Measurement:"
        '
        'GroupBoxModulation
        '
        Me.GroupBoxModulation.Controls.Add(Me.LabelModulationPeriod)
        Me.GroupBoxModulation.Controls.Add(Me.NumericUpDownModulationPeriod)
        Me.GroupBoxModulation.Controls.Add(Me.Label33)
        Me.GroupBoxModulation.Controls.Add(Me.Label31)
        Me.GroupBoxModulation.Controls.Add(Me.NumericUpDownModulationDepth)
        Me.GroupBoxModulation.Location = New System.Drawing.Point(23, 62)
        Me.GroupBoxModulation.Name = "GroupBoxModulation"
        Me.GroupBoxModulation.Size = New System.Drawing.Size(353, 83)
        Me.GroupBoxModulation.TabIndex = 0
        Me.GroupBoxModulation.TabStop = False
        Me.GroupBoxModulation.Text = "Modulation"
        '
        'LabelModulationPeriod
        '
        Me.LabelModulationPeriod.AutoSize = True
        Me.LabelModulationPeriod.Location = New System.Drawing.Point(189, 52)
        Me.LabelModulationPeriod.Name = "LabelModulationPeriod"
        Me.LabelModulationPeriod.Size = New System.Drawing.Size(53, 13)
        Me.LabelModulationPeriod.TabIndex = 5
        Me.LabelModulationPeriod.Text = "1563 kHz"
        '
        'NumericUpDownModulationPeriod
        '
        Me.NumericUpDownModulationPeriod.Location = New System.Drawing.Point(159, 48)
        Me.NumericUpDownModulationPeriod.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.NumericUpDownModulationPeriod.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownModulationPeriod.Name = "NumericUpDownModulationPeriod"
        Me.NumericUpDownModulationPeriod.Size = New System.Drawing.Size(27, 20)
        Me.NumericUpDownModulationPeriod.TabIndex = 4
        Me.NumericUpDownModulationPeriod.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(39, 51)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(115, 13)
        Me.Label33.TabIndex = 3
        Me.Label33.Text = "Modulation Frequency:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(48, 22)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(105, 13)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "Modulation Strength:"
        '
        'NumericUpDownModulationDepth
        '
        Me.NumericUpDownModulationDepth.Location = New System.Drawing.Point(159, 19)
        Me.NumericUpDownModulationDepth.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericUpDownModulationDepth.Name = "NumericUpDownModulationDepth"
        Me.NumericUpDownModulationDepth.Size = New System.Drawing.Size(27, 20)
        Me.NumericUpDownModulationDepth.TabIndex = 0
        '
        'Button_ShowOscilloscope
        '
        Me.Button_ShowOscilloscope.Location = New System.Drawing.Point(43, 336)
        Me.Button_ShowOscilloscope.Name = "Button_ShowOscilloscope"
        Me.Button_ShowOscilloscope.Size = New System.Drawing.Size(131, 23)
        Me.Button_ShowOscilloscope.TabIndex = 89
        Me.Button_ShowOscilloscope.Text = "Show Scope (Memory)"
        Me.Button_ShowOscilloscope.UseVisualStyleBackColor = True
        '
        'Button_SOP_Speed
        '
        Me.Button_SOP_Speed.Enabled = False
        Me.Button_SOP_Speed.Location = New System.Drawing.Point(43, 276)
        Me.Button_SOP_Speed.Name = "Button_SOP_Speed"
        Me.Button_SOP_Speed.Size = New System.Drawing.Size(131, 23)
        Me.Button_SOP_Speed.TabIndex = 46
        Me.Button_SOP_Speed.Text = "SOP Speed Distrib."
        Me.Button_SOP_Speed.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeviceToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(636, 24)
        Me.MenuStrip1.TabIndex = 89
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DeviceToolStripMenuItem
        '
        Me.DeviceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisconnectToolStripMenuItem})
        Me.DeviceToolStripMenuItem.Name = "DeviceToolStripMenuItem"
        Me.DeviceToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.DeviceToolStripMenuItem.Text = "Device"
        '
        'DisconnectToolStripMenuItem
        '
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.DisconnectToolStripMenuItem.Text = "Disconnect"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveDataFullMemoryBlocksToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Enabled = False
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'SaveDataFullMemoryBlocksToolStripMenuItem
        '
        Me.SaveDataFullMemoryBlocksToolStripMenuItem.Enabled = False
        Me.SaveDataFullMemoryBlocksToolStripMenuItem.Name = "SaveDataFullMemoryBlocksToolStripMenuItem"
        Me.SaveDataFullMemoryBlocksToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.SaveDataFullMemoryBlocksToolStripMenuItem.Text = "Save Data (Full Memory Block(s))"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighSensitivityModeToolStripMenuItem, Me.OrientationOfS3ToolStripMenuItem, Me.AutoAveragingAtLowInputPowerToolStripMenuItem, Me.NonnormalizedSOPSetupToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem4, Me.ToolStripTimestamp8, Me.AutoSaveFilesToolStripMenuItem, Me.AutoSaveFilesSubdirectoriesToolStripMenuItem, Me.PreTriggerDataRatio})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(61, 20)
        Me.ToolStripMenuItem1.Text = "Settings"
        '
        'HighSensitivityModeToolStripMenuItem
        '
        Me.HighSensitivityModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxHighSensitivityMode})
        Me.HighSensitivityModeToolStripMenuItem.Name = "HighSensitivityModeToolStripMenuItem"
        Me.HighSensitivityModeToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.HighSensitivityModeToolStripMenuItem.Text = "High-Sensitivity Mode"
        '
        'ToolStripComboBoxHighSensitivityMode
        '
        Me.ToolStripComboBoxHighSensitivityMode.Items.AddRange(New Object() {"Auto", "ON", "OFF"})
        Me.ToolStripComboBoxHighSensitivityMode.Name = "ToolStripComboBoxHighSensitivityMode"
        Me.ToolStripComboBoxHighSensitivityMode.Size = New System.Drawing.Size(121, 23)
        '
        'OrientationOfS3ToolStripMenuItem
        '
        Me.OrientationOfS3ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxS3Orientation})
        Me.OrientationOfS3ToolStripMenuItem.Name = "OrientationOfS3ToolStripMenuItem"
        Me.OrientationOfS3ToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.OrientationOfS3ToolStripMenuItem.Text = "Orientation of Stokes parameter S3"
        '
        'ToolStripComboBoxS3Orientation
        '
        Me.ToolStripComboBoxS3Orientation.Items.AddRange(New Object() {"x,y,t right-handed", "x,y,z right-handed"})
        Me.ToolStripComboBoxS3Orientation.Name = "ToolStripComboBoxS3Orientation"
        Me.ToolStripComboBoxS3Orientation.Size = New System.Drawing.Size(121, 23)
        '
        'AutoAveragingAtLowInputPowerToolStripMenuItem
        '
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxAutoAveraging})
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Name = "AutoAveragingAtLowInputPowerToolStripMenuItem"
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Text = "Auto averaging at low input power"
        '
        'ComboBoxAutoAveraging
        '
        Me.ComboBoxAutoAveraging.Items.AddRange(New Object() {"Disable", "Enable"})
        Me.ComboBoxAutoAveraging.Name = "ComboBoxAutoAveraging"
        Me.ComboBoxAutoAveraging.Size = New System.Drawing.Size(121, 23)
        '
        'NonnormalizedSOPSetupToolStripMenuItem
        '
        Me.NonnormalizedSOPSetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPowerReference})
        Me.NonnormalizedSOPSetupToolStripMenuItem.Name = "NonnormalizedSOPSetupToolStripMenuItem"
        Me.NonnormalizedSOPSetupToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.NonnormalizedSOPSetupToolStripMenuItem.Text = "Non-normalized SOP Power Reference [uW]"
        '
        'ToolStripPowerReference
        '
        Me.ToolStripPowerReference.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStripPowerReference.MaxLength = 5
        Me.ToolStripPowerReference.Name = "ToolStripPowerReference"
        Me.ToolStripPowerReference.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLogFileDirectory})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripMenuItem6.Text = "Log File Directory"
        '
        'ToolStripLogFileDirectory
        '
        Me.ToolStripLogFileDirectory.Items.AddRange(New Object() {"Desktop", "App Dir"})
        Me.ToolStripLogFileDirectory.Name = "ToolStripLogFileDirectory"
        Me.ToolStripLogFileDirectory.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxBinary})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripMenuItem4.Text = "Data File Type"
        '
        'ComboBoxBinary
        '
        Me.ComboBoxBinary.Items.AddRange(New Object() {"Binary", "Text"})
        Me.ComboBoxBinary.Name = "ComboBoxBinary"
        Me.ComboBoxBinary.Size = New System.Drawing.Size(75, 23)
        '
        'ToolStripTimestamp8
        '
        Me.ToolStripTimestamp8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTimestamp})
        Me.ToolStripTimestamp8.Name = "ToolStripTimestamp8"
        Me.ToolStripTimestamp8.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripTimestamp8.Text = "Data File Timestamp"
        '
        'ToolStripTimestamp
        '
        Me.ToolStripTimestamp.Items.AddRange(New Object() {"local", "UTC"})
        Me.ToolStripTimestamp.Name = "ToolStripTimestamp"
        Me.ToolStripTimestamp.Size = New System.Drawing.Size(121, 23)
        '
        'AutoSaveFilesToolStripMenuItem
        '
        Me.AutoSaveFilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxSaveIndexFile})
        Me.AutoSaveFilesToolStripMenuItem.Name = "AutoSaveFilesToolStripMenuItem"
        Me.AutoSaveFilesToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutoSaveFilesToolStripMenuItem.Text = "Auto-Save Files"
        '
        'ComboBoxSaveIndexFile
        '
        Me.ComboBoxSaveIndexFile.Items.AddRange(New Object() {"Data Files", "Data Files + Index File", "Index File"})
        Me.ComboBoxSaveIndexFile.Name = "ComboBoxSaveIndexFile"
        Me.ComboBoxSaveIndexFile.Size = New System.Drawing.Size(121, 23)
        '
        'AutoSaveFilesSubdirectoriesToolStripMenuItem
        '
        Me.AutoSaveFilesSubdirectoriesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxSubDirs})
        Me.AutoSaveFilesSubdirectoriesToolStripMenuItem.Name = "AutoSaveFilesSubdirectoriesToolStripMenuItem"
        Me.AutoSaveFilesSubdirectoriesToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutoSaveFilesSubdirectoriesToolStripMenuItem.Text = "Auto-Save Subdirectories"
        '
        'ToolStripComboBoxSubDirs
        '
        Me.ToolStripComboBoxSubDirs.Items.AddRange(New Object() {"Disabled", "Enabled"})
        Me.ToolStripComboBoxSubDirs.Name = "ToolStripComboBoxSubDirs"
        Me.ToolStripComboBoxSubDirs.Size = New System.Drawing.Size(121, 23)
        '
        'PreTriggerDataRatio
        '
        Me.PreTriggerDataRatio.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxPreTriggerDataRatio})
        Me.PreTriggerDataRatio.Name = "PreTriggerDataRatio"
        Me.PreTriggerDataRatio.Size = New System.Drawing.Size(306, 22)
        Me.PreTriggerDataRatio.Text = "Pre-Trigger Data Ratio"
        '
        'ComboBoxPreTriggerDataRatio
        '
        Me.ComboBoxPreTriggerDataRatio.Items.AddRange(New Object() {"50%", "25%", "12.5%"})
        Me.ComboBoxPreTriggerDataRatio.Name = "ComboBoxPreTriggerDataRatio"
        Me.ComboBoxPreTriggerDataRatio.Size = New System.Drawing.Size(121, 23)
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.LogFileToolStripMenuItem, Me.ClearLogFileToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'LogFileToolStripMenuItem
        '
        Me.LogFileToolStripMenuItem.Name = "LogFileToolStripMenuItem"
        Me.LogFileToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.LogFileToolStripMenuItem.Text = "Open Log File"
        '
        'ClearLogFileToolStripMenuItem
        '
        Me.ClearLogFileToolStripMenuItem.Name = "ClearLogFileToolStripMenuItem"
        Me.ClearLogFileToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ClearLogFileToolStripMenuItem.Text = "Clear Log File"
        '
        'GroupBoxControls
        '
        Me.GroupBoxControls.Controls.Add(Me.ComboBoxOptBand)
        Me.GroupBoxControls.Controls.Add(Me.Label18)
        Me.GroupBoxControls.Controls.Add(Me.LabelSensitiveModeEn)
        Me.GroupBoxControls.Controls.Add(Me.Label4)
        Me.GroupBoxControls.Controls.Add(Me.NumBox_Frequency)
        Me.GroupBoxControls.Controls.Add(Me.Label3)
        Me.GroupBoxControls.Controls.Add(Me.Label22)
        Me.GroupBoxControls.Controls.Add(Me.NumBox_ATE)
        Me.GroupBoxControls.Controls.Add(Me.ComboBoxNormalization)
        Me.GroupBoxControls.Controls.Add(Me.LabelSamplingRate)
        Me.GroupBoxControls.Enabled = False
        Me.GroupBoxControls.Location = New System.Drawing.Point(3, 91)
        Me.GroupBoxControls.Name = "GroupBoxControls"
        Me.GroupBoxControls.Size = New System.Drawing.Size(175, 147)
        Me.GroupBoxControls.TabIndex = 92
        Me.GroupBoxControls.TabStop = False
        '
        'ComboBoxOptBand
        '
        Me.ComboBoxOptBand.FormattingEnabled = True
        Me.ComboBoxOptBand.Items.AddRange(New Object() {"C&L-Band", "O-Band"})
        Me.ComboBoxOptBand.Location = New System.Drawing.Point(82, 14)
        Me.ComboBoxOptBand.Name = "ComboBoxOptBand"
        Me.ComboBoxOptBand.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxOptBand.TabIndex = 96
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 13)
        Me.Label18.TabIndex = 95
        Me.Label18.Text = "Optical Band:"
        '
        'LabelSensitiveModeEn
        '
        Me.LabelSensitiveModeEn.AutoSize = True
        Me.LabelSensitiveModeEn.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.LabelSensitiveModeEn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelSensitiveModeEn.ForeColor = System.Drawing.Color.Red
        Me.LabelSensitiveModeEn.Location = New System.Drawing.Point(6, 86)
        Me.LabelSensitiveModeEn.Name = "LabelSensitiveModeEn"
        Me.LabelSensitiveModeEn.Size = New System.Drawing.Size(153, 15)
        Me.LabelSensitiveModeEn.TabIndex = 94
        Me.LabelSensitiveModeEn.Text = "High-Sensitivity Mode Enabled"
        '
        'LabelFreqWarning
        '
        Me.LabelFreqWarning.AutoSize = True
        Me.LabelFreqWarning.ForeColor = System.Drawing.Color.Red
        Me.LabelFreqWarning.Location = New System.Drawing.Point(16, 77)
        Me.LabelFreqWarning.Name = "LabelFreqWarning"
        Me.LabelFreqWarning.Size = New System.Drawing.Size(162, 13)
        Me.LabelFreqWarning.TabIndex = 91
        Me.LabelFreqWarning.Text = "Warning: Extrapolated data used"
        '
        'PictureBox5
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(7, 244)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox5.TabIndex = 94
        Me.PictureBox5.TabStop = False
        '
        'Button_Power_Distribution
        '
        Me.Button_Power_Distribution.Enabled = False
        Me.Button_Power_Distribution.Location = New System.Drawing.Point(43, 246)
        Me.Button_Power_Distribution.Name = "Button_Power_Distribution"
        Me.Button_Power_Distribution.Size = New System.Drawing.Size(131, 23)
        Me.Button_Power_Distribution.TabIndex = 93
        Me.Button_Power_Distribution.Text = "Input Power Distrib."
        Me.Button_Power_Distribution.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(7, 274)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox4.TabIndex = 92
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Image = My.Resources.Resources.Osci
        Me.PictureBox3.Location = New System.Drawing.Point(7, 334)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox3.TabIndex = 102
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.Sphere
        Me.PictureBox1.Location = New System.Drawing.Point(7, 304)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox1.TabIndex = 90
        Me.PictureBox1.TabStop = False
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.ForeColor = System.Drawing.Color.Red
        Me.LabelStatus.Location = New System.Drawing.Point(11, 376)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(45, 13)
        Me.LabelStatus.TabIndex = 93
        Me.LabelStatus.Text = "Label14"
        '
        'ButtonShowDeviceInfo
        '
        Me.ButtonShowDeviceInfo.Location = New System.Drawing.Point(501, 30)
        Me.ButtonShowDeviceInfo.Name = "ButtonShowDeviceInfo"
        Me.ButtonShowDeviceInfo.Size = New System.Drawing.Size(111, 23)
        Me.ButtonShowDeviceInfo.TabIndex = 94
        Me.ButtonShowDeviceInfo.Text = "Show Device Info"
        Me.ButtonShowDeviceInfo.UseVisualStyleBackColor = True
        '
        'RadioButtonUsbDevice
        '
        Me.RadioButtonUsbDevice.AutoSize = True
        Me.RadioButtonUsbDevice.Checked = True
        Me.RadioButtonUsbDevice.Location = New System.Drawing.Point(15, 28)
        Me.RadioButtonUsbDevice.Name = "RadioButtonUsbDevice"
        Me.RadioButtonUsbDevice.Size = New System.Drawing.Size(87, 17)
        Me.RadioButtonUsbDevice.TabIndex = 95
        Me.RadioButtonUsbDevice.TabStop = True
        Me.RadioButtonUsbDevice.Text = "USB Device:"
        Me.RadioButtonUsbDevice.UseVisualStyleBackColor = True
        '
        'RadioButtonLanDevice
        '
        Me.RadioButtonLanDevice.AutoSize = True
        Me.RadioButtonLanDevice.Location = New System.Drawing.Point(15, 56)
        Me.RadioButtonLanDevice.Name = "RadioButtonLanDevice"
        Me.RadioButtonLanDevice.Size = New System.Drawing.Size(86, 17)
        Me.RadioButtonLanDevice.TabIndex = 96
        Me.RadioButtonLanDevice.TabStop = True
        Me.RadioButtonLanDevice.Text = "LAN Device:"
        Me.RadioButtonLanDevice.UseVisualStyleBackColor = True
        '
        'TextBoxLanDevice
        '
        Me.TextBoxLanDevice.Location = New System.Drawing.Point(102, 54)
        Me.TextBoxLanDevice.Name = "TextBoxLanDevice"
        Me.TextBoxLanDevice.Size = New System.Drawing.Size(114, 20)
        Me.TextBoxLanDevice.TabIndex = 97
        Me.TextBoxLanDevice.Text = "192.168.1.10"
        '
        'ButtonLanConnect
        '
        Me.ButtonLanConnect.Location = New System.Drawing.Point(222, 53)
        Me.ButtonLanConnect.Name = "ButtonLanConnect"
        Me.ButtonLanConnect.Size = New System.Drawing.Size(67, 23)
        Me.ButtonLanConnect.TabIndex = 98
        Me.ButtonLanConnect.Text = "Connect"
        Me.ButtonLanConnect.UseVisualStyleBackColor = True
        '
        'ComPortBox1
        '
        Me.ComPortBox1.FormattingEnabled = True
        Me.ComPortBox1.Location = New System.Drawing.Point(102, 27)
        Me.ComPortBox1.Name = "ComPortBox1"
        Me.ComPortBox1.Size = New System.Drawing.Size(186, 21)
        Me.ComPortBox1.TabIndex = 99
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(290, 368)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 103
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'ProgressBarTrigger
        '
        Me.ProgressBarTrigger.Location = New System.Drawing.Point(47, 59)
        Me.ProgressBarTrigger.Name = "ProgressBarTrigger"
        Me.ProgressBarTrigger.Size = New System.Drawing.Size(330, 12)
        Me.ProgressBarTrigger.TabIndex = 107
        '
        'ProgressBarModulationDepth
        '
        Me.ProgressBarModulationDepth.Location = New System.Drawing.Point(26, 42)
        Me.ProgressBarModulationDepth.Name = "ProgressBarModulationDepth"
        Me.ProgressBarModulationDepth.Size = New System.Drawing.Size(330, 12)
        Me.ProgressBarModulationDepth.TabIndex = 107
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 398)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComPortBox1)
        Me.Controls.Add(Me.LabelFreqWarning)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.ButtonLanConnect)
        Me.Controls.Add(Me.Button_Power_Distribution)
        Me.Controls.Add(Me.TextBoxLanDevice)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.RadioButtonLanDevice)
        Me.Controls.Add(Me.RadioButtonUsbDevice)
        Me.Controls.Add(Me.Button_SOP_Speed)
        Me.Controls.Add(Me.ButtonShowDeviceInfo)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.GroupBoxControls)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.Label_Connected)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Show_Sphere_Live)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Button_ShowOscilloscope)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Privaren PM1000 Polarimeter Interface"
        CType(Me.Numbox_Memory_Exponent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Reference_Tau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Reference_ClkExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Numbox_Trigger_Threshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Frequency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_ATE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBoxMemory.ResumeLayout(False)
        Me.GroupBoxMemory.PerformLayout()
        Me.GroupBoxSaveToDisk.ResumeLayout(False)
        Me.GroupBoxSaveToDisk.PerformLayout()
        CType(Me.NumBox_PowerLeftShift, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBoxDispGating.ResumeLayout(False)
        Me.GroupBoxDispGating.PerformLayout()
        Me.GroupBoxGateTrigRisFal.ResumeLayout(False)
        Me.GroupBoxGateTrigRisFal.PerformLayout()
        Me.GroupBoxPowerEventEdge.ResumeLayout(False)
        Me.GroupBoxPowerEventEdge.PerformLayout()
        Me.GroupBoxPowerEventTrigGat.ResumeLayout(False)
        Me.GroupBoxPowerEventTrigGat.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.NumBoxBNCDelayClkExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBoxBNCDelayTau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.PowerThreshForSOPTRig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.GroupBoxPowerTransients.ResumeLayout(False)
        Me.GroupBoxPowerTransients.PerformLayout()
        CType(Me.NumericUpDown_PowTransFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_PowThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_PowTarget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBoxUserCalibration.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox_Mueller.ResumeLayout(False)
        Me.GroupBox_Mueller.PerformLayout()
        Me.GroupBox_PDL.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBoxDemodulation.ResumeLayout(False)
        Me.GroupBoxDemodulation.PerformLayout()
        CType(Me.NumericUpDownMeasDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxModulation.ResumeLayout(False)
        Me.GroupBoxModulation.PerformLayout()
        CType(Me.NumericUpDownModulationPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownModulationDepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBoxControls.ResumeLayout(False)
        Me.GroupBoxControls.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label6 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label_Current_Trigger_Signal As Label
    Friend WithEvents Numbox_Memory_Exponent As NumericUpDown
    Friend WithEvents RadioButton_Delayed_Reference As RadioButton
    Friend WithEvents RadioButton_External_Reference As RadioButton
    Friend WithEvents NumBox_Reference_Tau As NumericUpDown
    Friend WithEvents NumBox_Reference_ClkExp As NumericUpDown
    Friend WithEvents Numbox_Trigger_Threshold As NumericUpDown
    Friend WithEvents Button_Activate_Int_Trigger As Button
    Friend WithEvents Label_Reference_Delay As Label
    Friend WithEvents ComboBox_Reference_SOP As ComboBox
    Friend WithEvents Button_Set_Current_SOP As Button
    Friend WithEvents Button_Set_Reference_SOP As Button
    Friend WithEvents Label_Samples_Per_Block As Label
    Friend WithEvents Label_ReferenceSOP As Label
    Friend WithEvents UpdateTimer As Timer
    Friend WithEvents Label_Threshold_In_Radians As Label
    Friend WithEvents NumBox_Frequency As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents CheckBox_MultipleEvents As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label_Connected As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents NumBox_ATE As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents CloseButton As Button
    Friend WithEvents Button_Show_Sphere_Live As Button
    Friend WithEvents LabelSamplingRate As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label_RecordingTime As Label
    Friend WithEvents ComboBoxNormalization As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents CheckBoxTriggerEvent As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Button_ShowOscilloscope As Button
    Friend WithEvents GroupBoxGateTrigRisFal As GroupBox
    Friend WithEvents RadioButtonIntGateTrig0 As RadioButton
    Friend WithEvents RadioButtonIntGateTrig2 As RadioButton
    Friend WithEvents RadioButtonIntGateTrig1 As RadioButton
    Friend WithEvents RadioButtonIntGateTrigActLow1 As RadioButton
    Friend WithEvents RadioButtonIntGateTrigActLow0 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButtonExtGateTrigActLow1 As RadioButton
    Friend WithEvents RadioButtonExtGateTrigActLow0 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButtonExtGateTrig0 As RadioButton
    Friend WithEvents RadioButtonExtGateTrig1 As RadioButton
    Friend WithEvents RadioButtonExtGateTrig2 As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ComboBoxRecordStokesDOP As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents NumBox_PowerLeftShift As NumericUpDown
    Friend WithEvents CheckBoxAutoPowerLeftShift As CheckBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents DeviceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisconnectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents GroupBoxUserCalibration As GroupBox
    Friend WithEvents ButtonWriteCalToFlash As Button
    Friend WithEvents ButtonSaveCalToFile As Button
    Friend WithEvents ButtonLoadCalFromFile As Button
    Friend WithEvents RadioButtonExtCalibration As RadioButton
    Friend WithEvents RadioButtonFactoryCalibration As RadioButton
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label2 As Label
    Friend WithEvents ToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveDataFullMemoryBlocksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label_CurBlock As Label
    Friend WithEvents GroupBoxControls As GroupBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LabelThresKrads As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents LabelWarningDelay As Label
    Friend WithEvents LabelFreqWarning As Label
    Friend WithEvents LogFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearLogFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LabelStatus As Label
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents Button_EPS_Connect As Button
    Friend WithEvents Button_EPS_Refresh As Button
    Friend WithEvents ComboBox_EPS_List As ComboBox
    Friend WithEvents GroupBox_PDL As GroupBox
    Friend WithEvents Button_Extinction_PDL_Measurement As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents GroupBox_Mueller As GroupBox
    Friend WithEvents Button_Mueller_DUT As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ComboBoxBinary As ToolStripComboBox
    Friend WithEvents NonnormalizedSOPSetupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents ToolStripLogFileDirectory As ToolStripComboBox
    Friend WithEvents ToolStripTimestamp8 As ToolStripMenuItem
    Friend WithEvents ToolStripTimestamp As ToolStripComboBox
    Friend WithEvents Button_SOP_Speed As Button
    Friend WithEvents GroupBoxPowerEventEdge As GroupBox
    Friend WithEvents RadioButtonPowGateTrigActLow1 As RadioButton
    Friend WithEvents RadioButtonPowGateTrigActLow0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxPowerEventTrigGat As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonPowGateTrig0 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPowGateTrig1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPowGateTrig2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button_Set_Current_Pow As System.Windows.Forms.Button
    Friend WithEvents NumBox_PowTarget As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumBox_PowThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents AutoSaveFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBoxSaveIndexFile As ToolStripComboBox
    Friend WithEvents AutoAveragingAtLowInputPowerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBoxAutoAveraging As ToolStripComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CheckBoxSwitch2 As CheckBox
    Friend WithEvents CheckBoxSwitch1 As CheckBox
    Friend WithEvents CheckBoxSyncBNC1 As CheckBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents CheckBoxDispTable As CheckBox
    Friend WithEvents OrientationOfS3ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripComboBoxS3Orientation As ToolStripComboBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Button_Power_Distribution As Button
    Friend WithEvents ToolStripPowerReference As ToolStripTextBox
    Friend WithEvents LabelBNCDelay As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents NumBoxBNCDelayClkExp As NumericUpDown
    Friend WithEvents Label26 As Label
    Friend WithEvents NumBoxBNCDelayTau As NumericUpDown
    Friend WithEvents GroupBoxDispGating As GroupBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents CheckBoxExclDispFromGating As CheckBox
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents GroupBoxDemodulation As GroupBox
    Friend WithEvents LabelMeasurementDelay As Label
    Friend WithEvents NumericUpDownMeasDelay As NumericUpDown
    Friend WithEvents Label36 As Label
    Friend WithEvents CheckBoxDifferentialMeas As CheckBox
    Friend WithEvents Label35 As Label
    Friend WithEvents GroupBoxModulation As GroupBox
    Friend WithEvents LabelModulationPeriod As Label
    Friend WithEvents NumericUpDownModulationPeriod As NumericUpDown
    Friend WithEvents Label33 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents NumericUpDownModulationDepth As NumericUpDown
    Friend WithEvents LabelSensitiveModeEn As Label
    Friend WithEvents HighSensitivityModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripComboBoxHighSensitivityMode As ToolStripComboBox
    Friend WithEvents LabelCurrentModulationDepth As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents ButtonDUTDelayMeas As Button
    Friend WithEvents Button_Mueller_Ref As Button
    Friend WithEvents Button_Mueller_Ref_OldTable As Button
    Friend WithEvents Button_Sweep_LU1000 As Button
    Friend WithEvents GroupBoxMemory As GroupBox
    Friend WithEvents GroupBoxSaveToDisk As GroupBox
    Friend WithEvents ButtonStartSaving As Button
    Friend WithEvents Label_CurFile As Label
    Friend WithEvents ProgressBarMemory As ProgressBar
    Friend WithEvents ProgressBarTransfer As ProgressBar
    Friend WithEvents Label13 As Label
    Friend WithEvents ProgressBarFile As ProgressBar
    Friend WithEvents Label12 As Label
    Friend WithEvents AutoSaveFilesSubdirectoriesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripComboBoxSubDirs As ToolStripComboBox
    Friend WithEvents ButtonShowDeviceInfo As Button
    Friend WithEvents RadioButtonUsbDevice As RadioButton
    Friend WithEvents RadioButtonLanDevice As RadioButton
    Friend WithEvents TextBoxLanDevice As TextBox
    Friend WithEvents ButtonLanConnect As Button
    Friend WithEvents ComPortBox1 As ComboBox
    Friend WithEvents Label32 As Label
    Friend WithEvents PowerThreshForSOPTRig As NumericUpDown
    Friend WithEvents Label8 As Label
    Friend WithEvents PreTriggerDataRatio As ToolStripMenuItem
    Friend WithEvents ComboBoxPreTriggerDataRatio As ToolStripComboBox
    Friend WithEvents ButtonResetDarkCurrent As Button
    Friend WithEvents ComboBoxIStates As ComboBox
    Friend WithEvents ComboBoxOptBand As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents TabPage7 As TabPage
    Friend WithEvents TabPage8 As TabPage
    Friend WithEvents Label20 As Label
    Friend WithEvents NumericUpDown_PowTransFact As NumericUpDown
    Friend WithEvents RadioButtonPowTrans As RadioButton
    Friend WithEvents RadioButtonPowThresh As RadioButton
    Friend WithEvents GroupBoxPowerTransients As GroupBox
    Friend WithEvents Button1 As Button
    Friend WithEvents ProgressBarTrigger As ProgressBar
    Friend WithEvents ProgressBarModulationDepth As ProgressBar
End Class
