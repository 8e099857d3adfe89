<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetTime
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
        Me.chkNetTime = New System.Windows.Forms.CheckBox()
        Me.pnlSetting = New System.Windows.Forms.Panel()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.lblTimeZone = New System.Windows.Forms.Label()
        Me.rdoPlus = New System.Windows.Forms.RadioButton()
        Me.rdoMinus = New System.Windows.Forms.RadioButton()
        Me.nudHour = New System.Windows.Forms.NumericUpDown()
        Me.lblColon = New System.Windows.Forms.Label()
        Me.nudMin = New System.Windows.Forms.NumericUpDown()
        Me.lblExecTime = New System.Windows.Forms.Label()
        Me.dtpExecTime = New System.Windows.Forms.DateTimePicker()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlSetting.SuspendLayout()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkNetTime
        '
        Me.chkNetTime.Location = New System.Drawing.Point(12, 12)
        Me.chkNetTime.Name = "chkNetTime"
        Me.chkNetTime.Size = New System.Drawing.Size(400, 24)
        Me.chkNetTime.TabIndex = 0
        Me.chkNetTime.Text = "The station sets its clock from a time server"
        Me.chkNetTime.UseVisualStyleBackColor = True
        '
        'pnlSetting
        '
        Me.pnlSetting.Controls.Add(Me.lblIP)
        Me.pnlSetting.Controls.Add(Me.txtIP)
        Me.pnlSetting.Controls.Add(Me.lblTimeZone)
        Me.pnlSetting.Controls.Add(Me.rdoPlus)
        Me.pnlSetting.Controls.Add(Me.rdoMinus)
        Me.pnlSetting.Controls.Add(Me.nudHour)
        Me.pnlSetting.Controls.Add(Me.lblColon)
        Me.pnlSetting.Controls.Add(Me.nudMin)
        Me.pnlSetting.Controls.Add(Me.lblExecTime)
        Me.pnlSetting.Controls.Add(Me.dtpExecTime)
        Me.pnlSetting.Location = New System.Drawing.Point(12, 42)
        Me.pnlSetting.Name = "pnlSetting"
        Me.pnlSetting.Size = New System.Drawing.Size(400, 110)
        Me.pnlSetting.TabIndex = 1
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(20, 8)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(130, 20)
        Me.lblIP.TabIndex = 0
        Me.lblIP.Text = "Time server (IP)"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(150, 5)
        Me.txtIP.MaxLength = 15
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(130, 20)
        Me.txtIP.TabIndex = 1
        '
        'lblTimeZone
        '
        Me.lblTimeZone.Location = New System.Drawing.Point(20, 43)
        Me.lblTimeZone.Name = "lblTimeZone"
        Me.lblTimeZone.Size = New System.Drawing.Size(130, 20)
        Me.lblTimeZone.TabIndex = 2
        Me.lblTimeZone.Text = "Time zone (UTC)"
        '
        'rdoPlus
        '
        Me.rdoPlus.Location = New System.Drawing.Point(150, 40)
        Me.rdoPlus.Name = "rdoPlus"
        Me.rdoPlus.Size = New System.Drawing.Size(40, 24)
        Me.rdoPlus.TabIndex = 3
        Me.rdoPlus.TabStop = True
        Me.rdoPlus.Text = "+"
        Me.rdoPlus.UseVisualStyleBackColor = True
        '
        'rdoMinus
        '
        Me.rdoMinus.Location = New System.Drawing.Point(192, 40)
        Me.rdoMinus.Name = "rdoMinus"
        Me.rdoMinus.Size = New System.Drawing.Size(40, 24)
        Me.rdoMinus.TabIndex = 4
        Me.rdoMinus.TabStop = True
        Me.rdoMinus.Text = "-"
        Me.rdoMinus.UseVisualStyleBackColor = True
        '
        'nudHour
        '
        Me.nudHour.Location = New System.Drawing.Point(240, 41)
        Me.nudHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudHour.Name = "nudHour"
        Me.nudHour.Size = New System.Drawing.Size(50, 20)
        Me.nudHour.TabIndex = 5
        '
        'lblColon
        '
        Me.lblColon.Location = New System.Drawing.Point(292, 43)
        Me.lblColon.Name = "lblColon"
        Me.lblColon.Size = New System.Drawing.Size(12, 20)
        Me.lblColon.TabIndex = 6
        Me.lblColon.Text = ":"
        '
        'nudMin
        '
        Me.nudMin.Location = New System.Drawing.Point(306, 41)
        Me.nudMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nudMin.Name = "nudMin"
        Me.nudMin.Size = New System.Drawing.Size(50, 20)
        Me.nudMin.TabIndex = 7
        '
        'lblExecTime
        '
        Me.lblExecTime.Location = New System.Drawing.Point(20, 78)
        Me.lblExecTime.Name = "lblExecTime"
        Me.lblExecTime.Size = New System.Drawing.Size(130, 20)
        Me.lblExecTime.TabIndex = 8
        Me.lblExecTime.Text = "Daily at"
        '
        'dtpExecTime
        '
        Me.dtpExecTime.CustomFormat = "HH:mm"
        Me.dtpExecTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpExecTime.Location = New System.Drawing.Point(150, 75)
        Me.dtpExecTime.Name = "dtpExecTime"
        Me.dtpExecTime.ShowUpDown = True
        Me.dtpExecTime.Size = New System.Drawing.Size(80, 20)
        Me.dtpExecTime.TabIndex = 9
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(226, 162)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(322, 162)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmNetTime
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 202)
        Me.Controls.Add(Me.chkNetTime)
        Me.Controls.Add(Me.pnlSetting)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNetTime"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Station time server settings"
        Me.pnlSetting.ResumeLayout(False)
        Me.pnlSetting.PerformLayout()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkNetTime As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSetting As System.Windows.Forms.Panel
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeZone As System.Windows.Forms.Label
    Friend WithEvents rdoPlus As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMinus As System.Windows.Forms.RadioButton
    Friend WithEvents nudHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents nudMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExecTime As System.Windows.Forms.Label
    Friend WithEvents dtpExecTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
