Partial Class frmDeviceGX6100
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceGX6100))
        Me.txtHeaderUserID = New System.Windows.Forms.TextBox()
        Me.txtHeaderDateTime = New System.Windows.Forms.TextBox()
        Me.tabInstrument = New System.Windows.Forms.TabControl()
        Me.tpgParameterSetting = New System.Windows.Forms.TabPage()
        Me.tabOption = New System.Windows.Forms.TabControl()
        Me.User = New System.Windows.Forms.TabPage()
        Me.grpInert = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdo3rdHi = New System.Windows.Forms.RadioButton()
        Me.txtAlarmH = New System.Windows.Forms.TextBox()
        Me.lbl3rd = New System.Windows.Forms.Label()
        Me.rdo3rdLo = New System.Windows.Forms.RadioButton()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.pnlWarning = New System.Windows.Forms.Panel()
        Me.rdo1stHi = New System.Windows.Forms.RadioButton()
        Me.txtWarning = New System.Windows.Forms.TextBox()
        Me.rdo1stLo = New System.Windows.Forms.RadioButton()
        Me.lbl1st = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblTWA = New System.Windows.Forms.Label()
        Me.rdoTWAHi = New System.Windows.Forms.RadioButton()
        Me.txtTWA = New System.Windows.Forms.TextBox()
        Me.rdoTWALo = New System.Windows.Forms.RadioButton()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rdoSTELHi = New System.Windows.Forms.RadioButton()
        Me.lblSTEL = New System.Windows.Forms.Label()
        Me.txtSTEL = New System.Windows.Forms.TextBox()
        Me.rdoSTELLo = New System.Windows.Forms.RadioButton()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.rdo2ndHi = New System.Windows.Forms.RadioButton()
        Me.txtAlarm = New System.Windows.Forms.TextBox()
        Me.lbl2nd = New System.Windows.Forms.Label()
        Me.rdo2ndLo = New System.Windows.Forms.RadioButton()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.chkAutoZero = New System.Windows.Forms.CheckBox()
        Me.chkDemanZero = New System.Windows.Forms.CheckBox()
        Me.chkOH = New System.Windows.Forms.CheckBox()
        Me.chkJZ = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.nudMandown3 = New System.Windows.Forms.NumericUpDown()
        Me.nudMandown2 = New System.Windows.Forms.NumericUpDown()
        Me.nudMandown1 = New System.Windows.Forms.NumericUpDown()
        Me.chkMandown = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.chkPanic = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.nudBacklight = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkXA = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkB01 = New System.Windows.Forms.CheckBox()
        Me.chkB00 = New System.Windows.Forms.CheckBox()
        Me.pnlBLE = New System.Windows.Forms.Panel()
        Me.rdoBLECentral = New System.Windows.Forms.RadioButton()
        Me.chkBLEauto = New System.Windows.Forms.CheckBox()
        Me.rdoBLEoff = New System.Windows.Forms.RadioButton()
        Me.rdoBLEperipheral = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkXL = New System.Windows.Forms.CheckBox()
        Me.chkAlarmFunction = New System.Windows.Forms.CheckBox()
        Me.chkAlarmLatching = New System.Windows.Forms.CheckBox()
        Me.chkCalInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkBumpInitialGo = New System.Windows.Forms.CheckBox()
        Me.chkCO2air = New System.Windows.Forms.CheckBox()
        Me.pnlBump = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdoBumpLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoBumpLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.rdoBumpLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.nudCalAfterBump = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkCalAfterBump = New System.Windows.Forms.CheckBox()
        Me.nudBumpThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.nudBumpTime = New System.Windows.Forms.NumericUpDown()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lvwBumpReminder = New System.Windows.Forms.ListView()
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkBumpRemainder = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblBumpInterval = New System.Windows.Forms.Label()
        Me.nudBumpInterval = New System.Windows.Forms.NumericUpDown()
        Me.chkNCI = New System.Windows.Forms.CheckBox()
        Me.pnlCalRemainder = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoCalLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoCalLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoCalLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.lvwCalReminder = New System.Windows.Forms.ListView()
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkCalLimitDisp = New System.Windows.Forms.CheckBox()
        Me.pnlCalInterval = New System.Windows.Forms.Panel()
        Me.nudCalInterval = New System.Windows.Forms.NumericUpDown()
        Me.lblCalInterval = New System.Windows.Forms.Label()
        Me.txtUserPassword = New System.Windows.Forms.TextBox()
        Me.chkUserPassword = New System.Windows.Forms.CheckBox()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.cmbBeep = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.nudBeepTime = New System.Windows.Forms.NumericUpDown()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.Mainte = New System.Windows.Forms.TabPage()
        Me.chkFF = New System.Windows.Forms.CheckBox()
        Me.grpLeak = New System.Windows.Forms.GroupBox()
        Me.rdoUO2 = New System.Windows.Forms.RadioButton()
        Me.rdoUO1 = New System.Windows.Forms.RadioButton()
        Me.rdoUO0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.chkWB2 = New System.Windows.Forms.CheckBox()
        Me.chkWB1 = New System.Windows.Forms.CheckBox()
        Me.chkWB0 = New System.Windows.Forms.CheckBox()
        Me.grpBarhole = New System.Windows.Forms.GroupBox()
        Me.nudBarhole = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.txtMaintePassword = New System.Windows.Forms.TextBox()
        Me.chkMaintePassword = New System.Windows.Forms.CheckBox()
        Me.pnlNotice = New System.Windows.Forms.Panel()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chkCh7HiReset = New System.Windows.Forms.CheckBox()
        Me.chkCh6HiReset = New System.Windows.Forms.CheckBox()
        Me.chkCh5HiReset = New System.Windows.Forms.CheckBox()
        Me.chkCh4HiReset = New System.Windows.Forms.CheckBox()
        Me.chkCh3HiReset = New System.Windows.Forms.CheckBox()
        Me.chkCh2HiReset = New System.Windows.Forms.CheckBox()
        Me.dtpCh7Hi = New System.Windows.Forms.DateTimePicker()
        Me.chkCh1HiReset = New System.Windows.Forms.CheckBox()
        Me.dtpCh6Hi = New System.Windows.Forms.DateTimePicker()
        Me.dtpCh4Hi = New System.Windows.Forms.DateTimePicker()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.dtpCh2Hi = New System.Windows.Forms.DateTimePicker()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.dtpCh5Hi = New System.Windows.Forms.DateTimePicker()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.dtpCh3Hi = New System.Windows.Forms.DateTimePicker()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.dtpCh1Hi = New System.Windows.Forms.DateTimePicker()
        Me.lvwNotice = New System.Windows.Forms.ListView()
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rdoNoticeLimitTypeDisable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeEnable = New System.Windows.Forms.RadioButton()
        Me.rdoNoticeLimitTypeNone = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.nudNoticeInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkNotice = New System.Windows.Forms.CheckBox()
        Me.nudContrast = New System.Windows.Forms.NumericUpDown()
        Me.lblContrast = New System.Windows.Forms.Label()
        Me.Factory = New System.Windows.Forms.TabPage()
        Me.grpNotice = New System.Windows.Forms.GroupBox()
        Me.txtVibration = New System.Windows.Forms.TextBox()
        Me.btnEndNotice = New System.Windows.Forms.Button()
        Me.btnStartNotice = New System.Windows.Forms.Button()
        Me.chkVibration = New System.Windows.Forms.CheckBox()
        Me.chkBuzzer = New System.Windows.Forms.CheckBox()
        Me.chkLED = New System.Windows.Forms.CheckBox()
        Me.chkOP = New System.Windows.Forms.CheckBox()
        Me.btnRestoreFactory = New System.Windows.Forms.Button()
        Me.chkSaveDefault = New System.Windows.Forms.CheckBox()
        Me.chkAsAlarmDefault = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCOAirConc = New System.Windows.Forms.TextBox()
        Me.chkEN = New System.Windows.Forms.CheckBox()
        Me.pnlCompare = New System.Windows.Forms.Panel()
        Me.lvwComp = New System.Windows.Forms.ListView()
        Me.ColumnHeader67 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnCompare = New System.Windows.Forms.Button()
        Me.chkBLEfunction = New System.Windows.Forms.CheckBox()
        Me.chkPasswordProtection = New System.Windows.Forms.CheckBox()
        Me.grpNVI = New System.Windows.Forms.GroupBox()
        Me.dgvNCI = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnHi = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.rdo8M = New System.Windows.Forms.RadioButton()
        Me.rdo1M = New System.Windows.Forms.RadioButton()
        Me.grpPump = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rdoPumpOn = New System.Windows.Forms.RadioButton()
        Me.rdoPumpOff = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdoPump1 = New System.Windows.Forms.RadioButton()
        Me.rdoPump0 = New System.Windows.Forms.RadioButton()
        Me.btnUpdatePump = New System.Windows.Forms.Button()
        Me.chkChinese = New System.Windows.Forms.CheckBox()
        Me.chkBLEUseCentral = New System.Windows.Forms.CheckBox()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.btnFalshCheck = New System.Windows.Forms.Button()
        Me.btnClearPower = New System.Windows.Forms.Button()
        Me.btnFRAM = New System.Windows.Forms.Button()
        Me.btnFlash = New System.Windows.Forms.Button()
        Me.txtSPENo = New System.Windows.Forms.TextBox()
        Me.lblHN = New System.Windows.Forms.Label()
        Me.lblSPENo = New System.Windows.Forms.Label()
        Me.cmbDestination = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtHN = New System.Windows.Forms.TextBox()
        Me.Factory_2 = New System.Windows.Forms.TabPage()
        Me.grpAD = New System.Windows.Forms.GroupBox()
        Me.lvwH2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwHA = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkH2 = New System.Windows.Forms.CheckBox()
        Me.chkHA = New System.Windows.Forms.CheckBox()
        Me.btnH2 = New System.Windows.Forms.Button()
        Me.btnHA = New System.Windows.Forms.Button()
        Me.grpRadio = New System.Windows.Forms.GroupBox()
        Me.lvwRadioIcon = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.dgvRadioString = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Factory_3 = New System.Windows.Forms.TabPage()
        Me.btnNextNo = New System.Windows.Forms.Button()
        Me.grpAccelerometer = New System.Windows.Forms.GroupBox()
        Me.lvwAccelerometer = New System.Windows.Forms.ListView()
        Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chkHA_ = New System.Windows.Forms.CheckBox()
        Me.btnHA_ = New System.Windows.Forms.Button()
        Me.chkCopySerialNo = New System.Windows.Forms.CheckBox()
        Me.pnlBLEtest = New System.Windows.Forms.Panel()
        Me.btnBLEStop = New System.Windows.Forms.Button()
        Me.btnBLEStart = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkNoticeAll = New System.Windows.Forms.CheckBox()
        Me.DispMode = New System.Windows.Forms.TabPage()
        Me.chkPeakBar = New System.Windows.Forms.CheckBox()
        Me.grpLCDInversion = New System.Windows.Forms.GroupBox()
        Me.rdoOn = New System.Windows.Forms.RadioButton()
        Me.rdoOff = New System.Windows.Forms.RadioButton()
        Me.rdoAuto = New System.Windows.Forms.RadioButton()
        Me.lvwDmode = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbHcAlt = New System.Windows.Forms.ComboBox()
        Me.grpBuzzer = New System.Windows.Forms.GroupBox()
        Me.rdoBuzzerHigh = New System.Windows.Forms.RadioButton()
        Me.rdoBuzzerLow = New System.Windows.Forms.RadioButton()
        Me.chkLCDBackground = New System.Windows.Forms.CheckBox()
        Me.GasSelect = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkPJ = New System.Windows.Forms.CheckBox()
        Me.dgvPK = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cmbLEL = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.chkU7 = New System.Windows.Forms.CheckBox()
        Me.grpGasComb = New System.Windows.Forms.GroupBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnChangeGas = New System.Windows.Forms.Button()
        Me.cmbLK6 = New System.Windows.Forms.ComboBox()
        Me.cmbLK5 = New System.Windows.Forms.ComboBox()
        Me.cmbLK4 = New System.Windows.Forms.ComboBox()
        Me.cmbLK3 = New System.Windows.Forms.ComboBox()
        Me.cmbLK2 = New System.Windows.Forms.ComboBox()
        Me.cmbLK1 = New System.Windows.Forms.ComboBox()
        Me.cmbLK0 = New System.Windows.Forms.ComboBox()
        Me.pnlParameterSetting1 = New System.Windows.Forms.Panel()
        Me.pnlStationUser = New System.Windows.Forms.Panel()
        Me.cmbStationID = New System.Windows.Forms.ComboBox()
        Me.cmbUserID = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnNextIN = New System.Windows.Forms.Button()
        Me.nudSamInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmbDateFormat = New System.Windows.Forms.ComboBox()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.lblDateFormat = New System.Windows.Forms.Label()
        Me.tpgSensorSetting = New System.Windows.Forms.TabPage()
        Me.btnResetAlarm = New System.Windows.Forms.Button()
        Me.tabHC = New System.Windows.Forms.TabControl()
        Me.tabCH1 = New System.Windows.Forms.TabPage()
        Me.tabCH7 = New System.Windows.Forms.TabPage()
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
        Me.tpgSensorState = New System.Windows.Forms.TabPage()
        Me.PnlCalCmd = New System.Windows.Forms.Panel()
        Me.grpSpan = New System.Windows.Forms.GroupBox()
        Me.nudThreshold = New System.Windows.Forms.NumericUpDown()
        Me.chkSpan7 = New System.Windows.Forms.CheckBox()
        Me.chkSpan6 = New System.Windows.Forms.CheckBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.chkSpan5 = New System.Windows.Forms.CheckBox()
        Me.chkSpan4 = New System.Windows.Forms.CheckBox()
        Me.chkSpan3 = New System.Windows.Forms.CheckBox()
        Me.chkSpan2 = New System.Windows.Forms.CheckBox()
        Me.chkSpan1 = New System.Windows.Forms.CheckBox()
        Me.txtBump = New System.Windows.Forms.TextBox()
        Me.txtSpan = New System.Windows.Forms.TextBox()
        Me.cmbCylinderG = New System.Windows.Forms.ComboBox()
        Me.btnSpan = New System.Windows.Forms.Button()
        Me.btnBump = New System.Windows.Forms.Button()
        Me.txtAir = New System.Windows.Forms.TextBox()
        Me.btnAir = New System.Windows.Forms.Button()
        Me.txtCO2Zero = New System.Windows.Forms.TextBox()
        Me.btnCO2Zero = New System.Windows.Forms.Button()
        Me.pnlH2cal = New System.Windows.Forms.Panel()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.btnH2Adjust = New System.Windows.Forms.Button()
        Me.txtH2conc = New System.Windows.Forms.TextBox()
        Me.txtH2calibration = New System.Windows.Forms.TextBox()
        Me.tabSOBO = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvwSO1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvwBO1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader22 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtVolt = New System.Windows.Forms.TextBox()
        Me.txtBatterySts = New System.Windows.Forms.TextBox()
        Me.chkDH = New System.Windows.Forms.CheckBox()
        Me.btnDH = New System.Windows.Forms.Button()
        Me.lvwBodyStatus = New System.Windows.Forms.ListView()
        Me.CHbody = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH7 = New System.Windows.Forms.ListView()
        Me.CH7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH6 = New System.Windows.Forms.ListView()
        Me.CH6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH5 = New System.Windows.Forms.ListView()
        Me.CH5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH4 = New System.Windows.Forms.ListView()
        Me.CH4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH3 = New System.Windows.Forms.ListView()
        Me.CH3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH2 = New System.Windows.Forms.ListView()
        Me.CH2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvwCH1 = New System.Windows.Forms.ListView()
        Me.CH1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblSpaceCount = New System.Windows.Forms.Label()
        Me.txtHeaderModel = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHeaderSerialNo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHeaderStationID = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtHeaderPCDate = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnSetDate = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lvwRomSumVer = New System.Windows.Forms.ListView()
        Me.ColumnHeader66 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader63 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader64 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader65 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblTimeDiff = New System.Windows.Forms.Label()
        Me.ChControl1 = New DockingE2.ChControl()
        Me.ChControl7 = New DockingE2.ChControl()
        Me.ChControl6 = New DockingE2.ChControl()
        Me.ChControl5 = New DockingE2.ChControl()
        Me.ChControl4 = New DockingE2.ChControl()
        Me.ChControl3 = New DockingE2.ChControl()
        Me.ChControl2 = New DockingE2.ChControl()
        Me.tabInstrument.SuspendLayout()
        Me.tpgParameterSetting.SuspendLayout()
        Me.tabOption.SuspendLayout()
        Me.User.SuspendLayout()
        Me.grpInert.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.nudMandown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMandown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMandown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.pnlBLE.SuspendLayout()
        Me.pnlBump.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCalRemainder.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlCalInterval.SuspendLayout()
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Mainte.SuspendLayout()
        Me.grpLeak.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.grpBarhole.SuspendLayout()
        CType(Me.nudBarhole, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNotice.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.nudNoticeInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudContrast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Factory.SuspendLayout()
        Me.grpNotice.SuspendLayout()
        Me.pnlCompare.SuspendLayout()
        Me.grpNVI.SuspendLayout()
        CType(Me.dgvNCI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox13.SuspendLayout()
        Me.grpPump.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Factory_2.SuspendLayout()
        Me.grpAD.SuspendLayout()
        Me.grpRadio.SuspendLayout()
        CType(Me.dgvRadioString, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Factory_3.SuspendLayout()
        Me.grpAccelerometer.SuspendLayout()
        Me.pnlBLEtest.SuspendLayout()
        Me.DispMode.SuspendLayout()
        Me.grpLCDInversion.SuspendLayout()
        Me.grpBuzzer.SuspendLayout()
        Me.GasSelect.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgvPK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpGasComb.SuspendLayout()
        Me.pnlParameterSetting1.SuspendLayout()
        Me.pnlStationUser.SuspendLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgSensorSetting.SuspendLayout()
        Me.tabHC.SuspendLayout()
        Me.tabCH1.SuspendLayout()
        Me.tabCH7.SuspendLayout()
        Me.tpgStationUser.SuspendLayout()
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgSensorState.SuspendLayout()
        Me.PnlCalCmd.SuspendLayout()
        Me.grpSpan.SuspendLayout()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlH2cal.SuspendLayout()
        Me.tabSOBO.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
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
        Me.tabInstrument.Controls.Add(Me.tpgSensorState)
        Me.tabInstrument.Name = "tabInstrument"
        Me.tabInstrument.SelectedIndex = 0
        '
        'tpgParameterSetting
        '
        resources.ApplyResources(Me.tpgParameterSetting, "tpgParameterSetting")
        Me.tpgParameterSetting.Controls.Add(Me.tabOption)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting1)
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
        Me.tpgParameterSetting.UseVisualStyleBackColor = True
        '
        'tabOption
        '
        resources.ApplyResources(Me.tabOption, "tabOption")
        Me.tabOption.Controls.Add(Me.User)
        Me.tabOption.Controls.Add(Me.Mainte)
        Me.tabOption.Controls.Add(Me.Factory)
        Me.tabOption.Controls.Add(Me.Factory_2)
        Me.tabOption.Controls.Add(Me.Factory_3)
        Me.tabOption.Controls.Add(Me.DispMode)
        Me.tabOption.Controls.Add(Me.GasSelect)
        Me.tabOption.Name = "tabOption"
        Me.tabOption.SelectedIndex = 0
        '
        'User
        '
        resources.ApplyResources(Me.User, "User")
        Me.User.Controls.Add(Me.grpInert)
        Me.User.Controls.Add(Me.chkAutoZero)
        Me.User.Controls.Add(Me.chkDemanZero)
        Me.User.Controls.Add(Me.chkOH)
        Me.User.Controls.Add(Me.chkJZ)
        Me.User.Controls.Add(Me.Panel3)
        Me.User.Controls.Add(Me.nudBacklight)
        Me.User.Controls.Add(Me.Label16)
        Me.User.Controls.Add(Me.chkXA)
        Me.User.Controls.Add(Me.GroupBox8)
        Me.User.Controls.Add(Me.pnlBLE)
        Me.User.Controls.Add(Me.chkXL)
        Me.User.Controls.Add(Me.chkAlarmFunction)
        Me.User.Controls.Add(Me.chkAlarmLatching)
        Me.User.Controls.Add(Me.chkCalInitialGo)
        Me.User.Controls.Add(Me.chkBumpInitialGo)
        Me.User.Controls.Add(Me.chkCO2air)
        Me.User.Controls.Add(Me.pnlBump)
        Me.User.Controls.Add(Me.chkNCI)
        Me.User.Controls.Add(Me.pnlCalRemainder)
        Me.User.Controls.Add(Me.txtUserPassword)
        Me.User.Controls.Add(Me.chkUserPassword)
        Me.User.Controls.Add(Me.cmbLanguage)
        Me.User.Controls.Add(Me.cmbBeep)
        Me.User.Controls.Add(Me.Label21)
        Me.User.Controls.Add(Me.Label25)
        Me.User.Controls.Add(Me.nudBeepTime)
        Me.User.Controls.Add(Me.lblLanguage)
        Me.User.Name = "User"
        Me.User.UseVisualStyleBackColor = True
        '
        'grpInert
        '
        resources.ApplyResources(Me.grpInert, "grpInert")
        Me.grpInert.Controls.Add(Me.Panel4)
        Me.grpInert.Controls.Add(Me.pnlWarning)
        Me.grpInert.Controls.Add(Me.Panel5)
        Me.grpInert.Controls.Add(Me.Panel6)
        Me.grpInert.Controls.Add(Me.Panel7)
        Me.grpInert.Name = "grpInert"
        Me.grpInert.TabStop = False
        '
        'Panel4
        '
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Controls.Add(Me.rdo3rdHi)
        Me.Panel4.Controls.Add(Me.txtAlarmH)
        Me.Panel4.Controls.Add(Me.lbl3rd)
        Me.Panel4.Controls.Add(Me.rdo3rdLo)
        Me.Panel4.Controls.Add(Me.Label49)
        Me.Panel4.Name = "Panel4"
        '
        'rdo3rdHi
        '
        resources.ApplyResources(Me.rdo3rdHi, "rdo3rdHi")
        Me.rdo3rdHi.Name = "rdo3rdHi"
        Me.rdo3rdHi.TabStop = True
        Me.rdo3rdHi.UseVisualStyleBackColor = True
        '
        'txtAlarmH
        '
        resources.ApplyResources(Me.txtAlarmH, "txtAlarmH")
        Me.txtAlarmH.Name = "txtAlarmH"
        '
        'lbl3rd
        '
        resources.ApplyResources(Me.lbl3rd, "lbl3rd")
        Me.lbl3rd.Name = "lbl3rd"
        '
        'rdo3rdLo
        '
        resources.ApplyResources(Me.rdo3rdLo, "rdo3rdLo")
        Me.rdo3rdLo.Name = "rdo3rdLo"
        Me.rdo3rdLo.TabStop = True
        Me.rdo3rdLo.UseVisualStyleBackColor = True
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'pnlWarning
        '
        resources.ApplyResources(Me.pnlWarning, "pnlWarning")
        Me.pnlWarning.Controls.Add(Me.rdo1stHi)
        Me.pnlWarning.Controls.Add(Me.txtWarning)
        Me.pnlWarning.Controls.Add(Me.rdo1stLo)
        Me.pnlWarning.Controls.Add(Me.lbl1st)
        Me.pnlWarning.Controls.Add(Me.Label50)
        Me.pnlWarning.Name = "pnlWarning"
        '
        'rdo1stHi
        '
        resources.ApplyResources(Me.rdo1stHi, "rdo1stHi")
        Me.rdo1stHi.Name = "rdo1stHi"
        Me.rdo1stHi.TabStop = True
        Me.rdo1stHi.UseVisualStyleBackColor = True
        '
        'txtWarning
        '
        resources.ApplyResources(Me.txtWarning, "txtWarning")
        Me.txtWarning.Name = "txtWarning"
        '
        'rdo1stLo
        '
        resources.ApplyResources(Me.rdo1stLo, "rdo1stLo")
        Me.rdo1stLo.Name = "rdo1stLo"
        Me.rdo1stLo.TabStop = True
        Me.rdo1stLo.UseVisualStyleBackColor = True
        '
        'lbl1st
        '
        resources.ApplyResources(Me.lbl1st, "lbl1st")
        Me.lbl1st.Name = "lbl1st"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'Panel5
        '
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Controls.Add(Me.lblTWA)
        Me.Panel5.Controls.Add(Me.rdoTWAHi)
        Me.Panel5.Controls.Add(Me.txtTWA)
        Me.Panel5.Controls.Add(Me.rdoTWALo)
        Me.Panel5.Controls.Add(Me.Label51)
        Me.Panel5.Name = "Panel5"
        '
        'lblTWA
        '
        resources.ApplyResources(Me.lblTWA, "lblTWA")
        Me.lblTWA.Name = "lblTWA"
        '
        'rdoTWAHi
        '
        resources.ApplyResources(Me.rdoTWAHi, "rdoTWAHi")
        Me.rdoTWAHi.Name = "rdoTWAHi"
        Me.rdoTWAHi.TabStop = True
        Me.rdoTWAHi.UseVisualStyleBackColor = True
        '
        'txtTWA
        '
        resources.ApplyResources(Me.txtTWA, "txtTWA")
        Me.txtTWA.Name = "txtTWA"
        '
        'rdoTWALo
        '
        resources.ApplyResources(Me.rdoTWALo, "rdoTWALo")
        Me.rdoTWALo.Name = "rdoTWALo"
        Me.rdoTWALo.TabStop = True
        Me.rdoTWALo.UseVisualStyleBackColor = True
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Panel6
        '
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Controls.Add(Me.rdoSTELHi)
        Me.Panel6.Controls.Add(Me.lblSTEL)
        Me.Panel6.Controls.Add(Me.txtSTEL)
        Me.Panel6.Controls.Add(Me.rdoSTELLo)
        Me.Panel6.Controls.Add(Me.Label54)
        Me.Panel6.Name = "Panel6"
        '
        'rdoSTELHi
        '
        resources.ApplyResources(Me.rdoSTELHi, "rdoSTELHi")
        Me.rdoSTELHi.Name = "rdoSTELHi"
        Me.rdoSTELHi.TabStop = True
        Me.rdoSTELHi.UseVisualStyleBackColor = True
        '
        'lblSTEL
        '
        resources.ApplyResources(Me.lblSTEL, "lblSTEL")
        Me.lblSTEL.Name = "lblSTEL"
        '
        'txtSTEL
        '
        resources.ApplyResources(Me.txtSTEL, "txtSTEL")
        Me.txtSTEL.Name = "txtSTEL"
        '
        'rdoSTELLo
        '
        resources.ApplyResources(Me.rdoSTELLo, "rdoSTELLo")
        Me.rdoSTELLo.Name = "rdoSTELLo"
        Me.rdoSTELLo.TabStop = True
        Me.rdoSTELLo.UseVisualStyleBackColor = True
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'Panel7
        '
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Controls.Add(Me.rdo2ndHi)
        Me.Panel7.Controls.Add(Me.txtAlarm)
        Me.Panel7.Controls.Add(Me.lbl2nd)
        Me.Panel7.Controls.Add(Me.rdo2ndLo)
        Me.Panel7.Controls.Add(Me.Label55)
        Me.Panel7.Name = "Panel7"
        '
        'rdo2ndHi
        '
        resources.ApplyResources(Me.rdo2ndHi, "rdo2ndHi")
        Me.rdo2ndHi.Name = "rdo2ndHi"
        Me.rdo2ndHi.TabStop = True
        Me.rdo2ndHi.UseVisualStyleBackColor = True
        '
        'txtAlarm
        '
        resources.ApplyResources(Me.txtAlarm, "txtAlarm")
        Me.txtAlarm.Name = "txtAlarm"
        '
        'lbl2nd
        '
        resources.ApplyResources(Me.lbl2nd, "lbl2nd")
        Me.lbl2nd.Name = "lbl2nd"
        '
        'rdo2ndLo
        '
        resources.ApplyResources(Me.rdo2ndLo, "rdo2ndLo")
        Me.rdo2ndLo.Name = "rdo2ndLo"
        Me.rdo2ndLo.TabStop = True
        Me.rdo2ndLo.UseVisualStyleBackColor = True
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'chkAutoZero
        '
        resources.ApplyResources(Me.chkAutoZero, "chkAutoZero")
        Me.chkAutoZero.Name = "chkAutoZero"
        '
        'chkDemanZero
        '
        resources.ApplyResources(Me.chkDemanZero, "chkDemanZero")
        Me.chkDemanZero.Name = "chkDemanZero"
        '
        'chkOH
        '
        resources.ApplyResources(Me.chkOH, "chkOH")
        Me.chkOH.Name = "chkOH"
        Me.chkOH.UseVisualStyleBackColor = True
        '
        'chkJZ
        '
        resources.ApplyResources(Me.chkJZ, "chkJZ")
        Me.chkJZ.Name = "chkJZ"
        Me.chkJZ.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.nudMandown3)
        Me.Panel3.Controls.Add(Me.nudMandown2)
        Me.Panel3.Controls.Add(Me.nudMandown1)
        Me.Panel3.Controls.Add(Me.chkMandown)
        Me.Panel3.Controls.Add(Me.Label27)
        Me.Panel3.Controls.Add(Me.chkPanic)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.Label19)
        Me.Panel3.Name = "Panel3"
        '
        'nudMandown3
        '
        resources.ApplyResources(Me.nudMandown3, "nudMandown3")
        Me.nudMandown3.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.nudMandown3.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudMandown3.Name = "nudMandown3"
        Me.nudMandown3.Value = New Decimal(New Integer() {75, 0, 0, 0})
        '
        'nudMandown2
        '
        resources.ApplyResources(Me.nudMandown2, "nudMandown2")
        Me.nudMandown2.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.nudMandown2.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudMandown2.Name = "nudMandown2"
        Me.nudMandown2.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'nudMandown1
        '
        resources.ApplyResources(Me.nudMandown1, "nudMandown1")
        Me.nudMandown1.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.nudMandown1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudMandown1.Name = "nudMandown1"
        Me.nudMandown1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkMandown
        '
        resources.ApplyResources(Me.chkMandown, "chkMandown")
        Me.chkMandown.Name = "chkMandown"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'chkPanic
        '
        resources.ApplyResources(Me.chkPanic, "chkPanic")
        Me.chkPanic.Name = "chkPanic"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'nudBacklight
        '
        resources.ApplyResources(Me.nudBacklight, "nudBacklight")
        Me.nudBacklight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudBacklight.Name = "nudBacklight"
        Me.nudBacklight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'chkXA
        '
        resources.ApplyResources(Me.chkXA, "chkXA")
        Me.chkXA.Name = "chkXA"
        Me.chkXA.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Controls.Add(Me.chkB01)
        Me.GroupBox8.Controls.Add(Me.chkB00)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'chkB01
        '
        resources.ApplyResources(Me.chkB01, "chkB01")
        Me.chkB01.Name = "chkB01"
        Me.chkB01.UseVisualStyleBackColor = True
        '
        'chkB00
        '
        resources.ApplyResources(Me.chkB00, "chkB00")
        Me.chkB00.Name = "chkB00"
        Me.chkB00.UseVisualStyleBackColor = True
        '
        'pnlBLE
        '
        resources.ApplyResources(Me.pnlBLE, "pnlBLE")
        Me.pnlBLE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBLE.Controls.Add(Me.rdoBLECentral)
        Me.pnlBLE.Controls.Add(Me.chkBLEauto)
        Me.pnlBLE.Controls.Add(Me.rdoBLEoff)
        Me.pnlBLE.Controls.Add(Me.rdoBLEperipheral)
        Me.pnlBLE.Controls.Add(Me.Label9)
        Me.pnlBLE.Name = "pnlBLE"
        '
        'rdoBLECentral
        '
        resources.ApplyResources(Me.rdoBLECentral, "rdoBLECentral")
        Me.rdoBLECentral.Name = "rdoBLECentral"
        Me.rdoBLECentral.TabStop = True
        Me.rdoBLECentral.UseVisualStyleBackColor = True
        '
        'chkBLEauto
        '
        resources.ApplyResources(Me.chkBLEauto, "chkBLEauto")
        Me.chkBLEauto.Name = "chkBLEauto"
        Me.chkBLEauto.UseVisualStyleBackColor = True
        '
        'rdoBLEoff
        '
        resources.ApplyResources(Me.rdoBLEoff, "rdoBLEoff")
        Me.rdoBLEoff.Name = "rdoBLEoff"
        Me.rdoBLEoff.TabStop = True
        Me.rdoBLEoff.UseVisualStyleBackColor = True
        '
        'rdoBLEperipheral
        '
        resources.ApplyResources(Me.rdoBLEperipheral, "rdoBLEperipheral")
        Me.rdoBLEperipheral.Name = "rdoBLEperipheral"
        Me.rdoBLEperipheral.TabStop = True
        Me.rdoBLEperipheral.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'chkXL
        '
        resources.ApplyResources(Me.chkXL, "chkXL")
        Me.chkXL.Name = "chkXL"
        Me.chkXL.UseVisualStyleBackColor = True
        '
        'chkAlarmFunction
        '
        resources.ApplyResources(Me.chkAlarmFunction, "chkAlarmFunction")
        Me.chkAlarmFunction.Name = "chkAlarmFunction"
        Me.chkAlarmFunction.UseVisualStyleBackColor = True
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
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
        'chkCO2air
        '
        resources.ApplyResources(Me.chkCO2air, "chkCO2air")
        Me.chkCO2air.Name = "chkCO2air"
        Me.chkCO2air.UseVisualStyleBackColor = True
        '
        'pnlBump
        '
        resources.ApplyResources(Me.pnlBump, "pnlBump")
        Me.pnlBump.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBump.Controls.Add(Me.GroupBox4)
        Me.pnlBump.Controls.Add(Me.GroupBox2)
        Me.pnlBump.Controls.Add(Me.lvwBumpReminder)
        Me.pnlBump.Controls.Add(Me.chkBumpRemainder)
        Me.pnlBump.Controls.Add(Me.Panel1)
        Me.pnlBump.Name = "pnlBump"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeDisable)
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeNone)
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeEnable)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'rdoBumpLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeDisable, "rdoBumpLimitTypeDisable")
        Me.rdoBumpLimitTypeDisable.Name = "rdoBumpLimitTypeDisable"
        '
        'rdoBumpLimitTypeNone
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeNone, "rdoBumpLimitTypeNone")
        Me.rdoBumpLimitTypeNone.Name = "rdoBumpLimitTypeNone"
        '
        'rdoBumpLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeEnable, "rdoBumpLimitTypeEnable")
        Me.rdoBumpLimitTypeEnable.Name = "rdoBumpLimitTypeEnable"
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
        Me.nudCalAfterBump.Minimum = New Decimal(New Integer() {90, 0, 0, 0})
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
        Me.Label33.Name = "Label33"
        '
        'nudBumpTime
        '
        resources.ApplyResources(Me.nudBumpTime, "nudBumpTime")
        Me.nudBumpTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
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
        'lvwBumpReminder
        '
        resources.ApplyResources(Me.lvwBumpReminder, "lvwBumpReminder")
        Me.lvwBumpReminder.AutoArrange = False
        Me.lvwBumpReminder.CheckBoxes = True
        Me.lvwBumpReminder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15})
        Me.lvwBumpReminder.FullRowSelect = True
        Me.lvwBumpReminder.GridLines = True
        Me.lvwBumpReminder.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwBumpReminder.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items6"), System.Windows.Forms.ListViewItem)})
        Me.lvwBumpReminder.Name = "lvwBumpReminder"
        Me.lvwBumpReminder.UseCompatibleStateImageBehavior = False
        Me.lvwBumpReminder.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        resources.ApplyResources(Me.ColumnHeader15, "ColumnHeader15")
        '
        'chkBumpRemainder
        '
        resources.ApplyResources(Me.chkBumpRemainder, "chkBumpRemainder")
        Me.chkBumpRemainder.Name = "chkBumpRemainder"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.lblBumpInterval)
        Me.Panel1.Controls.Add(Me.nudBumpInterval)
        Me.Panel1.Name = "Panel1"
        '
        'lblBumpInterval
        '
        resources.ApplyResources(Me.lblBumpInterval, "lblBumpInterval")
        Me.lblBumpInterval.Name = "lblBumpInterval"
        '
        'nudBumpInterval
        '
        resources.ApplyResources(Me.nudBumpInterval, "nudBumpInterval")
        Me.nudBumpInterval.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudBumpInterval.Name = "nudBumpInterval"
        Me.nudBumpInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkNCI
        '
        resources.ApplyResources(Me.chkNCI, "chkNCI")
        Me.chkNCI.Name = "chkNCI"
        Me.chkNCI.UseVisualStyleBackColor = True
        '
        'pnlCalRemainder
        '
        resources.ApplyResources(Me.pnlCalRemainder, "pnlCalRemainder")
        Me.pnlCalRemainder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalRemainder.Controls.Add(Me.GroupBox1)
        Me.pnlCalRemainder.Controls.Add(Me.lvwCalReminder)
        Me.pnlCalRemainder.Controls.Add(Me.chkCalLimitDisp)
        Me.pnlCalRemainder.Controls.Add(Me.pnlCalInterval)
        Me.pnlCalRemainder.Name = "pnlCalRemainder"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeDisable)
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeEnable)
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeNone)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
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
        'lvwCalReminder
        '
        resources.ApplyResources(Me.lvwCalReminder, "lvwCalReminder")
        Me.lvwCalReminder.AutoArrange = False
        Me.lvwCalReminder.CheckBoxes = True
        Me.lvwCalReminder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader14})
        Me.lvwCalReminder.FullRowSelect = True
        Me.lvwCalReminder.GridLines = True
        Me.lvwCalReminder.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwCalReminder.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items6"), System.Windows.Forms.ListViewItem)})
        Me.lvwCalReminder.Name = "lvwCalReminder"
        Me.lvwCalReminder.UseCompatibleStateImageBehavior = False
        Me.lvwCalReminder.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader14
        '
        resources.ApplyResources(Me.ColumnHeader14, "ColumnHeader14")
        '
        'chkCalLimitDisp
        '
        resources.ApplyResources(Me.chkCalLimitDisp, "chkCalLimitDisp")
        Me.chkCalLimitDisp.Name = "chkCalLimitDisp"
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
        Me.lblCalInterval.Name = "lblCalInterval"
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
        'cmbLanguage
        '
        resources.ApplyResources(Me.cmbLanguage, "cmbLanguage")
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Items.AddRange(New Object() {resources.GetString("cmbLanguage.Items"), resources.GetString("cmbLanguage.Items1"), resources.GetString("cmbLanguage.Items2"), resources.GetString("cmbLanguage.Items3"), resources.GetString("cmbLanguage.Items4"), resources.GetString("cmbLanguage.Items5"), resources.GetString("cmbLanguage.Items6"), resources.GetString("cmbLanguage.Items7"), resources.GetString("cmbLanguage.Items8"), resources.GetString("cmbLanguage.Items9"), resources.GetString("cmbLanguage.Items10")})
        Me.cmbLanguage.Name = "cmbLanguage"
        '
        'cmbBeep
        '
        resources.ApplyResources(Me.cmbBeep, "cmbBeep")
        Me.cmbBeep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeep.FormattingEnabled = True
        Me.cmbBeep.Items.AddRange(New Object() {resources.GetString("cmbBeep.Items"), resources.GetString("cmbBeep.Items1"), resources.GetString("cmbBeep.Items2"), resources.GetString("cmbBeep.Items3"), resources.GetString("cmbBeep.Items4"), resources.GetString("cmbBeep.Items5"), resources.GetString("cmbBeep.Items6")})
        Me.cmbBeep.Name = "cmbBeep"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'nudBeepTime
        '
        resources.ApplyResources(Me.nudBeepTime, "nudBeepTime")
        Me.nudBeepTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudBeepTime.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudBeepTime.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudBeepTime.Name = "nudBeepTime"
        Me.nudBeepTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        '
        'Mainte
        '
        resources.ApplyResources(Me.Mainte, "Mainte")
        Me.Mainte.Controls.Add(Me.chkFF)
        Me.Mainte.Controls.Add(Me.grpLeak)
        Me.Mainte.Controls.Add(Me.GroupBox10)
        Me.Mainte.Controls.Add(Me.grpBarhole)
        Me.Mainte.Controls.Add(Me.btnRestore)
        Me.Mainte.Controls.Add(Me.txtMaintePassword)
        Me.Mainte.Controls.Add(Me.chkMaintePassword)
        Me.Mainte.Controls.Add(Me.pnlNotice)
        Me.Mainte.Controls.Add(Me.nudContrast)
        Me.Mainte.Controls.Add(Me.lblContrast)
        Me.Mainte.Name = "Mainte"
        Me.Mainte.UseVisualStyleBackColor = True
        '
        'chkFF
        '
        resources.ApplyResources(Me.chkFF, "chkFF")
        Me.chkFF.Name = "chkFF"
        Me.chkFF.UseVisualStyleBackColor = True
        '
        'grpLeak
        '
        resources.ApplyResources(Me.grpLeak, "grpLeak")
        Me.grpLeak.Controls.Add(Me.rdoUO2)
        Me.grpLeak.Controls.Add(Me.rdoUO1)
        Me.grpLeak.Controls.Add(Me.rdoUO0)
        Me.grpLeak.Name = "grpLeak"
        Me.grpLeak.TabStop = False
        '
        'rdoUO2
        '
        resources.ApplyResources(Me.rdoUO2, "rdoUO2")
        Me.rdoUO2.Name = "rdoUO2"
        Me.rdoUO2.TabStop = True
        Me.rdoUO2.UseVisualStyleBackColor = True
        '
        'rdoUO1
        '
        resources.ApplyResources(Me.rdoUO1, "rdoUO1")
        Me.rdoUO1.Name = "rdoUO1"
        Me.rdoUO1.TabStop = True
        Me.rdoUO1.UseVisualStyleBackColor = True
        '
        'rdoUO0
        '
        resources.ApplyResources(Me.rdoUO0, "rdoUO0")
        Me.rdoUO0.Name = "rdoUO0"
        Me.rdoUO0.TabStop = True
        Me.rdoUO0.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Controls.Add(Me.chkWB2)
        Me.GroupBox10.Controls.Add(Me.chkWB1)
        Me.GroupBox10.Controls.Add(Me.chkWB0)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'chkWB2
        '
        resources.ApplyResources(Me.chkWB2, "chkWB2")
        Me.chkWB2.Name = "chkWB2"
        Me.chkWB2.UseVisualStyleBackColor = True
        '
        'chkWB1
        '
        resources.ApplyResources(Me.chkWB1, "chkWB1")
        Me.chkWB1.Name = "chkWB1"
        Me.chkWB1.UseVisualStyleBackColor = True
        '
        'chkWB0
        '
        resources.ApplyResources(Me.chkWB0, "chkWB0")
        Me.chkWB0.Name = "chkWB0"
        Me.chkWB0.UseVisualStyleBackColor = True
        '
        'grpBarhole
        '
        resources.ApplyResources(Me.grpBarhole, "grpBarhole")
        Me.grpBarhole.Controls.Add(Me.nudBarhole)
        Me.grpBarhole.Controls.Add(Me.Label10)
        Me.grpBarhole.Name = "grpBarhole"
        Me.grpBarhole.TabStop = False
        '
        'nudBarhole
        '
        resources.ApplyResources(Me.nudBarhole, "nudBarhole")
        Me.nudBarhole.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudBarhole.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudBarhole.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBarhole.Name = "nudBarhole"
        Me.nudBarhole.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'btnRestore
        '
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.UseVisualStyleBackColor = True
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
        'pnlNotice
        '
        resources.ApplyResources(Me.pnlNotice, "pnlNotice")
        Me.pnlNotice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNotice.Controls.Add(Me.GroupBox12)
        Me.pnlNotice.Controls.Add(Me.lvwNotice)
        Me.pnlNotice.Controls.Add(Me.GroupBox7)
        Me.pnlNotice.Controls.Add(Me.Panel2)
        Me.pnlNotice.Controls.Add(Me.chkNotice)
        Me.pnlNotice.Name = "pnlNotice"
        '
        'GroupBox12
        '
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Controls.Add(Me.chkCh7HiReset)
        Me.GroupBox12.Controls.Add(Me.chkCh6HiReset)
        Me.GroupBox12.Controls.Add(Me.chkCh5HiReset)
        Me.GroupBox12.Controls.Add(Me.chkCh4HiReset)
        Me.GroupBox12.Controls.Add(Me.chkCh3HiReset)
        Me.GroupBox12.Controls.Add(Me.chkCh2HiReset)
        Me.GroupBox12.Controls.Add(Me.dtpCh7Hi)
        Me.GroupBox12.Controls.Add(Me.chkCh1HiReset)
        Me.GroupBox12.Controls.Add(Me.dtpCh6Hi)
        Me.GroupBox12.Controls.Add(Me.dtpCh4Hi)
        Me.GroupBox12.Controls.Add(Me.Label29)
        Me.GroupBox12.Controls.Add(Me.dtpCh2Hi)
        Me.GroupBox12.Controls.Add(Me.Label28)
        Me.GroupBox12.Controls.Add(Me.Label30)
        Me.GroupBox12.Controls.Add(Me.Label32)
        Me.GroupBox12.Controls.Add(Me.Label35)
        Me.GroupBox12.Controls.Add(Me.dtpCh5Hi)
        Me.GroupBox12.Controls.Add(Me.Label36)
        Me.GroupBox12.Controls.Add(Me.dtpCh3Hi)
        Me.GroupBox12.Controls.Add(Me.Label42)
        Me.GroupBox12.Controls.Add(Me.Label38)
        Me.GroupBox12.Controls.Add(Me.Label37)
        Me.GroupBox12.Controls.Add(Me.dtpCh1Hi)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'chkCh7HiReset
        '
        resources.ApplyResources(Me.chkCh7HiReset, "chkCh7HiReset")
        Me.chkCh7HiReset.Name = "chkCh7HiReset"
        Me.chkCh7HiReset.UseVisualStyleBackColor = True
        '
        'chkCh6HiReset
        '
        resources.ApplyResources(Me.chkCh6HiReset, "chkCh6HiReset")
        Me.chkCh6HiReset.Name = "chkCh6HiReset"
        Me.chkCh6HiReset.UseVisualStyleBackColor = True
        '
        'chkCh5HiReset
        '
        resources.ApplyResources(Me.chkCh5HiReset, "chkCh5HiReset")
        Me.chkCh5HiReset.Name = "chkCh5HiReset"
        Me.chkCh5HiReset.UseVisualStyleBackColor = True
        '
        'chkCh4HiReset
        '
        resources.ApplyResources(Me.chkCh4HiReset, "chkCh4HiReset")
        Me.chkCh4HiReset.Name = "chkCh4HiReset"
        Me.chkCh4HiReset.UseVisualStyleBackColor = True
        '
        'chkCh3HiReset
        '
        resources.ApplyResources(Me.chkCh3HiReset, "chkCh3HiReset")
        Me.chkCh3HiReset.Name = "chkCh3HiReset"
        Me.chkCh3HiReset.UseVisualStyleBackColor = True
        '
        'chkCh2HiReset
        '
        resources.ApplyResources(Me.chkCh2HiReset, "chkCh2HiReset")
        Me.chkCh2HiReset.Name = "chkCh2HiReset"
        Me.chkCh2HiReset.UseVisualStyleBackColor = True
        '
        'dtpCh7Hi
        '
        resources.ApplyResources(Me.dtpCh7Hi, "dtpCh7Hi")
        Me.dtpCh7Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh7Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh7Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh7Hi.Name = "dtpCh7Hi"
        '
        'chkCh1HiReset
        '
        resources.ApplyResources(Me.chkCh1HiReset, "chkCh1HiReset")
        Me.chkCh1HiReset.Name = "chkCh1HiReset"
        Me.chkCh1HiReset.UseVisualStyleBackColor = True
        '
        'dtpCh6Hi
        '
        resources.ApplyResources(Me.dtpCh6Hi, "dtpCh6Hi")
        Me.dtpCh6Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh6Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh6Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh6Hi.Name = "dtpCh6Hi"
        '
        'dtpCh4Hi
        '
        resources.ApplyResources(Me.dtpCh4Hi, "dtpCh4Hi")
        Me.dtpCh4Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh4Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh4Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh4Hi.Name = "dtpCh4Hi"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'dtpCh2Hi
        '
        resources.ApplyResources(Me.dtpCh2Hi, "dtpCh2Hi")
        Me.dtpCh2Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh2Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh2Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh2Hi.Name = "dtpCh2Hi"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'dtpCh5Hi
        '
        resources.ApplyResources(Me.dtpCh5Hi, "dtpCh5Hi")
        Me.dtpCh5Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh5Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh5Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh5Hi.Name = "dtpCh5Hi"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'dtpCh3Hi
        '
        resources.ApplyResources(Me.dtpCh3Hi, "dtpCh3Hi")
        Me.dtpCh3Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh3Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh3Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh3Hi.Name = "dtpCh3Hi"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'dtpCh1Hi
        '
        resources.ApplyResources(Me.dtpCh1Hi, "dtpCh1Hi")
        Me.dtpCh1Hi.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCh1Hi.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCh1Hi.MinDate = New Date(2019, 1, 1, 0, 0, 0, 0)
        Me.dtpCh1Hi.Name = "dtpCh1Hi"
        '
        'lvwNotice
        '
        resources.ApplyResources(Me.lvwNotice, "lvwNotice")
        Me.lvwNotice.AutoArrange = False
        Me.lvwNotice.CheckBoxes = True
        Me.lvwNotice.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader16})
        Me.lvwNotice.FullRowSelect = True
        Me.lvwNotice.GridLines = True
        Me.lvwNotice.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwNotice.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwNotice.Items6"), System.Windows.Forms.ListViewItem)})
        Me.lvwNotice.Name = "lvwNotice"
        Me.lvwNotice.UseCompatibleStateImageBehavior = False
        Me.lvwNotice.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader16
        '
        resources.ApplyResources(Me.ColumnHeader16, "ColumnHeader16")
        '
        'GroupBox7
        '
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Controls.Add(Me.rdoNoticeLimitTypeDisable)
        Me.GroupBox7.Controls.Add(Me.rdoNoticeLimitTypeEnable)
        Me.GroupBox7.Controls.Add(Me.rdoNoticeLimitTypeNone)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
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
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.nudNoticeInterval)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Name = "Panel2"
        '
        'nudNoticeInterval
        '
        resources.ApplyResources(Me.nudNoticeInterval, "nudNoticeInterval")
        Me.nudNoticeInterval.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudNoticeInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoticeInterval.Name = "nudNoticeInterval"
        Me.nudNoticeInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'chkNotice
        '
        resources.ApplyResources(Me.chkNotice, "chkNotice")
        Me.chkNotice.Name = "chkNotice"
        '
        'nudContrast
        '
        resources.ApplyResources(Me.nudContrast, "nudContrast")
        Me.nudContrast.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudContrast.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudContrast.Name = "nudContrast"
        Me.nudContrast.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblContrast
        '
        resources.ApplyResources(Me.lblContrast, "lblContrast")
        Me.lblContrast.Name = "lblContrast"
        '
        'Factory
        '
        resources.ApplyResources(Me.Factory, "Factory")
        Me.Factory.Controls.Add(Me.grpNotice)
        Me.Factory.Controls.Add(Me.chkOP)
        Me.Factory.Controls.Add(Me.btnRestoreFactory)
        Me.Factory.Controls.Add(Me.chkSaveDefault)
        Me.Factory.Controls.Add(Me.chkAsAlarmDefault)
        Me.Factory.Controls.Add(Me.Label7)
        Me.Factory.Controls.Add(Me.Label5)
        Me.Factory.Controls.Add(Me.txtCOAirConc)
        Me.Factory.Controls.Add(Me.chkEN)
        Me.Factory.Controls.Add(Me.pnlCompare)
        Me.Factory.Controls.Add(Me.chkBLEfunction)
        Me.Factory.Controls.Add(Me.chkPasswordProtection)
        Me.Factory.Controls.Add(Me.grpNVI)
        Me.Factory.Controls.Add(Me.GroupBox13)
        Me.Factory.Controls.Add(Me.grpPump)
        Me.Factory.Controls.Add(Me.chkChinese)
        Me.Factory.Controls.Add(Me.chkBLEUseCentral)
        Me.Factory.Controls.Add(Me.btnClearLog)
        Me.Factory.Controls.Add(Me.btnDefault)
        Me.Factory.Controls.Add(Me.btnFalshCheck)
        Me.Factory.Controls.Add(Me.btnClearPower)
        Me.Factory.Controls.Add(Me.btnFRAM)
        Me.Factory.Controls.Add(Me.btnFlash)
        Me.Factory.Controls.Add(Me.txtSPENo)
        Me.Factory.Controls.Add(Me.lblHN)
        Me.Factory.Controls.Add(Me.lblSPENo)
        Me.Factory.Controls.Add(Me.cmbDestination)
        Me.Factory.Controls.Add(Me.Label23)
        Me.Factory.Controls.Add(Me.txtHN)
        Me.Factory.Name = "Factory"
        Me.Factory.UseVisualStyleBackColor = True
        '
        'grpNotice
        '
        resources.ApplyResources(Me.grpNotice, "grpNotice")
        Me.grpNotice.Controls.Add(Me.txtVibration)
        Me.grpNotice.Controls.Add(Me.btnEndNotice)
        Me.grpNotice.Controls.Add(Me.btnStartNotice)
        Me.grpNotice.Controls.Add(Me.chkVibration)
        Me.grpNotice.Controls.Add(Me.chkBuzzer)
        Me.grpNotice.Controls.Add(Me.chkLED)
        Me.grpNotice.Name = "grpNotice"
        Me.grpNotice.TabStop = False
        '
        'txtVibration
        '
        resources.ApplyResources(Me.txtVibration, "txtVibration")
        Me.txtVibration.Name = "txtVibration"
        '
        'btnEndNotice
        '
        resources.ApplyResources(Me.btnEndNotice, "btnEndNotice")
        Me.btnEndNotice.Name = "btnEndNotice"
        Me.btnEndNotice.UseVisualStyleBackColor = True
        '
        'btnStartNotice
        '
        resources.ApplyResources(Me.btnStartNotice, "btnStartNotice")
        Me.btnStartNotice.Name = "btnStartNotice"
        Me.btnStartNotice.UseVisualStyleBackColor = True
        '
        'chkVibration
        '
        resources.ApplyResources(Me.chkVibration, "chkVibration")
        Me.chkVibration.Name = "chkVibration"
        Me.chkVibration.UseVisualStyleBackColor = True
        '
        'chkBuzzer
        '
        resources.ApplyResources(Me.chkBuzzer, "chkBuzzer")
        Me.chkBuzzer.Name = "chkBuzzer"
        Me.chkBuzzer.UseVisualStyleBackColor = True
        '
        'chkLED
        '
        resources.ApplyResources(Me.chkLED, "chkLED")
        Me.chkLED.Name = "chkLED"
        Me.chkLED.UseVisualStyleBackColor = True
        '
        'chkOP
        '
        resources.ApplyResources(Me.chkOP, "chkOP")
        Me.chkOP.Name = "chkOP"
        Me.chkOP.UseVisualStyleBackColor = True
        '
        'btnRestoreFactory
        '
        resources.ApplyResources(Me.btnRestoreFactory, "btnRestoreFactory")
        Me.btnRestoreFactory.Name = "btnRestoreFactory"
        Me.btnRestoreFactory.UseVisualStyleBackColor = True
        '
        'chkSaveDefault
        '
        resources.ApplyResources(Me.chkSaveDefault, "chkSaveDefault")
        Me.chkSaveDefault.ForeColor = System.Drawing.Color.Red
        Me.chkSaveDefault.Name = "chkSaveDefault"
        '
        'chkAsAlarmDefault
        '
        resources.ApplyResources(Me.chkAsAlarmDefault, "chkAsAlarmDefault")
        Me.chkAsAlarmDefault.ForeColor = System.Drawing.Color.Red
        Me.chkAsAlarmDefault.Name = "chkAsAlarmDefault"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtCOAirConc
        '
        resources.ApplyResources(Me.txtCOAirConc, "txtCOAirConc")
        Me.txtCOAirConc.Name = "txtCOAirConc"
        '
        'chkEN
        '
        resources.ApplyResources(Me.chkEN, "chkEN")
        Me.chkEN.Name = "chkEN"
        Me.chkEN.UseVisualStyleBackColor = True
        '
        'pnlCompare
        '
        resources.ApplyResources(Me.pnlCompare, "pnlCompare")
        Me.pnlCompare.Controls.Add(Me.lvwComp)
        Me.pnlCompare.Controls.Add(Me.btnCompare)
        Me.pnlCompare.Name = "pnlCompare"
        '
        'lvwComp
        '
        resources.ApplyResources(Me.lvwComp, "lvwComp")
        Me.lvwComp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader67})
        Me.lvwComp.GridLines = True
        Me.lvwComp.Name = "lvwComp"
        Me.lvwComp.UseCompatibleStateImageBehavior = False
        Me.lvwComp.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader67
        '
        resources.ApplyResources(Me.ColumnHeader67, "ColumnHeader67")
        '
        'btnCompare
        '
        resources.ApplyResources(Me.btnCompare, "btnCompare")
        Me.btnCompare.Name = "btnCompare"
        Me.btnCompare.UseVisualStyleBackColor = True
        '
        'chkBLEfunction
        '
        resources.ApplyResources(Me.chkBLEfunction, "chkBLEfunction")
        Me.chkBLEfunction.Name = "chkBLEfunction"
        Me.chkBLEfunction.UseVisualStyleBackColor = True
        '
        'chkPasswordProtection
        '
        resources.ApplyResources(Me.chkPasswordProtection, "chkPasswordProtection")
        Me.chkPasswordProtection.Name = "chkPasswordProtection"
        '
        'grpNVI
        '
        resources.ApplyResources(Me.grpNVI, "grpNVI")
        Me.grpNVI.Controls.Add(Me.dgvNCI)
        Me.grpNVI.Name = "grpNVI"
        Me.grpNVI.TabStop = False
        '
        'dgvNCI
        '
        resources.ApplyResources(Me.dgvNCI, "dgvNCI")
        Me.dgvNCI.AllowUserToAddRows = False
        Me.dgvNCI.AllowUserToDeleteRows = False
        Me.dgvNCI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNCI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.ColumnHi})
        Me.dgvNCI.MultiSelect = False
        Me.dgvNCI.Name = "dgvNCI"
        Me.dgvNCI.ReadOnly = True
        Me.dgvNCI.RowHeadersVisible = False
        Me.dgvNCI.RowTemplate.Height = 21
        Me.dgvNCI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn3.Frozen = True
        resources.ApplyResources(Me.DataGridViewTextBoxColumn3, "DataGridViewTextBoxColumn3")
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'ColumnHi
        '
        Me.ColumnHi.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        resources.ApplyResources(Me.ColumnHi, "ColumnHi")
        Me.ColumnHi.Items.AddRange(New Object() {"OFF", "ON", "Download"})
        Me.ColumnHi.Name = "ColumnHi"
        Me.ColumnHi.ReadOnly = True
        Me.ColumnHi.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnHi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'GroupBox13
        '
        resources.ApplyResources(Me.GroupBox13, "GroupBox13")
        Me.GroupBox13.Controls.Add(Me.rdo8M)
        Me.GroupBox13.Controls.Add(Me.rdo1M)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabStop = False
        '
        'rdo8M
        '
        resources.ApplyResources(Me.rdo8M, "rdo8M")
        Me.rdo8M.Name = "rdo8M"
        Me.rdo8M.UseVisualStyleBackColor = True
        '
        'rdo1M
        '
        resources.ApplyResources(Me.rdo1M, "rdo1M")
        Me.rdo1M.Checked = True
        Me.rdo1M.Name = "rdo1M"
        Me.rdo1M.TabStop = True
        Me.rdo1M.UseVisualStyleBackColor = True
        '
        'grpPump
        '
        resources.ApplyResources(Me.grpPump, "grpPump")
        Me.grpPump.Controls.Add(Me.GroupBox6)
        Me.grpPump.Controls.Add(Me.GroupBox5)
        Me.grpPump.Controls.Add(Me.btnUpdatePump)
        Me.grpPump.Name = "grpPump"
        Me.grpPump.TabStop = False
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.rdoPumpOn)
        Me.GroupBox6.Controls.Add(Me.rdoPumpOff)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'rdoPumpOn
        '
        resources.ApplyResources(Me.rdoPumpOn, "rdoPumpOn")
        Me.rdoPumpOn.Name = "rdoPumpOn"
        Me.rdoPumpOn.TabStop = True
        Me.rdoPumpOn.UseVisualStyleBackColor = True
        '
        'rdoPumpOff
        '
        resources.ApplyResources(Me.rdoPumpOff, "rdoPumpOff")
        Me.rdoPumpOff.Name = "rdoPumpOff"
        Me.rdoPumpOff.TabStop = True
        Me.rdoPumpOff.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.rdoPump1)
        Me.GroupBox5.Controls.Add(Me.rdoPump0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'rdoPump1
        '
        resources.ApplyResources(Me.rdoPump1, "rdoPump1")
        Me.rdoPump1.Name = "rdoPump1"
        Me.rdoPump1.TabStop = True
        Me.rdoPump1.UseVisualStyleBackColor = True
        '
        'rdoPump0
        '
        resources.ApplyResources(Me.rdoPump0, "rdoPump0")
        Me.rdoPump0.Name = "rdoPump0"
        Me.rdoPump0.TabStop = True
        Me.rdoPump0.UseVisualStyleBackColor = True
        '
        'btnUpdatePump
        '
        resources.ApplyResources(Me.btnUpdatePump, "btnUpdatePump")
        Me.btnUpdatePump.Name = "btnUpdatePump"
        Me.btnUpdatePump.UseVisualStyleBackColor = True
        '
        'chkChinese
        '
        resources.ApplyResources(Me.chkChinese, "chkChinese")
        Me.chkChinese.Name = "chkChinese"
        Me.chkChinese.UseVisualStyleBackColor = True
        '
        'chkBLEUseCentral
        '
        resources.ApplyResources(Me.chkBLEUseCentral, "chkBLEUseCentral")
        Me.chkBLEUseCentral.Name = "chkBLEUseCentral"
        Me.chkBLEUseCentral.UseVisualStyleBackColor = True
        '
        'btnClearLog
        '
        resources.ApplyResources(Me.btnClearLog, "btnClearLog")
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        resources.ApplyResources(Me.btnDefault, "btnDefault")
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'btnFalshCheck
        '
        resources.ApplyResources(Me.btnFalshCheck, "btnFalshCheck")
        Me.btnFalshCheck.Name = "btnFalshCheck"
        Me.btnFalshCheck.UseVisualStyleBackColor = True
        '
        'btnClearPower
        '
        resources.ApplyResources(Me.btnClearPower, "btnClearPower")
        Me.btnClearPower.Name = "btnClearPower"
        Me.btnClearPower.UseVisualStyleBackColor = True
        '
        'btnFRAM
        '
        resources.ApplyResources(Me.btnFRAM, "btnFRAM")
        Me.btnFRAM.Name = "btnFRAM"
        Me.btnFRAM.UseVisualStyleBackColor = True
        '
        'btnFlash
        '
        resources.ApplyResources(Me.btnFlash, "btnFlash")
        Me.btnFlash.Name = "btnFlash"
        Me.btnFlash.UseVisualStyleBackColor = True
        '
        'txtSPENo
        '
        resources.ApplyResources(Me.txtSPENo, "txtSPENo")
        Me.txtSPENo.Name = "txtSPENo"
        '
        'lblHN
        '
        resources.ApplyResources(Me.lblHN, "lblHN")
        Me.lblHN.Name = "lblHN"
        '
        'lblSPENo
        '
        resources.ApplyResources(Me.lblSPENo, "lblSPENo")
        Me.lblSPENo.Name = "lblSPENo"
        '
        'cmbDestination
        '
        resources.ApplyResources(Me.cmbDestination, "cmbDestination")
        Me.cmbDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDestination.FormattingEnabled = True
        Me.cmbDestination.Items.AddRange(New Object() {resources.GetString("cmbDestination.Items"), resources.GetString("cmbDestination.Items1")})
        Me.cmbDestination.Name = "cmbDestination"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'txtHN
        '
        resources.ApplyResources(Me.txtHN, "txtHN")
        Me.txtHN.Name = "txtHN"
        Me.txtHN.TabStop = False
        '
        'Factory_2
        '
        resources.ApplyResources(Me.Factory_2, "Factory_2")
        Me.Factory_2.Controls.Add(Me.grpAD)
        Me.Factory_2.Controls.Add(Me.grpRadio)
        Me.Factory_2.Name = "Factory_2"
        Me.Factory_2.UseVisualStyleBackColor = True
        '
        'grpAD
        '
        resources.ApplyResources(Me.grpAD, "grpAD")
        Me.grpAD.Controls.Add(Me.lvwH2)
        Me.grpAD.Controls.Add(Me.lvwHA)
        Me.grpAD.Controls.Add(Me.chkH2)
        Me.grpAD.Controls.Add(Me.chkHA)
        Me.grpAD.Controls.Add(Me.btnH2)
        Me.grpAD.Controls.Add(Me.btnHA)
        Me.grpAD.Name = "grpAD"
        Me.grpAD.TabStop = False
        '
        'lvwH2
        '
        resources.ApplyResources(Me.lvwH2, "lvwH2")
        Me.lvwH2.AutoArrange = False
        Me.lvwH2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvwH2.FullRowSelect = True
        Me.lvwH2.GridLines = True
        Me.lvwH2.Name = "lvwH2"
        Me.lvwH2.UseCompatibleStateImageBehavior = False
        Me.lvwH2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'lvwHA
        '
        resources.ApplyResources(Me.lvwHA, "lvwHA")
        Me.lvwHA.AutoArrange = False
        Me.lvwHA.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwHA.FullRowSelect = True
        Me.lvwHA.GridLines = True
        Me.lvwHA.Name = "lvwHA"
        Me.lvwHA.UseCompatibleStateImageBehavior = False
        Me.lvwHA.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'chkH2
        '
        resources.ApplyResources(Me.chkH2, "chkH2")
        Me.chkH2.Name = "chkH2"
        Me.chkH2.UseVisualStyleBackColor = True
        '
        'chkHA
        '
        resources.ApplyResources(Me.chkHA, "chkHA")
        Me.chkHA.Name = "chkHA"
        Me.chkHA.UseVisualStyleBackColor = True
        '
        'btnH2
        '
        resources.ApplyResources(Me.btnH2, "btnH2")
        Me.btnH2.Name = "btnH2"
        Me.btnH2.UseVisualStyleBackColor = True
        '
        'btnHA
        '
        resources.ApplyResources(Me.btnHA, "btnHA")
        Me.btnHA.Name = "btnHA"
        Me.btnHA.UseVisualStyleBackColor = True
        '
        'grpRadio
        '
        resources.ApplyResources(Me.grpRadio, "grpRadio")
        Me.grpRadio.Controls.Add(Me.lvwRadioIcon)
        Me.grpRadio.Controls.Add(Me.dgvRadioString)
        Me.grpRadio.Name = "grpRadio"
        Me.grpRadio.TabStop = False
        '
        'lvwRadioIcon
        '
        resources.ApplyResources(Me.lvwRadioIcon, "lvwRadioIcon")
        Me.lvwRadioIcon.CheckBoxes = True
        Me.lvwRadioIcon.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.lvwRadioIcon.FullRowSelect = True
        Me.lvwRadioIcon.GridLines = True
        Me.lvwRadioIcon.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwRadioIcon.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRadioIcon.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRadioIcon.Items2"), System.Windows.Forms.ListViewItem)})
        Me.lvwRadioIcon.Name = "lvwRadioIcon"
        Me.lvwRadioIcon.UseCompatibleStateImageBehavior = False
        Me.lvwRadioIcon.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'dgvRadioString
        '
        resources.ApplyResources(Me.dgvRadioString, "dgvRadioString")
        Me.dgvRadioString.AllowUserToAddRows = False
        Me.dgvRadioString.AllowUserToDeleteRows = False
        Me.dgvRadioString.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRadioString.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.dgvRadioString.MultiSelect = False
        Me.dgvRadioString.Name = "dgvRadioString"
        Me.dgvRadioString.RowHeadersVisible = False
        Me.dgvRadioString.RowTemplate.Height = 21
        Me.dgvRadioString.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn5.Frozen = True
        resources.ApplyResources(Me.DataGridViewTextBoxColumn5, "DataGridViewTextBoxColumn5")
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewTextBoxColumn6
        '
        resources.ApplyResources(Me.DataGridViewTextBoxColumn6, "DataGridViewTextBoxColumn6")
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'Factory_3
        '
        resources.ApplyResources(Me.Factory_3, "Factory_3")
        Me.Factory_3.Controls.Add(Me.btnNextNo)
        Me.Factory_3.Controls.Add(Me.grpAccelerometer)
        Me.Factory_3.Controls.Add(Me.chkCopySerialNo)
        Me.Factory_3.Controls.Add(Me.pnlBLEtest)
        Me.Factory_3.Controls.Add(Me.chkNoticeAll)
        Me.Factory_3.Name = "Factory_3"
        Me.Factory_3.UseVisualStyleBackColor = True
        '
        'btnNextNo
        '
        resources.ApplyResources(Me.btnNextNo, "btnNextNo")
        Me.btnNextNo.Name = "btnNextNo"
        Me.btnNextNo.UseVisualStyleBackColor = True
        '
        'grpAccelerometer
        '
        resources.ApplyResources(Me.grpAccelerometer, "grpAccelerometer")
        Me.grpAccelerometer.Controls.Add(Me.lvwAccelerometer)
        Me.grpAccelerometer.Controls.Add(Me.chkHA_)
        Me.grpAccelerometer.Controls.Add(Me.btnHA_)
        Me.grpAccelerometer.Name = "grpAccelerometer"
        Me.grpAccelerometer.TabStop = False
        '
        'lvwAccelerometer
        '
        resources.ApplyResources(Me.lvwAccelerometer, "lvwAccelerometer")
        Me.lvwAccelerometer.AutoArrange = False
        Me.lvwAccelerometer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader18, Me.ColumnHeader19})
        Me.lvwAccelerometer.FullRowSelect = True
        Me.lvwAccelerometer.GridLines = True
        Me.lvwAccelerometer.Name = "lvwAccelerometer"
        Me.lvwAccelerometer.UseCompatibleStateImageBehavior = False
        Me.lvwAccelerometer.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader18
        '
        resources.ApplyResources(Me.ColumnHeader18, "ColumnHeader18")
        '
        'ColumnHeader19
        '
        resources.ApplyResources(Me.ColumnHeader19, "ColumnHeader19")
        '
        'chkHA_
        '
        resources.ApplyResources(Me.chkHA_, "chkHA_")
        Me.chkHA_.Name = "chkHA_"
        Me.chkHA_.UseVisualStyleBackColor = True
        '
        'btnHA_
        '
        resources.ApplyResources(Me.btnHA_, "btnHA_")
        Me.btnHA_.Name = "btnHA_"
        Me.btnHA_.UseVisualStyleBackColor = True
        '
        'chkCopySerialNo
        '
        resources.ApplyResources(Me.chkCopySerialNo, "chkCopySerialNo")
        Me.chkCopySerialNo.Name = "chkCopySerialNo"
        Me.chkCopySerialNo.UseVisualStyleBackColor = True
        '
        'pnlBLEtest
        '
        resources.ApplyResources(Me.pnlBLEtest, "pnlBLEtest")
        Me.pnlBLEtest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBLEtest.Controls.Add(Me.btnBLEStop)
        Me.pnlBLEtest.Controls.Add(Me.btnBLEStart)
        Me.pnlBLEtest.Controls.Add(Me.Label8)
        Me.pnlBLEtest.Name = "pnlBLEtest"
        '
        'btnBLEStop
        '
        resources.ApplyResources(Me.btnBLEStop, "btnBLEStop")
        Me.btnBLEStop.Name = "btnBLEStop"
        Me.btnBLEStop.UseVisualStyleBackColor = True
        '
        'btnBLEStart
        '
        resources.ApplyResources(Me.btnBLEStart, "btnBLEStart")
        Me.btnBLEStart.Name = "btnBLEStart"
        Me.btnBLEStart.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'chkNoticeAll
        '
        resources.ApplyResources(Me.chkNoticeAll, "chkNoticeAll")
        Me.chkNoticeAll.Name = "chkNoticeAll"
        Me.chkNoticeAll.UseVisualStyleBackColor = True
        '
        'DispMode
        '
        resources.ApplyResources(Me.DispMode, "DispMode")
        Me.DispMode.Controls.Add(Me.chkPeakBar)
        Me.DispMode.Controls.Add(Me.grpLCDInversion)
        Me.DispMode.Controls.Add(Me.lvwDmode)
        Me.DispMode.Controls.Add(Me.Label12)
        Me.DispMode.Controls.Add(Me.cmbHcAlt)
        Me.DispMode.Controls.Add(Me.grpBuzzer)
        Me.DispMode.Controls.Add(Me.chkLCDBackground)
        Me.DispMode.Name = "DispMode"
        Me.DispMode.UseVisualStyleBackColor = True
        '
        'chkPeakBar
        '
        resources.ApplyResources(Me.chkPeakBar, "chkPeakBar")
        Me.chkPeakBar.Name = "chkPeakBar"
        Me.chkPeakBar.UseVisualStyleBackColor = True
        '
        'grpLCDInversion
        '
        resources.ApplyResources(Me.grpLCDInversion, "grpLCDInversion")
        Me.grpLCDInversion.Controls.Add(Me.rdoOn)
        Me.grpLCDInversion.Controls.Add(Me.rdoOff)
        Me.grpLCDInversion.Controls.Add(Me.rdoAuto)
        Me.grpLCDInversion.Name = "grpLCDInversion"
        Me.grpLCDInversion.TabStop = False
        '
        'rdoOn
        '
        resources.ApplyResources(Me.rdoOn, "rdoOn")
        Me.rdoOn.Name = "rdoOn"
        Me.rdoOn.TabStop = True
        Me.rdoOn.UseVisualStyleBackColor = True
        '
        'rdoOff
        '
        resources.ApplyResources(Me.rdoOff, "rdoOff")
        Me.rdoOff.Name = "rdoOff"
        Me.rdoOff.TabStop = True
        Me.rdoOff.UseVisualStyleBackColor = True
        '
        'rdoAuto
        '
        resources.ApplyResources(Me.rdoAuto, "rdoAuto")
        Me.rdoAuto.Name = "rdoAuto"
        Me.rdoAuto.TabStop = True
        Me.rdoAuto.UseVisualStyleBackColor = True
        '
        'lvwDmode
        '
        resources.ApplyResources(Me.lvwDmode, "lvwDmode")
        Me.lvwDmode.AutoArrange = False
        Me.lvwDmode.CheckBoxes = True
        Me.lvwDmode.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.lvwDmode.FullRowSelect = True
        Me.lvwDmode.GridLines = True
        Me.lvwDmode.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwDmode.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items6"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items7"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items8"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items9"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items10"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items11"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items12"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items13"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items14"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items15"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items16"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items17"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items18"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items19"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwDmode.Items20"), System.Windows.Forms.ListViewItem)})
        Me.lvwDmode.Name = "lvwDmode"
        Me.lvwDmode.UseCompatibleStateImageBehavior = False
        Me.lvwDmode.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        resources.ApplyResources(Me.ColumnHeader7, "ColumnHeader7")
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'cmbHcAlt
        '
        resources.ApplyResources(Me.cmbHcAlt, "cmbHcAlt")
        Me.cmbHcAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHcAlt.FormattingEnabled = True
        Me.cmbHcAlt.Name = "cmbHcAlt"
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
        'chkLCDBackground
        '
        resources.ApplyResources(Me.chkLCDBackground, "chkLCDBackground")
        Me.chkLCDBackground.Name = "chkLCDBackground"
        '
        'GasSelect
        '
        resources.ApplyResources(Me.GasSelect, "GasSelect")
        Me.GasSelect.Controls.Add(Me.GroupBox3)
        Me.GasSelect.Controls.Add(Me.cmbLEL)
        Me.GasSelect.Controls.Add(Me.Label43)
        Me.GasSelect.Controls.Add(Me.chkU7)
        Me.GasSelect.Controls.Add(Me.grpGasComb)
        Me.GasSelect.Name = "GasSelect"
        Me.GasSelect.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.chkPJ)
        Me.GroupBox3.Controls.Add(Me.dgvPK)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'chkPJ
        '
        resources.ApplyResources(Me.chkPJ, "chkPJ")
        Me.chkPJ.Name = "chkPJ"
        Me.chkPJ.UseVisualStyleBackColor = True
        '
        'dgvPK
        '
        resources.ApplyResources(Me.dgvPK, "dgvPK")
        Me.dgvPK.AllowUserToAddRows = False
        Me.dgvPK.AllowUserToDeleteRows = False
        Me.dgvPK.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPK.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewComboBoxColumn1})
        Me.dgvPK.MultiSelect = False
        Me.dgvPK.Name = "dgvPK"
        Me.dgvPK.ReadOnly = True
        Me.dgvPK.RowHeadersVisible = False
        Me.dgvPK.RowTemplate.Height = 21
        Me.dgvPK.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn4.Frozen = True
        resources.ApplyResources(Me.DataGridViewTextBoxColumn4, "DataGridViewTextBoxColumn4")
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        resources.ApplyResources(Me.DataGridViewComboBoxColumn1, "DataGridViewComboBoxColumn1")
        Me.DataGridViewComboBoxColumn1.Items.AddRange(New Object() {"OFF", "ON", "Download"})
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.ReadOnly = True
        Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewComboBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'cmbLEL
        '
        resources.ApplyResources(Me.cmbLEL, "cmbLEL")
        Me.cmbLEL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLEL.FormattingEnabled = True
        Me.cmbLEL.Items.AddRange(New Object() {resources.GetString("cmbLEL.Items"), resources.GetString("cmbLEL.Items1"), resources.GetString("cmbLEL.Items2")})
        Me.cmbLEL.Name = "cmbLEL"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'chkU7
        '
        resources.ApplyResources(Me.chkU7, "chkU7")
        Me.chkU7.Name = "chkU7"
        Me.chkU7.UseVisualStyleBackColor = True
        '
        'grpGasComb
        '
        resources.ApplyResources(Me.grpGasComb, "grpGasComb")
        Me.grpGasComb.Controls.Add(Me.Label48)
        Me.grpGasComb.Controls.Add(Me.Label44)
        Me.grpGasComb.Controls.Add(Me.Label41)
        Me.grpGasComb.Controls.Add(Me.Label40)
        Me.grpGasComb.Controls.Add(Me.Label26)
        Me.grpGasComb.Controls.Add(Me.Label24)
        Me.grpGasComb.Controls.Add(Me.Label22)
        Me.grpGasComb.Controls.Add(Me.btnChangeGas)
        Me.grpGasComb.Controls.Add(Me.cmbLK6)
        Me.grpGasComb.Controls.Add(Me.cmbLK5)
        Me.grpGasComb.Controls.Add(Me.cmbLK4)
        Me.grpGasComb.Controls.Add(Me.cmbLK3)
        Me.grpGasComb.Controls.Add(Me.cmbLK2)
        Me.grpGasComb.Controls.Add(Me.cmbLK1)
        Me.grpGasComb.Controls.Add(Me.cmbLK0)
        Me.grpGasComb.Name = "grpGasComb"
        Me.grpGasComb.TabStop = False
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'btnChangeGas
        '
        resources.ApplyResources(Me.btnChangeGas, "btnChangeGas")
        Me.btnChangeGas.Name = "btnChangeGas"
        Me.btnChangeGas.UseVisualStyleBackColor = True
        '
        'cmbLK6
        '
        resources.ApplyResources(Me.cmbLK6, "cmbLK6")
        Me.cmbLK6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK6.FormattingEnabled = True
        Me.cmbLK6.Name = "cmbLK6"
        '
        'cmbLK5
        '
        resources.ApplyResources(Me.cmbLK5, "cmbLK5")
        Me.cmbLK5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK5.FormattingEnabled = True
        Me.cmbLK5.Name = "cmbLK5"
        '
        'cmbLK4
        '
        resources.ApplyResources(Me.cmbLK4, "cmbLK4")
        Me.cmbLK4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK4.FormattingEnabled = True
        Me.cmbLK4.Name = "cmbLK4"
        '
        'cmbLK3
        '
        resources.ApplyResources(Me.cmbLK3, "cmbLK3")
        Me.cmbLK3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK3.FormattingEnabled = True
        Me.cmbLK3.Name = "cmbLK3"
        '
        'cmbLK2
        '
        resources.ApplyResources(Me.cmbLK2, "cmbLK2")
        Me.cmbLK2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK2.FormattingEnabled = True
        Me.cmbLK2.Name = "cmbLK2"
        '
        'cmbLK1
        '
        resources.ApplyResources(Me.cmbLK1, "cmbLK1")
        Me.cmbLK1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK1.FormattingEnabled = True
        Me.cmbLK1.Name = "cmbLK1"
        '
        'cmbLK0
        '
        resources.ApplyResources(Me.cmbLK0, "cmbLK0")
        Me.cmbLK0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLK0.FormattingEnabled = True
        Me.cmbLK0.Name = "cmbLK0"
        '
        'pnlParameterSetting1
        '
        resources.ApplyResources(Me.pnlParameterSetting1, "pnlParameterSetting1")
        Me.pnlParameterSetting1.Controls.Add(Me.pnlStationUser)
        Me.pnlParameterSetting1.Controls.Add(Me.btnNextIN)
        Me.pnlParameterSetting1.Controls.Add(Me.nudSamInterval)
        Me.pnlParameterSetting1.Controls.Add(Me.Label11)
        Me.pnlParameterSetting1.Controls.Add(Me.Label14)
        Me.pnlParameterSetting1.Controls.Add(Me.cmbDateFormat)
        Me.pnlParameterSetting1.Controls.Add(Me.txtSerialNo)
        Me.pnlParameterSetting1.Controls.Add(Me.lblDateFormat)
        Me.pnlParameterSetting1.Name = "pnlParameterSetting1"
        '
        'pnlStationUser
        '
        resources.ApplyResources(Me.pnlStationUser, "pnlStationUser")
        Me.pnlStationUser.Controls.Add(Me.cmbStationID)
        Me.pnlStationUser.Controls.Add(Me.cmbUserID)
        Me.pnlStationUser.Controls.Add(Me.Label6)
        Me.pnlStationUser.Controls.Add(Me.Label15)
        Me.pnlStationUser.Name = "pnlStationUser"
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
        'btnNextIN
        '
        resources.ApplyResources(Me.btnNextIN, "btnNextIN")
        Me.btnNextIN.Name = "btnNextIN"
        Me.btnNextIN.UseVisualStyleBackColor = True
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
        Me.Label11.Name = "Label11"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'cmbDateFormat
        '
        resources.ApplyResources(Me.cmbDateFormat, "cmbDateFormat")
        Me.cmbDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateFormat.FormattingEnabled = True
        Me.cmbDateFormat.Items.AddRange(New Object() {resources.GetString("cmbDateFormat.Items"), resources.GetString("cmbDateFormat.Items1"), resources.GetString("cmbDateFormat.Items2")})
        Me.cmbDateFormat.Name = "cmbDateFormat"
        '
        'txtSerialNo
        '
        resources.ApplyResources(Me.txtSerialNo, "txtSerialNo")
        Me.txtSerialNo.Name = "txtSerialNo"
        '
        'lblDateFormat
        '
        resources.ApplyResources(Me.lblDateFormat, "lblDateFormat")
        Me.lblDateFormat.Name = "lblDateFormat"
        '
        'tpgSensorSetting
        '
        resources.ApplyResources(Me.tpgSensorSetting, "tpgSensorSetting")
        Me.tpgSensorSetting.Controls.Add(Me.btnResetAlarm)
        Me.tpgSensorSetting.Controls.Add(Me.tabHC)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl6)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl5)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl4)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl3)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl2)
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        Me.tpgSensorSetting.UseVisualStyleBackColor = True
        '
        'btnResetAlarm
        '
        resources.ApplyResources(Me.btnResetAlarm, "btnResetAlarm")
        Me.btnResetAlarm.Name = "btnResetAlarm"
        Me.btnResetAlarm.UseVisualStyleBackColor = True
        '
        'tabHC
        '
        resources.ApplyResources(Me.tabHC, "tabHC")
        Me.tabHC.Controls.Add(Me.tabCH1)
        Me.tabHC.Controls.Add(Me.tabCH7)
        Me.tabHC.Multiline = True
        Me.tabHC.Name = "tabHC"
        Me.tabHC.SelectedIndex = 0
        '
        'tabCH1
        '
        resources.ApplyResources(Me.tabCH1, "tabCH1")
        Me.tabCH1.Controls.Add(Me.ChControl1)
        Me.tabCH1.Name = "tabCH1"
        Me.tabCH1.UseVisualStyleBackColor = True
        '
        'tabCH7
        '
        resources.ApplyResources(Me.tabCH7, "tabCH7")
        Me.tabCH7.Controls.Add(Me.ChControl7)
        Me.tabCH7.Name = "tabCH7"
        Me.tabCH7.UseVisualStyleBackColor = True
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
        resources.ApplyResources(Me.dgvStation, "dgvStation")
        Me.dgvStation.AllowUserToAddRows = False
        Me.dgvStation.AllowUserToDeleteRows = False
        Me.dgvStation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Station})
        Me.dgvStation.MultiSelect = False
        Me.dgvStation.Name = "dgvStation"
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
        '
        'Station
        '
        resources.ApplyResources(Me.Station, "Station")
        Me.Station.Name = "Station"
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
        resources.ApplyResources(Me.dgvUser, "dgvUser")
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUser.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvUser.MultiSelect = False
        Me.dgvUser.Name = "dgvUser"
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
        '
        'DataGridViewTextBoxColumn2
        '
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'tpgSensorState
        '
        resources.ApplyResources(Me.tpgSensorState, "tpgSensorState")
        Me.tpgSensorState.Controls.Add(Me.PnlCalCmd)
        Me.tpgSensorState.Controls.Add(Me.tabSOBO)
        Me.tpgSensorState.Controls.Add(Me.Label47)
        Me.tpgSensorState.Controls.Add(Me.Label46)
        Me.tpgSensorState.Controls.Add(Me.Label45)
        Me.tpgSensorState.Controls.Add(Me.txtVolt)
        Me.tpgSensorState.Controls.Add(Me.txtBatterySts)
        Me.tpgSensorState.Controls.Add(Me.chkDH)
        Me.tpgSensorState.Controls.Add(Me.btnDH)
        Me.tpgSensorState.Controls.Add(Me.lvwBodyStatus)
        Me.tpgSensorState.Controls.Add(Me.lvwCH7)
        Me.tpgSensorState.Controls.Add(Me.lvwCH6)
        Me.tpgSensorState.Controls.Add(Me.lvwCH5)
        Me.tpgSensorState.Controls.Add(Me.lvwCH4)
        Me.tpgSensorState.Controls.Add(Me.lvwCH3)
        Me.tpgSensorState.Controls.Add(Me.lvwCH2)
        Me.tpgSensorState.Controls.Add(Me.lvwCH1)
        Me.tpgSensorState.Name = "tpgSensorState"
        Me.tpgSensorState.UseVisualStyleBackColor = True
        '
        'PnlCalCmd
        '
        resources.ApplyResources(Me.PnlCalCmd, "PnlCalCmd")
        Me.PnlCalCmd.Controls.Add(Me.grpSpan)
        Me.PnlCalCmd.Controls.Add(Me.txtAir)
        Me.PnlCalCmd.Controls.Add(Me.btnAir)
        Me.PnlCalCmd.Controls.Add(Me.txtCO2Zero)
        Me.PnlCalCmd.Controls.Add(Me.btnCO2Zero)
        Me.PnlCalCmd.Controls.Add(Me.pnlH2cal)
        Me.PnlCalCmd.Name = "PnlCalCmd"
        '
        'grpSpan
        '
        resources.ApplyResources(Me.grpSpan, "grpSpan")
        Me.grpSpan.Controls.Add(Me.nudThreshold)
        Me.grpSpan.Controls.Add(Me.chkSpan7)
        Me.grpSpan.Controls.Add(Me.chkSpan6)
        Me.grpSpan.Controls.Add(Me.Label53)
        Me.grpSpan.Controls.Add(Me.chkSpan5)
        Me.grpSpan.Controls.Add(Me.chkSpan4)
        Me.grpSpan.Controls.Add(Me.chkSpan3)
        Me.grpSpan.Controls.Add(Me.chkSpan2)
        Me.grpSpan.Controls.Add(Me.chkSpan1)
        Me.grpSpan.Controls.Add(Me.txtBump)
        Me.grpSpan.Controls.Add(Me.txtSpan)
        Me.grpSpan.Controls.Add(Me.cmbCylinderG)
        Me.grpSpan.Controls.Add(Me.btnSpan)
        Me.grpSpan.Controls.Add(Me.btnBump)
        Me.grpSpan.Name = "grpSpan"
        Me.grpSpan.TabStop = False
        '
        'nudThreshold
        '
        resources.ApplyResources(Me.nudThreshold, "nudThreshold")
        Me.nudThreshold.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudThreshold.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudThreshold.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudThreshold.Name = "nudThreshold"
        Me.nudThreshold.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkSpan7
        '
        resources.ApplyResources(Me.chkSpan7, "chkSpan7")
        Me.chkSpan7.Name = "chkSpan7"
        Me.chkSpan7.UseVisualStyleBackColor = True
        '
        'chkSpan6
        '
        resources.ApplyResources(Me.chkSpan6, "chkSpan6")
        Me.chkSpan6.Name = "chkSpan6"
        Me.chkSpan6.UseVisualStyleBackColor = True
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'chkSpan5
        '
        resources.ApplyResources(Me.chkSpan5, "chkSpan5")
        Me.chkSpan5.Name = "chkSpan5"
        Me.chkSpan5.UseVisualStyleBackColor = True
        '
        'chkSpan4
        '
        resources.ApplyResources(Me.chkSpan4, "chkSpan4")
        Me.chkSpan4.Name = "chkSpan4"
        Me.chkSpan4.UseVisualStyleBackColor = True
        '
        'chkSpan3
        '
        resources.ApplyResources(Me.chkSpan3, "chkSpan3")
        Me.chkSpan3.Name = "chkSpan3"
        Me.chkSpan3.UseVisualStyleBackColor = True
        '
        'chkSpan2
        '
        resources.ApplyResources(Me.chkSpan2, "chkSpan2")
        Me.chkSpan2.Name = "chkSpan2"
        Me.chkSpan2.UseVisualStyleBackColor = True
        '
        'chkSpan1
        '
        resources.ApplyResources(Me.chkSpan1, "chkSpan1")
        Me.chkSpan1.Name = "chkSpan1"
        Me.chkSpan1.UseVisualStyleBackColor = True
        '
        'txtBump
        '
        resources.ApplyResources(Me.txtBump, "txtBump")
        Me.txtBump.Name = "txtBump"
        Me.txtBump.ReadOnly = True
        '
        'txtSpan
        '
        resources.ApplyResources(Me.txtSpan, "txtSpan")
        Me.txtSpan.Name = "txtSpan"
        Me.txtSpan.ReadOnly = True
        '
        'cmbCylinderG
        '
        resources.ApplyResources(Me.cmbCylinderG, "cmbCylinderG")
        Me.cmbCylinderG.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCylinderG.FormattingEnabled = True
        Me.cmbCylinderG.Name = "cmbCylinderG"
        '
        'btnSpan
        '
        resources.ApplyResources(Me.btnSpan, "btnSpan")
        Me.btnSpan.Name = "btnSpan"
        Me.btnSpan.UseVisualStyleBackColor = True
        '
        'btnBump
        '
        resources.ApplyResources(Me.btnBump, "btnBump")
        Me.btnBump.Name = "btnBump"
        Me.btnBump.UseVisualStyleBackColor = True
        '
        'txtAir
        '
        resources.ApplyResources(Me.txtAir, "txtAir")
        Me.txtAir.Name = "txtAir"
        Me.txtAir.ReadOnly = True
        '
        'btnAir
        '
        resources.ApplyResources(Me.btnAir, "btnAir")
        Me.btnAir.Name = "btnAir"
        Me.btnAir.UseVisualStyleBackColor = True
        '
        'txtCO2Zero
        '
        resources.ApplyResources(Me.txtCO2Zero, "txtCO2Zero")
        Me.txtCO2Zero.Name = "txtCO2Zero"
        Me.txtCO2Zero.ReadOnly = True
        '
        'btnCO2Zero
        '
        resources.ApplyResources(Me.btnCO2Zero, "btnCO2Zero")
        Me.btnCO2Zero.Name = "btnCO2Zero"
        Me.btnCO2Zero.Tag = "u"
        Me.btnCO2Zero.UseVisualStyleBackColor = True
        '
        'pnlH2cal
        '
        resources.ApplyResources(Me.pnlH2cal, "pnlH2cal")
        Me.pnlH2cal.Controls.Add(Me.Label52)
        Me.pnlH2cal.Controls.Add(Me.btnH2Adjust)
        Me.pnlH2cal.Controls.Add(Me.txtH2conc)
        Me.pnlH2cal.Controls.Add(Me.txtH2calibration)
        Me.pnlH2cal.Name = "pnlH2cal"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'btnH2Adjust
        '
        resources.ApplyResources(Me.btnH2Adjust, "btnH2Adjust")
        Me.btnH2Adjust.Name = "btnH2Adjust"
        Me.btnH2Adjust.UseVisualStyleBackColor = True
        '
        'txtH2conc
        '
        resources.ApplyResources(Me.txtH2conc, "txtH2conc")
        Me.txtH2conc.Name = "txtH2conc"
        '
        'txtH2calibration
        '
        resources.ApplyResources(Me.txtH2calibration, "txtH2calibration")
        Me.txtH2calibration.Name = "txtH2calibration"
        Me.txtH2calibration.ReadOnly = True
        '
        'tabSOBO
        '
        resources.ApplyResources(Me.tabSOBO, "tabSOBO")
        Me.tabSOBO.Controls.Add(Me.TabPage1)
        Me.tabSOBO.Controls.Add(Me.TabPage2)
        Me.tabSOBO.Name = "tabSOBO"
        Me.tabSOBO.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Controls.Add(Me.lvwSO1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvwSO1
        '
        resources.ApplyResources(Me.lvwSO1, "lvwSO1")
        Me.lvwSO1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
        Me.lvwSO1.GridLines = True
        Me.lvwSO1.Name = "lvwSO1"
        Me.lvwSO1.UseCompatibleStateImageBehavior = False
        Me.lvwSO1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        resources.ApplyResources(Me.ColumnHeader8, "ColumnHeader8")
        '
        'ColumnHeader9
        '
        resources.ApplyResources(Me.ColumnHeader9, "ColumnHeader9")
        '
        'ColumnHeader10
        '
        resources.ApplyResources(Me.ColumnHeader10, "ColumnHeader10")
        '
        'ColumnHeader11
        '
        resources.ApplyResources(Me.ColumnHeader11, "ColumnHeader11")
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.lvwBO1)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvwBO1
        '
        resources.ApplyResources(Me.lvwBO1, "lvwBO1")
        Me.lvwBO1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader21, Me.ColumnHeader22})
        Me.lvwBO1.GridLines = True
        Me.lvwBO1.Name = "lvwBO1"
        Me.lvwBO1.UseCompatibleStateImageBehavior = False
        Me.lvwBO1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader12
        '
        resources.ApplyResources(Me.ColumnHeader12, "ColumnHeader12")
        '
        'ColumnHeader13
        '
        resources.ApplyResources(Me.ColumnHeader13, "ColumnHeader13")
        '
        'ColumnHeader21
        '
        resources.ApplyResources(Me.ColumnHeader21, "ColumnHeader21")
        '
        'ColumnHeader22
        '
        resources.ApplyResources(Me.ColumnHeader22, "ColumnHeader22")
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'txtVolt
        '
        resources.ApplyResources(Me.txtVolt, "txtVolt")
        Me.txtVolt.Name = "txtVolt"
        '
        'txtBatterySts
        '
        resources.ApplyResources(Me.txtBatterySts, "txtBatterySts")
        Me.txtBatterySts.Name = "txtBatterySts"
        '
        'chkDH
        '
        resources.ApplyResources(Me.chkDH, "chkDH")
        Me.chkDH.Name = "chkDH"
        Me.chkDH.UseVisualStyleBackColor = True
        '
        'btnDH
        '
        resources.ApplyResources(Me.btnDH, "btnDH")
        Me.btnDH.Name = "btnDH"
        Me.btnDH.UseVisualStyleBackColor = True
        '
        'lvwBodyStatus
        '
        resources.ApplyResources(Me.lvwBodyStatus, "lvwBodyStatus")
        Me.lvwBodyStatus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHbody})
        Me.lvwBodyStatus.GridLines = True
        Me.lvwBodyStatus.Name = "lvwBodyStatus"
        Me.lvwBodyStatus.UseCompatibleStateImageBehavior = False
        Me.lvwBodyStatus.View = System.Windows.Forms.View.Details
        '
        'CHbody
        '
        resources.ApplyResources(Me.CHbody, "CHbody")
        '
        'lvwCH7
        '
        resources.ApplyResources(Me.lvwCH7, "lvwCH7")
        Me.lvwCH7.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH7})
        Me.lvwCH7.GridLines = True
        Me.lvwCH7.Name = "lvwCH7"
        Me.lvwCH7.UseCompatibleStateImageBehavior = False
        Me.lvwCH7.View = System.Windows.Forms.View.Details
        '
        'CH7
        '
        resources.ApplyResources(Me.CH7, "CH7")
        '
        'lvwCH6
        '
        resources.ApplyResources(Me.lvwCH6, "lvwCH6")
        Me.lvwCH6.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH6})
        Me.lvwCH6.GridLines = True
        Me.lvwCH6.Name = "lvwCH6"
        Me.lvwCH6.UseCompatibleStateImageBehavior = False
        Me.lvwCH6.View = System.Windows.Forms.View.Details
        '
        'CH6
        '
        resources.ApplyResources(Me.CH6, "CH6")
        '
        'lvwCH5
        '
        resources.ApplyResources(Me.lvwCH5, "lvwCH5")
        Me.lvwCH5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH5})
        Me.lvwCH5.GridLines = True
        Me.lvwCH5.Name = "lvwCH5"
        Me.lvwCH5.UseCompatibleStateImageBehavior = False
        Me.lvwCH5.View = System.Windows.Forms.View.Details
        '
        'CH5
        '
        resources.ApplyResources(Me.CH5, "CH5")
        '
        'lvwCH4
        '
        resources.ApplyResources(Me.lvwCH4, "lvwCH4")
        Me.lvwCH4.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH4})
        Me.lvwCH4.GridLines = True
        Me.lvwCH4.Name = "lvwCH4"
        Me.lvwCH4.UseCompatibleStateImageBehavior = False
        Me.lvwCH4.View = System.Windows.Forms.View.Details
        '
        'CH4
        '
        resources.ApplyResources(Me.CH4, "CH4")
        '
        'lvwCH3
        '
        resources.ApplyResources(Me.lvwCH3, "lvwCH3")
        Me.lvwCH3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH3})
        Me.lvwCH3.GridLines = True
        Me.lvwCH3.Name = "lvwCH3"
        Me.lvwCH3.UseCompatibleStateImageBehavior = False
        Me.lvwCH3.View = System.Windows.Forms.View.Details
        '
        'CH3
        '
        resources.ApplyResources(Me.CH3, "CH3")
        '
        'lvwCH2
        '
        resources.ApplyResources(Me.lvwCH2, "lvwCH2")
        Me.lvwCH2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH2})
        Me.lvwCH2.GridLines = True
        Me.lvwCH2.Name = "lvwCH2"
        Me.lvwCH2.UseCompatibleStateImageBehavior = False
        Me.lvwCH2.View = System.Windows.Forms.View.Details
        '
        'CH2
        '
        resources.ApplyResources(Me.CH2, "CH2")
        '
        'lvwCH1
        '
        resources.ApplyResources(Me.lvwCH1, "lvwCH1")
        Me.lvwCH1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH1})
        Me.lvwCH1.GridLines = True
        Me.lvwCH1.Name = "lvwCH1"
        Me.lvwCH1.UseCompatibleStateImageBehavior = False
        Me.lvwCH1.View = System.Windows.Forms.View.Details
        '
        'CH1
        '
        resources.ApplyResources(Me.CH1, "CH1")
        '
        'lblSpaceCount
        '
        resources.ApplyResources(Me.lblSpaceCount, "lblSpaceCount")
        Me.lblSpaceCount.Name = "lblSpaceCount"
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
        'txtHeaderPCDate
        '
        resources.ApplyResources(Me.txtHeaderPCDate, "txtHeaderPCDate")
        Me.txtHeaderPCDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHeaderPCDate.Name = "txtHeaderPCDate"
        Me.txtHeaderPCDate.ReadOnly = True
        Me.txtHeaderPCDate.TabStop = False
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'btnSetDate
        '
        resources.ApplyResources(Me.btnSetDate, "btnSetDate")
        Me.btnSetDate.Name = "btnSetDate"
        Me.btnSetDate.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lvwRomSumVer
        '
        resources.ApplyResources(Me.lvwRomSumVer, "lvwRomSumVer")
        Me.lvwRomSumVer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader66, Me.ColumnHeader63, Me.ColumnHeader64, Me.ColumnHeader65})
        Me.lvwRomSumVer.GridLines = True
        Me.lvwRomSumVer.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwRomSumVer.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items2"), System.Windows.Forms.ListViewItem)})
        Me.lvwRomSumVer.Name = "lvwRomSumVer"
        Me.lvwRomSumVer.UseCompatibleStateImageBehavior = False
        Me.lvwRomSumVer.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader66
        '
        resources.ApplyResources(Me.ColumnHeader66, "ColumnHeader66")
        '
        'ColumnHeader63
        '
        resources.ApplyResources(Me.ColumnHeader63, "ColumnHeader63")
        '
        'ColumnHeader64
        '
        resources.ApplyResources(Me.ColumnHeader64, "ColumnHeader64")
        '
        'ColumnHeader65
        '
        resources.ApplyResources(Me.ColumnHeader65, "ColumnHeader65")
        '
        'lblTimeDiff
        '
        resources.ApplyResources(Me.lblTimeDiff, "lblTimeDiff")
        Me.lblTimeDiff.ForeColor = System.Drawing.Color.Red
        Me.lblTimeDiff.Name = "lblTimeDiff"
        '
        'ChControl1
        '
        resources.ApplyResources(Me.ChControl1, "ChControl1")
        Me.ChControl1.Name = "ChControl1"
        '
        'ChControl7
        '
        resources.ApplyResources(Me.ChControl7, "ChControl7")
        Me.ChControl7.Name = "ChControl7"
        '
        'ChControl6
        '
        resources.ApplyResources(Me.ChControl6, "ChControl6")
        Me.ChControl6.Name = "ChControl6"
        '
        'ChControl5
        '
        resources.ApplyResources(Me.ChControl5, "ChControl5")
        Me.ChControl5.Name = "ChControl5"
        '
        'ChControl4
        '
        resources.ApplyResources(Me.ChControl4, "ChControl4")
        Me.ChControl4.Name = "ChControl4"
        '
        'ChControl3
        '
        resources.ApplyResources(Me.ChControl3, "ChControl3")
        Me.ChControl3.Name = "ChControl3"
        '
        'ChControl2
        '
        resources.ApplyResources(Me.ChControl2, "ChControl2")
        Me.ChControl2.Name = "ChControl2"
        '
        'frmDeviceGX6100
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ControlBox = False
        Me.Controls.Add(Me.lvwRomSumVer)
        Me.Controls.Add(Me.btnSetDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblSpaceCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tabInstrument)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtHeaderPCDate)
        Me.Controls.Add(Me.lblTimeDiff)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtHeaderModel)
        Me.Controls.Add(Me.txtHeaderSerialNo)
        Me.Controls.Add(Me.txtHeaderUserID)
        Me.Controls.Add(Me.txtHeaderStationID)
        Me.Controls.Add(Me.txtHeaderDateTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmConfig"
        Me.tabInstrument.ResumeLayout(False)
        Me.tpgParameterSetting.ResumeLayout(False)
        Me.tabOption.ResumeLayout(False)
        Me.User.ResumeLayout(False)
        Me.User.PerformLayout()
        Me.grpInert.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlWarning.ResumeLayout(False)
        Me.pnlWarning.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.nudMandown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMandown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMandown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.pnlBLE.ResumeLayout(False)
        Me.pnlBLE.PerformLayout()
        Me.pnlBump.ResumeLayout(False)
        Me.pnlBump.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCalRemainder.ResumeLayout(False)
        Me.pnlCalRemainder.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlCalInterval.ResumeLayout(False)
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Mainte.ResumeLayout(False)
        Me.Mainte.PerformLayout()
        Me.grpLeak.ResumeLayout(False)
        Me.grpLeak.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.grpBarhole.ResumeLayout(False)
        Me.grpBarhole.PerformLayout()
        CType(Me.nudBarhole, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNotice.ResumeLayout(False)
        Me.pnlNotice.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.nudNoticeInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudContrast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Factory.ResumeLayout(False)
        Me.Factory.PerformLayout()
        Me.grpNotice.ResumeLayout(False)
        Me.grpNotice.PerformLayout()
        Me.pnlCompare.ResumeLayout(False)
        Me.grpNVI.ResumeLayout(False)
        CType(Me.dgvNCI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.grpPump.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Factory_2.ResumeLayout(False)
        Me.grpAD.ResumeLayout(False)
        Me.grpAD.PerformLayout()
        Me.grpRadio.ResumeLayout(False)
        CType(Me.dgvRadioString, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Factory_3.ResumeLayout(False)
        Me.Factory_3.PerformLayout()
        Me.grpAccelerometer.ResumeLayout(False)
        Me.grpAccelerometer.PerformLayout()
        Me.pnlBLEtest.ResumeLayout(False)
        Me.pnlBLEtest.PerformLayout()
        Me.DispMode.ResumeLayout(False)
        Me.DispMode.PerformLayout()
        Me.grpLCDInversion.ResumeLayout(False)
        Me.grpLCDInversion.PerformLayout()
        Me.grpBuzzer.ResumeLayout(False)
        Me.grpBuzzer.PerformLayout()
        Me.GasSelect.ResumeLayout(False)
        Me.GasSelect.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgvPK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpGasComb.ResumeLayout(False)
        Me.grpGasComb.PerformLayout()
        Me.pnlParameterSetting1.ResumeLayout(False)
        Me.pnlParameterSetting1.PerformLayout()
        Me.pnlStationUser.ResumeLayout(False)
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgSensorSetting.ResumeLayout(False)
        Me.tpgSensorSetting.PerformLayout()
        Me.tabHC.ResumeLayout(False)
        Me.tabCH1.ResumeLayout(False)
        Me.tabCH1.PerformLayout()
        Me.tabCH7.ResumeLayout(False)
        Me.tabCH7.PerformLayout()
        Me.tpgStationUser.ResumeLayout(False)
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgSensorState.ResumeLayout(False)
        Me.tpgSensorState.PerformLayout()
        Me.PnlCalCmd.ResumeLayout(False)
        Me.PnlCalCmd.PerformLayout()
        Me.grpSpan.ResumeLayout(False)
        Me.grpSpan.PerformLayout()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlH2cal.ResumeLayout(False)
        Me.pnlH2cal.PerformLayout()
        Me.tabSOBO.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
