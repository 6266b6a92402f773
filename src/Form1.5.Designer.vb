Partial Class Form1
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents AutSaveFilesSubdirectoriesToolStripMenuItem As ToolStripMenuItem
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
