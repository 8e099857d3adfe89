Partial Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceGXForce))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtHeaderUserID = New System.Windows.Forms.TextBox()
        Me.txtHeaderDateTime = New System.Windows.Forms.TextBox()
        Me.tabInstrument = New System.Windows.Forms.TabControl()
        Me.tpgParameterSetting = New System.Windows.Forms.TabPage()
        Me.tabOption = New System.Windows.Forms.TabControl()
        ' Mono: TabPage.ImageKey throws while its TabControl has no ImageList.
        Me.tabInstrument.ImageList = New System.Windows.Forms.ImageList()
        Me.tabOption.ImageList = New System.Windows.Forms.ImageList()
        Me.User1 = New System.Windows.Forms.TabPage()
        Me.pnlUserMode = New System.Windows.Forms.Panel()
        Me.chkCalInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkBumpInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkLogOverwirte = New System.Windows.Forms.CheckBox()
        Me.chkNCI = New System.Windows.Forms.CheckBox()
        Me.pnlCalRemainder = New System.Windows.Forms.Panel()
        Me.chkCalLimitDisp = New System.Windows.Forms.CheckBox()
        Me.pnlCalLimit = New System.Windows.Forms.Panel()
        Me.rdoCalLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoCalLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoCalLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtUserPassword = New System.Windows.Forms.TextBox()
        Me.chkUserPassword = New System.Windows.Forms.CheckBox()
        Me.cmbBeep = New System.Windows.Forms.ComboBox()
        Me.nudBeepTime = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.nudBacklight = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.chkDModeSetting = New System.Windows.Forms.CheckBox()
        Me.chkKeyTone = New System.Windows.Forms.CheckBox()
        Me.chkLunchBreak = New System.Windows.Forms.CheckBox()
        Me.User2 = New System.Windows.Forms.TabPage()
        Me.pnlUserMode2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.nudCalAfterBump = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkCalAfterBump = New System.Windows.Forms.CheckBox()
        Me.nudBumpThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.nudBumpTime = New System.Windows.Forms.NumericUpDown()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.chkBumpRemainder = New System.Windows.Forms.CheckBox()
        Me.nudBumpInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rdoBumpLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoBumpLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoBumpLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Mainte = New System.Windows.Forms.TabPage()
        Me.pnlMaintenanceMode = New System.Windows.Forms.Panel()
        Me.pnlLeak = New System.Windows.Forms.Panel()
        Me.dudFs = New System.Windows.Forms.DomainUpDown()
        Me.cmbLeak = New System.Windows.Forms.ComboBox()
        Me.chkLeakBuzzer = New System.Windows.Forms.CheckBox()
        Me.chkLeak = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkDispPumpOff = New System.Windows.Forms.CheckBox()
        Me.chkXA = New System.Windows.Forms.CheckBox()
        Me.pnlNotice = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rdoNoticeLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.nudNoticeInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkNotice = New System.Windows.Forms.CheckBox()
        Me.dtpPump = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dtpBattery = New System.Windows.Forms.DateTimePicker()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.chkDispFollower = New System.Windows.Forms.CheckBox()
        Me.chkDispSuppress = New System.Windows.Forms.CheckBox()
        Me.chkIDDisp = New System.Windows.Forms.CheckBox()
        Me.txtMaintePassword = New System.Windows.Forms.TextBox()
        Me.chkMaintePassword = New System.Windows.Forms.CheckBox()
        Me.chkPasswordProtection = New System.Windows.Forms.CheckBox()
        Me.chkAlarmLatching = New System.Windows.Forms.CheckBox()
        Me.chkDemanZero = New System.Windows.Forms.CheckBox()
        Me.chkAutoZero = New System.Windows.Forms.CheckBox()
        Me.Factory = New System.Windows.Forms.TabPage()
        Me.pnlFactoryMode = New System.Windows.Forms.Panel()
        Me.chkEN = New System.Windows.Forms.CheckBox()
        Me.grpTWA = New System.Windows.Forms.GroupBox()
        Me.rdoA1H = New System.Windows.Forms.RadioButton()
        Me.rdoTWA = New System.Windows.Forms.RadioButton()
        Me.pnlHidden = New System.Windows.Forms.Panel()
        Me.txtSPENo = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.cmbDestination = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chkAlarmFunction = New System.Windows.Forms.CheckBox()
        Me.chkSaveDefault = New System.Windows.Forms.CheckBox()
        Me.chkIrDAAnytime = New System.Windows.Forms.CheckBox()
        Me.DispMode = New System.Windows.Forms.TabPage()
        Me.pnlDispMode = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbHcAlt = New System.Windows.Forms.ComboBox()
        Me.grpBuzzer = New System.Windows.Forms.GroupBox()
        Me.rdoBuzzerHigh = New System.Windows.Forms.RadioButton()
        Me.rdoBuzzerLow = New System.Windows.Forms.RadioButton()
        Me.chkLongEnagy = New System.Windows.Forms.CheckBox()
        Me.GasSelect = New System.Windows.Forms.TabPage()
        Me.pnlGasSelectMode = New System.Windows.Forms.Panel()
        Me.chkLongLifeDisp = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkVibration = New System.Windows.Forms.CheckBox()
        Me.chkStealth = New System.Windows.Forms.CheckBox()
        Me.cmbLEL = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.chkDispCalMax = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.pnlParameterSetting2 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlROM = New System.Windows.Forms.Panel()
        Me.txtSUBROM = New System.Windows.Forms.TextBox()
        Me.txtGasVer = New System.Windows.Forms.TextBox()
        Me.txtRomNo = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtCradleRomNo = New System.Windows.Forms.TextBox()
        Me.txtGasSUM = New System.Windows.Forms.TextBox()
        Me.txtSUM = New System.Windows.Forms.TextBox()
        Me.txtCradleSUM = New System.Windows.Forms.TextBox()
        Me.txtHeaderSNO = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.pnlParameterSetting1 = New System.Windows.Forms.Panel()
        Me.cmbStationID = New System.Windows.Forms.ComboBox()
        Me.cmbUserID = New System.Windows.Forms.ComboBox()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.txtStationID = New System.Windows.Forms.TextBox()
        Me.nudSamInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.pnlCalInterval = New System.Windows.Forms.Panel()
        Me.nudCalInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblCalInterval = New System.Windows.Forms.Label()
        Me.tpgSensorSetting = New System.Windows.Forms.TabPage()
        Me.cmbCalGrp = New System.Windows.Forms.ComboBox()
        Me.cmbSensorOnOff = New System.Windows.Forms.ComboBox()
        Me.btnResetAlarm = New System.Windows.Forms.Button()
        Me.chkAsAlarmDefault = New System.Windows.Forms.CheckBox()
        Me.cmbSensor = New System.Windows.Forms.ComboBox()
        Me.dgvSensor = New System.Windows.Forms.DataGridView()
        Me.tpgStationUser = New System.Windows.Forms.TabPage()
        Me.btnReadUser = New System.Windows.Forms.Button()
        Me.btnReadStation = New System.Windows.Forms.Button()
        Me.dgvStation = New System.Windows.Forms.DataGridView()
        Me.No = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Station = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnUserImport = New System.Windows.Forms.Button()
        Me.btnStationImport = New System.Windows.Forms.Button()
        Me.btnUserExport = New System.Windows.Forms.Button()
        Me.btnStationExport = New System.Windows.Forms.Button()
        Me.dgvUser = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtHeaderModel = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHeaderSerialNo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHeaderStationID = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtHeaderLoadDate = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnViewLogs = New System.Windows.Forms.Button()
        Me.tmrSave = New System.Windows.Forms.Timer(Me.components)
        Me.lblSpaceCount = New System.Windows.Forms.Label()
        Me.tabInstrument.SuspendLayout
        Me.tpgParameterSetting.SuspendLayout
        Me.tabOption.SuspendLayout
        Me.User1.SuspendLayout
        Me.pnlUserMode.SuspendLayout
        Me.pnlCalRemainder.SuspendLayout
        Me.pnlCalLimit.SuspendLayout
        CType(Me.nudBeepTime,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.nudBacklight,System.ComponentModel.ISupportInitialize).BeginInit
        Me.User2.SuspendLayout
        Me.pnlUserMode2.SuspendLayout
        Me.GroupBox2.SuspendLayout
        CType(Me.nudCalAfterBump,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.nudBumpThreshold,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.nudBumpTime,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.nudBumpInterval,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel5.SuspendLayout
        Me.Mainte.SuspendLayout
        Me.pnlMaintenanceMode.SuspendLayout
        Me.pnlLeak.SuspendLayout
        Me.pnlNotice.SuspendLayout
        Me.Panel3.SuspendLayout
        CType(Me.nudNoticeInterval,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Factory.SuspendLayout
        Me.pnlFactoryMode.SuspendLayout
        Me.grpTWA.SuspendLayout
        Me.pnlHidden.SuspendLayout
        Me.DispMode.SuspendLayout
        Me.pnlDispMode.SuspendLayout
        Me.grpBuzzer.SuspendLayout
        Me.GasSelect.SuspendLayout
        Me.pnlGasSelectMode.SuspendLayout
        Me.GroupBox3.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.pnlParameterSetting2.SuspendLayout
        Me.pnlROM.SuspendLayout
        Me.pnlParameterSetting1.SuspendLayout
        CType(Me.nudSamInterval,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlCalInterval.SuspendLayout
        CType(Me.nudCalInterval,System.ComponentModel.ISupportInitialize).BeginInit
        Me.tpgSensorSetting.SuspendLayout
        CType(Me.dgvSensor,System.ComponentModel.ISupportInitialize).BeginInit
        Me.tpgStationUser.SuspendLayout
        CType(Me.dgvStation,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dgvUser,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'txtHeaderUserID
        '
        resources.ApplyResources(Me.txtHeaderUserID, "txtHeaderUserID")
        Me.txtHeaderUserID.Name = "txtHeaderUserID"
        Me.txtHeaderUserID.ReadOnly = true
        Me.txtHeaderUserID.TabStop = false
        '
        'txtHeaderDateTime
        '
        resources.ApplyResources(Me.txtHeaderDateTime, "txtHeaderDateTime")
        Me.txtHeaderDateTime.Name = "txtHeaderDateTime"
        Me.txtHeaderDateTime.ReadOnly = true
        Me.txtHeaderDateTime.TabStop = false
        '
        'tabInstrument
        '
        resources.ApplyResources(Me.tabInstrument, "tabInstrument")
        Me.tabInstrument.Controls.Add(Me.tpgParameterSetting)
        Me.tabInstrument.Controls.Add(Me.tpgSensorSetting)
        Me.tabInstrument.Controls.Add(Me.tpgStationUser)
        Me.tabInstrument.Name = "tabInstrument"
        Me.tabInstrument.SelectedIndex = 0
        '
        'tpgParameterSetting
        '
        resources.ApplyResources(Me.tpgParameterSetting, "tpgParameterSetting")
        Me.tpgParameterSetting.Controls.Add(Me.tabOption)
        Me.tpgParameterSetting.Controls.Add(Me.Panel1)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting2)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting1)
        Me.tpgParameterSetting.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
        Me.tpgParameterSetting.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        '
        'tabOption
        '
        resources.ApplyResources(Me.tabOption, "tabOption")
        Me.tabOption.Controls.Add(Me.User1)
        Me.tabOption.Controls.Add(Me.User2)
        Me.tabOption.Controls.Add(Me.Mainte)
        Me.tabOption.Controls.Add(Me.Factory)
        Me.tabOption.Controls.Add(Me.DispMode)
        Me.tabOption.Controls.Add(Me.GasSelect)
        Me.tabOption.Name = "tabOption"
        Me.tabOption.SelectedIndex = 0
        '
        'User1
        '
        resources.ApplyResources(Me.User1, "User1")
        Me.User1.Controls.Add(Me.pnlUserMode)
        Me.User1.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.User1.Name = "User1"
        Me.User1.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.User1.UseVisualStyleBackColor = true
        '
        'pnlUserMode
        '
        resources.ApplyResources(Me.pnlUserMode, "pnlUserMode")
        Me.pnlUserMode.Controls.Add(Me.chkCalInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkBumpInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkLogOverwirte)
        Me.pnlUserMode.Controls.Add(Me.chkNCI)
        Me.pnlUserMode.Controls.Add(Me.pnlCalRemainder)
        Me.pnlUserMode.Controls.Add(Me.txtUserPassword)
        Me.pnlUserMode.Controls.Add(Me.chkUserPassword)
        Me.pnlUserMode.Controls.Add(Me.cmbBeep)
        Me.pnlUserMode.Controls.Add(Me.nudBeepTime)
        Me.pnlUserMode.Controls.Add(Me.Label25)
        Me.pnlUserMode.Controls.Add(Me.Label21)
        Me.pnlUserMode.Controls.Add(Me.nudBacklight)
        Me.pnlUserMode.Controls.Add(Me.Label29)
        Me.pnlUserMode.Controls.Add(Me.chkDModeSetting)
        Me.pnlUserMode.Controls.Add(Me.chkKeyTone)
        Me.pnlUserMode.Controls.Add(Me.chkLunchBreak)
        Me.pnlUserMode.Name = "pnlUserMode"
        '
        'chkCalInitialGo
        '
        resources.ApplyResources(Me.chkCalInitialGo, "chkCalInitialGo")
        Me.chkCalInitialGo.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkCalInitialGo.Name = "chkCalInitialGo"
        Me.chkCalInitialGo.UseVisualStyleBackColor = true
        '
        'chkBumpInitialGo
        '
        resources.ApplyResources(Me.chkBumpInitialGo, "chkBumpInitialGo")
        Me.chkBumpInitialGo.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkBumpInitialGo.Name = "chkBumpInitialGo"
        Me.chkBumpInitialGo.UseVisualStyleBackColor = true
        '
        'chkLogOverwirte
        '
        resources.ApplyResources(Me.chkLogOverwirte, "chkLogOverwirte")
        Me.chkLogOverwirte.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLogOverwirte.Name = "chkLogOverwirte"
        '
        'chkNCI
        '
        resources.ApplyResources(Me.chkNCI, "chkNCI")
        Me.chkNCI.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkNCI.Name = "chkNCI"
        Me.chkNCI.UseVisualStyleBackColor = true
        '
        'pnlCalRemainder
        '
        resources.ApplyResources(Me.pnlCalRemainder, "pnlCalRemainder")
        Me.pnlCalRemainder.Controls.Add(Me.chkCalLimitDisp)
        Me.pnlCalRemainder.Controls.Add(Me.pnlCalLimit)
        Me.pnlCalRemainder.Name = "pnlCalRemainder"
        '
        'chkCalLimitDisp
        '
        resources.ApplyResources(Me.chkCalLimitDisp, "chkCalLimitDisp")
        Me.chkCalLimitDisp.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkCalLimitDisp.Name = "chkCalLimitDisp"
        '
        'pnlCalLimit
        '
        resources.ApplyResources(Me.pnlCalLimit, "pnlCalLimit")
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeDisable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeEnable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeNone)
        Me.pnlCalLimit.Controls.Add(Me.Label24)
        Me.pnlCalLimit.Name = "pnlCalLimit"
        '
        'rdoCalLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeDisable, "rdoCalLimitTypeDisable")
        Me.rdoCalLimitTypeDisable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoCalLimitTypeDisable.Name = "rdoCalLimitTypeDisable"
        '
        'rdoCalLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeEnable, "rdoCalLimitTypeEnable")
        Me.rdoCalLimitTypeEnable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoCalLimitTypeEnable.Name = "rdoCalLimitTypeEnable"
        '
        'rdoCalLimitTypeNone
        '
        resources.ApplyResources(Me.rdoCalLimitTypeNone, "rdoCalLimitTypeNone")
        Me.rdoCalLimitTypeNone.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoCalLimitTypeNone.Name = "rdoCalLimitTypeNone"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label24.Name = "Label24"
        '
        'txtUserPassword
        '
        resources.ApplyResources(Me.txtUserPassword, "txtUserPassword")
        Me.txtUserPassword.Name = "txtUserPassword"
        '
        'chkUserPassword
        '
        resources.ApplyResources(Me.chkUserPassword, "chkUserPassword")
        Me.chkUserPassword.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkUserPassword.Name = "chkUserPassword"
        '
        'cmbBeep
        '
        resources.ApplyResources(Me.cmbBeep, "cmbBeep")
        Me.cmbBeep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeep.FormattingEnabled = true
        Me.cmbBeep.Name = "cmbBeep"
        '
        'nudBeepTime
        '
        resources.ApplyResources(Me.nudBeepTime, "nudBeepTime")
        Me.nudBeepTime.DecimalPlaces = 1
        Me.nudBeepTime.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudBeepTime.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudBeepTime.Name = "nudBeepTime"
        Me.nudBeepTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label25.Name = "Label25"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label21.Name = "Label21"
        '
        'nudBacklight
        '
        resources.ApplyResources(Me.nudBacklight, "nudBacklight")
        Me.nudBacklight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudBacklight.Name = "nudBacklight"
        Me.nudBacklight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label29.Name = "Label29"
        '
        'chkDModeSetting
        '
        resources.ApplyResources(Me.chkDModeSetting, "chkDModeSetting")
        Me.chkDModeSetting.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDModeSetting.Name = "chkDModeSetting"
        '
        'chkKeyTone
        '
        resources.ApplyResources(Me.chkKeyTone, "chkKeyTone")
        Me.chkKeyTone.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkKeyTone.Name = "chkKeyTone"
        '
        'chkLunchBreak
        '
        resources.ApplyResources(Me.chkLunchBreak, "chkLunchBreak")
        Me.chkLunchBreak.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLunchBreak.Name = "chkLunchBreak"
        '
        'User2
        '
        resources.ApplyResources(Me.User2, "User2")
        Me.User2.Controls.Add(Me.pnlUserMode2)
        Me.User2.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.User2.Name = "User2"
        Me.User2.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.User2.UseVisualStyleBackColor = true
        '
        'pnlUserMode2
        '
        resources.ApplyResources(Me.pnlUserMode2, "pnlUserMode2")
        Me.pnlUserMode2.Controls.Add(Me.GroupBox2)
        Me.pnlUserMode2.Controls.Add(Me.chkBumpRemainder)
        Me.pnlUserMode2.Controls.Add(Me.nudBumpInterval)
        Me.pnlUserMode2.Controls.Add(Me.Label35)
        Me.pnlUserMode2.Controls.Add(Me.Panel5)
        Me.pnlUserMode2.Name = "pnlUserMode2"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.nudCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.chkCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.nudBumpThreshold)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox2.Controls.Add(Me.nudBumpTime)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = false
        '
        'nudCalAfterBump
        '
        resources.ApplyResources(Me.nudCalAfterBump, "nudCalAfterBump")
        Me.nudCalAfterBump.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudCalAfterBump.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudCalAfterBump.Minimum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudCalAfterBump.Name = "nudCalAfterBump"
        Me.nudCalAfterBump.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label31.Name = "Label31"
        '
        'chkCalAfterBump
        '
        resources.ApplyResources(Me.chkCalAfterBump, "chkCalAfterBump")
        Me.chkCalAfterBump.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkCalAfterBump.Name = "chkCalAfterBump"
        '
        'nudBumpThreshold
        '
        resources.ApplyResources(Me.nudBumpThreshold, "nudBumpThreshold")
        Me.nudBumpThreshold.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBumpThreshold.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudBumpThreshold.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBumpThreshold.Name = "nudBumpThreshold"
        Me.nudBumpThreshold.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label33.Name = "Label33"
        '
        'nudBumpTime
        '
        resources.ApplyResources(Me.nudBumpTime, "nudBumpTime")
        Me.nudBumpTime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBumpTime.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudBumpTime.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBumpTime.Name = "nudBumpTime"
        Me.nudBumpTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label34.Name = "Label34"
        '
        'chkBumpRemainder
        '
        resources.ApplyResources(Me.chkBumpRemainder, "chkBumpRemainder")
        Me.chkBumpRemainder.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkBumpRemainder.Name = "chkBumpRemainder"
        '
        'nudBumpInterval
        '
        resources.ApplyResources(Me.nudBumpInterval, "nudBumpInterval")
        Me.nudBumpInterval.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBumpInterval.Name = "nudBumpInterval"
        Me.nudBumpInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label35.Name = "Label35"
        '
        'Panel5
        '
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeDisable)
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeEnable)
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeNone)
        Me.Panel5.Controls.Add(Me.Label30)
        Me.Panel5.Name = "Panel5"
        '
        'rdoBumpLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeDisable, "rdoBumpLimitTypeDisable")
        Me.rdoBumpLimitTypeDisable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoBumpLimitTypeDisable.Name = "rdoBumpLimitTypeDisable"
        '
        'rdoBumpLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeEnable, "rdoBumpLimitTypeEnable")
        Me.rdoBumpLimitTypeEnable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoBumpLimitTypeEnable.Name = "rdoBumpLimitTypeEnable"
        '
        'rdoBumpLimitTypeNone
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeNone, "rdoBumpLimitTypeNone")
        Me.rdoBumpLimitTypeNone.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoBumpLimitTypeNone.Name = "rdoBumpLimitTypeNone"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label30.Name = "Label30"
        '
        'Mainte
        '
        resources.ApplyResources(Me.Mainte, "Mainte")
        Me.Mainte.Controls.Add(Me.pnlMaintenanceMode)
        Me.Mainte.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Mainte.Name = "Mainte"
        Me.Mainte.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Mainte.UseVisualStyleBackColor = true
        '
        'pnlMaintenanceMode
        '
        resources.ApplyResources(Me.pnlMaintenanceMode, "pnlMaintenanceMode")
        Me.pnlMaintenanceMode.Controls.Add(Me.pnlLeak)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDispPumpOff)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkXA)
        Me.pnlMaintenanceMode.Controls.Add(Me.pnlNotice)
        Me.pnlMaintenanceMode.Controls.Add(Me.dtpPump)
        Me.pnlMaintenanceMode.Controls.Add(Me.Label5)
        Me.pnlMaintenanceMode.Controls.Add(Me.dtpBattery)
        Me.pnlMaintenanceMode.Controls.Add(Me.Label40)
        Me.pnlMaintenanceMode.Controls.Add(Me.btnRestore)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDispFollower)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDispSuppress)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkIDDisp)
        Me.pnlMaintenanceMode.Controls.Add(Me.txtMaintePassword)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkMaintePassword)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkPasswordProtection)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkAlarmLatching)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDemanZero)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkAutoZero)
        Me.pnlMaintenanceMode.Name = "pnlMaintenanceMode"
        '
        'pnlLeak
        '
        resources.ApplyResources(Me.pnlLeak, "pnlLeak")
        Me.pnlLeak.Controls.Add(Me.dudFs)
        Me.pnlLeak.Controls.Add(Me.cmbLeak)
        Me.pnlLeak.Controls.Add(Me.chkLeakBuzzer)
        Me.pnlLeak.Controls.Add(Me.chkLeak)
        Me.pnlLeak.Controls.Add(Me.Label9)
        Me.pnlLeak.Name = "pnlLeak"
        '
        'dudFs
        '
        resources.ApplyResources(Me.dudFs, "dudFs")
        Me.dudFs.Items.Add(resources.GetString("dudFs.Items"))
        Me.dudFs.Items.Add(resources.GetString("dudFs.Items1"))
        Me.dudFs.Items.Add(resources.GetString("dudFs.Items2"))
        Me.dudFs.Items.Add(resources.GetString("dudFs.Items3"))
        Me.dudFs.Name = "dudFs"
        '
        'cmbLeak
        '
        resources.ApplyResources(Me.cmbLeak, "cmbLeak")
        Me.cmbLeak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLeak.FormattingEnabled = true
        Me.cmbLeak.Items.AddRange(New Object() {resources.GetString("cmbLeak.Items"), resources.GetString("cmbLeak.Items1"), resources.GetString("cmbLeak.Items2"), resources.GetString("cmbLeak.Items3")})
        Me.cmbLeak.Name = "cmbLeak"
        '
        'chkLeakBuzzer
        '
        resources.ApplyResources(Me.chkLeakBuzzer, "chkLeakBuzzer")
        Me.chkLeakBuzzer.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLeakBuzzer.Name = "chkLeakBuzzer"
        Me.chkLeakBuzzer.UseVisualStyleBackColor = true
        '
        'chkLeak
        '
        resources.ApplyResources(Me.chkLeak, "chkLeak")
        Me.chkLeak.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLeak.Name = "chkLeak"
        Me.chkLeak.UseVisualStyleBackColor = true
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label9.Name = "Label9"
        '
        'chkDispPumpOff
        '
        resources.ApplyResources(Me.chkDispPumpOff, "chkDispPumpOff")
        Me.chkDispPumpOff.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDispPumpOff.Name = "chkDispPumpOff"
        Me.chkDispPumpOff.UseVisualStyleBackColor = true
        '
        'chkXA
        '
        resources.ApplyResources(Me.chkXA, "chkXA")
        Me.chkXA.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkXA.Name = "chkXA"
        Me.chkXA.UseVisualStyleBackColor = true
        '
        'pnlNotice
        '
        resources.ApplyResources(Me.pnlNotice, "pnlNotice")
        Me.pnlNotice.Controls.Add(Me.Panel3)
        Me.pnlNotice.Controls.Add(Me.Label38)
        Me.pnlNotice.Controls.Add(Me.nudNoticeInterval)
        Me.pnlNotice.Controls.Add(Me.chkNotice)
        Me.pnlNotice.Name = "pnlNotice"
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeDisable)
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeEnable)
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeNone)
        Me.Panel3.Controls.Add(Me.Label37)
        Me.Panel3.Name = "Panel3"
        '
        'rdoNoticeLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeDisable, "rdoNoticeLimitTypeDisable")
        Me.rdoNoticeLimitTypeDisable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoNoticeLimitTypeDisable.Name = "rdoNoticeLimitTypeDisable"
        '
        'rdoNoticeLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeEnable, "rdoNoticeLimitTypeEnable")
        Me.rdoNoticeLimitTypeEnable.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoNoticeLimitTypeEnable.Name = "rdoNoticeLimitTypeEnable"
        '
        'rdoNoticeLimitTypeNone
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeNone, "rdoNoticeLimitTypeNone")
        Me.rdoNoticeLimitTypeNone.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoNoticeLimitTypeNone.Name = "rdoNoticeLimitTypeNone"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label37.Name = "Label37"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label38.Name = "Label38"
        '
        'nudNoticeInterval
        '
        resources.ApplyResources(Me.nudNoticeInterval, "nudNoticeInterval")
        Me.nudNoticeInterval.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudNoticeInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoticeInterval.Name = "nudNoticeInterval"
        Me.nudNoticeInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkNotice
        '
        resources.ApplyResources(Me.chkNotice, "chkNotice")
        Me.chkNotice.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkNotice.Name = "chkNotice"
        '
        'dtpPump
        '
        resources.ApplyResources(Me.dtpPump, "dtpPump")
        Me.dtpPump.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpPump.Name = "dtpPump"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label5.Name = "Label5"
        '
        'dtpBattery
        '
        resources.ApplyResources(Me.dtpBattery, "dtpBattery")
        Me.dtpBattery.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpBattery.Name = "dtpBattery"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label40.Name = "Label40"
        '
        'btnRestore
        '
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.UseVisualStyleBackColor = true
        '
        'chkDispFollower
        '
        resources.ApplyResources(Me.chkDispFollower, "chkDispFollower")
        Me.chkDispFollower.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDispFollower.Name = "chkDispFollower"
        '
        'chkDispSuppress
        '
        resources.ApplyResources(Me.chkDispSuppress, "chkDispSuppress")
        Me.chkDispSuppress.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDispSuppress.Name = "chkDispSuppress"
        '
        'chkIDDisp
        '
        resources.ApplyResources(Me.chkIDDisp, "chkIDDisp")
        Me.chkIDDisp.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkIDDisp.Name = "chkIDDisp"
        '
        'txtMaintePassword
        '
        resources.ApplyResources(Me.txtMaintePassword, "txtMaintePassword")
        Me.txtMaintePassword.Name = "txtMaintePassword"
        '
        'chkMaintePassword
        '
        resources.ApplyResources(Me.chkMaintePassword, "chkMaintePassword")
        Me.chkMaintePassword.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkMaintePassword.Name = "chkMaintePassword"
        '
        'chkPasswordProtection
        '
        resources.ApplyResources(Me.chkPasswordProtection, "chkPasswordProtection")
        Me.chkPasswordProtection.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkPasswordProtection.Name = "chkPasswordProtection"
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
        '
        'chkDemanZero
        '
        resources.ApplyResources(Me.chkDemanZero, "chkDemanZero")
        Me.chkDemanZero.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDemanZero.Name = "chkDemanZero"
        '
        'chkAutoZero
        '
        resources.ApplyResources(Me.chkAutoZero, "chkAutoZero")
        Me.chkAutoZero.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkAutoZero.Name = "chkAutoZero"
        '
        'Factory
        '
        resources.ApplyResources(Me.Factory, "Factory")
        Me.Factory.Controls.Add(Me.pnlFactoryMode)
        Me.Factory.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Factory.Name = "Factory"
        Me.Factory.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Factory.UseVisualStyleBackColor = true
        '
        'pnlFactoryMode
        '
        resources.ApplyResources(Me.pnlFactoryMode, "pnlFactoryMode")
        Me.pnlFactoryMode.Controls.Add(Me.chkEN)
        Me.pnlFactoryMode.Controls.Add(Me.grpTWA)
        Me.pnlFactoryMode.Controls.Add(Me.pnlHidden)
        Me.pnlFactoryMode.Controls.Add(Me.chkIrDAAnytime)
        Me.pnlFactoryMode.Name = "pnlFactoryMode"
        '
        'chkEN
        '
        resources.ApplyResources(Me.chkEN, "chkEN")
        Me.chkEN.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkEN.Name = "chkEN"
        Me.chkEN.UseVisualStyleBackColor = true
        '
        'grpTWA
        '
        resources.ApplyResources(Me.grpTWA, "grpTWA")
        Me.grpTWA.Controls.Add(Me.rdoA1H)
        Me.grpTWA.Controls.Add(Me.rdoTWA)
        Me.grpTWA.Name = "grpTWA"
        Me.grpTWA.TabStop = false
        '
        'rdoA1H
        '
        resources.ApplyResources(Me.rdoA1H, "rdoA1H")
        Me.rdoA1H.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoA1H.Name = "rdoA1H"
        Me.rdoA1H.TabStop = true
        Me.rdoA1H.UseVisualStyleBackColor = true
        '
        'rdoTWA
        '
        resources.ApplyResources(Me.rdoTWA, "rdoTWA")
        Me.rdoTWA.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoTWA.Name = "rdoTWA"
        Me.rdoTWA.TabStop = true
        Me.rdoTWA.UseVisualStyleBackColor = true
        '
        'pnlHidden
        '
        resources.ApplyResources(Me.pnlHidden, "pnlHidden")
        Me.pnlHidden.Controls.Add(Me.txtSPENo)
        Me.pnlHidden.Controls.Add(Me.Label39)
        Me.pnlHidden.Controls.Add(Me.cmbDestination)
        Me.pnlHidden.Controls.Add(Me.Label23)
        Me.pnlHidden.Controls.Add(Me.chkAlarmFunction)
        Me.pnlHidden.Controls.Add(Me.chkSaveDefault)
        Me.pnlHidden.Name = "pnlHidden"
        '
        'txtSPENo
        '
        resources.ApplyResources(Me.txtSPENo, "txtSPENo")
        Me.txtSPENo.Name = "txtSPENo"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label39.Name = "Label39"
        '
        'cmbDestination
        '
        resources.ApplyResources(Me.cmbDestination, "cmbDestination")
        Me.cmbDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestination.FormattingEnabled = true
        Me.cmbDestination.Items.AddRange(New Object() {resources.GetString("cmbDestination.Items"), resources.GetString("cmbDestination.Items1")})
        Me.cmbDestination.Name = "cmbDestination"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label23.Name = "Label23"
        '
        'chkAlarmFunction
        '
        resources.ApplyResources(Me.chkAlarmFunction, "chkAlarmFunction")
        Me.chkAlarmFunction.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkAlarmFunction.Name = "chkAlarmFunction"
        '
        'chkSaveDefault
        '
        resources.ApplyResources(Me.chkSaveDefault, "chkSaveDefault")
        Me.chkSaveDefault.ForeColor = System.Drawing.Color.Red
        Me.chkSaveDefault.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkSaveDefault.Name = "chkSaveDefault"
        '
        'chkIrDAAnytime
        '
        resources.ApplyResources(Me.chkIrDAAnytime, "chkIrDAAnytime")
        Me.chkIrDAAnytime.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkIrDAAnytime.Name = "chkIrDAAnytime"
        '
        'DispMode
        '
        resources.ApplyResources(Me.DispMode, "DispMode")
        Me.DispMode.Controls.Add(Me.pnlDispMode)
        Me.DispMode.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.DispMode.Name = "DispMode"
        Me.DispMode.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.DispMode.UseVisualStyleBackColor = true
        '
        'pnlDispMode
        '
        resources.ApplyResources(Me.pnlDispMode, "pnlDispMode")
        Me.pnlDispMode.Controls.Add(Me.Label12)
        Me.pnlDispMode.Controls.Add(Me.cmbHcAlt)
        Me.pnlDispMode.Controls.Add(Me.grpBuzzer)
        Me.pnlDispMode.Controls.Add(Me.chkLongEnagy)
        Me.pnlDispMode.Name = "pnlDispMode"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label12.Name = "Label12"
        '
        'cmbHcAlt
        '
        resources.ApplyResources(Me.cmbHcAlt, "cmbHcAlt")
        Me.cmbHcAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHcAlt.FormattingEnabled = true
        Me.cmbHcAlt.Name = "cmbHcAlt"
        '
        'grpBuzzer
        '
        resources.ApplyResources(Me.grpBuzzer, "grpBuzzer")
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerHigh)
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerLow)
        Me.grpBuzzer.Name = "grpBuzzer"
        Me.grpBuzzer.TabStop = false
        '
        'rdoBuzzerHigh
        '
        resources.ApplyResources(Me.rdoBuzzerHigh, "rdoBuzzerHigh")
        Me.rdoBuzzerHigh.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoBuzzerHigh.Name = "rdoBuzzerHigh"
        Me.rdoBuzzerHigh.TabStop = true
        Me.rdoBuzzerHigh.UseVisualStyleBackColor = true
        '
        'rdoBuzzerLow
        '
        resources.ApplyResources(Me.rdoBuzzerLow, "rdoBuzzerLow")
        Me.rdoBuzzerLow.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.rdoBuzzerLow.Name = "rdoBuzzerLow"
        Me.rdoBuzzerLow.TabStop = true
        Me.rdoBuzzerLow.UseVisualStyleBackColor = true
        '
        'chkLongEnagy
        '
        resources.ApplyResources(Me.chkLongEnagy, "chkLongEnagy")
        Me.chkLongEnagy.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLongEnagy.Name = "chkLongEnagy"
        '
        'GasSelect
        '
        resources.ApplyResources(Me.GasSelect, "GasSelect")
        Me.GasSelect.Controls.Add(Me.pnlGasSelectMode)
        Me.GasSelect.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.GasSelect.Name = "GasSelect"
        Me.GasSelect.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.GasSelect.UseVisualStyleBackColor = true
        '
        'pnlGasSelectMode
        '
        resources.ApplyResources(Me.pnlGasSelectMode, "pnlGasSelectMode")
        Me.pnlGasSelectMode.Controls.Add(Me.chkLongLifeDisp)
        Me.pnlGasSelectMode.Controls.Add(Me.GroupBox3)
        Me.pnlGasSelectMode.Controls.Add(Me.cmbLEL)
        Me.pnlGasSelectMode.Controls.Add(Me.Label43)
        Me.pnlGasSelectMode.Controls.Add(Me.chkDispCalMax)
        Me.pnlGasSelectMode.Name = "pnlGasSelectMode"
        '
        'chkLongLifeDisp
        '
        resources.ApplyResources(Me.chkLongLifeDisp, "chkLongLifeDisp")
        Me.chkLongLifeDisp.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkLongLifeDisp.Name = "chkLongLifeDisp"
        Me.chkLongLifeDisp.UseVisualStyleBackColor = true
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.chkVibration)
        Me.GroupBox3.Controls.Add(Me.chkStealth)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = false
        '
        'chkVibration
        '
        resources.ApplyResources(Me.chkVibration, "chkVibration")
        Me.chkVibration.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkVibration.Name = "chkVibration"
        '
        'chkStealth
        '
        resources.ApplyResources(Me.chkStealth, "chkStealth")
        Me.chkStealth.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkStealth.Name = "chkStealth"
        '
        'cmbLEL
        '
        resources.ApplyResources(Me.cmbLEL, "cmbLEL")
        Me.cmbLEL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLEL.FormattingEnabled = true
        Me.cmbLEL.Items.AddRange(New Object() {resources.GetString("cmbLEL.Items"), resources.GetString("cmbLEL.Items1"), resources.GetString("cmbLEL.Items2")})
        Me.cmbLEL.Name = "cmbLEL"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label43.Name = "Label43"
        '
        'chkDispCalMax
        '
        resources.ApplyResources(Me.chkDispCalMax, "chkDispCalMax")
        Me.chkDispCalMax.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkDispCalMax.Name = "chkDispCalMax"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.txtMemo)
        Me.Panel1.Name = "Panel1"
        '
        'txtMemo
        '
        resources.ApplyResources(Me.txtMemo, "txtMemo")
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.ReadOnly = true
        '
        'pnlParameterSetting2
        '
        resources.ApplyResources(Me.pnlParameterSetting2, "pnlParameterSetting2")
        Me.pnlParameterSetting2.Controls.Add(Me.Label8)
        Me.pnlParameterSetting2.Controls.Add(Me.pnlROM)
        Me.pnlParameterSetting2.Controls.Add(Me.Label22)
        Me.pnlParameterSetting2.Controls.Add(Me.txtOperator)
        Me.pnlParameterSetting2.Name = "pnlParameterSetting2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label8.Name = "Label8"
        '
        'pnlROM
        '
        resources.ApplyResources(Me.pnlROM, "pnlROM")
        Me.pnlROM.Controls.Add(Me.txtSUBROM)
        Me.pnlROM.Controls.Add(Me.txtGasVer)
        Me.pnlROM.Controls.Add(Me.txtRomNo)
        Me.pnlROM.Controls.Add(Me.Label10)
        Me.pnlROM.Controls.Add(Me.Label27)
        Me.pnlROM.Controls.Add(Me.txtCradleRomNo)
        Me.pnlROM.Controls.Add(Me.txtGasSUM)
        Me.pnlROM.Controls.Add(Me.txtSUM)
        Me.pnlROM.Controls.Add(Me.txtCradleSUM)
        Me.pnlROM.Controls.Add(Me.txtHeaderSNO)
        Me.pnlROM.Controls.Add(Me.Label7)
        Me.pnlROM.Controls.Add(Me.Label19)
        Me.pnlROM.Name = "pnlROM"
        '
        'txtSUBROM
        '
        resources.ApplyResources(Me.txtSUBROM, "txtSUBROM")
        Me.txtSUBROM.Name = "txtSUBROM"
        Me.txtSUBROM.ReadOnly = true
        Me.txtSUBROM.TabStop = false
        '
        'txtGasVer
        '
        resources.ApplyResources(Me.txtGasVer, "txtGasVer")
        Me.txtGasVer.Name = "txtGasVer"
        Me.txtGasVer.ReadOnly = true
        Me.txtGasVer.TabStop = false
        '
        'txtRomNo
        '
        resources.ApplyResources(Me.txtRomNo, "txtRomNo")
        Me.txtRomNo.Name = "txtRomNo"
        Me.txtRomNo.ReadOnly = true
        Me.txtRomNo.TabStop = false
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label10.Name = "Label10"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label27.Name = "Label27"
        '
        'txtCradleRomNo
        '
        resources.ApplyResources(Me.txtCradleRomNo, "txtCradleRomNo")
        Me.txtCradleRomNo.Name = "txtCradleRomNo"
        Me.txtCradleRomNo.ReadOnly = true
        Me.txtCradleRomNo.TabStop = false
        '
        'txtGasSUM
        '
        resources.ApplyResources(Me.txtGasSUM, "txtGasSUM")
        Me.txtGasSUM.Name = "txtGasSUM"
        Me.txtGasSUM.ReadOnly = true
        Me.txtGasSUM.TabStop = false
        '
        'txtSUM
        '
        resources.ApplyResources(Me.txtSUM, "txtSUM")
        Me.txtSUM.Name = "txtSUM"
        Me.txtSUM.ReadOnly = true
        Me.txtSUM.TabStop = false
        '
        'txtCradleSUM
        '
        resources.ApplyResources(Me.txtCradleSUM, "txtCradleSUM")
        Me.txtCradleSUM.Name = "txtCradleSUM"
        Me.txtCradleSUM.ReadOnly = true
        Me.txtCradleSUM.TabStop = false
        '
        'txtHeaderSNO
        '
        resources.ApplyResources(Me.txtHeaderSNO, "txtHeaderSNO")
        Me.txtHeaderSNO.Name = "txtHeaderSNO"
        Me.txtHeaderSNO.ReadOnly = true
        Me.txtHeaderSNO.TabStop = false
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label7.Name = "Label7"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label19.Name = "Label19"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label22.Name = "Label22"
        '
        'txtOperator
        '
        resources.ApplyResources(Me.txtOperator, "txtOperator")
        Me.txtOperator.Name = "txtOperator"
        '
        'pnlParameterSetting1
        '
        resources.ApplyResources(Me.pnlParameterSetting1, "pnlParameterSetting1")
        Me.pnlParameterSetting1.Controls.Add(Me.cmbStationID)
        Me.pnlParameterSetting1.Controls.Add(Me.cmbUserID)
        Me.pnlParameterSetting1.Controls.Add(Me.txtUserID)
        Me.pnlParameterSetting1.Controls.Add(Me.txtStationID)
        Me.pnlParameterSetting1.Controls.Add(Me.nudSamInterval)
        Me.pnlParameterSetting1.Controls.Add(Me.Label11)
        Me.pnlParameterSetting1.Controls.Add(Me.Label14)
        Me.pnlParameterSetting1.Controls.Add(Me.txtSerialNo)
        Me.pnlParameterSetting1.Controls.Add(Me.Label6)
        Me.pnlParameterSetting1.Controls.Add(Me.Label15)
        Me.pnlParameterSetting1.Controls.Add(Me.pnlCalInterval)
        Me.pnlParameterSetting1.Name = "pnlParameterSetting1"
        '
        'cmbStationID
        '
        resources.ApplyResources(Me.cmbStationID, "cmbStationID")
        Me.cmbStationID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStationID.FormattingEnabled = true
        Me.cmbStationID.Name = "cmbStationID"
        '
        'cmbUserID
        '
        resources.ApplyResources(Me.cmbUserID, "cmbUserID")
        Me.cmbUserID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserID.FormattingEnabled = true
        Me.cmbUserID.Name = "cmbUserID"
        '
        'txtUserID
        '
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = true
        '
        'txtStationID
        '
        resources.ApplyResources(Me.txtStationID, "txtStationID")
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.ReadOnly = true
        '
        'nudSamInterval
        '
        resources.ApplyResources(Me.nudSamInterval, "nudSamInterval")
        Me.nudSamInterval.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSamInterval.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudSamInterval.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSamInterval.Name = "nudSamInterval"
        Me.nudSamInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label11.Name = "Label11"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label14.Name = "Label14"
        '
        'txtSerialNo
        '
        resources.ApplyResources(Me.txtSerialNo, "txtSerialNo")
        Me.txtSerialNo.Name = "txtSerialNo"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label6.Name = "Label6"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label15.Name = "Label15"
        '
        'pnlCalInterval
        '
        resources.ApplyResources(Me.pnlCalInterval, "pnlCalInterval")
        Me.pnlCalInterval.Controls.Add(Me.nudCalInterval)
        Me.pnlCalInterval.Controls.Add(Me.lblCalInterval)
        Me.pnlCalInterval.Name = "pnlCalInterval"
        '
        'nudCalInterval
        '
        resources.ApplyResources(Me.nudCalInterval, "nudCalInterval")
        Me.nudCalInterval.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudCalInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCalInterval.Name = "nudCalInterval"
        Me.nudCalInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblCalInterval
        '
        resources.ApplyResources(Me.lblCalInterval, "lblCalInterval")
        Me.lblCalInterval.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.lblCalInterval.Name = "lblCalInterval"
        '
        'tpgSensorSetting
        '
        resources.ApplyResources(Me.tpgSensorSetting, "tpgSensorSetting")
        Me.tpgSensorSetting.Controls.Add(Me.cmbCalGrp)
        Me.tpgSensorSetting.Controls.Add(Me.cmbSensorOnOff)
        Me.tpgSensorSetting.Controls.Add(Me.btnResetAlarm)
        Me.tpgSensorSetting.Controls.Add(Me.chkAsAlarmDefault)
        Me.tpgSensorSetting.Controls.Add(Me.cmbSensor)
        Me.tpgSensorSetting.Controls.Add(Me.dgvSensor)
        Me.tpgSensorSetting.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        Me.tpgSensorSetting.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.tpgSensorSetting.UseVisualStyleBackColor = true
        '
        'cmbCalGrp
        '
        resources.ApplyResources(Me.cmbCalGrp, "cmbCalGrp")
        Me.cmbCalGrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalGrp.FormattingEnabled = true
        Me.cmbCalGrp.Name = "cmbCalGrp"
        '
        'cmbSensorOnOff
        '
        resources.ApplyResources(Me.cmbSensorOnOff, "cmbSensorOnOff")
        Me.cmbSensorOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensorOnOff.FormattingEnabled = true
        Me.cmbSensorOnOff.Name = "cmbSensorOnOff"
        '
        'btnResetAlarm
        '
        resources.ApplyResources(Me.btnResetAlarm, "btnResetAlarm")
        Me.btnResetAlarm.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnResetAlarm.Name = "btnResetAlarm"
        Me.btnResetAlarm.UseVisualStyleBackColor = true
        '
        'chkAsAlarmDefault
        '
        resources.ApplyResources(Me.chkAsAlarmDefault, "chkAsAlarmDefault")
        Me.chkAsAlarmDefault.ForeColor = System.Drawing.Color.Red
        Me.chkAsAlarmDefault.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.chkAsAlarmDefault.Name = "chkAsAlarmDefault"
        '
        'cmbSensor
        '
        resources.ApplyResources(Me.cmbSensor, "cmbSensor")
        Me.cmbSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensor.FormattingEnabled = true
        Me.cmbSensor.Name = "cmbSensor"
        '
        'dgvSensor
        '
        resources.ApplyResources(Me.dgvSensor, "dgvSensor")
        Me.dgvSensor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSensor.Name = "dgvSensor"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.dgvSensor.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSensor.RowTemplate.Height = 21
        '
        'tpgStationUser
        '
        resources.ApplyResources(Me.tpgStationUser, "tpgStationUser")
        Me.tpgStationUser.Controls.Add(Me.btnReadUser)
        Me.tpgStationUser.Controls.Add(Me.btnReadStation)
        Me.tpgStationUser.Controls.Add(Me.dgvStation)
        Me.tpgStationUser.Controls.Add(Me.btnUserImport)
        Me.tpgStationUser.Controls.Add(Me.btnStationImport)
        Me.tpgStationUser.Controls.Add(Me.btnUserExport)
        Me.tpgStationUser.Controls.Add(Me.btnStationExport)
        Me.tpgStationUser.Controls.Add(Me.dgvUser)
        Me.tpgStationUser.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.tpgStationUser.Name = "tpgStationUser"
        Me.tpgStationUser.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.tpgStationUser.UseVisualStyleBackColor = true
        '
        'btnReadUser
        '
        resources.ApplyResources(Me.btnReadUser, "btnReadUser")
        Me.btnReadUser.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnReadUser.Name = "btnReadUser"
        Me.btnReadUser.UseVisualStyleBackColor = true
        '
        'btnReadStation
        '
        resources.ApplyResources(Me.btnReadStation, "btnReadStation")
        Me.btnReadStation.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnReadStation.Name = "btnReadStation"
        Me.btnReadStation.UseVisualStyleBackColor = true
        '
        'dgvStation
        '
        resources.ApplyResources(Me.dgvStation, "dgvStation")
        Me.dgvStation.AllowUserToAddRows = false
        Me.dgvStation.AllowUserToDeleteRows = false
        Me.dgvStation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Station})
        Me.dgvStation.MultiSelect = false
        Me.dgvStation.Name = "dgvStation"
        Me.dgvStation.ReadOnly = true
        Me.dgvStation.RowHeadersVisible = false
        Me.dgvStation.RowTemplate.Height = 21
        Me.dgvStation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'No
        '
        Me.No.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.No.Frozen = true
        resources.ApplyResources(Me.No, "No")
        Me.No.Name = "No"
        Me.No.ReadOnly = true
        Me.No.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        '
        'Station
        '
        resources.ApplyResources(Me.Station, "Station")
        Me.Station.Name = "Station"
        Me.Station.ReadOnly = true
        Me.Station.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        '
        'btnUserImport
        '
        resources.ApplyResources(Me.btnUserImport, "btnUserImport")
        Me.btnUserImport.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnUserImport.Name = "btnUserImport"
        Me.btnUserImport.UseVisualStyleBackColor = true
        '
        'btnStationImport
        '
        resources.ApplyResources(Me.btnStationImport, "btnStationImport")
        Me.btnStationImport.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnStationImport.Name = "btnStationImport"
        Me.btnStationImport.UseVisualStyleBackColor = true
        '
        'btnUserExport
        '
        resources.ApplyResources(Me.btnUserExport, "btnUserExport")
        Me.btnUserExport.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnUserExport.Name = "btnUserExport"
        Me.btnUserExport.UseVisualStyleBackColor = true
        '
        'btnStationExport
        '
        resources.ApplyResources(Me.btnStationExport, "btnStationExport")
        Me.btnStationExport.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnStationExport.Name = "btnStationExport"
        Me.btnStationExport.UseVisualStyleBackColor = true
        '
        'dgvUser
        '
        resources.ApplyResources(Me.dgvUser, "dgvUser")
        Me.dgvUser.AllowUserToAddRows = false
        Me.dgvUser.AllowUserToDeleteRows = false
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUser.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvUser.MultiSelect = false
        Me.dgvUser.Name = "dgvUser"
        Me.dgvUser.ReadOnly = true
        Me.dgvUser.RowHeadersVisible = false
        Me.dgvUser.RowTemplate.Height = 21
        Me.dgvUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn1.Frozen = true
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = true
        Me.DataGridViewTextBoxColumn1.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        '
        'DataGridViewTextBoxColumn2
        '
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = true
        Me.DataGridViewTextBoxColumn2.ToolTipText = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        '
        'txtHeaderModel
        '
        resources.ApplyResources(Me.txtHeaderModel, "txtHeaderModel")
        Me.txtHeaderModel.Name = "txtHeaderModel"
        Me.txtHeaderModel.ReadOnly = true
        Me.txtHeaderModel.TabStop = false
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label1.Name = "Label1"
        '
        'txtHeaderSerialNo
        '
        resources.ApplyResources(Me.txtHeaderSerialNo, "txtHeaderSerialNo")
        Me.txtHeaderSerialNo.Name = "txtHeaderSerialNo"
        Me.txtHeaderSerialNo.ReadOnly = true
        Me.txtHeaderSerialNo.TabStop = false
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label3.Name = "Label3"
        '
        'txtHeaderStationID
        '
        resources.ApplyResources(Me.txtHeaderStationID, "txtHeaderStationID")
        Me.txtHeaderStationID.Name = "txtHeaderStationID"
        Me.txtHeaderStationID.ReadOnly = true
        Me.txtHeaderStationID.TabStop = false
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label13.Name = "Label13"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnCancel.Name = "btnCancel"
        '
        'txtHeaderLoadDate
        '
        resources.ApplyResources(Me.txtHeaderLoadDate, "txtHeaderLoadDate")
        Me.txtHeaderLoadDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHeaderLoadDate.Name = "txtHeaderLoadDate"
        Me.txtHeaderLoadDate.ReadOnly = true
        Me.txtHeaderLoadDate.TabStop = false
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.Label17.Name = "Label17"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnOK.Name = "btnOK"
        '
        'btnViewLogs
        '
        resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
        Me.btnViewLogs.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.btnViewLogs.Name = "btnViewLogs"
        '
        'lblSpaceCount
        '
        resources.ApplyResources(Me.lblSpaceCount, "lblSpaceCount")
        Me.lblSpaceCount.ImageKey = Global.DockingE2.My.Resources.General_AppMessage.Setup13cmb
        Me.lblSpaceCount.Name = "lblSpaceCount"
        '
        'frmDeviceGXForce
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblSpaceCount)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tabInstrument)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtHeaderLoadDate)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnViewLogs)
        Me.Controls.Add(Me.txtHeaderModel)
        Me.Controls.Add(Me.txtHeaderSerialNo)
        Me.Controls.Add(Me.txtHeaderUserID)
        Me.Controls.Add(Me.txtHeaderStationID)
        Me.Controls.Add(Me.txtHeaderDateTime)
        Me.KeyPreview = true
        Me.Name = "frmDeviceGXForce"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tabInstrument.ResumeLayout(false)
        Me.tpgParameterSetting.ResumeLayout(false)
        Me.tabOption.ResumeLayout(false)
        Me.User1.ResumeLayout(false)
        Me.pnlUserMode.ResumeLayout(false)
        Me.pnlUserMode.PerformLayout
        Me.pnlCalRemainder.ResumeLayout(false)
        Me.pnlCalRemainder.PerformLayout
        Me.pnlCalLimit.ResumeLayout(false)
        Me.pnlCalLimit.PerformLayout
        CType(Me.nudBeepTime,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.nudBacklight,System.ComponentModel.ISupportInitialize).EndInit
        Me.User2.ResumeLayout(false)
        Me.pnlUserMode2.ResumeLayout(false)
        Me.pnlUserMode2.PerformLayout
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        CType(Me.nudCalAfterBump,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.nudBumpThreshold,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.nudBumpTime,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.nudBumpInterval,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel5.ResumeLayout(false)
        Me.Panel5.PerformLayout
        Me.Mainte.ResumeLayout(false)
        Me.pnlMaintenanceMode.ResumeLayout(false)
        Me.pnlMaintenanceMode.PerformLayout
        Me.pnlLeak.ResumeLayout(false)
        Me.pnlLeak.PerformLayout
        Me.pnlNotice.ResumeLayout(false)
        Me.pnlNotice.PerformLayout
        Me.Panel3.ResumeLayout(false)
        Me.Panel3.PerformLayout
        CType(Me.nudNoticeInterval,System.ComponentModel.ISupportInitialize).EndInit
        Me.Factory.ResumeLayout(false)
        Me.pnlFactoryMode.ResumeLayout(false)
        Me.pnlFactoryMode.PerformLayout
        Me.grpTWA.ResumeLayout(false)
        Me.grpTWA.PerformLayout
        Me.pnlHidden.ResumeLayout(false)
        Me.pnlHidden.PerformLayout
        Me.DispMode.ResumeLayout(false)
        Me.pnlDispMode.ResumeLayout(false)
        Me.pnlDispMode.PerformLayout
        Me.grpBuzzer.ResumeLayout(false)
        Me.grpBuzzer.PerformLayout
        Me.GasSelect.ResumeLayout(false)
        Me.pnlGasSelectMode.ResumeLayout(false)
        Me.pnlGasSelectMode.PerformLayout
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.pnlParameterSetting2.ResumeLayout(false)
        Me.pnlParameterSetting2.PerformLayout
        Me.pnlROM.ResumeLayout(false)
        Me.pnlROM.PerformLayout
        Me.pnlParameterSetting1.ResumeLayout(false)
        Me.pnlParameterSetting1.PerformLayout
        CType(Me.nudSamInterval,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlCalInterval.ResumeLayout(false)
        CType(Me.nudCalInterval,System.ComponentModel.ISupportInitialize).EndInit
        Me.tpgSensorSetting.ResumeLayout(false)
        Me.tpgSensorSetting.PerformLayout
        CType(Me.dgvSensor,System.ComponentModel.ISupportInitialize).EndInit
        Me.tpgStationUser.ResumeLayout(false)
        CType(Me.dgvStation,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dgvUser,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
End Class
