Partial Class frmSDMConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents grpCalibration As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkCal2AlarmCheck As System.Windows.Forms.CheckBox
    Friend WithEvents nudCalAirFlush As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCalGas As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nudCalAirPurge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents grpBump As System.Windows.Forms.GroupBox
    Friend WithEvents chkBump2AlarmCheck As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpGas As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudBumpAirPurge As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBumpAirFlush As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents nudPoff As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents nudPoffPASS As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents nudDownLoadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents grpNetwork As System.Windows.Forms.GroupBox
    Friend WithEvents pnlnoDHCP As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkDHCP As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents dtpExecTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvDates As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdateSDM As System.Windows.Forms.Button
    Friend WithEvents btnExportSDMFile As System.Windows.Forms.Button
    Friend WithEvents btnImportSDMFile As System.Windows.Forms.Button
    Friend WithEvents btnCancelSDM As System.Windows.Forms.Button


    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSDMConfig))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkAutoCalibration = New System.Windows.Forms.CheckBox
        Me.grpCalibration = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbCO2Zero = New System.Windows.Forms.ComboBox
        Me.chkAutoCalPast = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkManualCal = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.chkCal2AlarmCheck = New System.Windows.Forms.CheckBox
        Me.nudCalAirFlush = New System.Windows.Forms.NumericUpDown
        Me.nudCalGas = New System.Windows.Forms.NumericUpDown
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.nudCalAirPurge = New System.Windows.Forms.NumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.grpBump = New System.Windows.Forms.GroupBox
        Me.chkAutoBumpPast = New System.Windows.Forms.CheckBox
        Me.chkFastBump = New System.Windows.Forms.CheckBox
        Me.chkBump2AlarmCheck = New System.Windows.Forms.CheckBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.nudBumpGas = New System.Windows.Forms.NumericUpDown
        Me.Label37 = New System.Windows.Forms.Label
        Me.chkBump2cal = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudBumpAirPurge = New System.Windows.Forms.NumericUpDown
        Me.nudTolerance = New System.Windows.Forms.NumericUpDown
        Me.nudBumpAirFlush = New System.Windows.Forms.NumericUpDown
        Me.chkAutoBump = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.chkIW3 = New System.Windows.Forms.CheckBox
        Me.nudIW3 = New System.Windows.Forms.NumericUpDown
        Me.nudIW2 = New System.Windows.Forms.NumericUpDown
        Me.nudIW1 = New System.Windows.Forms.NumericUpDown
        Me.chkIW2 = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.chkIW1 = New System.Windows.Forms.CheckBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.chkPassword = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.nudPoff = New System.Windows.Forms.NumericUpDown
        Me.Label28 = New System.Windows.Forms.Label
        Me.nudPoffPASS = New System.Windows.Forms.NumericUpDown
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rdoOff = New System.Windows.Forms.RadioButton
        Me.rdoON = New System.Windows.Forms.RadioButton
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.cmbAutoDownload = New System.Windows.Forms.ComboBox
        Me.pnlDownloadInterval = New System.Windows.Forms.Panel
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.nudDownLoadInterval = New System.Windows.Forms.NumericUpDown
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.cmbDateFormat = New System.Windows.Forms.ComboBox
        Me.lblDateFormat = New System.Windows.Forms.Label
        Me.nudUL = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmbLanguage = New System.Windows.Forms.ComboBox
        Me.chkCA = New System.Windows.Forms.CheckBox
        Me.btnNetTime = New System.Windows.Forms.Button
        Me.btnMail = New System.Windows.Forms.Button
        Me.grpNetwork = New System.Windows.Forms.GroupBox
        Me.pnlnoDHCP = New System.Windows.Forms.Panel
        Me.txtDGateway = New System.Windows.Forms.TextBox
        Me.txtSubnet = New System.Windows.Forms.TextBox
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkDHCP = New System.Windows.Forms.CheckBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmbAutomatic = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.dtpExecTime = New System.Windows.Forms.DateTimePicker
        Me.dgvDates = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Enable = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.Year = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Month = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Day = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.grpInlet = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.cmbICbase = New System.Windows.Forms.ComboBox
        Me.cmbICgas3 = New System.Windows.Forms.ComboBox
        Me.cmbICgas2 = New System.Windows.Forms.ComboBox
        Me.cmbICgas1 = New System.Windows.Forms.ComboBox
        Me.dtpick = New System.Windows.Forms.DateTimePicker
        Me.cmbCylinder = New System.Windows.Forms.ComboBox
        Me.cmbUnit = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.dgvGas = New System.Windows.Forms.DataGridView
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCylinder = New System.Windows.Forms.DataGridView
        Me.btnUpdateSDM = New System.Windows.Forms.Button
        Me.btnExportSDMFile = New System.Windows.Forms.Button
        Me.btnImportSDMFile = New System.Windows.Forms.Button
        Me.btnCancelSDM = New System.Windows.Forms.Button
        Me.tmrSave = New System.Windows.Forms.Timer(Me.components)
        Me.chkDuplicate = New System.Windows.Forms.CheckBox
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
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grpCalibration.SuspendLayout()
        CType(Me.nudCalAirFlush, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCalGas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCalAirPurge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBump.SuspendLayout()
        CType(Me.nudBumpGas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpAirPurge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpAirFlush, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.nudIW3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIW2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIW1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudPoff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPoffPASS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.pnlDownloadInterval.SuspendLayout()
        CType(Me.nudDownLoadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.nudUL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.grpNetwork.SuspendLayout()
        Me.pnlnoDHCP.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvDates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.grpInlet.SuspendLayout()
        CType(Me.dgvGas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvCylinder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        ' Mono's TabPage.ImageKey looks the key up in the TabControl's ImageList and fails when it has none.
        Me.TabControl1.ImageList = New System.Windows.Forms.ImageList
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.chkAutoCalibration)
        Me.TabPage1.Controls.Add(Me.grpCalibration)
        Me.TabPage1.Controls.Add(Me.grpBump)
        Me.TabPage1.Controls.Add(Me.chkAutoBump)
        Me.TabPage1.ImageKey = General_AppMessage.Setup13cmb
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.ToolTipText = General_AppMessage.Setup13cmb
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkAutoCalibration
        '
        resources.ApplyResources(Me.chkAutoCalibration, "chkAutoCalibration")
        Me.chkAutoCalibration.ImageKey = General_AppMessage.Setup13cmb
        Me.chkAutoCalibration.Name = "chkAutoCalibration"
        Me.chkAutoCalibration.UseVisualStyleBackColor = True
        '
        'grpCalibration
        '
        resources.ApplyResources(Me.grpCalibration, "grpCalibration")
        Me.grpCalibration.Controls.Add(Me.Label5)
        Me.grpCalibration.Controls.Add(Me.cmbCO2Zero)
        Me.grpCalibration.Controls.Add(Me.chkAutoCalPast)
        Me.grpCalibration.Controls.Add(Me.Label10)
        Me.grpCalibration.Controls.Add(Me.chkManualCal)
        Me.grpCalibration.Controls.Add(Me.Label24)
        Me.grpCalibration.Controls.Add(Me.chkCal2AlarmCheck)
        Me.grpCalibration.Controls.Add(Me.nudCalAirFlush)
        Me.grpCalibration.Controls.Add(Me.nudCalGas)
        Me.grpCalibration.Controls.Add(Me.Label25)
        Me.grpCalibration.Controls.Add(Me.Label14)
        Me.grpCalibration.Controls.Add(Me.nudCalAirPurge)
        Me.grpCalibration.Controls.Add(Me.Label9)
        Me.grpCalibration.Controls.Add(Me.Label12)
        Me.grpCalibration.Name = "grpCalibration"
        Me.grpCalibration.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ImageKey = General_AppMessage.Setup13cmb
        Me.Label5.Name = "Label5"
        '
        'cmbCO2Zero
        '
        resources.ApplyResources(Me.cmbCO2Zero, "cmbCO2Zero")
        Me.cmbCO2Zero.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCO2Zero.FormattingEnabled = True
        Me.cmbCO2Zero.Items.AddRange(New Object() {resources.GetString("cmbCO2Zero.Items"), resources.GetString("cmbCO2Zero.Items1"), resources.GetString("cmbCO2Zero.Items2"), resources.GetString("cmbCO2Zero.Items3")})
        Me.cmbCO2Zero.Name = "cmbCO2Zero"
        '
        'chkAutoCalPast
        '
        resources.ApplyResources(Me.chkAutoCalPast, "chkAutoCalPast")
        Me.chkAutoCalPast.ImageKey = General_AppMessage.Setup13cmb
        Me.chkAutoCalPast.Name = "chkAutoCalPast"
        Me.chkAutoCalPast.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.ImageKey = General_AppMessage.Setup13cmb
        Me.Label10.Name = "Label10"
        '
        'chkManualCal
        '
        resources.ApplyResources(Me.chkManualCal, "chkManualCal")
        Me.chkManualCal.ImageKey = General_AppMessage.Setup13cmb
        Me.chkManualCal.Name = "chkManualCal"
        Me.chkManualCal.UseVisualStyleBackColor = True
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.ImageKey = General_AppMessage.Setup13cmb
        Me.Label24.Name = "Label24"
        '
        'chkCal2AlarmCheck
        '
        resources.ApplyResources(Me.chkCal2AlarmCheck, "chkCal2AlarmCheck")
        Me.chkCal2AlarmCheck.ImageKey = General_AppMessage.Setup13cmb
        Me.chkCal2AlarmCheck.Name = "chkCal2AlarmCheck"
        Me.chkCal2AlarmCheck.UseVisualStyleBackColor = True
        '
        'nudCalAirFlush
        '
        resources.ApplyResources(Me.nudCalAirFlush, "nudCalAirFlush")
        Me.nudCalAirFlush.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudCalAirFlush.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudCalAirFlush.Name = "nudCalAirFlush"
        Me.nudCalAirFlush.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'nudCalGas
        '
        resources.ApplyResources(Me.nudCalGas, "nudCalGas")
        Me.nudCalGas.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudCalGas.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudCalGas.Name = "nudCalGas"
        Me.nudCalGas.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.ImageKey = General_AppMessage.Setup13cmb
        Me.Label25.Name = "Label25"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ImageKey = General_AppMessage.Setup13cmb
        Me.Label14.Name = "Label14"
        '
        'nudCalAirPurge
        '
        resources.ApplyResources(Me.nudCalAirPurge, "nudCalAirPurge")
        Me.nudCalAirPurge.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudCalAirPurge.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudCalAirPurge.Name = "nudCalAirPurge"
        Me.nudCalAirPurge.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ImageKey = General_AppMessage.Setup13cmb
        Me.Label9.Name = "Label9"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.ImageKey = General_AppMessage.Setup13cmb
        Me.Label12.Name = "Label12"
        '
        'grpBump
        '
        resources.ApplyResources(Me.grpBump, "grpBump")
        Me.grpBump.Controls.Add(Me.chkAutoBumpPast)
        Me.grpBump.Controls.Add(Me.chkFastBump)
        Me.grpBump.Controls.Add(Me.chkBump2AlarmCheck)
        Me.grpBump.Controls.Add(Me.Label34)
        Me.grpBump.Controls.Add(Me.nudBumpGas)
        Me.grpBump.Controls.Add(Me.Label37)
        Me.grpBump.Controls.Add(Me.chkBump2cal)
        Me.grpBump.Controls.Add(Me.Label3)
        Me.grpBump.Controls.Add(Me.Label6)
        Me.grpBump.Controls.Add(Me.Label8)
        Me.grpBump.Controls.Add(Me.Label7)
        Me.grpBump.Controls.Add(Me.Label4)
        Me.grpBump.Controls.Add(Me.Label1)
        Me.grpBump.Controls.Add(Me.nudBumpAirPurge)
        Me.grpBump.Controls.Add(Me.nudTolerance)
        Me.grpBump.Controls.Add(Me.nudBumpAirFlush)
        Me.grpBump.Name = "grpBump"
        Me.grpBump.TabStop = False
        '
        'chkAutoBumpPast
        '
        resources.ApplyResources(Me.chkAutoBumpPast, "chkAutoBumpPast")
        Me.chkAutoBumpPast.ImageKey = General_AppMessage.Setup13cmb
        Me.chkAutoBumpPast.Name = "chkAutoBumpPast"
        Me.chkAutoBumpPast.UseVisualStyleBackColor = True
        '
        'chkFastBump
        '
        resources.ApplyResources(Me.chkFastBump, "chkFastBump")
        Me.chkFastBump.ImageKey = General_AppMessage.Setup13cmb
        Me.chkFastBump.Name = "chkFastBump"
        Me.chkFastBump.UseVisualStyleBackColor = True
        '
        'chkBump2AlarmCheck
        '
        resources.ApplyResources(Me.chkBump2AlarmCheck, "chkBump2AlarmCheck")
        Me.chkBump2AlarmCheck.ImageKey = General_AppMessage.Setup13cmb
        Me.chkBump2AlarmCheck.Name = "chkBump2AlarmCheck"
        Me.chkBump2AlarmCheck.UseVisualStyleBackColor = True
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.ImageKey = General_AppMessage.Setup13cmb
        Me.Label34.Name = "Label34"
        '
        'nudBumpGas
        '
        resources.ApplyResources(Me.nudBumpGas, "nudBumpGas")
        Me.nudBumpGas.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudBumpGas.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudBumpGas.Name = "nudBumpGas"
        Me.nudBumpGas.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.ImageKey = General_AppMessage.Setup13cmb
        Me.Label37.Name = "Label37"
        '
        'chkBump2cal
        '
        resources.ApplyResources(Me.chkBump2cal, "chkBump2cal")
        Me.chkBump2cal.ImageKey = General_AppMessage.Setup13cmb
        Me.chkBump2cal.Name = "chkBump2cal"
        Me.chkBump2cal.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ImageKey = General_AppMessage.Setup13cmb
        Me.Label3.Name = "Label3"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ImageKey = General_AppMessage.Setup13cmb
        Me.Label6.Name = "Label6"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ImageKey = General_AppMessage.Setup13cmb
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ImageKey = General_AppMessage.Setup13cmb
        Me.Label7.Name = "Label7"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ImageKey = General_AppMessage.Setup13cmb
        Me.Label4.Name = "Label4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ImageKey = General_AppMessage.Setup13cmb
        Me.Label1.Name = "Label1"
        '
        'nudBumpAirPurge
        '
        resources.ApplyResources(Me.nudBumpAirPurge, "nudBumpAirPurge")
        Me.nudBumpAirPurge.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudBumpAirPurge.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudBumpAirPurge.Name = "nudBumpAirPurge"
        Me.nudBumpAirPurge.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'nudTolerance
        '
        resources.ApplyResources(Me.nudTolerance, "nudTolerance")
        Me.nudTolerance.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudTolerance.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudTolerance.Name = "nudTolerance"
        Me.nudTolerance.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'nudBumpAirFlush
        '
        resources.ApplyResources(Me.nudBumpAirFlush, "nudBumpAirFlush")
        Me.nudBumpAirFlush.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudBumpAirFlush.Minimum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudBumpAirFlush.Name = "nudBumpAirFlush"
        Me.nudBumpAirFlush.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'chkAutoBump
        '
        resources.ApplyResources(Me.chkAutoBump, "chkAutoBump")
        Me.chkAutoBump.ImageKey = General_AppMessage.Setup13cmb
        Me.chkAutoBump.Name = "chkAutoBump"
        Me.chkAutoBump.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.ImageKey = General_AppMessage.Setup13cmb
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.ToolTipText = General_AppMessage.Setup13cmb
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Controls.Add(Me.chkIW3)
        Me.GroupBox7.Controls.Add(Me.nudIW3)
        Me.GroupBox7.Controls.Add(Me.nudIW2)
        Me.GroupBox7.Controls.Add(Me.nudIW1)
        Me.GroupBox7.Controls.Add(Me.chkIW2)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.chkIW1)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'chkIW3
        '
        resources.ApplyResources(Me.chkIW3, "chkIW3")
        Me.chkIW3.ImageKey = General_AppMessage.Setup13cmb
        Me.chkIW3.Name = "chkIW3"
        Me.chkIW3.UseVisualStyleBackColor = True
        '
        'nudIW3
        '
        resources.ApplyResources(Me.nudIW3, "nudIW3")
        Me.nudIW3.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudIW3.Name = "nudIW3"
        '
        'nudIW2
        '
        resources.ApplyResources(Me.nudIW2, "nudIW2")
        Me.nudIW2.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudIW2.Name = "nudIW2"
        '
        'nudIW1
        '
        resources.ApplyResources(Me.nudIW1, "nudIW1")
        Me.nudIW1.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudIW1.Name = "nudIW1"
        '
        'chkIW2
        '
        resources.ApplyResources(Me.chkIW2, "chkIW2")
        Me.chkIW2.ImageKey = General_AppMessage.Setup13cmb
        Me.chkIW2.Name = "chkIW2"
        Me.chkIW2.UseVisualStyleBackColor = True
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ImageKey = General_AppMessage.Setup13cmb
        Me.Label13.Name = "Label13"
        '
        'chkIW1
        '
        resources.ApplyResources(Me.chkIW1, "chkIW1")
        Me.chkIW1.ImageKey = General_AppMessage.Setup13cmb
        Me.chkIW1.Name = "chkIW1"
        Me.chkIW1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Controls.Add(Me.txtPassword)
        Me.GroupBox8.Controls.Add(Me.chkPassword)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'chkPassword
        '
        resources.ApplyResources(Me.chkPassword, "chkPassword")
        Me.chkPassword.ImageKey = General_AppMessage.Setup13cmb
        Me.chkPassword.Name = "chkPassword"
        Me.chkPassword.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.nudPoff)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.nudPoffPASS)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.ImageKey = General_AppMessage.Setup13cmb
        Me.Label30.Name = "Label30"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.ImageKey = General_AppMessage.Setup13cmb
        Me.Label27.Name = "Label27"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.ImageKey = General_AppMessage.Setup13cmb
        Me.Label29.Name = "Label29"
        '
        'nudPoff
        '
        resources.ApplyResources(Me.nudPoff, "nudPoff")
        Me.nudPoff.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudPoff.Name = "nudPoff"
        Me.nudPoff.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.ImageKey = General_AppMessage.Setup13cmb
        Me.Label28.Name = "Label28"
        '
        'nudPoffPASS
        '
        resources.ApplyResources(Me.nudPoffPASS, "nudPoffPASS")
        Me.nudPoffPASS.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudPoffPASS.Name = "nudPoffPASS"
        Me.nudPoffPASS.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.rdoOff)
        Me.GroupBox5.Controls.Add(Me.rdoON)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.cmbAutoDownload)
        Me.GroupBox5.Controls.Add(Me.pnlDownloadInterval)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'rdoOff
        '
        resources.ApplyResources(Me.rdoOff, "rdoOff")
        Me.rdoOff.ImageKey = General_AppMessage.Setup13cmb
        Me.rdoOff.Name = "rdoOff"
        Me.rdoOff.UseVisualStyleBackColor = True
        '
        'rdoON
        '
        resources.ApplyResources(Me.rdoON, "rdoON")
        Me.rdoON.Checked = True
        Me.rdoON.ImageKey = General_AppMessage.Setup13cmb
        Me.rdoON.Name = "rdoON"
        Me.rdoON.TabStop = True
        Me.rdoON.UseVisualStyleBackColor = True
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.ImageKey = General_AppMessage.Setup13cmb
        Me.Label33.Name = "Label33"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.ImageKey = General_AppMessage.Setup13cmb
        Me.Label22.Name = "Label22"
        '
        'cmbAutoDownload
        '
        resources.ApplyResources(Me.cmbAutoDownload, "cmbAutoDownload")
        Me.cmbAutoDownload.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAutoDownload.FormattingEnabled = True
        Me.cmbAutoDownload.Items.AddRange(New Object() {resources.GetString("cmbAutoDownload.Items"), resources.GetString("cmbAutoDownload.Items1"), resources.GetString("cmbAutoDownload.Items2")})
        Me.cmbAutoDownload.Name = "cmbAutoDownload"
        '
        'pnlDownloadInterval
        '
        resources.ApplyResources(Me.pnlDownloadInterval, "pnlDownloadInterval")
        Me.pnlDownloadInterval.Controls.Add(Me.Label20)
        Me.pnlDownloadInterval.Controls.Add(Me.Label21)
        Me.pnlDownloadInterval.Controls.Add(Me.nudDownLoadInterval)
        Me.pnlDownloadInterval.Name = "pnlDownloadInterval"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.ImageKey = General_AppMessage.Setup13cmb
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.ImageKey = General_AppMessage.Setup13cmb
        Me.Label21.Name = "Label21"
        '
        'nudDownLoadInterval
        '
        resources.ApplyResources(Me.nudDownLoadInterval, "nudDownLoadInterval")
        Me.nudDownLoadInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudDownLoadInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDownLoadInterval.Name = "nudDownLoadInterval"
        Me.nudDownLoadInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Controls.Add(Me.cmbDateFormat)
        Me.TabPage3.Controls.Add(Me.lblDateFormat)
        Me.TabPage3.Controls.Add(Me.nudUL)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.chkCA)
        Me.TabPage3.Controls.Add(Me.btnNetTime)
        Me.TabPage3.Controls.Add(Me.btnMail)
        Me.TabPage3.Controls.Add(Me.grpNetwork)
        Me.TabPage3.ImageKey = General_AppMessage.Setup13cmb
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.ToolTipText = General_AppMessage.Setup13cmb
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'cmbDateFormat
        '
        resources.ApplyResources(Me.cmbDateFormat, "cmbDateFormat")
        Me.cmbDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateFormat.FormattingEnabled = True
        Me.cmbDateFormat.Items.AddRange(New Object() {resources.GetString("cmbDateFormat.Items"), resources.GetString("cmbDateFormat.Items1"), resources.GetString("cmbDateFormat.Items2")})
        Me.cmbDateFormat.Name = "cmbDateFormat"
        '
        'lblDateFormat
        '
        resources.ApplyResources(Me.lblDateFormat, "lblDateFormat")
        Me.lblDateFormat.ImageKey = General_AppMessage.Setup13cmb
        Me.lblDateFormat.Name = "lblDateFormat"
        '
        'nudUL
        '
        resources.ApplyResources(Me.nudUL, "nudUL")
        Me.nudUL.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudUL.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudUL.Name = "nudUL"
        Me.nudUL.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.ImageKey = General_AppMessage.Setup13cmb
        Me.Label11.Name = "Label11"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.cmbLanguage)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'cmbLanguage
        '
        resources.ApplyResources(Me.cmbLanguage, "cmbLanguage")
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Name = "cmbLanguage"
        '
        'chkCA
        '
        resources.ApplyResources(Me.chkCA, "chkCA")
        Me.chkCA.ImageKey = General_AppMessage.Setup13cmb
        Me.chkCA.Name = "chkCA"
        Me.chkCA.UseVisualStyleBackColor = True
        '
        'btnNetTime
        '
        resources.ApplyResources(Me.btnNetTime, "btnNetTime")
        Me.btnNetTime.ImageKey = General_AppMessage.Setup13cmb
        Me.btnNetTime.Name = "btnNetTime"
        Me.btnNetTime.UseVisualStyleBackColor = True
        '
        'btnMail
        '
        resources.ApplyResources(Me.btnMail, "btnMail")
        Me.btnMail.ImageKey = General_AppMessage.Setup13cmb
        Me.btnMail.Name = "btnMail"
        Me.btnMail.UseVisualStyleBackColor = True
        '
        'grpNetwork
        '
        resources.ApplyResources(Me.grpNetwork, "grpNetwork")
        Me.grpNetwork.Controls.Add(Me.pnlnoDHCP)
        Me.grpNetwork.Controls.Add(Me.chkDHCP)
        Me.grpNetwork.Name = "grpNetwork"
        Me.grpNetwork.TabStop = False
        '
        'pnlnoDHCP
        '
        resources.ApplyResources(Me.pnlnoDHCP, "pnlnoDHCP")
        Me.pnlnoDHCP.Controls.Add(Me.txtDGateway)
        Me.pnlnoDHCP.Controls.Add(Me.txtSubnet)
        Me.pnlnoDHCP.Controls.Add(Me.txtIP)
        Me.pnlnoDHCP.Controls.Add(Me.Label19)
        Me.pnlnoDHCP.Controls.Add(Me.Label18)
        Me.pnlnoDHCP.Controls.Add(Me.Label17)
        Me.pnlnoDHCP.Name = "pnlnoDHCP"
        '
        'txtDGateway
        '
        resources.ApplyResources(Me.txtDGateway, "txtDGateway")
        Me.txtDGateway.Name = "txtDGateway"
        '
        'txtSubnet
        '
        resources.ApplyResources(Me.txtSubnet, "txtSubnet")
        Me.txtSubnet.Name = "txtSubnet"
        '
        'txtIP
        '
        resources.ApplyResources(Me.txtIP, "txtIP")
        Me.txtIP.Name = "txtIP"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.ImageKey = General_AppMessage.Setup13cmb
        Me.Label19.Name = "Label19"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.ImageKey = General_AppMessage.Setup13cmb
        Me.Label18.Name = "Label18"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ImageKey = General_AppMessage.Setup13cmb
        Me.Label17.Name = "Label17"
        '
        'chkDHCP
        '
        resources.ApplyResources(Me.chkDHCP, "chkDHCP")
        Me.chkDHCP.ImageKey = General_AppMessage.Setup13cmb
        Me.chkDHCP.Name = "chkDHCP"
        Me.chkDHCP.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.ImageKey = General_AppMessage.Setup13cmb
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.ToolTipText = General_AppMessage.Setup13cmb
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.cmbAutomatic)
        Me.GroupBox4.Controls.Add(Me.GroupBox1)
        Me.GroupBox4.Controls.Add(Me.dgvDates)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'cmbAutomatic
        '
        resources.ApplyResources(Me.cmbAutomatic, "cmbAutomatic")
        Me.cmbAutomatic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAutomatic.FormattingEnabled = True
        Me.cmbAutomatic.Items.AddRange(New Object() {resources.GetString("cmbAutomatic.Items"), resources.GetString("cmbAutomatic.Items1"), resources.GetString("cmbAutomatic.Items2")})
        Me.cmbAutomatic.Name = "cmbAutomatic"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.dtpExecTime)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'dtpExecTime
        '
        resources.ApplyResources(Me.dtpExecTime, "dtpExecTime")
        Me.dtpExecTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpExecTime.Name = "dtpExecTime"
        Me.dtpExecTime.ShowUpDown = True
        '
        'dgvDates
        '
        resources.ApplyResources(Me.dgvDates, "dgvDates")
        Me.dgvDates.AllowUserToAddRows = False
        Me.dgvDates.AllowUserToDeleteRows = False
        Me.dgvDates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDates.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Enable, Me.Year, Me.Month, Me.Day})
        Me.dgvDates.Name = "dgvDates"
        Me.dgvDates.RowHeadersVisible = False
        Me.dgvDates.RowTemplate.Height = 21
        '
        'Column1
        '
        Me.Column1.Frozen = True
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Enable
        '
        Me.Enable.Frozen = True
        resources.ApplyResources(Me.Enable, "Enable")
        Me.Enable.Items.AddRange(New Object() {"Off", "On"})
        Me.Enable.Name = "Enable"
        Me.Enable.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Enable.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Year
        '
        resources.ApplyResources(Me.Year, "Year")
        Me.Year.Name = "Year"
        Me.Year.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Month
        '
        resources.ApplyResources(Me.Month, "Month")
        Me.Month.Name = "Month"
        Me.Month.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Day
        '
        resources.ApplyResources(Me.Day, "Day")
        Me.Day.Name = "Day"
        Me.Day.ToolTipText = General_AppMessage.Setup13cmb
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.chkSat)
        Me.GroupBox6.Controls.Add(Me.chkSun)
        Me.GroupBox6.Controls.Add(Me.chkWed)
        Me.GroupBox6.Controls.Add(Me.chkFri)
        Me.GroupBox6.Controls.Add(Me.chkTue)
        Me.GroupBox6.Controls.Add(Me.chkMon)
        Me.GroupBox6.Controls.Add(Me.chkThu)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'chkSat
        '
        resources.ApplyResources(Me.chkSat, "chkSat")
        Me.chkSat.ImageKey = General_AppMessage.Setup13cmb
        Me.chkSat.Name = "chkSat"
        Me.chkSat.UseVisualStyleBackColor = True
        '
        'chkSun
        '
        resources.ApplyResources(Me.chkSun, "chkSun")
        Me.chkSun.ImageKey = General_AppMessage.Setup13cmb
        Me.chkSun.Name = "chkSun"
        Me.chkSun.UseVisualStyleBackColor = True
        '
        'chkWed
        '
        resources.ApplyResources(Me.chkWed, "chkWed")
        Me.chkWed.ImageKey = General_AppMessage.Setup13cmb
        Me.chkWed.Name = "chkWed"
        Me.chkWed.UseVisualStyleBackColor = True
        '
        'chkFri
        '
        resources.ApplyResources(Me.chkFri, "chkFri")
        Me.chkFri.ImageKey = General_AppMessage.Setup13cmb
        Me.chkFri.Name = "chkFri"
        Me.chkFri.UseVisualStyleBackColor = True
        '
        'chkTue
        '
        resources.ApplyResources(Me.chkTue, "chkTue")
        Me.chkTue.ImageKey = General_AppMessage.Setup13cmb
        Me.chkTue.Name = "chkTue"
        Me.chkTue.UseVisualStyleBackColor = True
        '
        'chkMon
        '
        resources.ApplyResources(Me.chkMon, "chkMon")
        Me.chkMon.ImageKey = General_AppMessage.Setup13cmb
        Me.chkMon.Name = "chkMon"
        Me.chkMon.UseVisualStyleBackColor = True
        '
        'chkThu
        '
        resources.ApplyResources(Me.chkThu, "chkThu")
        Me.chkThu.ImageKey = General_AppMessage.Setup13cmb
        Me.chkThu.Name = "chkThu"
        Me.chkThu.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Controls.Add(Me.grpInlet)
        Me.TabPage5.Controls.Add(Me.dtpick)
        Me.TabPage5.Controls.Add(Me.cmbCylinder)
        Me.TabPage5.Controls.Add(Me.cmbUnit)
        Me.TabPage5.Controls.Add(Me.Label2)
        Me.TabPage5.Controls.Add(Me.dgvGas)
        Me.TabPage5.Controls.Add(Me.dgvCylinder)
        Me.TabPage5.ImageKey = General_AppMessage.Setup13cmb
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.ToolTipText = General_AppMessage.Setup13cmb
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'grpInlet
        '
        resources.ApplyResources(Me.grpInlet, "grpInlet")
        Me.grpInlet.Controls.Add(Me.Label15)
        Me.grpInlet.Controls.Add(Me.Label26)
        Me.grpInlet.Controls.Add(Me.Label23)
        Me.grpInlet.Controls.Add(Me.Label16)
        Me.grpInlet.Controls.Add(Me.Label31)
        Me.grpInlet.Controls.Add(Me.cmbICbase)
        Me.grpInlet.Controls.Add(Me.cmbICgas3)
        Me.grpInlet.Controls.Add(Me.cmbICgas2)
        Me.grpInlet.Controls.Add(Me.cmbICgas1)
        Me.grpInlet.Name = "grpInlet"
        Me.grpInlet.TabStop = False
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.ImageKey = General_AppMessage.Setup13cmb
        Me.Label15.Name = "Label15"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.ImageKey = General_AppMessage.Setup13cmb
        Me.Label26.Name = "Label26"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.ImageKey = General_AppMessage.Setup13cmb
        Me.Label23.Name = "Label23"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.ImageKey = General_AppMessage.Setup13cmb
        Me.Label16.Name = "Label16"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.ImageKey = General_AppMessage.Setup13cmb
        Me.Label31.Name = "Label31"
        '
        'cmbICbase
        '
        resources.ApplyResources(Me.cmbICbase, "cmbICbase")
        Me.cmbICbase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICbase.FormattingEnabled = True
        Me.cmbICbase.Name = "cmbICbase"
        '
        'cmbICgas3
        '
        resources.ApplyResources(Me.cmbICgas3, "cmbICgas3")
        Me.cmbICgas3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas3.FormattingEnabled = True
        Me.cmbICgas3.Name = "cmbICgas3"
        '
        'cmbICgas2
        '
        resources.ApplyResources(Me.cmbICgas2, "cmbICgas2")
        Me.cmbICgas2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas2.FormattingEnabled = True
        Me.cmbICgas2.Name = "cmbICgas2"
        '
        'cmbICgas1
        '
        resources.ApplyResources(Me.cmbICgas1, "cmbICgas1")
        Me.cmbICgas1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbICgas1.FormattingEnabled = True
        Me.cmbICgas1.Name = "cmbICgas1"
        '
        'dtpick
        '
        resources.ApplyResources(Me.dtpick, "dtpick")
        Me.dtpick.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpick.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.dtpick.MinDate = New Date(2024, 1, 1, 0, 0, 0, 0)
        Me.dtpick.Name = "dtpick"
        '
        'cmbCylinder
        '
        resources.ApplyResources(Me.cmbCylinder, "cmbCylinder")
        Me.cmbCylinder.DropDownWidth = 315
        Me.cmbCylinder.FormattingEnabled = True
        Me.cmbCylinder.Name = "cmbCylinder"
        '
        'cmbUnit
        '
        resources.ApplyResources(Me.cmbUnit, "cmbUnit")
        Me.cmbUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnit.FormattingEnabled = True
        Me.cmbUnit.Items.AddRange(New Object() {resources.GetString("cmbUnit.Items"), resources.GetString("cmbUnit.Items1"), resources.GetString("cmbUnit.Items2"), resources.GetString("cmbUnit.Items3"), resources.GetString("cmbUnit.Items4")})
        Me.cmbUnit.Name = "cmbUnit"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ImageKey = General_AppMessage.Setup13cmb
        Me.Label2.Name = "Label2"
        '
        'dgvGas
        '
        resources.ApplyResources(Me.dgvGas, "dgvGas")
        Me.dgvGas.AllowUserToAddRows = False
        Me.dgvGas.AllowUserToDeleteRows = False
        Me.dgvGas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvGas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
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
        Me.Column4.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column5
        '
        resources.ApplyResources(Me.Column5, "Column5")
        Me.Column5.MaxInputLength = 10
        Me.Column5.Name = "Column5"
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column5.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column6
        '
        resources.ApplyResources(Me.Column6, "Column6")
        Me.Column6.MaxInputLength = 10
        Me.Column6.Name = "Column6"
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column7
        '
        Me.Column7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        resources.ApplyResources(Me.Column7, "Column7")
        Me.Column7.Name = "Column7"
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column7.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column8
        '
        resources.ApplyResources(Me.Column8, "Column8")
        Me.Column8.MaxInputLength = 3
        Me.Column8.Name = "Column8"
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column8.ToolTipText = General_AppMessage.Setup13cmb
        '
        'dgvCylinder
        '
        resources.ApplyResources(Me.dgvCylinder, "dgvCylinder")
        Me.dgvCylinder.AllowUserToAddRows = False
        Me.dgvCylinder.AllowUserToDeleteRows = False
        Me.dgvCylinder.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvCylinder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.CylinderName, Me.Pno, Me.Sno, Me.YYYMMDD, Me.Usability, Me.Actualgas, Me.AirFlush, Me.AirPurge, Me.Column3, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14})
        Me.dgvCylinder.Name = "dgvCylinder"
        Me.dgvCylinder.RowHeadersVisible = False
        Me.dgvCylinder.RowTemplate.Height = 21
        '
        'btnUpdateSDM
        '
        resources.ApplyResources(Me.btnUpdateSDM, "btnUpdateSDM")
        Me.btnUpdateSDM.ImageKey = General_AppMessage.Setup13cmb
        Me.btnUpdateSDM.Name = "btnUpdateSDM"
        Me.btnUpdateSDM.UseVisualStyleBackColor = True
        '
        'btnExportSDMFile
        '
        resources.ApplyResources(Me.btnExportSDMFile, "btnExportSDMFile")
        Me.btnExportSDMFile.ImageKey = General_AppMessage.Setup13cmb
        Me.btnExportSDMFile.Name = "btnExportSDMFile"
        Me.btnExportSDMFile.UseVisualStyleBackColor = True
        '
        'btnImportSDMFile
        '
        resources.ApplyResources(Me.btnImportSDMFile, "btnImportSDMFile")
        Me.btnImportSDMFile.ImageKey = General_AppMessage.Setup13cmb
        Me.btnImportSDMFile.Name = "btnImportSDMFile"
        Me.btnImportSDMFile.UseVisualStyleBackColor = True
        '
        'btnCancelSDM
        '
        resources.ApplyResources(Me.btnCancelSDM, "btnCancelSDM")
        Me.btnCancelSDM.ImageKey = General_AppMessage.Setup13cmb
        Me.btnCancelSDM.Name = "btnCancelSDM"
        Me.btnCancelSDM.UseVisualStyleBackColor = True
        '
        'chkDuplicate
        '
        resources.ApplyResources(Me.chkDuplicate, "chkDuplicate")
        Me.chkDuplicate.ImageKey = General_AppMessage.Setup13cmb
        Me.chkDuplicate.Name = "chkDuplicate"
        Me.chkDuplicate.UseVisualStyleBackColor = True
        '
        'Column2
        '
        Me.Column2.Frozen = True
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.MaxInputLength = 2
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.ToolTipText = General_AppMessage.Setup13cmb
        '
        'CylinderName
        '
        resources.ApplyResources(Me.CylinderName, "CylinderName")
        Me.CylinderName.MaxInputLength = 10
        Me.CylinderName.Name = "CylinderName"
        Me.CylinderName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CylinderName.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Pno
        '
        resources.ApplyResources(Me.Pno, "Pno")
        Me.Pno.MaxInputLength = 20
        Me.Pno.Name = "Pno"
        Me.Pno.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Pno.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Sno
        '
        resources.ApplyResources(Me.Sno, "Sno")
        Me.Sno.MaxInputLength = 20
        Me.Sno.Name = "Sno"
        Me.Sno.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Sno.ToolTipText = General_AppMessage.Setup13cmb
        '
        'YYYMMDD
        '
        resources.ApplyResources(Me.YYYMMDD, "YYYMMDD")
        Me.YYYMMDD.MaxInputLength = 7
        Me.YYYMMDD.Name = "YYYMMDD"
        Me.YYYMMDD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.YYYMMDD.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Usability
        '
        resources.ApplyResources(Me.Usability, "Usability")
        Me.Usability.Name = "Usability"
        Me.Usability.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Actualgas
        '
        resources.ApplyResources(Me.Actualgas, "Actualgas")
        Me.Actualgas.Name = "Actualgas"
        Me.Actualgas.ToolTipText = General_AppMessage.Setup13cmb
        '
        'AirFlush
        '
        resources.ApplyResources(Me.AirFlush, "AirFlush")
        Me.AirFlush.MaxInputLength = 3
        Me.AirFlush.Name = "AirFlush"
        Me.AirFlush.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AirFlush.ToolTipText = General_AppMessage.Setup13cmb
        '
        'AirPurge
        '
        resources.ApplyResources(Me.AirPurge, "AirPurge")
        Me.AirPurge.MaxInputLength = 3
        Me.AirPurge.Name = "AirPurge"
        Me.AirPurge.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AirPurge.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column3
        '
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.MaxInputLength = 3
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column9
        '
        resources.ApplyResources(Me.Column9, "Column9")
        Me.Column9.MaxInputLength = 3
        Me.Column9.Name = "Column9"
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column9.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column10
        '
        resources.ApplyResources(Me.Column10, "Column10")
        Me.Column10.MaxInputLength = 3
        Me.Column10.Name = "Column10"
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column10.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column11
        '
        resources.ApplyResources(Me.Column11, "Column11")
        Me.Column11.MaxInputLength = 3
        Me.Column11.Name = "Column11"
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column11.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column12
        '
        resources.ApplyResources(Me.Column12, "Column12")
        Me.Column12.Name = "Column12"
        Me.Column12.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column12.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column13
        '
        resources.ApplyResources(Me.Column13, "Column13")
        Me.Column13.MaxInputLength = 9
        Me.Column13.Name = "Column13"
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.ToolTipText = General_AppMessage.Setup13cmb
        '
        'Column14
        '
        resources.ApplyResources(Me.Column14, "Column14")
        Me.Column14.MaxInputLength = 9
        Me.Column14.Name = "Column14"
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.ToolTipText = General_AppMessage.Setup13cmb
        '
        'frmSDMConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.chkDuplicate)
        Me.Controls.Add(Me.btnCancelSDM)
        Me.Controls.Add(Me.btnUpdateSDM)
        Me.Controls.Add(Me.btnExportSDMFile)
        Me.Controls.Add(Me.btnImportSDMFile)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmSDMConfig"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.grpCalibration.ResumeLayout(False)
        Me.grpCalibration.PerformLayout()
        CType(Me.nudCalAirFlush, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCalGas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCalAirPurge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBump.ResumeLayout(False)
        Me.grpBump.PerformLayout()
        CType(Me.nudBumpGas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpAirPurge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpAirFlush, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.nudIW3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIW2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIW1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudPoff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPoffPASS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.pnlDownloadInterval.ResumeLayout(False)
        CType(Me.nudDownLoadInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.nudUL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.grpNetwork.ResumeLayout(False)
        Me.grpNetwork.PerformLayout()
        Me.pnlnoDHCP.ResumeLayout(False)
        Me.pnlnoDHCP.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvDates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.grpInlet.ResumeLayout(False)
        Me.grpInlet.PerformLayout()
        CType(Me.dgvGas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvCylinder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
