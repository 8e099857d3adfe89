<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectLZ
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectLZ))
        Me.pnlBase = New System.Windows.Forms.Panel
        Me.lvwList = New System.Windows.Forms.ListView
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlStyle3R = New System.Windows.Forms.Panel
        Me.dgvGasGroup = New System.Windows.Forms.DataGridView
        Me.lblCaution = New System.Windows.Forms.Label
        Me.pnlBase.SuspendLayout()
        Me.pnlStyle3R.SuspendLayout()
        CType(Me.dgvGasGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        resources.ApplyResources(Me.pnlBase, "pnlBase")
        Me.pnlBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBase.Controls.Add(Me.lvwList)
        Me.pnlBase.Name = "pnlBase"
        '
        'lvwList
        '
        resources.ApplyResources(Me.lvwList, "lvwList")
        Me.lvwList.Name = "lvwList"
        Me.lvwList.UseCompatibleStateImageBehavior = False
        Me.lvwList.View = System.Windows.Forms.View.Details
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlStyle3R
        '
        Me.pnlStyle3R.Controls.Add(Me.dgvGasGroup)
        resources.ApplyResources(Me.pnlStyle3R, "pnlStyle3R")
        Me.pnlStyle3R.Name = "pnlStyle3R"
        '
        'dgvGasGroup
        '
        Me.dgvGasGroup.AllowUserToAddRows = False
        Me.dgvGasGroup.AllowUserToDeleteRows = False
        Me.dgvGasGroup.AllowUserToResizeRows = False
        Me.dgvGasGroup.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgvGasGroup.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        resources.ApplyResources(Me.dgvGasGroup, "dgvGasGroup")
        Me.dgvGasGroup.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvGasGroup.Name = "dgvGasGroup"
        Me.dgvGasGroup.ReadOnly = True
        Me.dgvGasGroup.RowTemplate.Height = 21
        Me.dgvGasGroup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'lblCaution
        '
        resources.ApplyResources(Me.lblCaution, "lblCaution")
        Me.lblCaution.Name = "lblCaution"
        '
        'frmSelectLZ
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblCaution)
        Me.Controls.Add(Me.pnlStyle3R)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlBase)
        Me.KeyPreview = True
        Me.Name = "frmSelectLZ"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlStyle3R.ResumeLayout(False)
        CType(Me.dgvGasGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lvwList As System.Windows.Forms.ListView
    Friend WithEvents pnlStyle3R As System.Windows.Forms.Panel
    Friend WithEvents dgvGasGroup As System.Windows.Forms.DataGridView
    Friend WithEvents lblCaution As System.Windows.Forms.Label
End Class
