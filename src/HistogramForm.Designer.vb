<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistogramForm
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
        Me.NumBoxHistTau = New System.Windows.Forms.NumericUpDown()
        Me.NumBoxHistClkexp = New System.Windows.Forms.NumericUpDown()
        Me.LabelTau = New System.Windows.Forms.Label()
        Me.LabelClkexp = New System.Windows.Forms.Label()
        Me.LabelWarningDelay = New System.Windows.Forms.Label()
        Me.CheckBoxUpdate = New System.Windows.Forms.CheckBox()
        Me.PictureBoxHist = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'LabelTau
        '
        Me.LabelTau.AutoSize = True
        Me.LabelTau.Location = New System.Drawing.Point(12, 15)
        Me.LabelTau.Name = "LabelTau"
        Me.LabelTau.Text = "Tau"
        '
        'NumBoxHistTau
        '
        Me.NumBoxHistTau.Location = New System.Drawing.Point(102, 12)
        Me.NumBoxHistTau.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumBoxHistTau.Maximum = New Decimal(New Integer() {64, 0, 0, 0})
        Me.NumBoxHistTau.Name = "NumBoxHistTau"
        Me.NumBoxHistTau.Size = New System.Drawing.Size(60, 20)
        '
        'LabelClkexp
        '
        Me.LabelClkexp.AutoSize = True
        Me.LabelClkexp.Location = New System.Drawing.Point(170, 15)
        Me.LabelClkexp.Name = "LabelClkexp"
        Me.LabelClkexp.Text = "Clock exponent"
        '
        'NumBoxHistClkexp
        '
        Me.NumBoxHistClkexp.Location = New System.Drawing.Point(260, 12)
        Me.NumBoxHistClkexp.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumBoxHistClkexp.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumBoxHistClkexp.Name = "NumBoxHistClkexp"
        Me.NumBoxHistClkexp.Size = New System.Drawing.Size(60, 20)
        '
        'LabelWarningDelay
        '
        Me.LabelWarningDelay.AutoSize = True
        Me.LabelWarningDelay.ForeColor = System.Drawing.Color.Red
        Me.LabelWarningDelay.Location = New System.Drawing.Point(12, 40)
        Me.LabelWarningDelay.Name = "LabelWarningDelay"
        Me.LabelWarningDelay.Visible = False
        '
        'CheckBoxUpdate
        '
        Me.CheckBoxUpdate.AutoSize = True
        Me.CheckBoxUpdate.Checked = True
        Me.CheckBoxUpdate.Location = New System.Drawing.Point(500, 13)
        Me.CheckBoxUpdate.Name = "CheckBoxUpdate"
        Me.CheckBoxUpdate.Text = "Update"
        '
        'PictureBoxHist
        '
        Me.PictureBoxHist.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxHist.BackColor = System.Drawing.Color.White
        Me.PictureBoxHist.Location = New System.Drawing.Point(12, 60)
        Me.PictureBoxHist.Name = "PictureBoxHist"
        Me.PictureBoxHist.Size = New System.Drawing.Size(660, 390)
        '
        'HistogramForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 462)
        Me.Controls.Add(Me.PictureBoxHist)
        Me.Controls.Add(Me.CheckBoxUpdate)
        Me.Controls.Add(Me.LabelWarningDelay)
        Me.Controls.Add(Me.NumBoxHistClkexp)
        Me.Controls.Add(Me.LabelClkexp)
        Me.Controls.Add(Me.NumBoxHistTau)
        Me.Controls.Add(Me.LabelTau)
        Me.Name = "HistogramForm"
        Me.Text = "Distribution"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents NumBoxHistTau As NumericUpDown
    Friend WithEvents NumBoxHistClkexp As NumericUpDown
    Friend WithEvents LabelTau As Label
    Friend WithEvents LabelClkexp As Label
    Friend WithEvents LabelWarningDelay As Label
    Friend WithEvents CheckBoxUpdate As CheckBox
    Friend WithEvents PictureBoxHist As PictureBox
End Class
