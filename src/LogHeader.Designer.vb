<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogHeader
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblStationID = New System.Windows.Forms.Label()
        Me.txtStationID = New System.Windows.Forms.TextBox()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.txtDateTime = New System.Windows.Forms.TextBox()
        Me.pnlHistoryDetailTrend = New System.Windows.Forms.Panel()
        Me.lblSampleCount = New System.Windows.Forms.Label()
        Me.txtSampleCount = New System.Windows.Forms.TextBox()
        Me.lblSampleInterval = New System.Windows.Forms.Label()
        Me.txtSampleInterval = New System.Windows.Forms.TextBox()
        Me.pnlOperator = New System.Windows.Forms.Panel()
        Me.lblOperator = New System.Windows.Forms.Label()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.pnlPrint = New System.Windows.Forms.Panel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnCertificate = New System.Windows.Forms.Button()
        Me.lvwSensor = New System.Windows.Forms.ListView()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.pnlHistoryDetailTrend.SuspendLayout()
        Me.pnlOperator.SuspendLayout()
        Me.pnlPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSerialNo
        '
        Me.lblSerialNo.Location = New System.Drawing.Point(4, 4)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(72, 20)
        Me.lblSerialNo.TabIndex = 0
        Me.lblSerialNo.Text = "Serial No."
        Me.lblSerialNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSerialNo
        '
        Me.txtSerialNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtSerialNo.Location = New System.Drawing.Point(78, 4)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.Size = New System.Drawing.Size(110, 20)
        Me.txtSerialNo.TabIndex = 1
        '
        'lblStationID
        '
        Me.lblStationID.Location = New System.Drawing.Point(194, 4)
        Me.lblStationID.Name = "lblStationID"
        Me.lblStationID.Size = New System.Drawing.Size(72, 20)
        Me.lblStationID.TabIndex = 2
        Me.lblStationID.Text = "Station ID"
        Me.lblStationID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStationID
        '
        Me.txtStationID.BackColor = System.Drawing.SystemColors.Window
        Me.txtStationID.Location = New System.Drawing.Point(268, 4)
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.ReadOnly = True
        Me.txtStationID.Size = New System.Drawing.Size(110, 20)
        Me.txtStationID.TabIndex = 3
        '
        'lblUserID
        '
        Me.lblUserID.Location = New System.Drawing.Point(384, 4)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(60, 20)
        Me.lblUserID.TabIndex = 4
        Me.lblUserID.Text = "User ID"
        Me.lblUserID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserID
        '
        Me.txtUserID.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserID.Location = New System.Drawing.Point(446, 4)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.Size = New System.Drawing.Size(110, 20)
        Me.txtUserID.TabIndex = 5
        '
        'lblDateTime
        '
        Me.lblDateTime.Location = New System.Drawing.Point(4, 30)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(72, 20)
        Me.lblDateTime.TabIndex = 6
        Me.lblDateTime.Text = "Date"
        Me.lblDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDateTime
        '
        Me.txtDateTime.BackColor = System.Drawing.SystemColors.Window
        Me.txtDateTime.Location = New System.Drawing.Point(78, 30)
        Me.txtDateTime.Name = "txtDateTime"
        Me.txtDateTime.ReadOnly = True
        Me.txtDateTime.Size = New System.Drawing.Size(300, 20)
        Me.txtDateTime.TabIndex = 7
        '
        'pnlHistoryDetailTrend
        '
        Me.pnlHistoryDetailTrend.Controls.Add(Me.lblSampleCount)
        Me.pnlHistoryDetailTrend.Controls.Add(Me.txtSampleCount)
        Me.pnlHistoryDetailTrend.Controls.Add(Me.lblSampleInterval)
        Me.pnlHistoryDetailTrend.Controls.Add(Me.txtSampleInterval)
        Me.pnlHistoryDetailTrend.Location = New System.Drawing.Point(384, 28)
        Me.pnlHistoryDetailTrend.Name = "pnlHistoryDetailTrend"
        Me.pnlHistoryDetailTrend.Size = New System.Drawing.Size(330, 24)
        Me.pnlHistoryDetailTrend.TabIndex = 8
        Me.pnlHistoryDetailTrend.Visible = False
        '
        'lblSampleCount
        '
        Me.lblSampleCount.Location = New System.Drawing.Point(0, 2)
        Me.lblSampleCount.Name = "lblSampleCount"
        Me.lblSampleCount.Size = New System.Drawing.Size(80, 20)
        Me.lblSampleCount.TabIndex = 0
        Me.lblSampleCount.Text = "Samples"
        Me.lblSampleCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSampleCount
        '
        Me.txtSampleCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtSampleCount.Location = New System.Drawing.Point(82, 2)
        Me.txtSampleCount.Name = "txtSampleCount"
        Me.txtSampleCount.ReadOnly = True
        Me.txtSampleCount.Size = New System.Drawing.Size(70, 20)
        Me.txtSampleCount.TabIndex = 1
        '
        'lblSampleInterval
        '
        Me.lblSampleInterval.Location = New System.Drawing.Point(158, 2)
        Me.lblSampleInterval.Name = "lblSampleInterval"
        Me.lblSampleInterval.Size = New System.Drawing.Size(90, 20)
        Me.lblSampleInterval.TabIndex = 2
        Me.lblSampleInterval.Text = "Interval"
        Me.lblSampleInterval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSampleInterval
        '
        Me.txtSampleInterval.BackColor = System.Drawing.SystemColors.Window
        Me.txtSampleInterval.Location = New System.Drawing.Point(250, 2)
        Me.txtSampleInterval.Name = "txtSampleInterval"
        Me.txtSampleInterval.ReadOnly = True
        Me.txtSampleInterval.Size = New System.Drawing.Size(70, 20)
        Me.txtSampleInterval.TabIndex = 3
        '
        'pnlOperator
        '
        Me.pnlOperator.Controls.Add(Me.lblOperator)
        Me.pnlOperator.Controls.Add(Me.txtOperator)
        Me.pnlOperator.Location = New System.Drawing.Point(384, 28)
        Me.pnlOperator.Name = "pnlOperator"
        Me.pnlOperator.Size = New System.Drawing.Size(330, 24)
        Me.pnlOperator.TabIndex = 9
        Me.pnlOperator.Visible = False
        '
        'lblOperator
        '
        Me.lblOperator.Location = New System.Drawing.Point(0, 2)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(80, 20)
        Me.lblOperator.TabIndex = 0
        Me.lblOperator.Text = "Operator"
        Me.lblOperator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOperator
        '
        Me.txtOperator.BackColor = System.Drawing.SystemColors.Window
        Me.txtOperator.Location = New System.Drawing.Point(82, 2)
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.ReadOnly = True
        Me.txtOperator.Size = New System.Drawing.Size(238, 20)
        Me.txtOperator.TabIndex = 1
        '
        'pnlPrint
        '
        Me.pnlPrint.Controls.Add(Me.btnPrint)
        Me.pnlPrint.Controls.Add(Me.btnCertificate)
        Me.pnlPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPrint.Location = New System.Drawing.Point(562, 28)
        Me.pnlPrint.Name = "pnlPrint"
        Me.pnlPrint.Size = New System.Drawing.Size(194, 26)
        Me.pnlPrint.TabIndex = 10
        Me.pnlPrint.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(0, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(94, 24)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnCertificate
        '
        Me.btnCertificate.Location = New System.Drawing.Point(98, 0)
        Me.btnCertificate.Name = "btnCertificate"
        Me.btnCertificate.Size = New System.Drawing.Size(94, 24)
        Me.btnCertificate.TabIndex = 1
        Me.btnCertificate.Text = "Certificate"
        Me.btnCertificate.UseVisualStyleBackColor = True
        '
        'lvwSensor
        '
        Me.lvwSensor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwSensor.FullRowSelect = True
        Me.lvwSensor.GridLines = True
        Me.lvwSensor.HideSelection = False
        Me.lvwSensor.Location = New System.Drawing.Point(4, 56)
        Me.lvwSensor.Name = "lvwSensor"
        Me.lvwSensor.Size = New System.Drawing.Size(752, 186)
        Me.lvwSensor.TabIndex = 11
        Me.lvwSensor.UseCompatibleStateImageBehavior = False
        Me.lvwSensor.View = System.Windows.Forms.View.Details
        '
        'txtMemo
        '
        Me.txtMemo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMemo.BackColor = System.Drawing.SystemColors.Window
        Me.txtMemo.Location = New System.Drawing.Point(4, 56)
        Me.txtMemo.Multiline = True
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.ReadOnly = True
        Me.txtMemo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMemo.Size = New System.Drawing.Size(752, 186)
        Me.txtMemo.TabIndex = 12
        Me.txtMemo.Visible = False
        '
        'LogHeader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblSerialNo)
        Me.Controls.Add(Me.txtSerialNo)
        Me.Controls.Add(Me.lblStationID)
        Me.Controls.Add(Me.txtStationID)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.lblDateTime)
        Me.Controls.Add(Me.txtDateTime)
        Me.Controls.Add(Me.pnlHistoryDetailTrend)
        Me.Controls.Add(Me.pnlOperator)
        Me.Controls.Add(Me.pnlPrint)
        Me.Controls.Add(Me.lvwSensor)
        Me.Controls.Add(Me.txtMemo)
        Me.Name = "LogHeader"
        Me.Size = New System.Drawing.Size(760, 246)
        Me.pnlHistoryDetailTrend.ResumeLayout(False)
        Me.pnlHistoryDetailTrend.PerformLayout()
        Me.pnlOperator.ResumeLayout(False)
        Me.pnlOperator.PerformLayout()
        Me.pnlPrint.ResumeLayout(False)
        Me.pnlPrint.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents lblStationID As System.Windows.Forms.Label
    Friend WithEvents txtStationID As System.Windows.Forms.TextBox
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents txtDateTime As System.Windows.Forms.TextBox
    Friend WithEvents pnlHistoryDetailTrend As System.Windows.Forms.Panel
    Friend WithEvents lblSampleCount As System.Windows.Forms.Label
    Friend WithEvents txtSampleCount As System.Windows.Forms.TextBox
    Friend WithEvents lblSampleInterval As System.Windows.Forms.Label
    Friend WithEvents txtSampleInterval As System.Windows.Forms.TextBox
    Friend WithEvents pnlOperator As System.Windows.Forms.Panel
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents pnlPrint As System.Windows.Forms.Panel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnCertificate As System.Windows.Forms.Button
    Friend WithEvents lvwSensor As System.Windows.Forms.ListView
    Friend WithEvents txtMemo As System.Windows.Forms.TextBox
End Class
