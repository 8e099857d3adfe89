<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatus
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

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
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lvwResult = New System.Windows.Forms.ListView
        Me.chdPort = New System.Windows.Forms.ColumnHeader
        Me.chdModel = New System.Windows.Forms.ColumnHeader
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader
        Me.chdBump = New System.Windows.Forms.ColumnHeader
        Me.chdCalibration = New System.Windows.Forms.ColumnHeader
        Me.chdAlarmCheck = New System.Windows.Forms.ColumnHeader
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(10, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(600, 24)
        Me.lblTitle.Text = "Result"
        '
        'chdPort
        '
        Me.chdPort.Text = "Port"
        Me.chdPort.Width = 120
        '
        'chdModel
        '
        Me.chdModel.Text = "Model"
        Me.chdModel.Width = 90
        '
        'chdSerialNo
        '
        Me.chdSerialNo.Text = "Serial No."
        Me.chdSerialNo.Width = 120
        '
        'chdBump
        '
        Me.chdBump.Text = "Bump test"
        Me.chdBump.Width = 85
        '
        'chdCalibration
        '
        Me.chdCalibration.Text = "Calibration"
        Me.chdCalibration.Width = 85
        '
        'chdAlarmCheck
        '
        Me.chdAlarmCheck.Text = "Alarm check"
        Me.chdAlarmCheck.Width = 85
        '
        'lvwResult
        '
        Me.lvwResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwResult.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdPort, Me.chdModel, Me.chdSerialNo, Me.chdBump, Me.chdCalibration, Me.chdAlarmCheck})
        Me.lvwResult.FullRowSelect = True
        Me.lvwResult.Location = New System.Drawing.Point(10, 40)
        Me.lvwResult.MultiSelect = False
        Me.lvwResult.Name = "lvwResult"
        Me.lvwResult.Size = New System.Drawing.Size(600, 200)
        Me.lvwResult.TabIndex = 1
        Me.lvwResult.UseCompatibleStateImageBehavior = False
        Me.lvwResult.View = System.Windows.Forms.View.Details
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(510, 250)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmStatus
        '
        Me.AcceptButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(620, 288)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lvwResult)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 200)
        Me.Name = "frmStatus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Test results"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lvwResult As System.Windows.Forms.ListView
    Friend WithEvents chdPort As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBump As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalibration As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAlarmCheck As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOK As System.Windows.Forms.Button

End Class
