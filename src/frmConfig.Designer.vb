<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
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
        Me.pgdSetting = New System.Windows.Forms.PropertyGrid
        Me.grpPassword = New System.Windows.Forms.GroupBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblMaintenancePassword = New System.Windows.Forms.Label
        Me.txtMaintenancePassword = New System.Windows.Forms.TextBox
        Me.lblUserPassword = New System.Windows.Forms.Label
        Me.txtUserPassword = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'pgdSetting
        '
        Me.pgdSetting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgdSetting.Location = New System.Drawing.Point(8, 8)
        Me.pgdSetting.Name = "pgdSetting"
        Me.pgdSetting.Size = New System.Drawing.Size(484, 460)
        Me.pgdSetting.TabIndex = 0
        Me.pgdSetting.ToolbarVisible = False
        '
        'grpPassword
        '
        Me.grpPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPassword.Controls.Add(Me.lblPassword)
        Me.grpPassword.Controls.Add(Me.txtPassword)
        Me.grpPassword.Controls.Add(Me.lblMaintenancePassword)
        Me.grpPassword.Controls.Add(Me.txtMaintenancePassword)
        Me.grpPassword.Controls.Add(Me.lblUserPassword)
        Me.grpPassword.Controls.Add(Me.txtUserPassword)
        Me.grpPassword.Location = New System.Drawing.Point(8, 474)
        Me.grpPassword.Name = "grpPassword"
        Me.grpPassword.Size = New System.Drawing.Size(484, 100)
        Me.grpPassword.TabIndex = 1
        Me.grpPassword.TabStop = False
        Me.grpPassword.Text = "Passwords"
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(10, 20)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(160, 20)
        Me.lblPassword.Text = "Administrator:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(175, 20)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 0
        '
        'lblMaintenancePassword
        '
        Me.lblMaintenancePassword.Location = New System.Drawing.Point(10, 45)
        Me.lblMaintenancePassword.Name = "lblMaintenancePassword"
        Me.lblMaintenancePassword.Size = New System.Drawing.Size(160, 20)
        Me.lblMaintenancePassword.Text = "Maintenance:"
        Me.lblMaintenancePassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMaintenancePassword
        '
        Me.txtMaintenancePassword.Location = New System.Drawing.Point(175, 45)
        Me.txtMaintenancePassword.Name = "txtMaintenancePassword"
        Me.txtMaintenancePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtMaintenancePassword.Size = New System.Drawing.Size(200, 20)
        Me.txtMaintenancePassword.TabIndex = 1
        '
        'lblUserPassword
        '
        Me.lblUserPassword.Location = New System.Drawing.Point(10, 70)
        Me.lblUserPassword.Name = "lblUserPassword"
        Me.lblUserPassword.Size = New System.Drawing.Size(160, 20)
        Me.lblUserPassword.Text = "User:"
        Me.lblUserPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserPassword
        '
        Me.txtUserPassword.Location = New System.Drawing.Point(175, 70)
        Me.txtUserPassword.Name = "txtUserPassword"
        Me.txtUserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUserPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtUserPassword.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(336, 582)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(417, 582)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(500, 615)
        Me.Controls.Add(Me.pgdSetting)
        Me.Controls.Add(Me.grpPassword)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "frmConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration"
        Me.grpPassword.ResumeLayout(False)
        Me.grpPassword.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pgdSetting As System.Windows.Forms.PropertyGrid
    Friend WithEvents grpPassword As System.Windows.Forms.GroupBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblMaintenancePassword As System.Windows.Forms.Label
    Friend WithEvents txtMaintenancePassword As System.Windows.Forms.TextBox
    Friend WithEvents lblUserPassword As System.Windows.Forms.Label
    Friend WithEvents txtUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
