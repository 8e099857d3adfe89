<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlCylinder
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlCylinder))
        Me.pnlCylinder = New System.Windows.Forms.Panel
        Me.grpInlet = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.cmbICbase = New System.Windows.Forms.ComboBox
        Me.cmbICgas3 = New System.Windows.Forms.ComboBox
        Me.cmbICgas2 = New System.Windows.Forms.ComboBox
        Me.cmbICgas1 = New System.Windows.Forms.ComboBox
        Me.cmbUnit = New System.Windows.Forms.ComboBox
        Me.dtpick = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbCylinder = New System.Windows.Forms.ComboBox
        Me.dgvGas = New System.Windows.Forms.DataGridView
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCylinder = New System.Windows.Forms.DataGridView
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CylinderName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Pno = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sno = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.YYYMMDD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Usability = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Actualgas = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.AirFlush = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.AirPurge = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlCylinder.SuspendLayout()
        Me.grpInlet.SuspendLayout()
        CType(Me.dgvGas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvCylinder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlCylinder
        '
        Me.pnlCylinder.Controls.Add(Me.grpInlet)
        Me.pnlCylinder.Controls.Add(Me.cmbUnit)
        Me.pnlCylinder.Controls.Add(Me.dtpick)
        Me.pnlCylinder.Controls.Add(Me.Label2)
        Me.pnlCylinder.Controls.Add(Me.cmbCylinder)
        Me.pnlCylinder.Controls.Add(Me.dgvGas)
        Me.pnlCylinder.Controls.Add(Me.dgvCylinder)
        resources.ApplyResources(Me.pnlCylinder, "pnlCylinder")
        Me.pnlCylinder.Name = "pnlCylinder"
        '
        'grpInlet
        '
        Me.grpInlet.Controls.Add(Me.Label1)
        Me.grpInlet.Controls.Add(Me.Label26)
        Me.grpInlet.Controls.Add(Me.Label23)
        Me.grpInlet.Controls.Add(Me.Label16)
        Me.grpInlet.Controls.Add(Me.Label15)
        Me.grpInlet.Controls.Add(Me.cmbICbase)
        Me.grpInlet.Controls.Add(Me.cmbICgas3)
        Me.grpInlet.Controls.Add(Me.cmbICgas2)
        Me.grpInlet.Controls.Add(Me.cmbICgas1)
        resources.ApplyResources(Me.grpInlet, "grpInlet")
        Me.grpInlet.Name = "grpInlet"
        Me.grpInlet.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'cmbICbase
        '
        Me.cmbICbase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICbase.FormattingEnabled = True
        resources.ApplyResources(Me.cmbICbase, "cmbICbase")
        Me.cmbICbase.Name = "cmbICbase"
        '
        'cmbICgas3
        '
        Me.cmbICgas3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas3.FormattingEnabled = True
        resources.ApplyResources(Me.cmbICgas3, "cmbICgas3")
        Me.cmbICgas3.Name = "cmbICgas3"
        '
        'cmbICgas2
        '
        Me.cmbICgas2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas2.FormattingEnabled = True
        resources.ApplyResources(Me.cmbICgas2, "cmbICgas2")
        Me.cmbICgas2.Name = "cmbICgas2"
        '
        'cmbICgas1
        '
        Me.cmbICgas1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas1.FormattingEnabled = True
        resources.ApplyResources(Me.cmbICgas1, "cmbICgas1")
        Me.cmbICgas1.Name = "cmbICgas1"
        '
        'cmbUnit
        '
        Me.cmbUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnit.FormattingEnabled = True
        Me.cmbUnit.Items.AddRange(New Object() {resources.GetString("cmbUnit.Items"), resources.GetString("cmbUnit.Items1"), resources.GetString("cmbUnit.Items2"), resources.GetString("cmbUnit.Items3"), resources.GetString("cmbUnit.Items4")})
        resources.ApplyResources(Me.cmbUnit, "cmbUnit")
        Me.cmbUnit.Name = "cmbUnit"
        '
        'dtpick
        '
        resources.ApplyResources(Me.dtpick, "dtpick")
        Me.dtpick.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpick.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.dtpick.MinDate = New Date(2024, 1, 1, 0, 0, 0, 0)
        Me.dtpick.Name = "dtpick"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cmbCylinder
        '
        Me.cmbCylinder.DropDownWidth = 315
        Me.cmbCylinder.FormattingEnabled = True
        resources.ApplyResources(Me.cmbCylinder, "cmbCylinder")
        Me.cmbCylinder.Name = "cmbCylinder"
        '
        'dgvGas
        '
        Me.dgvGas.AllowUserToAddRows = False
        Me.dgvGas.AllowUserToDeleteRows = False
        Me.dgvGas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        resources.ApplyResources(Me.dgvGas, "dgvGas")
        Me.dgvGas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.dgvGas.MultiSelect = False
        Me.dgvGas.Name = "dgvGas"
        Me.dgvGas.RowHeadersVisible = False
        Me.dgvGas.RowTemplate.Height = 21
        '
        'Column4
        '
        resources.ApplyResources(Me.Column4, "Column4")
        Me.Column4.MaxInputLength = 2
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column5
        '
        resources.ApplyResources(Me.Column5, "Column5")
        Me.Column5.MaxInputLength = 10
        Me.Column5.Name = "Column5"
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        resources.ApplyResources(Me.Column6, "Column6")
        Me.Column6.MaxInputLength = 10
        Me.Column6.Name = "Column6"
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column7
        '
        Me.Column7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        resources.ApplyResources(Me.Column7, "Column7")
        Me.Column7.Name = "Column7"
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column8
        '
        resources.ApplyResources(Me.Column8, "Column8")
        Me.Column8.MaxInputLength = 3
        Me.Column8.Name = "Column8"
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCylinder
        '
        Me.dgvCylinder.AllowUserToAddRows = False
        Me.dgvCylinder.AllowUserToDeleteRows = False
        Me.dgvCylinder.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        resources.ApplyResources(Me.dgvCylinder, "dgvCylinder")
        Me.dgvCylinder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.CylinderName, Me.Pno, Me.Sno, Me.YYYMMDD, Me.Usability, Me.Actualgas, Me.AirFlush, Me.AirPurge, Me.Column3, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14})
        Me.dgvCylinder.Name = "dgvCylinder"
        Me.dgvCylinder.RowHeadersVisible = False
        Me.dgvCylinder.RowTemplate.Height = 21
        '
        'Column2
        '
        Me.Column2.Frozen = True
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.MaxInputLength = 2
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CylinderName
        '
        resources.ApplyResources(Me.CylinderName, "CylinderName")
        Me.CylinderName.MaxInputLength = 10
        Me.CylinderName.Name = "CylinderName"
        Me.CylinderName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Pno
        '
        resources.ApplyResources(Me.Pno, "Pno")
        Me.Pno.MaxInputLength = 20
        Me.Pno.Name = "Pno"
        Me.Pno.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Sno
        '
        resources.ApplyResources(Me.Sno, "Sno")
        Me.Sno.MaxInputLength = 20
        Me.Sno.Name = "Sno"
        Me.Sno.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'YYYMMDD
        '
        resources.ApplyResources(Me.YYYMMDD, "YYYMMDD")
        Me.YYYMMDD.MaxInputLength = 7
        Me.YYYMMDD.Name = "YYYMMDD"
        Me.YYYMMDD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Usability
        '
        resources.ApplyResources(Me.Usability, "Usability")
        Me.Usability.Name = "Usability"
        '
        'Actualgas
        '
        resources.ApplyResources(Me.Actualgas, "Actualgas")
        Me.Actualgas.Name = "Actualgas"
        '
        'AirFlush
        '
        resources.ApplyResources(Me.AirFlush, "AirFlush")
        Me.AirFlush.MaxInputLength = 3
        Me.AirFlush.Name = "AirFlush"
        Me.AirFlush.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'AirPurge
        '
        resources.ApplyResources(Me.AirPurge, "AirPurge")
        Me.AirPurge.MaxInputLength = 3
        Me.AirPurge.Name = "AirPurge"
        Me.AirPurge.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.MaxInputLength = 3
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column9
        '
        resources.ApplyResources(Me.Column9, "Column9")
        Me.Column9.MaxInputLength = 3
        Me.Column9.Name = "Column9"
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column10
        '
        resources.ApplyResources(Me.Column10, "Column10")
        Me.Column10.MaxInputLength = 3
        Me.Column10.Name = "Column10"
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column11
        '
        resources.ApplyResources(Me.Column11, "Column11")
        Me.Column11.MaxInputLength = 3
        Me.Column11.Name = "Column11"
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column12
        '
        resources.ApplyResources(Me.Column12, "Column12")
        Me.Column12.Name = "Column12"
        Me.Column12.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column13
        '
        resources.ApplyResources(Me.Column13, "Column13")
        Me.Column13.MaxInputLength = 9
        Me.Column13.Name = "Column13"
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column14
        '
        resources.ApplyResources(Me.Column14, "Column14")
        Me.Column14.MaxInputLength = 9
        Me.Column14.Name = "Column14"
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ctrlCylinder
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlCylinder)
        Me.Name = "ctrlCylinder"
        Me.pnlCylinder.ResumeLayout(False)
        Me.pnlCylinder.PerformLayout()
        Me.grpInlet.ResumeLayout(False)
        Me.grpInlet.PerformLayout()
        CType(Me.dgvGas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvCylinder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCylinder As System.Windows.Forms.Panel
    Friend WithEvents grpInlet As System.Windows.Forms.GroupBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbICbase As System.Windows.Forms.ComboBox
    Friend WithEvents cmbICgas3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbICgas2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbICgas1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents dtpick As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbCylinder As System.Windows.Forms.ComboBox
    Friend WithEvents dgvGas As System.Windows.Forms.DataGridView
    Friend WithEvents dgvCylinder As System.Windows.Forms.DataGridView
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CylinderName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Pno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents YYYMMDD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Usability As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Actualgas As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents AirFlush As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AirPurge As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
