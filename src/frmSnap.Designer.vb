<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSnap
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
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.txtModel = New System.Windows.Forms.TextBox()
        Me.lblStationID = New System.Windows.Forms.Label()
        Me.txtStationID = New System.Windows.Forms.TextBox()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.txtDateTime = New System.Windows.Forms.TextBox()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.pnlSensor = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSerialNo
        '
        Me.lblSerialNo.Location = New System.Drawing.Point(12, 12)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(90, 20)
        Me.lblSerialNo.TabIndex = 0
        Me.lblSerialNo.Text = "Serial No."
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Location = New System.Drawing.Point(104, 10)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.Size = New System.Drawing.Size(140, 20)
        Me.txtSerialNo.TabIndex = 1
        '
        'lblModel
        '
        Me.lblModel.Location = New System.Drawing.Point(256, 12)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(60, 20)
        Me.lblModel.TabIndex = 2
        Me.lblModel.Text = "Model"
        '
        'txtModel
        '
        Me.txtModel.Location = New System.Drawing.Point(318, 10)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.ReadOnly = True
        Me.txtModel.Size = New System.Drawing.Size(140, 20)
        Me.txtModel.TabIndex = 3
        '
        'lblStationID
        '
        Me.lblStationID.Location = New System.Drawing.Point(12, 38)
        Me.lblStationID.Name = "lblStationID"
        Me.lblStationID.Size = New System.Drawing.Size(90, 20)
        Me.lblStationID.TabIndex = 4
        Me.lblStationID.Text = "Station ID"
        '
        'txtStationID
        '
        Me.txtStationID.Location = New System.Drawing.Point(104, 36)
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.ReadOnly = True
        Me.txtStationID.Size = New System.Drawing.Size(140, 20)
        Me.txtStationID.TabIndex = 5
        '
        'lblUserID
        '
        Me.lblUserID.Location = New System.Drawing.Point(256, 38)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(60, 20)
        Me.lblUserID.TabIndex = 6
        Me.lblUserID.Text = "User ID"
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(318, 36)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.Size = New System.Drawing.Size(140, 20)
        Me.txtUserID.TabIndex = 7
        '
        'lblDateTime
        '
        Me.lblDateTime.Location = New System.Drawing.Point(12, 64)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(90, 20)
        Me.lblDateTime.TabIndex = 8
        Me.lblDateTime.Text = "Date"
        '
        'txtDateTime
        '
        Me.txtDateTime.Location = New System.Drawing.Point(104, 62)
        Me.txtDateTime.Name = "txtDateTime"
        Me.txtDateTime.ReadOnly = True
        Me.txtDateTime.Size = New System.Drawing.Size(200, 20)
        Me.txtDateTime.TabIndex = 9
        '
        'lblMode
        '
        Me.lblMode.Location = New System.Drawing.Point(318, 64)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(140, 20)
        Me.lblMode.TabIndex = 10
        Me.lblMode.Text = ""
        '
        'pnlSensor
        '
        Me.pnlSensor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSensor.AutoScroll = True
        Me.pnlSensor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSensor.Location = New System.Drawing.Point(12, 92)
        Me.pnlSensor.Name = "pnlSensor"
        Me.pnlSensor.Size = New System.Drawing.Size(600, 200)
        Me.pnlSensor.TabIndex = 11
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(522, 302)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 28)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmSnap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(624, 340)
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Text = "Snapshot"
        Me.Controls.Add(Me.lblSerialNo)
        Me.Controls.Add(Me.txtSerialNo)
        Me.Controls.Add(Me.lblModel)
        Me.Controls.Add(Me.txtModel)
        Me.Controls.Add(Me.lblStationID)
        Me.Controls.Add(Me.txtStationID)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.lblDateTime)
        Me.Controls.Add(Me.txtDateTime)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.pnlSensor)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmSnap"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents txtModel As System.Windows.Forms.TextBox
    Friend WithEvents lblStationID As System.Windows.Forms.Label
    Friend WithEvents txtStationID As System.Windows.Forms.TextBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents txtDateTime As System.Windows.Forms.TextBox
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents pnlSensor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
