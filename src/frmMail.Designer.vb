<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkMailFuntion = New System.Windows.Forms.CheckBox()
        Me.pnlSetting = New System.Windows.Forms.Panel()
        Me.chkOnlyFAIL = New System.Windows.Forms.CheckBox()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.lblTimeZone = New System.Windows.Forms.Label()
        Me.rdoPlus = New System.Windows.Forms.RadioButton()
        Me.rdoMinus = New System.Windows.Forms.RadioButton()
        Me.nudHour = New System.Windows.Forms.NumericUpDown()
        Me.lblColon = New System.Windows.Forms.Label()
        Me.nudMin = New System.Windows.Forms.NumericUpDown()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlSetting.SuspendLayout()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkMailFuntion
        '
        Me.chkMailFuntion.Location = New System.Drawing.Point(12, 12)
        Me.chkMailFuntion.Name = "chkMailFuntion"
        Me.chkMailFuntion.Size = New System.Drawing.Size(400, 24)
        Me.chkMailFuntion.TabIndex = 0
        Me.chkMailFuntion.Text = "The station mails its test results"
        Me.chkMailFuntion.UseVisualStyleBackColor = True
        '
        'pnlSetting
        '
        Me.pnlSetting.Controls.Add(Me.chkOnlyFAIL)
        Me.pnlSetting.Controls.Add(Me.lblIP)
        Me.pnlSetting.Controls.Add(Me.txtIP)
        Me.pnlSetting.Controls.Add(Me.lblFrom)
        Me.pnlSetting.Controls.Add(Me.txtFrom)
        Me.pnlSetting.Controls.Add(Me.lblTo)
        Me.pnlSetting.Controls.Add(Me.txtTo)
        Me.pnlSetting.Controls.Add(Me.lblTimeZone)
        Me.pnlSetting.Controls.Add(Me.rdoPlus)
        Me.pnlSetting.Controls.Add(Me.rdoMinus)
        Me.pnlSetting.Controls.Add(Me.nudHour)
        Me.pnlSetting.Controls.Add(Me.lblColon)
        Me.pnlSetting.Controls.Add(Me.nudMin)
        Me.pnlSetting.Location = New System.Drawing.Point(12, 42)
        Me.pnlSetting.Name = "pnlSetting"
        Me.pnlSetting.Size = New System.Drawing.Size(400, 170)
        Me.pnlSetting.TabIndex = 1
        '
        'chkOnlyFAIL
        '
        Me.chkOnlyFAIL.Location = New System.Drawing.Point(20, 4)
        Me.chkOnlyFAIL.Name = "chkOnlyFAIL"
        Me.chkOnlyFAIL.Size = New System.Drawing.Size(370, 24)
        Me.chkOnlyFAIL.TabIndex = 0
        Me.chkOnlyFAIL.Text = "Only failed results"
        Me.chkOnlyFAIL.UseVisualStyleBackColor = True
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(20, 38)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(130, 20)
        Me.lblIP.TabIndex = 1
        Me.lblIP.Text = "Mail server (IP)"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(150, 35)
        Me.txtIP.MaxLength = 15
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(130, 20)
        Me.txtIP.TabIndex = 2
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(20, 68)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(130, 20)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "From (address)"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(150, 65)
        Me.txtFrom.MaxLength = 128
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(240, 20)
        Me.txtFrom.TabIndex = 4
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(20, 98)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(130, 20)
        Me.lblTo.TabIndex = 5
        Me.lblTo.Text = "To (address)"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(150, 95)
        Me.txtTo.MaxLength = 128
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(240, 20)
        Me.txtTo.TabIndex = 6
        '
        'lblTimeZone
        '
        Me.lblTimeZone.Location = New System.Drawing.Point(20, 133)
        Me.lblTimeZone.Name = "lblTimeZone"
        Me.lblTimeZone.Size = New System.Drawing.Size(130, 20)
        Me.lblTimeZone.TabIndex = 7
        Me.lblTimeZone.Text = "Time zone (UTC)"
        '
        'rdoPlus
        '
        Me.rdoPlus.Location = New System.Drawing.Point(150, 130)
        Me.rdoPlus.Name = "rdoPlus"
        Me.rdoPlus.Size = New System.Drawing.Size(40, 24)
        Me.rdoPlus.TabIndex = 8
        Me.rdoPlus.TabStop = True
        Me.rdoPlus.Text = "+"
        Me.rdoPlus.UseVisualStyleBackColor = True
        '
        'rdoMinus
        '
        Me.rdoMinus.Location = New System.Drawing.Point(192, 130)
        Me.rdoMinus.Name = "rdoMinus"
        Me.rdoMinus.Size = New System.Drawing.Size(40, 24)
        Me.rdoMinus.TabIndex = 9
        Me.rdoMinus.TabStop = True
        Me.rdoMinus.Text = "-"
        Me.rdoMinus.UseVisualStyleBackColor = True
        '
        'nudHour
        '
        Me.nudHour.Location = New System.Drawing.Point(240, 131)
        Me.nudHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudHour.Name = "nudHour"
        Me.nudHour.Size = New System.Drawing.Size(50, 20)
        Me.nudHour.TabIndex = 10
        '
        'lblColon
        '
        Me.lblColon.Location = New System.Drawing.Point(292, 133)
        Me.lblColon.Name = "lblColon"
        Me.lblColon.Size = New System.Drawing.Size(12, 20)
        Me.lblColon.TabIndex = 11
        Me.lblColon.Text = ":"
        '
        'nudMin
        '
        Me.nudMin.Location = New System.Drawing.Point(306, 131)
        Me.nudMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nudMin.Name = "nudMin"
        Me.nudMin.Size = New System.Drawing.Size(50, 20)
        Me.nudMin.TabIndex = 12
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(226, 222)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(322, 222)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmMail
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 262)
        Me.Controls.Add(Me.chkMailFuntion)
        Me.Controls.Add(Me.pnlSetting)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Station mail settings"
        Me.pnlSetting.ResumeLayout(False)
        Me.pnlSetting.PerformLayout()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkMailFuntion As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSetting As System.Windows.Forms.Panel
    Friend WithEvents chkOnlyFAIL As System.Windows.Forms.CheckBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeZone As System.Windows.Forms.Label
    Friend WithEvents rdoPlus As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMinus As System.Windows.Forms.RadioButton
    Friend WithEvents nudHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents nudMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
