Partial Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceWelretro))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtHeaderUserID = New System.Windows.Forms.TextBox()
        Me.txtHeaderDateTime = New System.Windows.Forms.TextBox()
        Me.tabInstrument = New System.Windows.Forms.TabControl()
        Me.tpgParameterSetting = New System.Windows.Forms.TabPage()
        Me.tabOption = New System.Windows.Forms.TabControl()
        Me.User1 = New System.Windows.Forms.TabPage()
        Me.pnlUserMode = New System.Windows.Forms.Panel()
        Me.chkBLEsuspendON = New System.Windows.Forms.CheckBox()
        Me.txtBLEPno = New System.Windows.Forms.TextBox()
        Me.lblBLEPno = New System.Windows.Forms.Label()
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
        Me.nudOneTouch = New System.Windows.Forms.NumericUpDown()
        Me.nudBeepTime = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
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
        Me.grpBT = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudOP = New System.Windows.Forms.NumericUpDown()
        Me.chkBTFunction = New System.Windows.Forms.CheckBox()
        Me.chkIrDAAnytime = New System.Windows.Forms.CheckBox()
        Me.chkPriority = New System.Windows.Forms.CheckBox()
        Me.chkAdvertise = New System.Windows.Forms.CheckBox()
        Me.txtWakeup = New System.Windows.Forms.TextBox()
        Me.chkWakeuop = New System.Windows.Forms.CheckBox()
        Me.chkEN = New System.Windows.Forms.CheckBox()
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
        Me.pnlCalRemainder.SuspendLayout()
        Me.pnlCalLimit.SuspendLayout()
        CType(Me.nudOneTouch, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.grpBT.SuspendLayout()
        CType(Me.nudOP, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.tpgParameterSetting.Controls.Add(Me.tabOption)
        Me.tpgParameterSetting.Controls.Add(Me.Panel1)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting2)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting1)
        resources.ApplyResources(Me.tpgParameterSetting, "tpgParameterSetting")
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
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
        Me.User1.Name = "User1"
        Me.User1.UseVisualStyleBackColor = True
        '
        'pnlUserMode
        '
        Me.pnlUserMode.Controls.Add(Me.chkBLEsuspendON)
        Me.pnlUserMode.Controls.Add(Me.txtBLEPno)
        Me.pnlUserMode.Controls.Add(Me.lblBLEPno)
        Me.pnlUserMode.Controls.Add(Me.chkCalInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkBumpInitialGo)
        Me.pnlUserMode.Controls.Add(Me.chkLogOverwirte)
        Me.pnlUserMode.Controls.Add(Me.pnlCalRemainder)
        Me.pnlUserMode.Controls.Add(Me.txtUserPassword)
        Me.pnlUserMode.Controls.Add(Me.chkUserPassword)
        Me.pnlUserMode.Controls.Add(Me.cmbBeep)
        Me.pnlUserMode.Controls.Add(Me.nudOneTouch)
        Me.pnlUserMode.Controls.Add(Me.nudBeepTime)
        Me.pnlUserMode.Controls.Add(Me.Label16)
        Me.pnlUserMode.Controls.Add(Me.Label25)
        Me.pnlUserMode.Controls.Add(Me.Label21)
        Me.pnlUserMode.Controls.Add(Me.nudBacklight)
        Me.pnlUserMode.Controls.Add(Me.Label29)
        Me.pnlUserMode.Controls.Add(Me.chkDModeSetting)
        Me.pnlUserMode.Controls.Add(Me.chkKeyTone)
        Me.pnlUserMode.Controls.Add(Me.chkLunchBreak)
        resources.ApplyResources(Me.pnlUserMode, "pnlUserMode")
        Me.pnlUserMode.Name = "pnlUserMode"
        '
        'chkBLEsuspendON
        '
        resources.ApplyResources(Me.chkBLEsuspendON, "chkBLEsuspendON")
        Me.chkBLEsuspendON.Name = "chkBLEsuspendON"
        Me.chkBLEsuspendON.UseVisualStyleBackColor = True
        '
        'txtBLEPno
        '
        resources.ApplyResources(Me.txtBLEPno, "txtBLEPno")
        Me.txtBLEPno.Name = "txtBLEPno"
        Me.txtBLEPno.ReadOnly = True
        '
        'lblBLEPno
        '
        resources.ApplyResources(Me.lblBLEPno, "lblBLEPno")
        Me.lblBLEPno.Name = "lblBLEPno"
        '
        'chkCalInitialGo
        '
        resources.ApplyResources(Me.chkCalInitialGo, "chkCalInitialGo")
        Me.chkCalInitialGo.Name = "chkCalInitialGo"
        Me.chkCalInitialGo.UseVisualStyleBackColor = True
        '
        'chkBumpInitialGo
        '
        resources.ApplyResources(Me.chkBumpInitialGo, "chkBumpInitialGo")
        Me.chkBumpInitialGo.Name = "chkBumpInitialGo"
        Me.chkBumpInitialGo.UseVisualStyleBackColor = True
        '
        'chkLogOverwirte
        '
        resources.ApplyResources(Me.chkLogOverwirte, "chkLogOverwirte")
        Me.chkLogOverwirte.Name = "chkLogOverwirte"
        '
        'pnlCalRemainder
        '
        Me.pnlCalRemainder.Controls.Add(Me.chkCalLimitDisp)
        Me.pnlCalRemainder.Controls.Add(Me.pnlCalLimit)
        resources.ApplyResources(Me.pnlCalRemainder, "pnlCalRemainder")
        Me.pnlCalRemainder.Name = "pnlCalRemainder"
        '
        'chkCalLimitDisp
        '
        resources.ApplyResources(Me.chkCalLimitDisp, "chkCalLimitDisp")
        Me.chkCalLimitDisp.Name = "chkCalLimitDisp"
        '
        'pnlCalLimit
        '
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeDisable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeEnable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeNone)
        Me.pnlCalLimit.Controls.Add(Me.Label24)
        resources.ApplyResources(Me.pnlCalLimit, "pnlCalLimit")
        Me.pnlCalLimit.Name = "pnlCalLimit"
        '
        'rdoCalLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeDisable, "rdoCalLimitTypeDisable")
        Me.rdoCalLimitTypeDisable.Name = "rdoCalLimitTypeDisable"
        '
        'rdoCalLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeEnable, "rdoCalLimitTypeEnable")
        Me.rdoCalLimitTypeEnable.Name = "rdoCalLimitTypeEnable"
        '
        'rdoCalLimitTypeNone
        '
        resources.ApplyResources(Me.rdoCalLimitTypeNone, "rdoCalLimitTypeNone")
        Me.rdoCalLimitTypeNone.Name = "rdoCalLimitTypeNone"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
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
        Me.chkUserPassword.Name = "chkUserPassword"
        '
        'cmbBeep
        '
        Me.cmbBeep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeep.FormattingEnabled = True
        resources.ApplyResources(Me.cmbBeep, "cmbBeep")
        Me.cmbBeep.Name = "cmbBeep"
        '
        'nudOneTouch
        '
        resources.ApplyResources(Me.nudOneTouch, "nudOneTouch")
        Me.nudOneTouch.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudOneTouch.Name = "nudOneTouch"
        Me.nudOneTouch.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudBeepTime
        '
        Me.nudBeepTime.DecimalPlaces = 1
        Me.nudBeepTime.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        resources.ApplyResources(Me.nudBeepTime, "nudBeepTime")
        Me.nudBeepTime.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudBeepTime.Name = "nudBeepTime"
        Me.nudBeepTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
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
        Me.Label29.Name = "Label29"
        '
        'chkDModeSetting
        '
        resources.ApplyResources(Me.chkDModeSetting, "chkDModeSetting")
        Me.chkDModeSetting.Name = "chkDModeSetting"
        '
        'chkKeyTone
        '
        resources.ApplyResources(Me.chkKeyTone, "chkKeyTone")
        Me.chkKeyTone.Name = "chkKeyTone"
        '
        'chkLunchBreak
        '
        resources.ApplyResources(Me.chkLunchBreak, "chkLunchBreak")
        Me.chkLunchBreak.Name = "chkLunchBreak"
        '
        'User2
        '
        resources.ApplyResources(Me.User2, "User2")
        Me.User2.Controls.Add(Me.pnlUserMode2)
        Me.User2.Name = "User2"
        Me.User2.UseVisualStyleBackColor = True
        '
        'pnlUserMode2
        '
        Me.pnlUserMode2.Controls.Add(Me.GroupBox2)
        Me.pnlUserMode2.Controls.Add(Me.chkBumpRemainder)
        Me.pnlUserMode2.Controls.Add(Me.nudBumpInterval)
        Me.pnlUserMode2.Controls.Add(Me.Label35)
        Me.pnlUserMode2.Controls.Add(Me.Panel5)
        resources.ApplyResources(Me.pnlUserMode2, "pnlUserMode2")
        Me.pnlUserMode2.Name = "pnlUserMode2"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.nudCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.chkCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.nudBumpThreshold)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox2.Controls.Add(Me.nudBumpTime)
        Me.GroupBox2.Controls.Add(Me.Label34)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'nudCalAfterBump
        '
        Me.nudCalAfterBump.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        resources.ApplyResources(Me.nudCalAfterBump, "nudCalAfterBump")
        Me.nudCalAfterBump.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudCalAfterBump.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudCalAfterBump.Name = "nudCalAfterBump"
        Me.nudCalAfterBump.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'chkCalAfterBump
        '
        resources.ApplyResources(Me.chkCalAfterBump, "chkCalAfterBump")
        Me.chkCalAfterBump.Name = "chkCalAfterBump"
        '
        'nudBumpThreshold
        '
        Me.nudBumpThreshold.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudBumpThreshold, "nudBumpThreshold")
        Me.nudBumpThreshold.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudBumpThreshold.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBumpThreshold.Name = "nudBumpThreshold"
        Me.nudBumpThreshold.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'nudBumpTime
        '
        Me.nudBumpTime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudBumpTime, "nudBumpTime")
        Me.nudBumpTime.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudBumpTime.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBumpTime.Name = "nudBumpTime"
        Me.nudBumpTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'chkBumpRemainder
        '
        resources.ApplyResources(Me.chkBumpRemainder, "chkBumpRemainder")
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
        Me.Label35.Name = "Label35"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeDisable)
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeEnable)
        Me.Panel5.Controls.Add(Me.rdoBumpLimitTypeNone)
        Me.Panel5.Controls.Add(Me.Label30)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'rdoBumpLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeDisable, "rdoBumpLimitTypeDisable")
        Me.rdoBumpLimitTypeDisable.Name = "rdoBumpLimitTypeDisable"
        '
        'rdoBumpLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeEnable, "rdoBumpLimitTypeEnable")
        Me.rdoBumpLimitTypeEnable.Name = "rdoBumpLimitTypeEnable"
        '
        'rdoBumpLimitTypeNone
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeNone, "rdoBumpLimitTypeNone")
        Me.rdoBumpLimitTypeNone.Name = "rdoBumpLimitTypeNone"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Mainte
        '
        resources.ApplyResources(Me.Mainte, "Mainte")
        Me.Mainte.Controls.Add(Me.pnlMaintenanceMode)
        Me.Mainte.Name = "Mainte"
        Me.Mainte.UseVisualStyleBackColor = True
        '
        'pnlMaintenanceMode
        '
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
        resources.ApplyResources(Me.pnlMaintenanceMode, "pnlMaintenanceMode")
        Me.pnlMaintenanceMode.Name = "pnlMaintenanceMode"
        '
        'pnlNotice
        '
        Me.pnlNotice.Controls.Add(Me.Panel3)
        Me.pnlNotice.Controls.Add(Me.Label38)
        Me.pnlNotice.Controls.Add(Me.nudNoticeInterval)
        Me.pnlNotice.Controls.Add(Me.chkNotice)
        resources.ApplyResources(Me.pnlNotice, "pnlNotice")
        Me.pnlNotice.Name = "pnlNotice"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeDisable)
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeEnable)
        Me.Panel3.Controls.Add(Me.rdoNoticeLimitTypeNone)
        Me.Panel3.Controls.Add(Me.Label37)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'rdoNoticeLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeDisable, "rdoNoticeLimitTypeDisable")
        Me.rdoNoticeLimitTypeDisable.Name = "rdoNoticeLimitTypeDisable"
        '
        'rdoNoticeLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeEnable, "rdoNoticeLimitTypeEnable")
        Me.rdoNoticeLimitTypeEnable.Name = "rdoNoticeLimitTypeEnable"
        '
        'rdoNoticeLimitTypeNone
        '
        resources.ApplyResources(Me.rdoNoticeLimitTypeNone, "rdoNoticeLimitTypeNone")
        Me.rdoNoticeLimitTypeNone.Name = "rdoNoticeLimitTypeNone"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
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
        Me.chkNotice.Name = "chkNotice"
        '
        'dtpBattery
        '
        Me.dtpBattery.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpBattery, "dtpBattery")
        Me.dtpBattery.Name = "dtpBattery"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'btnRestore
        '
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'chkDispFollower
        '
        resources.ApplyResources(Me.chkDispFollower, "chkDispFollower")
        Me.chkDispFollower.Name = "chkDispFollower"
        '
        'chkDispSuppress
        '
        resources.ApplyResources(Me.chkDispSuppress, "chkDispSuppress")
        Me.chkDispSuppress.Name = "chkDispSuppress"
        '
        'chkIDDisp
        '
        resources.ApplyResources(Me.chkIDDisp, "chkIDDisp")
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
        Me.chkMaintePassword.Name = "chkMaintePassword"
        '
        'chkPasswordProtection
        '
        resources.ApplyResources(Me.chkPasswordProtection, "chkPasswordProtection")
        Me.chkPasswordProtection.Name = "chkPasswordProtection"
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
        '
        'chkCalgroup
        '
        resources.ApplyResources(Me.chkCalgroup, "chkCalgroup")
        Me.chkCalgroup.Name = "chkCalgroup"
        '
        'chkDemanZero
        '
        resources.ApplyResources(Me.chkDemanZero, "chkDemanZero")
        Me.chkDemanZero.Name = "chkDemanZero"
        '
        'chkAutoZero
        '
        resources.ApplyResources(Me.chkAutoZero, "chkAutoZero")
        Me.chkAutoZero.Name = "chkAutoZero"
        '
        'Factory
        '
        resources.ApplyResources(Me.Factory, "Factory")
        Me.Factory.Controls.Add(Me.pnlFactoryMode)
        Me.Factory.Name = "Factory"
        Me.Factory.UseVisualStyleBackColor = True
        '
        'pnlFactoryMode
        '
        Me.pnlFactoryMode.Controls.Add(Me.Label18)
        Me.pnlFactoryMode.Controls.Add(Me.grpBT)
        Me.pnlFactoryMode.Controls.Add(Me.txtWakeup)
        Me.pnlFactoryMode.Controls.Add(Me.chkWakeuop)
        Me.pnlFactoryMode.Controls.Add(Me.chkEN)
        Me.pnlFactoryMode.Controls.Add(Me.grpTWA)
        Me.pnlFactoryMode.Controls.Add(Me.pnlHidden)
        resources.ApplyResources(Me.pnlFactoryMode, "pnlFactoryMode")
        Me.pnlFactoryMode.Name = "pnlFactoryMode"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'grpBT
        '
        Me.grpBT.Controls.Add(Me.Label10)
        Me.grpBT.Controls.Add(Me.Label9)
        Me.grpBT.Controls.Add(Me.nudOP)
        Me.grpBT.Controls.Add(Me.chkBTFunction)
        Me.grpBT.Controls.Add(Me.chkIrDAAnytime)
        Me.grpBT.Controls.Add(Me.chkPriority)
        Me.grpBT.Controls.Add(Me.chkAdvertise)
        resources.ApplyResources(Me.grpBT, "grpBT")
        Me.grpBT.Name = "grpBT"
        Me.grpBT.TabStop = False
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'nudOP
        '
        resources.ApplyResources(Me.nudOP, "nudOP")
        Me.nudOP.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudOP.Name = "nudOP"
        Me.nudOP.Value = New Decimal(New Integer() {600, 0, 0, 0})
        '
        'chkBTFunction
        '
        resources.ApplyResources(Me.chkBTFunction, "chkBTFunction")
        Me.chkBTFunction.Name = "chkBTFunction"
        '
        'chkIrDAAnytime
        '
        resources.ApplyResources(Me.chkIrDAAnytime, "chkIrDAAnytime")
        Me.chkIrDAAnytime.Name = "chkIrDAAnytime"
        '
        'chkPriority
        '
        resources.ApplyResources(Me.chkPriority, "chkPriority")
        Me.chkPriority.Name = "chkPriority"
        '
        'chkAdvertise
        '
        resources.ApplyResources(Me.chkAdvertise, "chkAdvertise")
        Me.chkAdvertise.Name = "chkAdvertise"
        '
        'txtWakeup
        '
        resources.ApplyResources(Me.txtWakeup, "txtWakeup")
        Me.txtWakeup.Name = "txtWakeup"
        '
        'chkWakeuop
        '
        resources.ApplyResources(Me.chkWakeuop, "chkWakeuop")
        Me.chkWakeuop.Name = "chkWakeuop"
        Me.chkWakeuop.UseVisualStyleBackColor = True
        '
        'chkEN
        '
        resources.ApplyResources(Me.chkEN, "chkEN")
        Me.chkEN.Name = "chkEN"
        Me.chkEN.UseVisualStyleBackColor = True
        '
        'grpTWA
        '
        Me.grpTWA.Controls.Add(Me.rdoA1H)
        Me.grpTWA.Controls.Add(Me.rdoTWA)
        resources.ApplyResources(Me.grpTWA, "grpTWA")
        Me.grpTWA.Name = "grpTWA"
        Me.grpTWA.TabStop = False
        '
        'rdoA1H
        '
        resources.ApplyResources(Me.rdoA1H, "rdoA1H")
        Me.rdoA1H.Name = "rdoA1H"
        Me.rdoA1H.TabStop = True
        Me.rdoA1H.UseVisualStyleBackColor = True
        '
        'rdoTWA
        '
        resources.ApplyResources(Me.rdoTWA, "rdoTWA")
        Me.rdoTWA.Name = "rdoTWA"
        Me.rdoTWA.TabStop = True
        Me.rdoTWA.UseVisualStyleBackColor = True
        '
        'pnlHidden
        '
        Me.pnlHidden.Controls.Add(Me.cmbDestination)
        Me.pnlHidden.Controls.Add(Me.txtSPENo)
        Me.pnlHidden.Controls.Add(Me.Label39)
        Me.pnlHidden.Controls.Add(Me.Label23)
        Me.pnlHidden.Controls.Add(Me.chkAlarmFunction)
        Me.pnlHidden.Controls.Add(Me.chkSaveDefault)
        resources.ApplyResources(Me.pnlHidden, "pnlHidden")
        Me.pnlHidden.Name = "pnlHidden"
        '
        'cmbDestination
        '
        Me.cmbDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestination.FormattingEnabled = True
        Me.cmbDestination.Items.AddRange(New Object() {resources.GetString("cmbDestination.Items"), resources.GetString("cmbDestination.Items1")})
        resources.ApplyResources(Me.cmbDestination, "cmbDestination")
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
        Me.Label39.Name = "Label39"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'chkAlarmFunction
        '
        resources.ApplyResources(Me.chkAlarmFunction, "chkAlarmFunction")
        Me.chkAlarmFunction.Name = "chkAlarmFunction"
        '
        'chkSaveDefault
        '
        resources.ApplyResources(Me.chkSaveDefault, "chkSaveDefault")
        Me.chkSaveDefault.ForeColor = System.Drawing.Color.Red
        Me.chkSaveDefault.Name = "chkSaveDefault"
        '
        'DispMode
        '
        resources.ApplyResources(Me.DispMode, "DispMode")
        Me.DispMode.Controls.Add(Me.pnlDispMode)
        Me.DispMode.Name = "DispMode"
        Me.DispMode.UseVisualStyleBackColor = True
        '
        'pnlDispMode
        '
        Me.pnlDispMode.Controls.Add(Me.grpBuzzer)
        resources.ApplyResources(Me.pnlDispMode, "pnlDispMode")
        Me.pnlDispMode.Name = "pnlDispMode"
        '
        'grpBuzzer
        '
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerHigh)
        Me.grpBuzzer.Controls.Add(Me.rdoBuzzerLow)
        resources.ApplyResources(Me.grpBuzzer, "grpBuzzer")
        Me.grpBuzzer.Name = "grpBuzzer"
        Me.grpBuzzer.TabStop = False
        '
        'rdoBuzzerHigh
        '
        resources.ApplyResources(Me.rdoBuzzerHigh, "rdoBuzzerHigh")
        Me.rdoBuzzerHigh.Name = "rdoBuzzerHigh"
        Me.rdoBuzzerHigh.TabStop = True
        Me.rdoBuzzerHigh.UseVisualStyleBackColor = True
        '
        'rdoBuzzerLow
        '
        resources.ApplyResources(Me.rdoBuzzerLow, "rdoBuzzerLow")
        Me.rdoBuzzerLow.Name = "rdoBuzzerLow"
        Me.rdoBuzzerLow.TabStop = True
        Me.rdoBuzzerLow.UseVisualStyleBackColor = True
        '
        'GasSelect
        '
        resources.ApplyResources(Me.GasSelect, "GasSelect")
        Me.GasSelect.Controls.Add(Me.pnlGasSelectMode)
        Me.GasSelect.Name = "GasSelect"
        Me.GasSelect.UseVisualStyleBackColor = True
        '
        'pnlGasSelectMode
        '
        Me.pnlGasSelectMode.Controls.Add(Me.GroupBox3)
        Me.pnlGasSelectMode.Controls.Add(Me.chkDispCalMax)
        resources.ApplyResources(Me.pnlGasSelectMode, "pnlGasSelectMode")
        Me.pnlGasSelectMode.Name = "pnlGasSelectMode"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkVibration)
        Me.GroupBox3.Controls.Add(Me.chkStealth)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkVibration
        '
        resources.ApplyResources(Me.chkVibration, "chkVibration")
        Me.chkVibration.Name = "chkVibration"
        '
        'chkStealth
        '
        resources.ApplyResources(Me.chkStealth, "chkStealth")
        Me.chkStealth.Name = "chkStealth"
        '
        'chkDispCalMax
        '
        resources.ApplyResources(Me.chkDispCalMax, "chkDispCalMax")
        Me.chkDispCalMax.Name = "chkDispCalMax"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtMemo)
        resources.ApplyResources(Me.Panel1, "Panel1")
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
        Me.pnlParameterSetting2.Controls.Add(Me.Label8)
        Me.pnlParameterSetting2.Controls.Add(Me.pnlROM)
        Me.pnlParameterSetting2.Controls.Add(Me.Label22)
        Me.pnlParameterSetting2.Controls.Add(Me.txtOperator)
        resources.ApplyResources(Me.pnlParameterSetting2, "pnlParameterSetting2")
        Me.pnlParameterSetting2.Name = "pnlParameterSetting2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'pnlROM
        '
        Me.pnlROM.Controls.Add(Me.txtRomNo)
        Me.pnlROM.Controls.Add(Me.txtCradleRomNo)
        Me.pnlROM.Controls.Add(Me.txtSUM)
        Me.pnlROM.Controls.Add(Me.txtCradleSUM)
        Me.pnlROM.Controls.Add(Me.txtHeaderSNO)
        Me.pnlROM.Controls.Add(Me.Label7)
        Me.pnlROM.Controls.Add(Me.Label19)
        resources.ApplyResources(Me.pnlROM, "pnlROM")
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
        Me.Label7.Name = "Label7"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'txtOperator
        '
        resources.ApplyResources(Me.txtOperator, "txtOperator")
        Me.txtOperator.Name = "txtOperator"
        '
        'pnlParameterSetting1
        '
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
        resources.ApplyResources(Me.pnlParameterSetting1, "pnlParameterSetting1")
        Me.pnlParameterSetting1.Name = "pnlParameterSetting1"
        '
        'cmbStationID
        '
        Me.cmbStationID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStationID.FormattingEnabled = True
        resources.ApplyResources(Me.cmbStationID, "cmbStationID")
        Me.cmbStationID.Name = "cmbStationID"
        '
        'cmbUserID
        '
        Me.cmbUserID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserID.FormattingEnabled = True
        resources.ApplyResources(Me.cmbUserID, "cmbUserID")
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
        Me.nudSamInterval.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudSamInterval, "nudSamInterval")
        Me.nudSamInterval.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudSamInterval.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSamInterval.Name = "nudSamInterval"
        Me.nudSamInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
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
        Me.Label6.Name = "Label6"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'pnlCalInterval
        '
        Me.pnlCalInterval.Controls.Add(Me.nudCalInterval)
        Me.pnlCalInterval.Controls.Add(Me.lblCalInterval)
        resources.ApplyResources(Me.pnlCalInterval, "pnlCalInterval")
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
        Me.lblCalInterval.Name = "lblCalInterval"
        '
        'tpgSensorSetting
        '
        Me.tpgSensorSetting.Controls.Add(Me.cmbCalGrp)
        Me.tpgSensorSetting.Controls.Add(Me.cmbSensorOnOff)
        Me.tpgSensorSetting.Controls.Add(Me.btnResetAlarm)
        Me.tpgSensorSetting.Controls.Add(Me.chkAsAlarmDefault)
        Me.tpgSensorSetting.Controls.Add(Me.cmbSensor)
        Me.tpgSensorSetting.Controls.Add(Me.dgvSensor)
        resources.ApplyResources(Me.tpgSensorSetting, "tpgSensorSetting")
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        Me.tpgSensorSetting.UseVisualStyleBackColor = True
        '
        'cmbCalGrp
        '
        Me.cmbCalGrp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalGrp.FormattingEnabled = True
        resources.ApplyResources(Me.cmbCalGrp, "cmbCalGrp")
        Me.cmbCalGrp.Name = "cmbCalGrp"
        '
        'cmbSensorOnOff
        '
        Me.cmbSensorOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensorOnOff.FormattingEnabled = True
        resources.ApplyResources(Me.cmbSensorOnOff, "cmbSensorOnOff")
        Me.cmbSensorOnOff.Name = "cmbSensorOnOff"
        '
        'btnResetAlarm
        '
        resources.ApplyResources(Me.btnResetAlarm, "btnResetAlarm")
        Me.btnResetAlarm.Name = "btnResetAlarm"
        Me.btnResetAlarm.UseVisualStyleBackColor = True
        '
        'chkAsAlarmDefault
        '
        resources.ApplyResources(Me.chkAsAlarmDefault, "chkAsAlarmDefault")
        Me.chkAsAlarmDefault.ForeColor = System.Drawing.Color.Red
        Me.chkAsAlarmDefault.Name = "chkAsAlarmDefault"
        '
        'cmbSensor
        '
        Me.cmbSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensor.FormattingEnabled = True
        resources.ApplyResources(Me.cmbSensor, "cmbSensor")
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
        Me.tpgStationUser.Controls.Add(Me.btnReadUser)
        Me.tpgStationUser.Controls.Add(Me.btnReadStation)
        Me.tpgStationUser.Controls.Add(Me.dgvStation)
        Me.tpgStationUser.Controls.Add(Me.btnUserImport)
        Me.tpgStationUser.Controls.Add(Me.btnStationImport)
        Me.tpgStationUser.Controls.Add(Me.btnUserExport)
        Me.tpgStationUser.Controls.Add(Me.btnStationExport)
        Me.tpgStationUser.Controls.Add(Me.dgvUser)
        resources.ApplyResources(Me.tpgStationUser, "tpgStationUser")
        Me.tpgStationUser.Name = "tpgStationUser"
        Me.tpgStationUser.UseVisualStyleBackColor = True
        '
        'btnReadUser
        '
        resources.ApplyResources(Me.btnReadUser, "btnReadUser")
        Me.btnReadUser.Name = "btnReadUser"
        Me.btnReadUser.UseVisualStyleBackColor = True
        '
        'btnReadStation
        '
        resources.ApplyResources(Me.btnReadStation, "btnReadStation")
        Me.btnReadStation.Name = "btnReadStation"
        Me.btnReadStation.UseVisualStyleBackColor = True
        '
        'dgvStation
        '
        Me.dgvStation.AllowUserToAddRows = False
        Me.dgvStation.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.dgvStation, "dgvStation")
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
        '
        'Station
        '
        resources.ApplyResources(Me.Station, "Station")
        Me.Station.Name = "Station"
        Me.Station.ReadOnly = True
        '
        'btnUserImport
        '
        resources.ApplyResources(Me.btnUserImport, "btnUserImport")
        Me.btnUserImport.Name = "btnUserImport"
        Me.btnUserImport.UseVisualStyleBackColor = True
        '
        'btnStationImport
        '
        resources.ApplyResources(Me.btnStationImport, "btnStationImport")
        Me.btnStationImport.Name = "btnStationImport"
        Me.btnStationImport.UseVisualStyleBackColor = True
        '
        'btnUserExport
        '
        resources.ApplyResources(Me.btnUserExport, "btnUserExport")
        Me.btnUserExport.Name = "btnUserExport"
        Me.btnUserExport.UseVisualStyleBackColor = True
        '
        'btnStationExport
        '
        resources.ApplyResources(Me.btnStationExport, "btnStationExport")
        Me.btnStationExport.Name = "btnStationExport"
        Me.btnStationExport.UseVisualStyleBackColor = True
        '
        'dgvUser
        '
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.dgvUser, "dgvUser")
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
        '
        'DataGridViewTextBoxColumn2
        '
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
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
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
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
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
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
        Me.Label13.Name = "Label13"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'txtHeaderLoadDate
        '
        Me.txtHeaderLoadDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtHeaderLoadDate, "txtHeaderLoadDate")
        Me.txtHeaderLoadDate.Name = "txtHeaderLoadDate"
        Me.txtHeaderLoadDate.ReadOnly = True
        Me.txtHeaderLoadDate.TabStop = False
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'btnViewLogs
        '
        resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
        Me.btnViewLogs.Name = "btnViewLogs"
        '
        'lblSpaceCount
        '
        resources.ApplyResources(Me.lblSpaceCount, "lblSpaceCount")
        Me.lblSpaceCount.Name = "lblSpaceCount"
        '
        'frmDeviceWelretro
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
        Me.Name = "frmDeviceWelretro"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tabInstrument.ResumeLayout(False)
        Me.tpgParameterSetting.ResumeLayout(False)
        Me.tabOption.ResumeLayout(False)
        Me.User1.ResumeLayout(False)
        Me.pnlUserMode.ResumeLayout(False)
        Me.pnlUserMode.PerformLayout()
        Me.pnlCalRemainder.ResumeLayout(False)
        Me.pnlCalRemainder.PerformLayout()
        Me.pnlCalLimit.ResumeLayout(False)
        Me.pnlCalLimit.PerformLayout()
        CType(Me.nudOneTouch, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.grpBT.ResumeLayout(False)
        Me.grpBT.PerformLayout()
        CType(Me.nudOP, System.ComponentModel.ISupportInitialize).EndInit()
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
