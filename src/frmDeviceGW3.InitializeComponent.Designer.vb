Partial Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceGW3))
        DataGridViewCellStyle1 = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.nudOneTouch = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkCalInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkBumpInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkLogOverwirte = New System.Windows.Forms.CheckBox()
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
        Me.pnlNotice = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rdoNoticeLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.nudNoticeInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkNotice = New System.Windows.Forms.CheckBox()
        Me.dtpBattery = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.chkDispFollower = New System.Windows.Forms.CheckBox()
        Me.chkDispSuppress = New System.Windows.Forms.CheckBox()
        Me.chkIDDisp = New System.Windows.Forms.CheckBox()
        Me.txtMaintePassword = New System.Windows.Forms.TextBox()
        Me.chkMaintePassword = New System.Windows.Forms.CheckBox()
        Me.chkPasswordProtection = New System.Windows.Forms.CheckBox()
        Me.chkAlarmLatching = New System.Windows.Forms.CheckBox()
        Me.chkCalgroup = New System.Windows.Forms.CheckBox()
        Me.chkDemanZero = New System.Windows.Forms.CheckBox()
        Me.chkAutoZero = New System.Windows.Forms.CheckBox()
        Me.Factory = New System.Windows.Forms.TabPage()
        Me.pnlFactoryMode = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtWakeup = New System.Windows.Forms.TextBox()
        Me.chkWakeuop = New System.Windows.Forms.CheckBox()
        Me.chkIrDAAnytime = New System.Windows.Forms.CheckBox()
        Me.grpTWA = New System.Windows.Forms.GroupBox()
        Me.rdoA1H = New System.Windows.Forms.RadioButton()
        Me.rdoTWA = New System.Windows.Forms.RadioButton()
        Me.pnlHidden = New System.Windows.Forms.Panel()
        Me.cmbDestination = New System.Windows.Forms.ComboBox()
        Me.txtSPENo = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chkAlarmFunction = New System.Windows.Forms.CheckBox()
        Me.chkSaveDefault = New System.Windows.Forms.CheckBox()
        Me.DispMode = New System.Windows.Forms.TabPage()
        Me.pnlDispMode = New System.Windows.Forms.Panel()
        Me.grpBuzzer = New System.Windows.Forms.GroupBox()
        Me.rdoBuzzerHigh = New System.Windows.Forms.RadioButton()
        Me.rdoBuzzerLow = New System.Windows.Forms.RadioButton()
        Me.GasSelect = New System.Windows.Forms.TabPage()
        Me.pnlGasSelectMode = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkVibration = New System.Windows.Forms.CheckBox()
        Me.chkStealth = New System.Windows.Forms.CheckBox()
        Me.chkDispCalMax = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.pnlParameterSetting2 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlROM = New System.Windows.Forms.Panel()
        Me.txtRomNo = New System.Windows.Forms.TextBox()
        Me.txtCradleRomNo = New System.Windows.Forms.TextBox()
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
        Me.tabInstrument.SuspendLayout()
        Me.tpgParameterSetting.SuspendLayout()
        Me.tabOption.SuspendLayout()
        Me.User1.SuspendLayout()
        Me.pnlUserMode.SuspendLayout()
        CType(Me.nudOneTouch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCalRemainder.SuspendLayout()
        Me.pnlCalLimit.SuspendLayout()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.User2.SuspendLayout()
        Me.pnlUserMode2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.Mainte.SuspendLayout()
        Me.pnlMaintenanceMode.SuspendLayout()
        Me.pnlNotice.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.nudNoticeInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Factory.SuspendLayout()
        Me.pnlFactoryMode.SuspendLayout()
        Me.grpTWA.SuspendLayout()
        Me.pnlHidden.SuspendLayout()
        Me.DispMode.SuspendLayout()
        Me.pnlDispMode.SuspendLayout()
        Me.grpBuzzer.SuspendLayout()
        Me.GasSelect.SuspendLayout()
        Me.pnlGasSelectMode.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlParameterSetting2.SuspendLayout()
        Me.pnlROM.SuspendLayout()
        Me.pnlParameterSetting1.SuspendLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCalInterval.SuspendLayout()
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgSensorSetting.SuspendLayout()
        CType(Me.dgvSensor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgStationUser.SuspendLayout()
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtHeaderUserID
        '
        resources.ApplyResources(Me.txtHeaderUserID, "txtHeaderUserID")
        Me.txtHeaderUserID.Name = "txtHeaderUserID"
        Me.txtHeaderUserID.ReadOnly = True
        Me.txtHeaderUserID.TabStop = False
        '
        'txtHeaderDateTime
        '
        resources.ApplyResources(Me.txtHeaderDateTime, "txtHeaderDateTime")
        Me.txtHeaderDateTime.Name = "txtHeaderDateTime"
        Me.txtHeaderDateTime.ReadOnly = True
        Me.txtHeaderDateTime.TabStop = False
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
        Me.tpgParameterSetting.ImageKey = General_AppMessage.Factory03cmb
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
        Me.tpgParameterSetting.ToolTipText = General_AppMessage.Factory03cmb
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
        Me.User1.ImageKey = General_AppMessage.Factory03cmb
        Me.User1.Name = "User1"
        Me.User1.ToolTipText = General_AppMessage.Factory03cmb
        Me.User1.UseVisualStyleBackColor = True
        '
        'pnlUserMode
        '
        resources.ApplyResources(Me.pnlUserMode, "pnlUserMode")
        Me.pnlUserMode.Controls.Add(Me.nudOneTouch)
        Me.pnlUserMode.Controls.Add(Me.Label16)
        Me.pnlUserMode.Controls.Add(Me.chkCalInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkBumpInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkLogOverwirte)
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
        'nudOneTouch
        '
        resources.ApplyResources(Me.nudOneTouch, "nudOneTouch")
        Me.nudOneTouch.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudOneTouch.Name = "nudOneTouch"
        Me.nudOneTouch.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.ImageKey = General_AppMessage.Factory03cmb
        Me.Label16.Name = "Label16"
        '
        'chkCalInitialGo
        '
        resources.ApplyResources(Me.chkCalInitialGo, "chkCalInitialGo")
        Me.chkCalInitialGo.ImageKey = General_AppMessage.Factory03cmb
        Me.chkCalInitialGo.Name = "chkCalInitialGo"
        Me.chkCalInitialGo.UseVisualStyleBackColor = True
        '
        'chkBumpInitialGo
        '
        resources.ApplyResources(Me.chkBumpInitialGo, "chkBumpInitialGo")
        Me.chkBumpInitialGo.ImageKey = General_AppMessage.Factory03cmb
        Me.chkBumpInitialGo.Name = "chkBumpInitialGo"
        Me.chkBumpInitialGo.UseVisualStyleBackColor = True
        '
        'chkLogOverwirte
        '
        resources.ApplyResources(Me.chkLogOverwirte, "chkLogOverwirte")
        Me.chkLogOverwirte.ImageKey = General_AppMessage.Factory03cmb
        Me.chkLogOverwirte.Name = "chkLogOverwirte"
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
        Me.chkCalLimitDisp.ImageKey = General_AppMessage.Factory03cmb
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
        Me.rdoCalLimitTypeDisable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoCalLimitTypeDisable.Name = "rdoCalLimitTypeDisable"
        '
        'rdoCalLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeEnable, "rdoCalLimitTypeEnable")
        Me.rdoCalLimitTypeEnable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoCalLimitTypeEnable.Name = "rdoCalLimitTypeEnable"
        '
        'rdoCalLimitTypeNone
        '
        resources.ApplyResources(Me.rdoCalLimitTypeNone, "rdoCalLimitTypeNone")
        Me.rdoCalLimitTypeNone.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoCalLimitTypeNone.Name = "rdoCalLimitTypeNone"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.ImageKey = General_AppMessage.Factory03cmb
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
        Me.chkUserPassword.ImageKey = General_AppMessage.Factory03cmb
        Me.chkUserPassword.Name = "chkUserPassword"
        '
        'cmbBeep
        '
        resources.ApplyResources(Me.cmbBeep, "cmbBeep")
        Me.cmbBeep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeep.FormattingEnabled = True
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
        Me.Label25.ImageKey = General_AppMessage.Factory03cmb
        Me.Label25.Name = "Label25"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.ImageKey = General_AppMessage.Factory03cmb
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
        Me.Label29.ImageKey = General_AppMessage.Factory03cmb
        Me.Label29.Name = "Label29"
        '
        'chkDModeSetting
        '
        resources.ApplyResources(Me.chkDModeSetting, "chkDModeSetting")
        Me.chkDModeSetting.ImageKey = General_AppMessage.Factory03cmb
        Me.chkDModeSetting.Name = "chkDModeSetting"
        '
        'chkKeyTone
        '
        resources.ApplyResources(Me.chkKeyTone, "chkKeyTone")
        Me.chkKeyTone.ImageKey = General_AppMessage.Factory03cmb
        Me.chkKeyTone.Name = "chkKeyTone"
        '
        'chkLunchBreak
        '
        resources.ApplyResources(Me.chkLunchBreak, "chkLunchBreak")
        Me.chkLunchBreak.ImageKey = General_AppMessage.Factory03cmb
        Me.chkLunchBreak.Name = "chkLunchBreak"
        '
        'User2
        '
        resources.ApplyResources(Me.User2, "User2")
        Me.User2.Controls.Add(Me.pnlUserMode2)
        Me.User2.ImageKey = General_AppMessage.Factory03cmb
        Me.User2.Name = "User2"
        Me.User2.ToolTipText = General_AppMessage.Factory03cmb
        Me.User2.UseVisualStyleBackColor = True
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
        Me.GroupBox2.TabStop = False
        '
        'nudCalAfterBump
        '
        resources.ApplyResources(Me.nudCalAfterBump, "nudCalAfterBump")
        Me.nudCalAfterBump.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudCalAfterBump.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudCalAfterBump.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudCalAfterBump.Name = "nudCalAfterBump"
        Me.nudCalAfterBump.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.ImageKey = General_AppMessage.Factory03cmb
        Me.Label31.Name = "Label31"
        '
        'chkCalAfterBump
        '
        resources.ApplyResources(Me.chkCalAfterBump, "chkCalAfterBump")
        Me.chkCalAfterBump.ImageKey = General_AppMessage.Factory03cmb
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
        Me.Label33.ImageKey = General_AppMessage.Factory03cmb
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
        Me.Label34.ImageKey = General_AppMessage.Factory03cmb
        Me.Label34.Name = "Label34"
        '
        'chkBumpRemainder
        '
        resources.ApplyResources(Me.chkBumpRemainder, "chkBumpRemainder")
        Me.chkBumpRemainder.ImageKey = General_AppMessage.Factory03cmb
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
        Me.Label35.ImageKey = General_AppMessage.Factory03cmb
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
        Me.rdoBumpLimitTypeDisable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoBumpLimitTypeDisable.Name = "rdoBumpLimitTypeDisable"
        '
        'rdoBumpLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeEnable, "rdoBumpLimitTypeEnable")
        Me.rdoBumpLimitTypeEnable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoBumpLimitTypeEnable.Name = "rdoBumpLimitTypeEnable"
        '
        'rdoBumpLimitTypeNone
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeNone, "rdoBumpLimitTypeNone")
        Me.rdoBumpLimitTypeNone.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoBumpLimitTypeNone.Name = "rdoBumpLimitTypeNone"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.ImageKey = General_AppMessage.Factory03cmb
        Me.Label30.Name = "Label30"
        '
        'Mainte
        '
        resources.ApplyResources(Me.Mainte, "Mainte")
        Me.Mainte.Controls.Add(Me.pnlMaintenanceMode)
        Me.Mainte.ImageKey = General_AppMessage.Factory03cmb
        Me.Mainte.Name = "Mainte"
        Me.Mainte.ToolTipText = General_AppMessage.Factory03cmb
        Me.Mainte.UseVisualStyleBackColor = True
        '
        'pnlMaintenanceMode
        '
        resources.ApplyResources(Me.pnlMaintenanceMode, "pnlMaintenanceMode")
        Me.pnlMaintenanceMode.Controls.Add(Me.pnlNotice)
        Me.pnlMaintenanceMode.Controls.Add(Me.dtpBattery)
        Me.pnlMaintenanceMode.Controls.Add(Me.Label5)
        Me.pnlMaintenanceMode.Controls.Add(Me.btnRestore)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDispFollower)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDispSuppress)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkIDDisp)
        Me.pnlMaintenanceMode.Controls.Add(Me.txtMaintePassword)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkMaintePassword)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkPasswordProtection)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkAlarmLatching)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkCalgroup)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkDemanZero)
        Me.pnlMaintenanceMode.Controls.Add(Me.chkAutoZero)
        Me.pnlMaintenanceMode.Name = "pnlMaintenanceMode"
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
        Me.rdoNoticeLimitTypeDisable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoNoticeLimitTypeDisable.Name = "rdoNoticeLimitTypeDisable"
        '
        'rdoNoticeLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeEnable, "rdoNoticeLimitTypeEnable")
        Me.rdoNoticeLimitTypeEnable.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoNoticeLimitTypeEnable.Name = "rdoNoticeLimitTypeEnable"
        '
        'rdoNoticeLimitTypeNone
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeNone, "rdoNoticeLimitTypeNone")
        Me.rdoNoticeLimitTypeNone.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoNoticeLimitTypeNone.Name = "rdoNoticeLimitTypeNone"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.ImageKey = General_AppMessage.Factory03cmb
        Me.Label37.Name = "Label37"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.ImageKey = General_AppMessage.Factory03cmb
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
        Me.chkNotice.ImageKey = General_AppMessage.Factory03cmb
        Me.chkNotice.Name = "chkNotice"
        '
        'dtpBattery
        '
        resources.ApplyResources(Me.dtpBattery, "dtpBattery")
        Me.dtpBattery.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpBattery.Name = "dtpBattery"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ImageKey = General_AppMessage.Factory03cmb
        Me.Label5.Name = "Label5"
        '
        'btnRestore
        '
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.ImageKey = General_AppMessage.Factory03cmb
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'chkDispFollower
        '
        resources.ApplyResources(Me.chkDispFollower, "chkDispFollower")
        Me.chkDispFollower.ImageKey = General_AppMessage.Factory03cmb
        Me.chkDispFollower.Name = "chkDispFollower"
        '
        'chkDispSuppress
        '
        resources.ApplyResources(Me.chkDispSuppress, "chkDispSuppress")
        Me.chkDispSuppress.ImageKey = General_AppMessage.Factory03cmb
        Me.chkDispSuppress.Name = "chkDispSuppress"
        '
        'chkIDDisp
        '
        resources.ApplyResources(Me.chkIDDisp, "chkIDDisp")
        Me.chkIDDisp.ImageKey = General_AppMessage.Factory03cmb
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
        Me.chkMaintePassword.ImageKey = General_AppMessage.Factory03cmb
        Me.chkMaintePassword.Name = "chkMaintePassword"
        '
        'chkPasswordProtection
        '
        resources.ApplyResources(Me.chkPasswordProtection, "chkPasswordProtection")
        Me.chkPasswordProtection.ImageKey = General_AppMessage.Factory03cmb
        Me.chkPasswordProtection.Name = "chkPasswordProtection"
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.ImageKey = General_AppMessage.Factory03cmb
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
        '
        'chkCalgroup
        '
        resources.ApplyResources(Me.chkCalgroup, "chkCalgroup")
        Me.chkCalgroup.ImageKey = General_AppMessage.Factory03cmb
        Me.chkCalgroup.Name = "chkCalgroup"
        '
        'chkDemanZero
        '
        resources.ApplyResources(Me.chkDemanZero, "chkDemanZero")
        Me.chkDemanZero.ImageKey = General_AppMessage.Factory03cmb
        Me.chkDemanZero.Name = "chkDemanZero"
        '
        'chkAutoZero
        '
        resources.ApplyResources(Me.chkAutoZero, "chkAutoZero")
        Me.chkAutoZero.ImageKey = General_AppMessage.Factory03cmb
        Me.chkAutoZero.Name = "chkAutoZero"
        '
        'Factory
        '
        resources.ApplyResources(Me.Factory, "Factory")
        Me.Factory.Controls.Add(Me.pnlFactoryMode)
        Me.Factory.ImageKey = General_AppMessage.Factory03cmb
        Me.Factory.Name = "Factory"
        Me.Factory.ToolTipText = General_AppMessage.Factory03cmb
        Me.Factory.UseVisualStyleBackColor = True
        '
        'pnlFactoryMode
        '
        resources.ApplyResources(Me.pnlFactoryMode, "pnlFactoryMode")
        Me.pnlFactoryMode.Controls.Add(Me.Label18)
        Me.pnlFactoryMode.Controls.Add(Me.txtWakeup)
        Me.pnlFactoryMode.Controls.Add(Me.chkWakeuop)
        Me.pnlFactoryMode.Controls.Add(Me.chkIrDAAnytime)
        Me.pnlFactoryMode.Controls.Add(Me.grpTWA)
        Me.pnlFactoryMode.Controls.Add(Me.pnlHidden)
        Me.pnlFactoryMode.Name = "pnlFactoryMode"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.ImageKey = General_AppMessage.Factory03cmb
        Me.Label18.Name = "Label18"
        '
        'txtWakeup
        '
        resources.ApplyResources(Me.txtWakeup, "txtWakeup")
        Me.txtWakeup.Name = "txtWakeup"
        '
        'chkWakeuop
        '
        resources.ApplyResources(Me.chkWakeuop, "chkWakeuop")
        Me.chkWakeuop.ImageKey = General_AppMessage.Factory03cmb
        Me.chkWakeuop.Name = "chkWakeuop"
        Me.chkWakeuop.UseVisualStyleBackColor = True
        '
        'chkIrDAAnytime
        '
        resources.ApplyResources(Me.chkIrDAAnytime, "chkIrDAAnytime")
        Me.chkIrDAAnytime.ImageKey = General_AppMessage.Factory03cmb
        Me.chkIrDAAnytime.Name = "chkIrDAAnytime"
        '
        'grpTWA
        '
        resources.ApplyResources(Me.grpTWA, "grpTWA")
        Me.grpTWA.Controls.Add(Me.rdoA1H)
        Me.grpTWA.Controls.Add(Me.rdoTWA)
        Me.grpTWA.Name = "grpTWA"
        Me.grpTWA.TabStop = False
        '
        'rdoA1H
        '
        resources.ApplyResources(Me.rdoA1H, "rdoA1H")
        Me.rdoA1H.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoA1H.Name = "rdoA1H"
        Me.rdoA1H.TabStop = True
        Me.rdoA1H.UseVisualStyleBackColor = True
        '
        'rdoTWA
        '
        resources.ApplyResources(Me.rdoTWA, "rdoTWA")
        Me.rdoTWA.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoTWA.Name = "rdoTWA"
        Me.rdoTWA.TabStop = True
        Me.rdoTWA.UseVisualStyleBackColor = True
        '
        'pnlHidden
        '
        resources.ApplyResources(Me.pnlHidden, "pnlHidden")
        Me.pnlHidden.Controls.Add(Me.cmbDestination)
        Me.pnlHidden.Controls.Add(Me.txtSPENo)
        Me.pnlHidden.Controls.Add(Me.Label39)
        Me.pnlHidden.Controls.Add(Me.Label23)
        Me.pnlHidden.Controls.Add(Me.chkAlarmFunction)
        Me.pnlHidden.Controls.Add(Me.chkSaveDefault)
        Me.pnlHidden.Name = "pnlHidden"
        '
        'cmbDestination
        '
        resources.ApplyResources(Me.cmbDestination, "cmbDestination")
        Me.cmbDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestination.FormattingEnabled = True
        Me.cmbDestination.Items.AddRange(New Object() {resources.GetString("cmbDestination.Items"), resources.GetString("cmbDestination.Items1")})
        Me.cmbDestination.Name = "cmbDestination"
        '
        'txtSPENo
        '
        resources.ApplyResources(Me.txtSPENo, "txtSPENo")
        Me.txtSPENo.Name = "txtSPENo"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.ImageKey = General_AppMessage.Factory03cmb
        Me.Label39.Name = "Label39"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.ImageKey = General_AppMessage.Factory03cmb
        Me.Label23.Name = "Label23"
        '
        'chkAlarmFunction
        '
        resources.ApplyResources(Me.chkAlarmFunction, "chkAlarmFunction")
        Me.chkAlarmFunction.ImageKey = General_AppMessage.Factory03cmb
        Me.chkAlarmFunction.Name = "chkAlarmFunction"
        '
        'chkSaveDefault
        '
        resources.ApplyResources(Me.chkSaveDefault, "chkSaveDefault")
        Me.chkSaveDefault.ForeColor = System.Drawing.Color.Red
        Me.chkSaveDefault.ImageKey = General_AppMessage.Factory03cmb
        Me.chkSaveDefault.Name = "chkSaveDefault"
        '
        'DispMode
        '
        resources.ApplyResources(Me.DispMode, "DispMode")
        Me.DispMode.Controls.Add(Me.pnlDispMode)
        Me.DispMode.ImageKey = General_AppMessage.Factory03cmb
        Me.DispMode.Name = "DispMode"
        Me.DispMode.ToolTipText = General_AppMessage.Factory03cmb
        Me.DispMode.UseVisualStyleBackColor = True
        '
        'pnlDispMode
        '
        resources.ApplyResources(Me.pnlDispMode, "pnlDispMode")
        Me.pnlDispMode.Controls.Add(Me.grpBuzzer)
        Me.pnlDispMode.Name = "pnlDispMode"
        '
        'grpBuzzer
        '
        resources.ApplyResources(Me.grpBuzzer, "grpBuzzer")
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerHigh)
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerLow)
        Me.grpBuzzer.Name = "grpBuzzer"
        Me.grpBuzzer.TabStop = False
        '
        'rdoBuzzerHigh
        '
        resources.ApplyResources(Me.rdoBuzzerHigh, "rdoBuzzerHigh")
        Me.rdoBuzzerHigh.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoBuzzerHigh.Name = "rdoBuzzerHigh"
        Me.rdoBuzzerHigh.TabStop = True
        Me.rdoBuzzerHigh.UseVisualStyleBackColor = True
        '
        'rdoBuzzerLow
        '
        resources.ApplyResources(Me.rdoBuzzerLow, "rdoBuzzerLow")
        Me.rdoBuzzerLow.ImageKey = General_AppMessage.Factory03cmb
        Me.rdoBuzzerLow.Name = "rdoBuzzerLow"
        Me.rdoBuzzerLow.TabStop = True
        Me.rdoBuzzerLow.UseVisualStyleBackColor = True
        '
        'GasSelect
        '
        resources.ApplyResources(Me.GasSelect, "GasSelect")
        Me.GasSelect.Controls.Add(Me.pnlGasSelectMode)
        Me.GasSelect.ImageKey = General_AppMessage.Factory03cmb
        Me.GasSelect.Name = "GasSelect"
        Me.GasSelect.ToolTipText = General_AppMessage.Factory03cmb
        Me.GasSelect.UseVisualStyleBackColor = True
        '
        'pnlGasSelectMode
        '
        resources.ApplyResources(Me.pnlGasSelectMode, "pnlGasSelectMode")
        Me.pnlGasSelectMode.Controls.Add(Me.GroupBox3)
        Me.pnlGasSelectMode.Controls.Add(Me.chkDispCalMax)
        Me.pnlGasSelectMode.Name = "pnlGasSelectMode"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.chkVibration)
        Me.GroupBox3.Controls.Add(Me.chkStealth)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkVibration
        '
        resources.ApplyResources(Me.chkVibration, "chkVibration")
        Me.chkVibration.ImageKey = General_AppMessage.Factory03cmb
        Me.chkVibration.Name = "chkVibration"
        '
        'chkStealth
        '
        resources.ApplyResources(Me.chkStealth, "chkStealth")
        Me.chkStealth.ImageKey = General_AppMessage.Factory03cmb
        Me.chkStealth.Name = "chkStealth"
        '
        'chkDispCalMax
        '
        resources.ApplyResources(Me.chkDispCalMax, "chkDispCalMax")
        Me.chkDispCalMax.ImageKey = General_AppMessage.Factory03cmb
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
        Me.txtMemo.ReadOnly = True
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
        Me.Label8.ImageKey = General_AppMessage.Factory03cmb
        Me.Label8.Name = "Label8"
        '
        'pnlROM
        '
        resources.ApplyResources(Me.pnlROM, "pnlROM")
        Me.pnlROM.Controls.Add(Me.txtRomNo)
        Me.pnlROM.Controls.Add(Me.txtCradleRomNo)
        Me.pnlROM.Controls.Add(Me.txtSUM)
        Me.pnlROM.Controls.Add(Me.txtCradleSUM)
        Me.pnlROM.Controls.Add(Me.txtHeaderSNO)
        Me.pnlROM.Controls.Add(Me.Label7)
        Me.pnlROM.Controls.Add(Me.Label19)
        Me.pnlROM.Name = "pnlROM"
        '
        'txtRomNo
        '
        resources.ApplyResources(Me.txtRomNo, "txtRomNo")
        Me.txtRomNo.Name = "txtRomNo"
        Me.txtRomNo.ReadOnly = True
        Me.txtRomNo.TabStop = False
        '
        'txtCradleRomNo
        '
        resources.ApplyResources(Me.txtCradleRomNo, "txtCradleRomNo")
        Me.txtCradleRomNo.Name = "txtCradleRomNo"
        Me.txtCradleRomNo.ReadOnly = True
        Me.txtCradleRomNo.TabStop = False
        '
        'txtSUM
        '
        resources.ApplyResources(Me.txtSUM, "txtSUM")
        Me.txtSUM.Name = "txtSUM"
        Me.txtSUM.ReadOnly = True
        Me.txtSUM.TabStop = False
        '
        'txtCradleSUM
        '
        resources.ApplyResources(Me.txtCradleSUM, "txtCradleSUM")
        Me.txtCradleSUM.Name = "txtCradleSUM"
        Me.txtCradleSUM.ReadOnly = True
        Me.txtCradleSUM.TabStop = False
        '
        'txtHeaderSNO
        '
        resources.ApplyResources(Me.txtHeaderSNO, "txtHeaderSNO")
        Me.txtHeaderSNO.Name = "txtHeaderSNO"
        Me.txtHeaderSNO.ReadOnly = True
        Me.txtHeaderSNO.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ImageKey = General_AppMessage.Factory03cmb
        Me.Label7.Name = "Label7"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.ImageKey = General_AppMessage.Factory03cmb
        Me.Label19.Name = "Label19"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.ImageKey = General_AppMessage.Factory03cmb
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
        Me.cmbStationID.FormattingEnabled = True
        Me.cmbStationID.Name = "cmbStationID"
        '
        'cmbUserID
        '
        resources.ApplyResources(Me.cmbUserID, "cmbUserID")
        Me.cmbUserID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserID.FormattingEnabled = True
        Me.cmbUserID.Name = "cmbUserID"
        '
        'txtUserID
        '
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        '
        'txtStationID
        '
        resources.ApplyResources(Me.txtStationID, "txtStationID")
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.ReadOnly = True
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
        Me.Label11.ImageKey = General_AppMessage.Factory03cmb
        Me.Label11.Name = "Label11"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ImageKey = General_AppMessage.Factory03cmb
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
        Me.Label6.ImageKey = General_AppMessage.Factory03cmb
        Me.Label6.Name = "Label6"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.ImageKey = General_AppMessage.Factory03cmb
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
        Me.lblCalInterval.ImageKey = General_AppMessage.Factory03cmb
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
        Me.tpgSensorSetting.ImageKey = General_AppMessage.Factory03cmb
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        Me.tpgSensorSetting.ToolTipText = General_AppMessage.Factory03cmb
        Me.tpgSensorSetting.UseVisualStyleBackColor = True
        '
        'cmbCalGrp
        '
        resources.ApplyResources(Me.cmbCalGrp, "cmbCalGrp")
        Me.cmbCalGrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalGrp.FormattingEnabled = True
        Me.cmbCalGrp.Name = "cmbCalGrp"
        '
        'cmbSensorOnOff
        '
        resources.ApplyResources(Me.cmbSensorOnOff, "cmbSensorOnOff")
        Me.cmbSensorOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensorOnOff.FormattingEnabled = True
        Me.cmbSensorOnOff.Name = "cmbSensorOnOff"
        '
        'btnResetAlarm
        '
        resources.ApplyResources(Me.btnResetAlarm, "btnResetAlarm")
        Me.btnResetAlarm.ImageKey = General_AppMessage.Factory03cmb
        Me.btnResetAlarm.Name = "btnResetAlarm"
        Me.btnResetAlarm.UseVisualStyleBackColor = True
        '
        'chkAsAlarmDefault
        '
        resources.ApplyResources(Me.chkAsAlarmDefault, "chkAsAlarmDefault")
        Me.chkAsAlarmDefault.ForeColor = System.Drawing.Color.Red
        Me.chkAsAlarmDefault.ImageKey = General_AppMessage.Factory03cmb
        Me.chkAsAlarmDefault.Name = "chkAsAlarmDefault"
        '
        'cmbSensor
        '
        resources.ApplyResources(Me.cmbSensor, "cmbSensor")
        Me.cmbSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensor.FormattingEnabled = True
        Me.cmbSensor.Name = "cmbSensor"
        '
        'dgvSensor
        '
        resources.ApplyResources(Me.dgvSensor, "dgvSensor")
        Me.dgvSensor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSensor.Name = "dgvSensor"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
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
        Me.tpgStationUser.ImageKey = General_AppMessage.Factory03cmb
        Me.tpgStationUser.Name = "tpgStationUser"
        Me.tpgStationUser.ToolTipText = General_AppMessage.Factory03cmb
        Me.tpgStationUser.UseVisualStyleBackColor = True
        '
        'btnReadUser
        '
        resources.ApplyResources(Me.btnReadUser, "btnReadUser")
        Me.btnReadUser.ImageKey = General_AppMessage.Factory03cmb
        Me.btnReadUser.Name = "btnReadUser"
        Me.btnReadUser.UseVisualStyleBackColor = True
        '
        'btnReadStation
        '
        resources.ApplyResources(Me.btnReadStation, "btnReadStation")
        Me.btnReadStation.ImageKey = General_AppMessage.Factory03cmb
        Me.btnReadStation.Name = "btnReadStation"
        Me.btnReadStation.UseVisualStyleBackColor = True
        '
        'dgvStation
        '
        resources.ApplyResources(Me.dgvStation, "dgvStation")
        Me.dgvStation.AllowUserToAddRows = False
        Me.dgvStation.AllowUserToDeleteRows = False
        Me.dgvStation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Station})
        Me.dgvStation.MultiSelect = False
        Me.dgvStation.Name = "dgvStation"
        Me.dgvStation.ReadOnly = True
        Me.dgvStation.RowHeadersVisible = False
        Me.dgvStation.RowTemplate.Height = 21
        Me.dgvStation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'No
        '
        Me.No.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.No.Frozen = True
        resources.ApplyResources(Me.No, "No")
        Me.No.Name = "No"
        Me.No.ReadOnly = True
        Me.No.ToolTipText = General_AppMessage.Factory03cmb
        '
        'Station
        '
        resources.ApplyResources(Me.Station, "Station")
        Me.Station.Name = "Station"
        Me.Station.ReadOnly = True
        Me.Station.ToolTipText = General_AppMessage.Factory03cmb
        '
        'btnUserImport
        '
        resources.ApplyResources(Me.btnUserImport, "btnUserImport")
        Me.btnUserImport.ImageKey = General_AppMessage.Factory03cmb
        Me.btnUserImport.Name = "btnUserImport"
        Me.btnUserImport.UseVisualStyleBackColor = True
        '
        'btnStationImport
        '
        resources.ApplyResources(Me.btnStationImport, "btnStationImport")
        Me.btnStationImport.ImageKey = General_AppMessage.Factory03cmb
        Me.btnStationImport.Name = "btnStationImport"
        Me.btnStationImport.UseVisualStyleBackColor = True
        '
        'btnUserExport
        '
        resources.ApplyResources(Me.btnUserExport, "btnUserExport")
        Me.btnUserExport.ImageKey = General_AppMessage.Factory03cmb
        Me.btnUserExport.Name = "btnUserExport"
        Me.btnUserExport.UseVisualStyleBackColor = True
        '
        'btnStationExport
        '
        resources.ApplyResources(Me.btnStationExport, "btnStationExport")
        Me.btnStationExport.ImageKey = General_AppMessage.Factory03cmb
        Me.btnStationExport.Name = "btnStationExport"
        Me.btnStationExport.UseVisualStyleBackColor = True
        '
        'dgvUser
        '
        resources.ApplyResources(Me.dgvUser, "dgvUser")
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUser.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvUser.MultiSelect = False
        Me.dgvUser.Name = "dgvUser"
        Me.dgvUser.ReadOnly = True
        Me.dgvUser.RowHeadersVisible = False
        Me.dgvUser.RowTemplate.Height = 21
        Me.dgvUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn1.Frozen = True
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.ToolTipText = General_AppMessage.Factory03cmb
        '
        'DataGridViewTextBoxColumn2
        '
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.ToolTipText = General_AppMessage.Factory03cmb
        '
        'txtHeaderModel
        '
        resources.ApplyResources(Me.txtHeaderModel, "txtHeaderModel")
        Me.txtHeaderModel.Name = "txtHeaderModel"
        Me.txtHeaderModel.ReadOnly = True
        Me.txtHeaderModel.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ImageKey = General_AppMessage.Factory03cmb
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ImageKey = General_AppMessage.Factory03cmb
        Me.Label1.Name = "Label1"
        '
        'txtHeaderSerialNo
        '
        resources.ApplyResources(Me.txtHeaderSerialNo, "txtHeaderSerialNo")
        Me.txtHeaderSerialNo.Name = "txtHeaderSerialNo"
        Me.txtHeaderSerialNo.ReadOnly = True
        Me.txtHeaderSerialNo.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ImageKey = General_AppMessage.Factory03cmb
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ImageKey = General_AppMessage.Factory03cmb
        Me.Label3.Name = "Label3"
        '
        'txtHeaderStationID
        '
        resources.ApplyResources(Me.txtHeaderStationID, "txtHeaderStationID")
        Me.txtHeaderStationID.Name = "txtHeaderStationID"
        Me.txtHeaderStationID.ReadOnly = True
        Me.txtHeaderStationID.TabStop = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ImageKey = General_AppMessage.Factory03cmb
        Me.Label13.Name = "Label13"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ImageKey = General_AppMessage.Factory03cmb
        Me.btnCancel.Name = "btnCancel"
        '
        'txtHeaderLoadDate
        '
        resources.ApplyResources(Me.txtHeaderLoadDate, "txtHeaderLoadDate")
        Me.txtHeaderLoadDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHeaderLoadDate.Name = "txtHeaderLoadDate"
        Me.txtHeaderLoadDate.ReadOnly = True
        Me.txtHeaderLoadDate.TabStop = False
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ImageKey = General_AppMessage.Factory03cmb
        Me.Label17.Name = "Label17"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ImageKey = General_AppMessage.Factory03cmb
        Me.btnOK.Name = "btnOK"
        '
        'btnViewLogs
        '
        resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
        Me.btnViewLogs.ImageKey = General_AppMessage.Factory03cmb
        Me.btnViewLogs.Name = "btnViewLogs"
        '
        'lblSpaceCount
        '
        resources.ApplyResources(Me.lblSpaceCount, "lblSpaceCount")
        Me.lblSpaceCount.ImageKey = General_AppMessage.Factory03cmb
        Me.lblSpaceCount.Name = "lblSpaceCount"
        '
        'frmDeviceGW3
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
        Me.KeyPreview = True
        Me.Name = "frmDeviceGW3"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tabInstrument.ResumeLayout(False)
        Me.tpgParameterSetting.ResumeLayout(False)
        Me.tabOption.ResumeLayout(False)
        Me.User1.ResumeLayout(False)
        Me.pnlUserMode.ResumeLayout(False)
        Me.pnlUserMode.PerformLayout()
        CType(Me.nudOneTouch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCalRemainder.ResumeLayout(False)
        Me.pnlCalRemainder.PerformLayout()
        Me.pnlCalLimit.ResumeLayout(False)
        Me.pnlCalLimit.PerformLayout()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.User2.ResumeLayout(False)
        Me.pnlUserMode2.ResumeLayout(False)
        Me.pnlUserMode2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Mainte.ResumeLayout(False)
        Me.pnlMaintenanceMode.ResumeLayout(False)
        Me.pnlMaintenanceMode.PerformLayout()
        Me.pnlNotice.ResumeLayout(False)
        Me.pnlNotice.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.nudNoticeInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Factory.ResumeLayout(False)
        Me.pnlFactoryMode.ResumeLayout(False)
        Me.pnlFactoryMode.PerformLayout()
        Me.grpTWA.ResumeLayout(False)
        Me.grpTWA.PerformLayout()
        Me.pnlHidden.ResumeLayout(False)
        Me.pnlHidden.PerformLayout()
        Me.DispMode.ResumeLayout(False)
        Me.pnlDispMode.ResumeLayout(False)
        Me.grpBuzzer.ResumeLayout(False)
        Me.grpBuzzer.PerformLayout()
        Me.GasSelect.ResumeLayout(False)
        Me.pnlGasSelectMode.ResumeLayout(False)
        Me.pnlGasSelectMode.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlParameterSetting2.ResumeLayout(False)
        Me.pnlParameterSetting2.PerformLayout()
        Me.pnlROM.ResumeLayout(False)
        Me.pnlROM.PerformLayout()
        Me.pnlParameterSetting1.ResumeLayout(False)
        Me.pnlParameterSetting1.PerformLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCalInterval.ResumeLayout(False)
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgSensorSetting.ResumeLayout(False)
        Me.tpgSensorSetting.PerformLayout()
        CType(Me.dgvSensor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgStationUser.ResumeLayout(False)
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
