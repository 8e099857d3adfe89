Partial Class frmDeviceEagle3
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceEagle3))
        Me.txtHeaderUserID = New System.Windows.Forms.TextBox
        Me.txtHeaderDateTime = New System.Windows.Forms.TextBox
        Me.tabInstrument = New System.Windows.Forms.TabControl
        Me.tpgParameterSetting = New System.Windows.Forms.TabPage
        Me.tabOption = New System.Windows.Forms.TabControl
        Me.DispMode = New System.Windows.Forms.TabPage
        Me.cmbStationID = New System.Windows.Forms.ComboBox
        Me.cmbUserID = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkOU = New System.Windows.Forms.CheckBox
        Me.pnlBLE = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rdoBLEoff = New System.Windows.Forms.RadioButton
        Me.rdoBLEperipheral = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkBLEauto = New System.Windows.Forms.CheckBox
        Me.chkEB = New System.Windows.Forms.CheckBox
        Me.Setup = New System.Windows.Forms.TabPage
        Me.nudSamInterval = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbDateFormat = New System.Windows.Forms.ComboBox
        Me.lblDateFormat = New System.Windows.Forms.Label
        Me.chkXL = New System.Windows.Forms.CheckBox
        Me.cmbLP = New System.Windows.Forms.ComboBox
        Me.lblLP = New System.Windows.Forms.Label
        Me.cmbWB = New System.Windows.Forms.ComboBox
        Me.lblWB = New System.Windows.Forms.Label
        Me.lblOG = New System.Windows.Forms.Label
        Me.nudOG = New System.Windows.Forms.NumericUpDown
        Me.chkOH = New System.Windows.Forms.CheckBox
        Me.chkUO = New System.Windows.Forms.CheckBox
        Me.chkM4 = New System.Windows.Forms.CheckBox
        Me.chkXI = New System.Windows.Forms.CheckBox
        Me.btnRestoreUser = New System.Windows.Forms.Button
        Me.chkUserSave = New System.Windows.Forms.CheckBox
        Me.btnRestore = New System.Windows.Forms.Button
        Me.chkJZ = New System.Windows.Forms.CheckBox
        Me.chkB00 = New System.Windows.Forms.CheckBox
        Me.lblBacklight = New System.Windows.Forms.Label
        Me.nudBacklight = New System.Windows.Forms.NumericUpDown
        Me.dtpPump2 = New System.Windows.Forms.DateTimePicker
        Me.dtpPump1 = New System.Windows.Forms.DateTimePicker
        Me.dtpBattery = New System.Windows.Forms.DateTimePicker
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.nudContrast = New System.Windows.Forms.NumericUpDown
        Me.lblContrast = New System.Windows.Forms.Label
        Me.grpSensor = New System.Windows.Forms.GroupBox
        Me.lblPK7 = New System.Windows.Forms.Label
        Me.lblPK6 = New System.Windows.Forms.Label
        Me.lblPK5 = New System.Windows.Forms.Label
        Me.lblPK4 = New System.Windows.Forms.Label
        Me.lblPK3 = New System.Windows.Forms.Label
        Me.lblPK2 = New System.Windows.Forms.Label
        Me.lblPK1 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.dtpCH7 = New System.Windows.Forms.DateTimePicker
        Me.Label7 = New System.Windows.Forms.Label
        Me.dtpCH6 = New System.Windows.Forms.DateTimePicker
        Me.dtpCH4 = New System.Windows.Forms.DateTimePicker
        Me.dtpCH2 = New System.Windows.Forms.DateTimePicker
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.dtpCH5 = New System.Windows.Forms.DateTimePicker
        Me.Label22 = New System.Windows.Forms.Label
        Me.dtpCH3 = New System.Windows.Forms.DateTimePicker
        Me.Label20 = New System.Windows.Forms.Label
        Me.dtpCH1 = New System.Windows.Forms.DateTimePicker
        Me.chkPJ = New System.Windows.Forms.CheckBox
        Me.chkAlarmLatching = New System.Windows.Forms.CheckBox
        Me.chkAlarmFunction = New System.Windows.Forms.CheckBox
        Me.chkXA = New System.Windows.Forms.CheckBox
        Me.grpBuzzer = New System.Windows.Forms.GroupBox
        Me.rdoBuzzerHigh = New System.Windows.Forms.RadioButton
        Me.rdoBuzzerLow = New System.Windows.Forms.RadioButton
        Me.chkLCDBackground = New System.Windows.Forms.CheckBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.txtSetupPassword = New System.Windows.Forms.TextBox
        Me.txtCalPassword = New System.Windows.Forms.TextBox
        Me.chkSetupPassword = New System.Windows.Forms.CheckBox
        Me.chkCalPassword = New System.Windows.Forms.CheckBox
        Me.Setup2 = New System.Windows.Forms.TabPage
        Me.grpTEbase = New System.Windows.Forms.GroupBox
        Me.rdoINERT = New System.Windows.Forms.RadioButton
        Me.rdoN2 = New System.Windows.Forms.RadioButton
        Me.cmbLEL = New System.Windows.Forms.ComboBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.chkLongRange = New System.Windows.Forms.CheckBox
        Me.grpConfirm = New System.Windows.Forms.GroupBox
        Me.chkNCI = New System.Windows.Forms.CheckBox
        Me.cmbBeep = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.nudBeepTime = New System.Windows.Forms.NumericUpDown
        Me.chkAutoZero = New System.Windows.Forms.CheckBox
        Me.chkDemanZero = New System.Windows.Forms.CheckBox
        Me.chkCalInitialGo = New System.Windows.Forms.CheckBox
        Me.chkBumpInitialGo = New System.Windows.Forms.CheckBox
        Me.chkCO2air = New System.Windows.Forms.CheckBox
        Me.pnlBump = New System.Windows.Forms.Panel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rdoBumpLimitTypeDisable = New System.Windows.Forms.RadioButton
        Me.rdoBumpLimitTypeNone = New System.Windows.Forms.RadioButton
        Me.rdoBumpLimitTypeEnable = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.nudCalAfterBump = New System.Windows.Forms.NumericUpDown
        Me.Label31 = New System.Windows.Forms.Label
        Me.chkCalAfterBump = New System.Windows.Forms.CheckBox
        Me.nudBumpThreshold = New System.Windows.Forms.NumericUpDown
        Me.Label33 = New System.Windows.Forms.Label
        Me.nudBumpTime = New System.Windows.Forms.NumericUpDown
        Me.Label34 = New System.Windows.Forms.Label
        Me.lvwBumpReminder = New System.Windows.Forms.ListView
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.chkBumpRemainder = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblBumpInterval = New System.Windows.Forms.Label
        Me.nudBumpInterval = New System.Windows.Forms.NumericUpDown
        Me.pnlCalRemainder = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoCalLimitTypeDisable = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeEnable = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeNone = New System.Windows.Forms.RadioButton
        Me.lvwCalReminder = New System.Windows.Forms.ListView
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.chkCalLimitDisp = New System.Windows.Forms.CheckBox
        Me.pnlCalInterval = New System.Windows.Forms.Panel
        Me.nudCalInterval = New System.Windows.Forms.NumericUpDown
        Me.lblCalInterval = New System.Windows.Forms.Label
        Me.cmbLanguage = New System.Windows.Forms.ComboBox
        Me.lblLanguage = New System.Windows.Forms.Label
        Me.GasSelect = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.grpCH6 = New System.Windows.Forms.GroupBox
        Me.rdoCH6CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH6F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH6F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH6F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH6R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH6R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH6R1 = New System.Windows.Forms.RadioButton
        Me.grpCH5 = New System.Windows.Forms.GroupBox
        Me.rdoCH5CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH5F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH5F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH5F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH5R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH5R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH5R1 = New System.Windows.Forms.RadioButton
        Me.grpCH3 = New System.Windows.Forms.GroupBox
        Me.rdoCH3CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH3F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH3F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH3F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH3R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH3R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH3R1 = New System.Windows.Forms.RadioButton
        Me.grpCH2 = New System.Windows.Forms.GroupBox
        Me.rdoCH2CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH2F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH2F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH2F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH2R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH2R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH2R1 = New System.Windows.Forms.RadioButton
        Me.grpCH4 = New System.Windows.Forms.GroupBox
        Me.rdoCH4CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH4F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH4F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH4F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH4R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH4R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH4R1 = New System.Windows.Forms.RadioButton
        Me.grpCH1 = New System.Windows.Forms.GroupBox
        Me.rdoCH1CAT = New System.Windows.Forms.RadioButton
        Me.rdoCH1F3 = New System.Windows.Forms.RadioButton
        Me.rdoCH1F2 = New System.Windows.Forms.RadioButton
        Me.rdoCH1F1 = New System.Windows.Forms.RadioButton
        Me.rdoCH1R3 = New System.Windows.Forms.RadioButton
        Me.rdoCH1R2 = New System.Windows.Forms.RadioButton
        Me.rdoCH1R1 = New System.Windows.Forms.RadioButton
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.btnSensorActivate = New System.Windows.Forms.Button
        Me.chkCAT = New System.Windows.Forms.CheckBox
        Me.chkF3 = New System.Windows.Forms.CheckBox
        Me.chkF2 = New System.Windows.Forms.CheckBox
        Me.chkF1 = New System.Windows.Forms.CheckBox
        Me.chkR3 = New System.Windows.Forms.CheckBox
        Me.chkR2 = New System.Windows.Forms.CheckBox
        Me.chkR1 = New System.Windows.Forms.CheckBox
        Me.Pump = New System.Windows.Forms.TabPage
        Me.pnlManualThreshold = New System.Windows.Forms.Panel
        Me.grpCP = New System.Windows.Forms.GroupBox
        Me.btnCPR1 = New System.Windows.Forms.Button
        Me.btnCPR0 = New System.Windows.Forms.Button
        Me.btnCPW1 = New System.Windows.Forms.Button
        Me.btnCPW0 = New System.Windows.Forms.Button
        Me.Label50 = New System.Windows.Forms.Label
        Me.nudCP1 = New System.Windows.Forms.NumericUpDown
        Me.Label51 = New System.Windows.Forms.Label
        Me.nudCP0 = New System.Windows.Forms.NumericUpDown
        Me.grpHF = New System.Windows.Forms.GroupBox
        Me.btnHFR = New System.Windows.Forms.Button
        Me.btnHFW = New System.Windows.Forms.Button
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.nudHF2 = New System.Windows.Forms.NumericUpDown
        Me.nudHF1 = New System.Windows.Forms.NumericUpDown
        Me.Factory = New System.Windows.Forms.TabPage
        Me.chkG8 = New System.Windows.Forms.CheckBox
        Me.pnlINHN = New System.Windows.Forms.Panel
        Me.txtHNlast = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtSerialNo = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtHN = New System.Windows.Forms.TextBox
        Me.pnlINHNbtn = New System.Windows.Forms.Panel
        Me.chkCopySerialNo = New System.Windows.Forms.CheckBox
        Me.btnNextNo = New System.Windows.Forms.Button
        Me.btnNextIN = New System.Windows.Forms.Button
        Me.chkLF = New System.Windows.Forms.CheckBox
        Me.chkX7_1 = New System.Windows.Forms.CheckBox
        Me.chkX7_0 = New System.Windows.Forms.CheckBox
        Me.chkXE = New System.Windows.Forms.CheckBox
        Me.grpRadio = New System.Windows.Forms.GroupBox
        Me.dgvRadioString = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlAltevio = New System.Windows.Forms.Panel
        Me.txtSPENo = New System.Windows.Forms.TextBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtBN = New System.Windows.Forms.TextBox
        Me.cmbBN = New System.Windows.Forms.ComboBox
        Me.lblBN = New System.Windows.Forms.Label
        Me.chkDispCalMax = New System.Windows.Forms.CheckBox
        Me.grpOU = New System.Windows.Forms.GroupBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.nudMinutes = New System.Windows.Forms.NumericUpDown
        Me.nudHour = New System.Windows.Forms.NumericUpDown
        Me.chkH9 = New System.Windows.Forms.CheckBox
        Me.chkWarmupCorrection = New System.Windows.Forms.CheckBox
        Me.pnlBLEtest = New System.Windows.Forms.Panel
        Me.btnBLEStop = New System.Windows.Forms.Button
        Me.btnBLEStart = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbHY = New System.Windows.Forms.ComboBox
        Me.btnHE = New System.Windows.Forms.Button
        Me.btnHY = New System.Windows.Forms.Button
        Me.pnlCompare = New System.Windows.Forms.Panel
        Me.lvwComp = New System.Windows.Forms.ListView
        Me.ColumnHeader67 = New System.Windows.Forms.ColumnHeader
        Me.btnCompare = New System.Windows.Forms.Button
        Me.chkBLEfunction = New System.Windows.Forms.CheckBox
        Me.grpNVI = New System.Windows.Forms.GroupBox
        Me.dgvNCI = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnHi = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ColumnLo = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.rdo8M = New System.Windows.Forms.RadioButton
        Me.rdo4_1M = New System.Windows.Forms.RadioButton
        Me.rdo4M = New System.Windows.Forms.RadioButton
        Me.btnClearLog = New System.Windows.Forms.Button
        Me.btnRestoreFactory = New System.Windows.Forms.Button
        Me.btnDefault = New System.Windows.Forms.Button
        Me.btnFalshCheck = New System.Windows.Forms.Button
        Me.btnClearPower = New System.Windows.Forms.Button
        Me.btnFRAM = New System.Windows.Forms.Button
        Me.btnFlash = New System.Windows.Forms.Button
        Me.chkSaveDefault = New System.Windows.Forms.CheckBox
        Me.pnlParameterSetting1 = New System.Windows.Forms.Panel
        Me.tpgSensorSetting = New System.Windows.Forms.TabPage
        Me.chkAsAlarmDefault = New System.Windows.Forms.CheckBox
        Me.btnResetAlarm = New System.Windows.Forms.Button
        Me.tpgStationUser = New System.Windows.Forms.TabPage
        Me.btnReadUser = New System.Windows.Forms.Button
        Me.btnReadStation = New System.Windows.Forms.Button
        Me.dgvStation = New System.Windows.Forms.DataGridView
        Me.No = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Station = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnUserImport = New System.Windows.Forms.Button
        Me.btnStationImport = New System.Windows.Forms.Button
        Me.btnUserExport = New System.Windows.Forms.Button
        Me.btnStationExport = New System.Windows.Forms.Button
        Me.dgvUser = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tpgSensorState = New System.Windows.Forms.TabPage
        Me.lblLongitude = New System.Windows.Forms.Label
        Me.lblLatitude = New System.Windows.Forms.Label
        Me.txtLongitude = New System.Windows.Forms.TextBox
        Me.txtLatitude = New System.Windows.Forms.TextBox
        Me.tabSOBO = New System.Windows.Forms.TabControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lvwBO1 = New System.Windows.Forms.ListView
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO1 = New System.Windows.Forms.ListView
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.lvwBO2 = New System.Windows.Forms.ListView
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader24 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO2 = New System.Windows.Forms.ListView
        Me.ColumnHeader27 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader28 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader29 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader30 = New System.Windows.Forms.ColumnHeader
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.lvwBO3 = New System.Windows.Forms.ListView
        Me.ColumnHeader31 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader32 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader33 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader34 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO3 = New System.Windows.Forms.ListView
        Me.ColumnHeader35 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader36 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader37 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader38 = New System.Windows.Forms.ColumnHeader
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.lvwBO4 = New System.Windows.Forms.ListView
        Me.ColumnHeader39 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader40 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader41 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader42 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO4 = New System.Windows.Forms.ListView
        Me.ColumnHeader43 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader44 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader45 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader46 = New System.Windows.Forms.ColumnHeader
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.lvwBO5 = New System.Windows.Forms.ListView
        Me.ColumnHeader47 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader48 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader49 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader50 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO5 = New System.Windows.Forms.ListView
        Me.ColumnHeader51 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader52 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader53 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader54 = New System.Windows.Forms.ColumnHeader
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.lvwBO6 = New System.Windows.Forms.ListView
        Me.ColumnHeader55 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader56 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader57 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader58 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO6 = New System.Windows.Forms.ListView
        Me.ColumnHeader59 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader60 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader61 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader62 = New System.Windows.Forms.ColumnHeader
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.lvwBO7 = New System.Windows.Forms.ListView
        Me.ColumnHeader71 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader72 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader73 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader74 = New System.Windows.Forms.ColumnHeader
        Me.lvwSO7 = New System.Windows.Forms.ListView
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader68 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader69 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader70 = New System.Windows.Forms.ColumnHeader
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.txtVolt = New System.Windows.Forms.TextBox
        Me.txtBatterySts = New System.Windows.Forms.TextBox
        Me.chkDH = New System.Windows.Forms.CheckBox
        Me.btnDH = New System.Windows.Forms.Button
        Me.lvwBodyStatus = New System.Windows.Forms.ListView
        Me.CHbody = New System.Windows.Forms.ColumnHeader
        Me.lvwCH6 = New System.Windows.Forms.ListView
        Me.CH6 = New System.Windows.Forms.ColumnHeader
        Me.lvwCH5 = New System.Windows.Forms.ListView
        Me.CH5 = New System.Windows.Forms.ColumnHeader
        Me.lvwCH4 = New System.Windows.Forms.ListView
        Me.CH4 = New System.Windows.Forms.ColumnHeader
        Me.lvwCH3 = New System.Windows.Forms.ListView
        Me.CH3 = New System.Windows.Forms.ColumnHeader
        Me.lvwCH2 = New System.Windows.Forms.ListView
        Me.CH2 = New System.Windows.Forms.ColumnHeader
        Me.lvwCH1 = New System.Windows.Forms.ListView
        Me.CH1 = New System.Windows.Forms.ColumnHeader
        Me.PnlCalCmd = New System.Windows.Forms.Panel
        Me.btnTEBase = New System.Windows.Forms.Button
        Me.txtTEBase = New System.Windows.Forms.TextBox
        Me.lblH2 = New System.Windows.Forms.Label
        Me.grpSpan = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rdovol = New System.Windows.Forms.RadioButton
        Me.rdoLEL = New System.Windows.Forms.RadioButton
        Me.rdoppm = New System.Windows.Forms.RadioButton
        Me.nudThreshold = New System.Windows.Forms.NumericUpDown
        Me.chkSpan7 = New System.Windows.Forms.CheckBox
        Me.chkSpan6 = New System.Windows.Forms.CheckBox
        Me.Label53 = New System.Windows.Forms.Label
        Me.chkSpan5 = New System.Windows.Forms.CheckBox
        Me.chkSpan4 = New System.Windows.Forms.CheckBox
        Me.chkSpan3 = New System.Windows.Forms.CheckBox
        Me.chkSpan2 = New System.Windows.Forms.CheckBox
        Me.chkSpan1 = New System.Windows.Forms.CheckBox
        Me.txtBump = New System.Windows.Forms.TextBox
        Me.rdoLo = New System.Windows.Forms.RadioButton
        Me.txtSpan = New System.Windows.Forms.TextBox
        Me.cmbCylinderG = New System.Windows.Forms.ComboBox
        Me.rdoHi = New System.Windows.Forms.RadioButton
        Me.btnSpan = New System.Windows.Forms.Button
        Me.btnBump = New System.Windows.Forms.Button
        Me.btnAir = New System.Windows.Forms.Button
        Me.txtH2conc = New System.Windows.Forms.TextBox
        Me.btnCO2Zero = New System.Windows.Forms.Button
        Me.txtH2calibration = New System.Windows.Forms.TextBox
        Me.btnH2Adjust = New System.Windows.Forms.Button
        Me.txtCO2Zero = New System.Windows.Forms.TextBox
        Me.txtAir = New System.Windows.Forms.TextBox
        Me.rdoH2Lo = New System.Windows.Forms.RadioButton
        Me.rdoH2Hi = New System.Windows.Forms.RadioButton
        Me.lblSpaceCount = New System.Windows.Forms.Label
        Me.txtHeaderModel = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtHeaderSerialNo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHeaderStationID = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtHeaderPCDate = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.btnSetDate = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lvwRomSumVer = New System.Windows.Forms.ListView
        Me.ColumnHeader66 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader63 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader64 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader65 = New System.Windows.Forms.ColumnHeader
        Me.lblTimeDiff = New System.Windows.Forms.Label
        Me.ChControl1 = New ChEAGLE3Control
        Me.ChControl2 = New ChEAGLE3Control
        Me.ChControl3 = New ChEAGLE3Control
        Me.ChControl4 = New ChEAGLE3Control
        Me.ChControl5 = New ChEAGLE3Control
        Me.ChControl6 = New ChEAGLE3Control
        Me.ChControl7 = New ChEAGLE3Control
        Me.tabInstrument.SuspendLayout()
        Me.tpgParameterSetting.SuspendLayout()
        Me.tabOption.SuspendLayout()
        Me.DispMode.SuspendLayout()
        Me.pnlBLE.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Setup.SuspendLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudContrast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSensor.SuspendLayout()
        Me.grpBuzzer.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Setup2.SuspendLayout()
        Me.grpTEbase.SuspendLayout()
        Me.grpConfirm.SuspendLayout()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.GasSelect.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grpCH6.SuspendLayout()
        Me.grpCH5.SuspendLayout()
        Me.grpCH3.SuspendLayout()
        Me.grpCH2.SuspendLayout()
        Me.grpCH4.SuspendLayout()
        Me.grpCH1.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.Pump.SuspendLayout()
        Me.pnlManualThreshold.SuspendLayout()
        Me.grpCP.SuspendLayout()
        CType(Me.nudCP1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCP0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHF.SuspendLayout()
        CType(Me.nudHF2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHF1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Factory.SuspendLayout()
        Me.pnlINHN.SuspendLayout()
        Me.pnlINHNbtn.SuspendLayout()
        Me.grpRadio.SuspendLayout()
        CType(Me.dgvRadioString, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAltevio.SuspendLayout()
        Me.grpOU.SuspendLayout()
        CType(Me.nudMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBLEtest.SuspendLayout()
        Me.pnlCompare.SuspendLayout()
        Me.grpNVI.SuspendLayout()
        CType(Me.dgvNCI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox13.SuspendLayout()
        Me.tpgSensorSetting.SuspendLayout()
        Me.tpgStationUser.SuspendLayout()
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpgSensorState.SuspendLayout()
        Me.tabSOBO.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.PnlCalCmd.SuspendLayout()
        Me.grpSpan.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.tabInstrument.Controls.Add(Me.tpgParameterSetting)
        Me.tabInstrument.Controls.Add(Me.tpgSensorSetting)
        Me.tabInstrument.Controls.Add(Me.tpgStationUser)
        Me.tabInstrument.Controls.Add(Me.tpgSensorState)
        resources.ApplyResources(Me.tabInstrument, "tabInstrument")
        Me.tabInstrument.Name = "tabInstrument"
        Me.tabInstrument.SelectedIndex = 0
        '
        'tpgParameterSetting
        '
        Me.tpgParameterSetting.Controls.Add(Me.tabOption)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting1)
        resources.ApplyResources(Me.tpgParameterSetting, "tpgParameterSetting")
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
        Me.tpgParameterSetting.UseVisualStyleBackColor = True
        '
        'tabOption
        '
        Me.tabOption.Controls.Add(Me.DispMode)
        Me.tabOption.Controls.Add(Me.Setup)
        Me.tabOption.Controls.Add(Me.Setup2)
        Me.tabOption.Controls.Add(Me.GasSelect)
        Me.tabOption.Controls.Add(Me.Pump)
        Me.tabOption.Controls.Add(Me.Factory)
        resources.ApplyResources(Me.tabOption, "tabOption")
        Me.tabOption.Name = "tabOption"
        Me.tabOption.SelectedIndex = 0
        '
        'DispMode
        '
        resources.ApplyResources(Me.DispMode, "DispMode")
        Me.DispMode.Controls.Add(Me.cmbStationID)
        Me.DispMode.Controls.Add(Me.cmbUserID)
        Me.DispMode.Controls.Add(Me.Label6)
        Me.DispMode.Controls.Add(Me.Label15)
        Me.DispMode.Controls.Add(Me.chkOU)
        Me.DispMode.Controls.Add(Me.pnlBLE)
        Me.DispMode.Controls.Add(Me.chkEB)
        Me.DispMode.Name = "DispMode"
        Me.DispMode.UseVisualStyleBackColor = True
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
        'chkOU
        '
        resources.ApplyResources(Me.chkOU, "chkOU")
        Me.chkOU.Name = "chkOU"
        Me.chkOU.UseVisualStyleBackColor = True
        '
        'pnlBLE
        '
        Me.pnlBLE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBLE.Controls.Add(Me.Panel2)
        Me.pnlBLE.Controls.Add(Me.chkBLEauto)
        resources.ApplyResources(Me.pnlBLE, "pnlBLE")
        Me.pnlBLE.Name = "pnlBLE"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdoBLEoff)
        Me.Panel2.Controls.Add(Me.rdoBLEperipheral)
        Me.Panel2.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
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
        'chkBLEauto
        '
        resources.ApplyResources(Me.chkBLEauto, "chkBLEauto")
        Me.chkBLEauto.Name = "chkBLEauto"
        Me.chkBLEauto.UseVisualStyleBackColor = True
        '
        'chkEB
        '
        resources.ApplyResources(Me.chkEB, "chkEB")
        Me.chkEB.Name = "chkEB"
        Me.chkEB.UseVisualStyleBackColor = True
        '
        'Setup
        '
        Me.Setup.Controls.Add(Me.nudSamInterval)
        Me.Setup.Controls.Add(Me.Label11)
        Me.Setup.Controls.Add(Me.cmbDateFormat)
        Me.Setup.Controls.Add(Me.lblDateFormat)
        Me.Setup.Controls.Add(Me.chkXL)
        Me.Setup.Controls.Add(Me.cmbLP)
        Me.Setup.Controls.Add(Me.lblLP)
        Me.Setup.Controls.Add(Me.cmbWB)
        Me.Setup.Controls.Add(Me.lblWB)
        Me.Setup.Controls.Add(Me.lblOG)
        Me.Setup.Controls.Add(Me.nudOG)
        Me.Setup.Controls.Add(Me.chkOH)
        Me.Setup.Controls.Add(Me.chkUO)
        Me.Setup.Controls.Add(Me.chkM4)
        Me.Setup.Controls.Add(Me.chkXI)
        Me.Setup.Controls.Add(Me.btnRestoreUser)
        Me.Setup.Controls.Add(Me.chkUserSave)
        Me.Setup.Controls.Add(Me.btnRestore)
        Me.Setup.Controls.Add(Me.chkJZ)
        Me.Setup.Controls.Add(Me.chkB00)
        Me.Setup.Controls.Add(Me.lblBacklight)
        Me.Setup.Controls.Add(Me.nudBacklight)
        Me.Setup.Controls.Add(Me.dtpPump2)
        Me.Setup.Controls.Add(Me.dtpPump1)
        Me.Setup.Controls.Add(Me.dtpBattery)
        Me.Setup.Controls.Add(Me.Label10)
        Me.Setup.Controls.Add(Me.Label16)
        Me.Setup.Controls.Add(Me.Label40)
        Me.Setup.Controls.Add(Me.nudContrast)
        Me.Setup.Controls.Add(Me.lblContrast)
        Me.Setup.Controls.Add(Me.grpSensor)
        Me.Setup.Controls.Add(Me.chkPJ)
        Me.Setup.Controls.Add(Me.chkAlarmLatching)
        Me.Setup.Controls.Add(Me.chkAlarmFunction)
        Me.Setup.Controls.Add(Me.chkXA)
        Me.Setup.Controls.Add(Me.grpBuzzer)
        Me.Setup.Controls.Add(Me.chkLCDBackground)
        Me.Setup.Controls.Add(Me.GroupBox7)
        resources.ApplyResources(Me.Setup, "Setup")
        Me.Setup.Name = "Setup"
        Me.Setup.UseVisualStyleBackColor = True
        '
        'nudSamInterval
        '
        Me.nudSamInterval.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.nudSamInterval, "nudSamInterval")
        Me.nudSamInterval.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudSamInterval.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudSamInterval.Name = "nudSamInterval"
        Me.nudSamInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'cmbDateFormat
        '
        Me.cmbDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateFormat.FormattingEnabled = True
        Me.cmbDateFormat.Items.AddRange(New Object() {resources.GetString("cmbDateFormat.Items"), resources.GetString("cmbDateFormat.Items1"), resources.GetString("cmbDateFormat.Items2")})
        resources.ApplyResources(Me.cmbDateFormat, "cmbDateFormat")
        Me.cmbDateFormat.Name = "cmbDateFormat"
        '
        'lblDateFormat
        '
        resources.ApplyResources(Me.lblDateFormat, "lblDateFormat")
        Me.lblDateFormat.Name = "lblDateFormat"
        '
        'chkXL
        '
        resources.ApplyResources(Me.chkXL, "chkXL")
        Me.chkXL.Name = "chkXL"
        Me.chkXL.UseVisualStyleBackColor = True
        '
        'cmbLP
        '
        Me.cmbLP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLP.FormattingEnabled = True
        Me.cmbLP.Items.AddRange(New Object() {resources.GetString("cmbLP.Items"), resources.GetString("cmbLP.Items1"), resources.GetString("cmbLP.Items2"), resources.GetString("cmbLP.Items3")})
        resources.ApplyResources(Me.cmbLP, "cmbLP")
        Me.cmbLP.Name = "cmbLP"
        '
        'lblLP
        '
        resources.ApplyResources(Me.lblLP, "lblLP")
        Me.lblLP.Name = "lblLP"
        '
        'cmbWB
        '
        Me.cmbWB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWB.FormattingEnabled = True
        Me.cmbWB.Items.AddRange(New Object() {resources.GetString("cmbWB.Items"), resources.GetString("cmbWB.Items1"), resources.GetString("cmbWB.Items2"), resources.GetString("cmbWB.Items3"), resources.GetString("cmbWB.Items4")})
        resources.ApplyResources(Me.cmbWB, "cmbWB")
        Me.cmbWB.Name = "cmbWB"
        '
        'lblWB
        '
        resources.ApplyResources(Me.lblWB, "lblWB")
        Me.lblWB.Name = "lblWB"
        '
        'lblOG
        '
        resources.ApplyResources(Me.lblOG, "lblOG")
        Me.lblOG.Name = "lblOG"
        '
        'nudOG
        '
        Me.nudOG.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        resources.ApplyResources(Me.nudOG, "nudOG")
        Me.nudOG.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudOG.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudOG.Name = "nudOG"
        Me.nudOG.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkOH
        '
        resources.ApplyResources(Me.chkOH, "chkOH")
        Me.chkOH.Name = "chkOH"
        Me.chkOH.UseVisualStyleBackColor = True
        '
        'chkUO
        '
        resources.ApplyResources(Me.chkUO, "chkUO")
        Me.chkUO.Name = "chkUO"
        Me.chkUO.UseVisualStyleBackColor = True
        '
        'chkM4
        '
        resources.ApplyResources(Me.chkM4, "chkM4")
        Me.chkM4.Name = "chkM4"
        Me.chkM4.UseVisualStyleBackColor = True
        '
        'chkXI
        '
        resources.ApplyResources(Me.chkXI, "chkXI")
        Me.chkXI.Name = "chkXI"
        Me.chkXI.UseVisualStyleBackColor = True
        '
        'btnRestoreUser
        '
        resources.ApplyResources(Me.btnRestoreUser, "btnRestoreUser")
        Me.btnRestoreUser.Name = "btnRestoreUser"
        Me.btnRestoreUser.UseVisualStyleBackColor = True
        '
        'chkUserSave
        '
        resources.ApplyResources(Me.chkUserSave, "chkUserSave")
        Me.chkUserSave.ForeColor = System.Drawing.Color.Red
        Me.chkUserSave.Name = "chkUserSave"
        Me.chkUserSave.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        resources.ApplyResources(Me.btnRestore, "btnRestore")
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'chkJZ
        '
        resources.ApplyResources(Me.chkJZ, "chkJZ")
        Me.chkJZ.Name = "chkJZ"
        Me.chkJZ.UseVisualStyleBackColor = True
        '
        'chkB00
        '
        resources.ApplyResources(Me.chkB00, "chkB00")
        Me.chkB00.Name = "chkB00"
        Me.chkB00.UseVisualStyleBackColor = True
        '
        'lblBacklight
        '
        resources.ApplyResources(Me.lblBacklight, "lblBacklight")
        Me.lblBacklight.Name = "lblBacklight"
        '
        'nudBacklight
        '
        Me.nudBacklight.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.nudBacklight, "nudBacklight")
        Me.nudBacklight.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudBacklight.Name = "nudBacklight"
        Me.nudBacklight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'dtpPump2
        '
        Me.dtpPump2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpPump2, "dtpPump2")
        Me.dtpPump2.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpPump2.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpPump2.Name = "dtpPump2"
        '
        'dtpPump1
        '
        Me.dtpPump1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpPump1, "dtpPump1")
        Me.dtpPump1.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpPump1.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpPump1.Name = "dtpPump1"
        '
        'dtpBattery
        '
        Me.dtpBattery.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpBattery, "dtpBattery")
        Me.dtpBattery.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpBattery.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpBattery.Name = "dtpBattery"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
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
        'grpSensor
        '
        Me.grpSensor.Controls.Add(Me.lblPK7)
        Me.grpSensor.Controls.Add(Me.lblPK6)
        Me.grpSensor.Controls.Add(Me.lblPK5)
        Me.grpSensor.Controls.Add(Me.lblPK4)
        Me.grpSensor.Controls.Add(Me.lblPK3)
        Me.grpSensor.Controls.Add(Me.lblPK2)
        Me.grpSensor.Controls.Add(Me.lblPK1)
        Me.grpSensor.Controls.Add(Me.Label29)
        Me.grpSensor.Controls.Add(Me.dtpCH7)
        Me.grpSensor.Controls.Add(Me.Label7)
        Me.grpSensor.Controls.Add(Me.dtpCH6)
        Me.grpSensor.Controls.Add(Me.dtpCH4)
        Me.grpSensor.Controls.Add(Me.dtpCH2)
        Me.grpSensor.Controls.Add(Me.Label27)
        Me.grpSensor.Controls.Add(Me.Label24)
        Me.grpSensor.Controls.Add(Me.Label19)
        Me.grpSensor.Controls.Add(Me.Label26)
        Me.grpSensor.Controls.Add(Me.dtpCH5)
        Me.grpSensor.Controls.Add(Me.Label22)
        Me.grpSensor.Controls.Add(Me.dtpCH3)
        Me.grpSensor.Controls.Add(Me.Label20)
        Me.grpSensor.Controls.Add(Me.dtpCH1)
        resources.ApplyResources(Me.grpSensor, "grpSensor")
        Me.grpSensor.Name = "grpSensor"
        Me.grpSensor.TabStop = False
        '
        'lblPK7
        '
        resources.ApplyResources(Me.lblPK7, "lblPK7")
        Me.lblPK7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK7.Name = "lblPK7"
        '
        'lblPK6
        '
        resources.ApplyResources(Me.lblPK6, "lblPK6")
        Me.lblPK6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK6.Name = "lblPK6"
        '
        'lblPK5
        '
        resources.ApplyResources(Me.lblPK5, "lblPK5")
        Me.lblPK5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK5.Name = "lblPK5"
        '
        'lblPK4
        '
        resources.ApplyResources(Me.lblPK4, "lblPK4")
        Me.lblPK4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK4.Name = "lblPK4"
        '
        'lblPK3
        '
        resources.ApplyResources(Me.lblPK3, "lblPK3")
        Me.lblPK3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK3.Name = "lblPK3"
        '
        'lblPK2
        '
        resources.ApplyResources(Me.lblPK2, "lblPK2")
        Me.lblPK2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK2.Name = "lblPK2"
        '
        'lblPK1
        '
        resources.ApplyResources(Me.lblPK1, "lblPK1")
        Me.lblPK1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPK1.Name = "lblPK1"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'dtpCH7
        '
        Me.dtpCH7.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH7, "dtpCH7")
        Me.dtpCH7.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH7.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH7.Name = "dtpCH7"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'dtpCH6
        '
        Me.dtpCH6.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH6, "dtpCH6")
        Me.dtpCH6.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH6.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH6.Name = "dtpCH6"
        '
        'dtpCH4
        '
        Me.dtpCH4.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH4, "dtpCH4")
        Me.dtpCH4.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH4.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH4.Name = "dtpCH4"
        '
        'dtpCH2
        '
        Me.dtpCH2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH2, "dtpCH2")
        Me.dtpCH2.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH2.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH2.Name = "dtpCH2"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'dtpCH5
        '
        Me.dtpCH5.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH5, "dtpCH5")
        Me.dtpCH5.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH5.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH5.Name = "dtpCH5"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'dtpCH3
        '
        Me.dtpCH3.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH3, "dtpCH3")
        Me.dtpCH3.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH3.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH3.Name = "dtpCH3"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'dtpCH1
        '
        Me.dtpCH1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpCH1, "dtpCH1")
        Me.dtpCH1.MaxDate = New Date(2040, 12, 31, 0, 0, 0, 0)
        Me.dtpCH1.MinDate = New Date(2020, 1, 1, 0, 0, 0, 0)
        Me.dtpCH1.Name = "dtpCH1"
        '
        'chkPJ
        '
        resources.ApplyResources(Me.chkPJ, "chkPJ")
        Me.chkPJ.Name = "chkPJ"
        Me.chkPJ.UseVisualStyleBackColor = True
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
        '
        'chkAlarmFunction
        '
        resources.ApplyResources(Me.chkAlarmFunction, "chkAlarmFunction")
        Me.chkAlarmFunction.Name = "chkAlarmFunction"
        Me.chkAlarmFunction.UseVisualStyleBackColor = True
        '
        'chkXA
        '
        resources.ApplyResources(Me.chkXA, "chkXA")
        Me.chkXA.Name = "chkXA"
        Me.chkXA.UseVisualStyleBackColor = True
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
        'chkLCDBackground
        '
        resources.ApplyResources(Me.chkLCDBackground, "chkLCDBackground")
        Me.chkLCDBackground.Name = "chkLCDBackground"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtSetupPassword)
        Me.GroupBox7.Controls.Add(Me.txtCalPassword)
        Me.GroupBox7.Controls.Add(Me.chkSetupPassword)
        Me.GroupBox7.Controls.Add(Me.chkCalPassword)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'txtSetupPassword
        '
        resources.ApplyResources(Me.txtSetupPassword, "txtSetupPassword")
        Me.txtSetupPassword.Name = "txtSetupPassword"
        '
        'txtCalPassword
        '
        resources.ApplyResources(Me.txtCalPassword, "txtCalPassword")
        Me.txtCalPassword.Name = "txtCalPassword"
        '
        'chkSetupPassword
        '
        resources.ApplyResources(Me.chkSetupPassword, "chkSetupPassword")
        Me.chkSetupPassword.Name = "chkSetupPassword"
        '
        'chkCalPassword
        '
        resources.ApplyResources(Me.chkCalPassword, "chkCalPassword")
        Me.chkCalPassword.Name = "chkCalPassword"
        '
        'Setup2
        '
        resources.ApplyResources(Me.Setup2, "Setup2")
        Me.Setup2.Controls.Add(Me.grpTEbase)
        Me.Setup2.Controls.Add(Me.cmbLEL)
        Me.Setup2.Controls.Add(Me.Label43)
        Me.Setup2.Controls.Add(Me.chkLongRange)
        Me.Setup2.Controls.Add(Me.grpConfirm)
        Me.Setup2.Controls.Add(Me.chkAutoZero)
        Me.Setup2.Controls.Add(Me.chkDemanZero)
        Me.Setup2.Controls.Add(Me.chkCalInitialGo)
        Me.Setup2.Controls.Add(Me.chkBumpInitialGo)
        Me.Setup2.Controls.Add(Me.chkCO2air)
        Me.Setup2.Controls.Add(Me.pnlBump)
        Me.Setup2.Controls.Add(Me.pnlCalRemainder)
        Me.Setup2.Controls.Add(Me.cmbLanguage)
        Me.Setup2.Controls.Add(Me.lblLanguage)
        Me.Setup2.Name = "Setup2"
        Me.Setup2.UseVisualStyleBackColor = True
        '
        'grpTEbase
        '
        Me.grpTEbase.Controls.Add(Me.rdoINERT)
        Me.grpTEbase.Controls.Add(Me.rdoN2)
        resources.ApplyResources(Me.grpTEbase, "grpTEbase")
        Me.grpTEbase.Name = "grpTEbase"
        Me.grpTEbase.TabStop = False
        '
        'rdoINERT
        '
        resources.ApplyResources(Me.rdoINERT, "rdoINERT")
        Me.rdoINERT.Name = "rdoINERT"
        Me.rdoINERT.TabStop = True
        Me.rdoINERT.UseVisualStyleBackColor = True
        '
        'rdoN2
        '
        resources.ApplyResources(Me.rdoN2, "rdoN2")
        Me.rdoN2.Name = "rdoN2"
        Me.rdoN2.TabStop = True
        Me.rdoN2.UseVisualStyleBackColor = True
        '
        'cmbLEL
        '
        Me.cmbLEL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLEL.FormattingEnabled = True
        Me.cmbLEL.Items.AddRange(New Object() {resources.GetString("cmbLEL.Items"), resources.GetString("cmbLEL.Items1"), resources.GetString("cmbLEL.Items2")})
        resources.ApplyResources(Me.cmbLEL, "cmbLEL")
        Me.cmbLEL.Name = "cmbLEL"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'chkLongRange
        '
        resources.ApplyResources(Me.chkLongRange, "chkLongRange")
        Me.chkLongRange.Name = "chkLongRange"
        Me.chkLongRange.UseVisualStyleBackColor = True
        '
        'grpConfirm
        '
        Me.grpConfirm.Controls.Add(Me.chkNCI)
        Me.grpConfirm.Controls.Add(Me.cmbBeep)
        Me.grpConfirm.Controls.Add(Me.Label21)
        Me.grpConfirm.Controls.Add(Me.Label25)
        Me.grpConfirm.Controls.Add(Me.nudBeepTime)
        resources.ApplyResources(Me.grpConfirm, "grpConfirm")
        Me.grpConfirm.Name = "grpConfirm"
        Me.grpConfirm.TabStop = False
        '
        'chkNCI
        '
        resources.ApplyResources(Me.chkNCI, "chkNCI")
        Me.chkNCI.Name = "chkNCI"
        Me.chkNCI.UseVisualStyleBackColor = True
        '
        'cmbBeep
        '
        Me.cmbBeep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeep.FormattingEnabled = True
        Me.cmbBeep.Items.AddRange(New Object() {resources.GetString("cmbBeep.Items"), resources.GetString("cmbBeep.Items1"), resources.GetString("cmbBeep.Items2"), resources.GetString("cmbBeep.Items3"), resources.GetString("cmbBeep.Items4"), resources.GetString("cmbBeep.Items5"), resources.GetString("cmbBeep.Items6")})
        resources.ApplyResources(Me.cmbBeep, "cmbBeep")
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
        Me.nudBeepTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.nudBeepTime, "nudBeepTime")
        Me.nudBeepTime.Maximum = New Decimal(New Integer() {1800, 0, 0, 0})
        Me.nudBeepTime.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudBeepTime.Name = "nudBeepTime"
        Me.nudBeepTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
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
        Me.pnlBump.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBump.Controls.Add(Me.GroupBox4)
        Me.pnlBump.Controls.Add(Me.GroupBox2)
        Me.pnlBump.Controls.Add(Me.lvwBumpReminder)
        Me.pnlBump.Controls.Add(Me.chkBumpRemainder)
        Me.pnlBump.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.pnlBump, "pnlBump")
        Me.pnlBump.Name = "pnlBump"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeDisable)
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeNone)
        Me.GroupBox4.Controls.Add(Me.rdoBumpLimitTypeEnable)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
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
        Me.nudBumpTime.Increment = New Decimal(New Integer() {5, 0, 0, 0})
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
        'lvwBumpReminder
        '
        Me.lvwBumpReminder.AutoArrange = False
        Me.lvwBumpReminder.CheckBoxes = True
        Me.lvwBumpReminder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15})
        Me.lvwBumpReminder.FullRowSelect = True
        Me.lvwBumpReminder.GridLines = True
        Me.lvwBumpReminder.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwBumpReminder.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwBumpReminder.Items6"), System.Windows.Forms.ListViewItem)})
        resources.ApplyResources(Me.lvwBumpReminder, "lvwBumpReminder")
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
        Me.Panel1.Controls.Add(Me.lblBumpInterval)
        Me.Panel1.Controls.Add(Me.nudBumpInterval)
        resources.ApplyResources(Me.Panel1, "Panel1")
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
        Me.nudBumpInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudBumpInterval.Name = "nudBumpInterval"
        Me.nudBumpInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlCalRemainder
        '
        Me.pnlCalRemainder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalRemainder.Controls.Add(Me.GroupBox1)
        Me.pnlCalRemainder.Controls.Add(Me.lvwCalReminder)
        Me.pnlCalRemainder.Controls.Add(Me.chkCalLimitDisp)
        Me.pnlCalRemainder.Controls.Add(Me.pnlCalInterval)
        resources.ApplyResources(Me.pnlCalRemainder, "pnlCalRemainder")
        Me.pnlCalRemainder.Name = "pnlCalRemainder"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeDisable)
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeEnable)
        Me.GroupBox1.Controls.Add(Me.rdoCalLimitTypeNone)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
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
        Me.lvwCalReminder.AutoArrange = False
        Me.lvwCalReminder.CheckBoxes = True
        Me.lvwCalReminder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader14})
        Me.lvwCalReminder.FullRowSelect = True
        Me.lvwCalReminder.GridLines = True
        Me.lvwCalReminder.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwCalReminder.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwCalReminder.Items6"), System.Windows.Forms.ListViewItem)})
        resources.ApplyResources(Me.lvwCalReminder, "lvwCalReminder")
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
        Me.pnlCalInterval.Controls.Add(Me.nudCalInterval)
        Me.pnlCalInterval.Controls.Add(Me.lblCalInterval)
        resources.ApplyResources(Me.pnlCalInterval, "pnlCalInterval")
        Me.pnlCalInterval.Name = "pnlCalInterval"
        '
        'nudCalInterval
        '
        resources.ApplyResources(Me.nudCalInterval, "nudCalInterval")
        Me.nudCalInterval.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudCalInterval.Name = "nudCalInterval"
        Me.nudCalInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblCalInterval
        '
        resources.ApplyResources(Me.lblCalInterval, "lblCalInterval")
        Me.lblCalInterval.Name = "lblCalInterval"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Items.AddRange(New Object() {resources.GetString("cmbLanguage.Items")})
        resources.ApplyResources(Me.cmbLanguage, "cmbLanguage")
        Me.cmbLanguage.Name = "cmbLanguage"
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        '
        'GasSelect
        '
        resources.ApplyResources(Me.GasSelect, "GasSelect")
        Me.GasSelect.Controls.Add(Me.GroupBox5)
        Me.GasSelect.Controls.Add(Me.GroupBox10)
        Me.GasSelect.Name = "GasSelect"
        Me.GasSelect.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.grpCH6)
        Me.GroupBox5.Controls.Add(Me.grpCH5)
        Me.GroupBox5.Controls.Add(Me.grpCH3)
        Me.GroupBox5.Controls.Add(Me.grpCH2)
        Me.GroupBox5.Controls.Add(Me.grpCH4)
        Me.GroupBox5.Controls.Add(Me.grpCH1)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'grpCH6
        '
        Me.grpCH6.Controls.Add(Me.rdoCH6CAT)
        Me.grpCH6.Controls.Add(Me.rdoCH6F3)
        Me.grpCH6.Controls.Add(Me.rdoCH6F2)
        Me.grpCH6.Controls.Add(Me.rdoCH6F1)
        Me.grpCH6.Controls.Add(Me.rdoCH6R3)
        Me.grpCH6.Controls.Add(Me.rdoCH6R2)
        Me.grpCH6.Controls.Add(Me.rdoCH6R1)
        resources.ApplyResources(Me.grpCH6, "grpCH6")
        Me.grpCH6.Name = "grpCH6"
        Me.grpCH6.TabStop = False
        '
        'rdoCH6CAT
        '
        resources.ApplyResources(Me.rdoCH6CAT, "rdoCH6CAT")
        Me.rdoCH6CAT.Name = "rdoCH6CAT"
        Me.rdoCH6CAT.TabStop = True
        Me.rdoCH6CAT.UseVisualStyleBackColor = True
        '
        'rdoCH6F3
        '
        resources.ApplyResources(Me.rdoCH6F3, "rdoCH6F3")
        Me.rdoCH6F3.Checked = True
        Me.rdoCH6F3.Name = "rdoCH6F3"
        Me.rdoCH6F3.TabStop = True
        Me.rdoCH6F3.UseVisualStyleBackColor = True
        '
        'rdoCH6F2
        '
        resources.ApplyResources(Me.rdoCH6F2, "rdoCH6F2")
        Me.rdoCH6F2.Name = "rdoCH6F2"
        Me.rdoCH6F2.TabStop = True
        Me.rdoCH6F2.UseVisualStyleBackColor = True
        '
        'rdoCH6F1
        '
        resources.ApplyResources(Me.rdoCH6F1, "rdoCH6F1")
        Me.rdoCH6F1.Name = "rdoCH6F1"
        Me.rdoCH6F1.UseVisualStyleBackColor = True
        '
        'rdoCH6R3
        '
        resources.ApplyResources(Me.rdoCH6R3, "rdoCH6R3")
        Me.rdoCH6R3.Name = "rdoCH6R3"
        Me.rdoCH6R3.TabStop = True
        Me.rdoCH6R3.UseVisualStyleBackColor = True
        '
        'rdoCH6R2
        '
        resources.ApplyResources(Me.rdoCH6R2, "rdoCH6R2")
        Me.rdoCH6R2.Name = "rdoCH6R2"
        Me.rdoCH6R2.TabStop = True
        Me.rdoCH6R2.UseVisualStyleBackColor = True
        '
        'rdoCH6R1
        '
        resources.ApplyResources(Me.rdoCH6R1, "rdoCH6R1")
        Me.rdoCH6R1.Name = "rdoCH6R1"
        Me.rdoCH6R1.TabStop = True
        Me.rdoCH6R1.UseVisualStyleBackColor = True
        '
        'grpCH5
        '
        Me.grpCH5.Controls.Add(Me.rdoCH5CAT)
        Me.grpCH5.Controls.Add(Me.rdoCH5F3)
        Me.grpCH5.Controls.Add(Me.rdoCH5F2)
        Me.grpCH5.Controls.Add(Me.rdoCH5F1)
        Me.grpCH5.Controls.Add(Me.rdoCH5R3)
        Me.grpCH5.Controls.Add(Me.rdoCH5R2)
        Me.grpCH5.Controls.Add(Me.rdoCH5R1)
        resources.ApplyResources(Me.grpCH5, "grpCH5")
        Me.grpCH5.Name = "grpCH5"
        Me.grpCH5.TabStop = False
        '
        'rdoCH5CAT
        '
        resources.ApplyResources(Me.rdoCH5CAT, "rdoCH5CAT")
        Me.rdoCH5CAT.Name = "rdoCH5CAT"
        Me.rdoCH5CAT.TabStop = True
        Me.rdoCH5CAT.UseVisualStyleBackColor = True
        '
        'rdoCH5F3
        '
        resources.ApplyResources(Me.rdoCH5F3, "rdoCH5F3")
        Me.rdoCH5F3.Name = "rdoCH5F3"
        Me.rdoCH5F3.TabStop = True
        Me.rdoCH5F3.UseVisualStyleBackColor = True
        '
        'rdoCH5F2
        '
        resources.ApplyResources(Me.rdoCH5F2, "rdoCH5F2")
        Me.rdoCH5F2.Checked = True
        Me.rdoCH5F2.Name = "rdoCH5F2"
        Me.rdoCH5F2.TabStop = True
        Me.rdoCH5F2.UseVisualStyleBackColor = True
        '
        'rdoCH5F1
        '
        resources.ApplyResources(Me.rdoCH5F1, "rdoCH5F1")
        Me.rdoCH5F1.Name = "rdoCH5F1"
        Me.rdoCH5F1.TabStop = True
        Me.rdoCH5F1.UseVisualStyleBackColor = True
        '
        'rdoCH5R3
        '
        resources.ApplyResources(Me.rdoCH5R3, "rdoCH5R3")
        Me.rdoCH5R3.Name = "rdoCH5R3"
        Me.rdoCH5R3.TabStop = True
        Me.rdoCH5R3.UseVisualStyleBackColor = True
        '
        'rdoCH5R2
        '
        resources.ApplyResources(Me.rdoCH5R2, "rdoCH5R2")
        Me.rdoCH5R2.Name = "rdoCH5R2"
        Me.rdoCH5R2.TabStop = True
        Me.rdoCH5R2.UseVisualStyleBackColor = True
        '
        'rdoCH5R1
        '
        resources.ApplyResources(Me.rdoCH5R1, "rdoCH5R1")
        Me.rdoCH5R1.Name = "rdoCH5R1"
        Me.rdoCH5R1.TabStop = True
        Me.rdoCH5R1.UseVisualStyleBackColor = True
        '
        'grpCH3
        '
        Me.grpCH3.Controls.Add(Me.rdoCH3CAT)
        Me.grpCH3.Controls.Add(Me.rdoCH3F3)
        Me.grpCH3.Controls.Add(Me.rdoCH3F2)
        Me.grpCH3.Controls.Add(Me.rdoCH3F1)
        Me.grpCH3.Controls.Add(Me.rdoCH3R3)
        Me.grpCH3.Controls.Add(Me.rdoCH3R2)
        Me.grpCH3.Controls.Add(Me.rdoCH3R1)
        resources.ApplyResources(Me.grpCH3, "grpCH3")
        Me.grpCH3.Name = "grpCH3"
        Me.grpCH3.TabStop = False
        '
        'rdoCH3CAT
        '
        resources.ApplyResources(Me.rdoCH3CAT, "rdoCH3CAT")
        Me.rdoCH3CAT.Name = "rdoCH3CAT"
        Me.rdoCH3CAT.TabStop = True
        Me.rdoCH3CAT.UseVisualStyleBackColor = True
        '
        'rdoCH3F3
        '
        resources.ApplyResources(Me.rdoCH3F3, "rdoCH3F3")
        Me.rdoCH3F3.Name = "rdoCH3F3"
        Me.rdoCH3F3.TabStop = True
        Me.rdoCH3F3.UseVisualStyleBackColor = True
        '
        'rdoCH3F2
        '
        resources.ApplyResources(Me.rdoCH3F2, "rdoCH3F2")
        Me.rdoCH3F2.Name = "rdoCH3F2"
        Me.rdoCH3F2.TabStop = True
        Me.rdoCH3F2.UseVisualStyleBackColor = True
        '
        'rdoCH3F1
        '
        resources.ApplyResources(Me.rdoCH3F1, "rdoCH3F1")
        Me.rdoCH3F1.Name = "rdoCH3F1"
        Me.rdoCH3F1.TabStop = True
        Me.rdoCH3F1.UseVisualStyleBackColor = True
        '
        'rdoCH3R3
        '
        resources.ApplyResources(Me.rdoCH3R3, "rdoCH3R3")
        Me.rdoCH3R3.Checked = True
        Me.rdoCH3R3.Name = "rdoCH3R3"
        Me.rdoCH3R3.TabStop = True
        Me.rdoCH3R3.UseVisualStyleBackColor = True
        '
        'rdoCH3R2
        '
        resources.ApplyResources(Me.rdoCH3R2, "rdoCH3R2")
        Me.rdoCH3R2.Name = "rdoCH3R2"
        Me.rdoCH3R2.TabStop = True
        Me.rdoCH3R2.UseVisualStyleBackColor = True
        '
        'rdoCH3R1
        '
        resources.ApplyResources(Me.rdoCH3R1, "rdoCH3R1")
        Me.rdoCH3R1.Name = "rdoCH3R1"
        Me.rdoCH3R1.TabStop = True
        Me.rdoCH3R1.UseVisualStyleBackColor = True
        '
        'grpCH2
        '
        Me.grpCH2.Controls.Add(Me.rdoCH2CAT)
        Me.grpCH2.Controls.Add(Me.rdoCH2F3)
        Me.grpCH2.Controls.Add(Me.rdoCH2F2)
        Me.grpCH2.Controls.Add(Me.rdoCH2F1)
        Me.grpCH2.Controls.Add(Me.rdoCH2R3)
        Me.grpCH2.Controls.Add(Me.rdoCH2R2)
        Me.grpCH2.Controls.Add(Me.rdoCH2R1)
        resources.ApplyResources(Me.grpCH2, "grpCH2")
        Me.grpCH2.Name = "grpCH2"
        Me.grpCH2.TabStop = False
        '
        'rdoCH2CAT
        '
        resources.ApplyResources(Me.rdoCH2CAT, "rdoCH2CAT")
        Me.rdoCH2CAT.Name = "rdoCH2CAT"
        Me.rdoCH2CAT.TabStop = True
        Me.rdoCH2CAT.UseVisualStyleBackColor = True
        '
        'rdoCH2F3
        '
        resources.ApplyResources(Me.rdoCH2F3, "rdoCH2F3")
        Me.rdoCH2F3.Name = "rdoCH2F3"
        Me.rdoCH2F3.TabStop = True
        Me.rdoCH2F3.UseVisualStyleBackColor = True
        '
        'rdoCH2F2
        '
        resources.ApplyResources(Me.rdoCH2F2, "rdoCH2F2")
        Me.rdoCH2F2.Name = "rdoCH2F2"
        Me.rdoCH2F2.TabStop = True
        Me.rdoCH2F2.UseVisualStyleBackColor = True
        '
        'rdoCH2F1
        '
        resources.ApplyResources(Me.rdoCH2F1, "rdoCH2F1")
        Me.rdoCH2F1.Name = "rdoCH2F1"
        Me.rdoCH2F1.TabStop = True
        Me.rdoCH2F1.UseVisualStyleBackColor = True
        '
        'rdoCH2R3
        '
        resources.ApplyResources(Me.rdoCH2R3, "rdoCH2R3")
        Me.rdoCH2R3.Name = "rdoCH2R3"
        Me.rdoCH2R3.TabStop = True
        Me.rdoCH2R3.UseVisualStyleBackColor = True
        '
        'rdoCH2R2
        '
        resources.ApplyResources(Me.rdoCH2R2, "rdoCH2R2")
        Me.rdoCH2R2.Checked = True
        Me.rdoCH2R2.Name = "rdoCH2R2"
        Me.rdoCH2R2.TabStop = True
        Me.rdoCH2R2.UseVisualStyleBackColor = True
        '
        'rdoCH2R1
        '
        resources.ApplyResources(Me.rdoCH2R1, "rdoCH2R1")
        Me.rdoCH2R1.Name = "rdoCH2R1"
        Me.rdoCH2R1.TabStop = True
        Me.rdoCH2R1.UseVisualStyleBackColor = True
        '
        'grpCH4
        '
        Me.grpCH4.Controls.Add(Me.rdoCH4CAT)
        Me.grpCH4.Controls.Add(Me.rdoCH4F3)
        Me.grpCH4.Controls.Add(Me.rdoCH4F2)
        Me.grpCH4.Controls.Add(Me.rdoCH4F1)
        Me.grpCH4.Controls.Add(Me.rdoCH4R3)
        Me.grpCH4.Controls.Add(Me.rdoCH4R2)
        Me.grpCH4.Controls.Add(Me.rdoCH4R1)
        resources.ApplyResources(Me.grpCH4, "grpCH4")
        Me.grpCH4.Name = "grpCH4"
        Me.grpCH4.TabStop = False
        '
        'rdoCH4CAT
        '
        resources.ApplyResources(Me.rdoCH4CAT, "rdoCH4CAT")
        Me.rdoCH4CAT.Name = "rdoCH4CAT"
        Me.rdoCH4CAT.TabStop = True
        Me.rdoCH4CAT.UseVisualStyleBackColor = True
        '
        'rdoCH4F3
        '
        resources.ApplyResources(Me.rdoCH4F3, "rdoCH4F3")
        Me.rdoCH4F3.Name = "rdoCH4F3"
        Me.rdoCH4F3.TabStop = True
        Me.rdoCH4F3.UseVisualStyleBackColor = True
        '
        'rdoCH4F2
        '
        resources.ApplyResources(Me.rdoCH4F2, "rdoCH4F2")
        Me.rdoCH4F2.Name = "rdoCH4F2"
        Me.rdoCH4F2.TabStop = True
        Me.rdoCH4F2.UseVisualStyleBackColor = True
        '
        'rdoCH4F1
        '
        resources.ApplyResources(Me.rdoCH4F1, "rdoCH4F1")
        Me.rdoCH4F1.Checked = True
        Me.rdoCH4F1.Name = "rdoCH4F1"
        Me.rdoCH4F1.TabStop = True
        Me.rdoCH4F1.UseVisualStyleBackColor = True
        '
        'rdoCH4R3
        '
        resources.ApplyResources(Me.rdoCH4R3, "rdoCH4R3")
        Me.rdoCH4R3.Name = "rdoCH4R3"
        Me.rdoCH4R3.TabStop = True
        Me.rdoCH4R3.UseVisualStyleBackColor = True
        '
        'rdoCH4R2
        '
        resources.ApplyResources(Me.rdoCH4R2, "rdoCH4R2")
        Me.rdoCH4R2.Name = "rdoCH4R2"
        Me.rdoCH4R2.TabStop = True
        Me.rdoCH4R2.UseVisualStyleBackColor = True
        '
        'rdoCH4R1
        '
        resources.ApplyResources(Me.rdoCH4R1, "rdoCH4R1")
        Me.rdoCH4R1.Name = "rdoCH4R1"
        Me.rdoCH4R1.TabStop = True
        Me.rdoCH4R1.UseVisualStyleBackColor = True
        '
        'grpCH1
        '
        Me.grpCH1.Controls.Add(Me.rdoCH1CAT)
        Me.grpCH1.Controls.Add(Me.rdoCH1F3)
        Me.grpCH1.Controls.Add(Me.rdoCH1F2)
        Me.grpCH1.Controls.Add(Me.rdoCH1F1)
        Me.grpCH1.Controls.Add(Me.rdoCH1R3)
        Me.grpCH1.Controls.Add(Me.rdoCH1R2)
        Me.grpCH1.Controls.Add(Me.rdoCH1R1)
        resources.ApplyResources(Me.grpCH1, "grpCH1")
        Me.grpCH1.Name = "grpCH1"
        Me.grpCH1.TabStop = False
        '
        'rdoCH1CAT
        '
        resources.ApplyResources(Me.rdoCH1CAT, "rdoCH1CAT")
        Me.rdoCH1CAT.Name = "rdoCH1CAT"
        Me.rdoCH1CAT.TabStop = True
        Me.rdoCH1CAT.UseVisualStyleBackColor = True
        '
        'rdoCH1F3
        '
        resources.ApplyResources(Me.rdoCH1F3, "rdoCH1F3")
        Me.rdoCH1F3.Name = "rdoCH1F3"
        Me.rdoCH1F3.TabStop = True
        Me.rdoCH1F3.UseVisualStyleBackColor = True
        '
        'rdoCH1F2
        '
        resources.ApplyResources(Me.rdoCH1F2, "rdoCH1F2")
        Me.rdoCH1F2.Name = "rdoCH1F2"
        Me.rdoCH1F2.TabStop = True
        Me.rdoCH1F2.UseVisualStyleBackColor = True
        '
        'rdoCH1F1
        '
        resources.ApplyResources(Me.rdoCH1F1, "rdoCH1F1")
        Me.rdoCH1F1.Name = "rdoCH1F1"
        Me.rdoCH1F1.TabStop = True
        Me.rdoCH1F1.UseVisualStyleBackColor = True
        '
        'rdoCH1R3
        '
        resources.ApplyResources(Me.rdoCH1R3, "rdoCH1R3")
        Me.rdoCH1R3.Name = "rdoCH1R3"
        Me.rdoCH1R3.TabStop = True
        Me.rdoCH1R3.UseVisualStyleBackColor = True
        '
        'rdoCH1R2
        '
        resources.ApplyResources(Me.rdoCH1R2, "rdoCH1R2")
        Me.rdoCH1R2.Name = "rdoCH1R2"
        Me.rdoCH1R2.TabStop = True
        Me.rdoCH1R2.UseVisualStyleBackColor = True
        '
        'rdoCH1R1
        '
        resources.ApplyResources(Me.rdoCH1R1, "rdoCH1R1")
        Me.rdoCH1R1.Checked = True
        Me.rdoCH1R1.Name = "rdoCH1R1"
        Me.rdoCH1R1.TabStop = True
        Me.rdoCH1R1.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnSensorActivate)
        Me.GroupBox10.Controls.Add(Me.chkCAT)
        Me.GroupBox10.Controls.Add(Me.chkF3)
        Me.GroupBox10.Controls.Add(Me.chkF2)
        Me.GroupBox10.Controls.Add(Me.chkF1)
        Me.GroupBox10.Controls.Add(Me.chkR3)
        Me.GroupBox10.Controls.Add(Me.chkR2)
        Me.GroupBox10.Controls.Add(Me.chkR1)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        '
        'btnSensorActivate
        '
        resources.ApplyResources(Me.btnSensorActivate, "btnSensorActivate")
        Me.btnSensorActivate.Name = "btnSensorActivate"
        Me.btnSensorActivate.UseVisualStyleBackColor = True
        '
        'chkCAT
        '
        resources.ApplyResources(Me.chkCAT, "chkCAT")
        Me.chkCAT.Checked = True
        Me.chkCAT.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkCAT.Name = "chkCAT"
        Me.chkCAT.UseVisualStyleBackColor = True
        '
        'chkF3
        '
        resources.ApplyResources(Me.chkF3, "chkF3")
        Me.chkF3.Checked = True
        Me.chkF3.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkF3.Name = "chkF3"
        Me.chkF3.UseVisualStyleBackColor = True
        '
        'chkF2
        '
        resources.ApplyResources(Me.chkF2, "chkF2")
        Me.chkF2.Checked = True
        Me.chkF2.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkF2.Name = "chkF2"
        Me.chkF2.UseVisualStyleBackColor = True
        '
        'chkF1
        '
        resources.ApplyResources(Me.chkF1, "chkF1")
        Me.chkF1.Checked = True
        Me.chkF1.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkF1.Name = "chkF1"
        Me.chkF1.UseVisualStyleBackColor = True
        '
        'chkR3
        '
        resources.ApplyResources(Me.chkR3, "chkR3")
        Me.chkR3.Checked = True
        Me.chkR3.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkR3.Name = "chkR3"
        Me.chkR3.UseVisualStyleBackColor = True
        '
        'chkR2
        '
        resources.ApplyResources(Me.chkR2, "chkR2")
        Me.chkR2.Checked = True
        Me.chkR2.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkR2.Name = "chkR2"
        Me.chkR2.UseVisualStyleBackColor = True
        '
        'chkR1
        '
        resources.ApplyResources(Me.chkR1, "chkR1")
        Me.chkR1.Checked = True
        Me.chkR1.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkR1.Name = "chkR1"
        Me.chkR1.UseVisualStyleBackColor = True
        '
        'Pump
        '
        resources.ApplyResources(Me.Pump, "Pump")
        Me.Pump.Controls.Add(Me.pnlManualThreshold)
        Me.Pump.Name = "Pump"
        Me.Pump.UseVisualStyleBackColor = True
        '
        'pnlManualThreshold
        '
        Me.pnlManualThreshold.Controls.Add(Me.grpCP)
        Me.pnlManualThreshold.Controls.Add(Me.grpHF)
        resources.ApplyResources(Me.pnlManualThreshold, "pnlManualThreshold")
        Me.pnlManualThreshold.Name = "pnlManualThreshold"
        '
        'grpCP
        '
        Me.grpCP.Controls.Add(Me.btnCPR1)
        Me.grpCP.Controls.Add(Me.btnCPR0)
        Me.grpCP.Controls.Add(Me.btnCPW1)
        Me.grpCP.Controls.Add(Me.btnCPW0)
        Me.grpCP.Controls.Add(Me.Label50)
        Me.grpCP.Controls.Add(Me.nudCP1)
        Me.grpCP.Controls.Add(Me.Label51)
        Me.grpCP.Controls.Add(Me.nudCP0)
        resources.ApplyResources(Me.grpCP, "grpCP")
        Me.grpCP.Name = "grpCP"
        Me.grpCP.TabStop = False
        '
        'btnCPR1
        '
        resources.ApplyResources(Me.btnCPR1, "btnCPR1")
        Me.btnCPR1.Name = "btnCPR1"
        Me.btnCPR1.UseVisualStyleBackColor = True
        '
        'btnCPR0
        '
        resources.ApplyResources(Me.btnCPR0, "btnCPR0")
        Me.btnCPR0.Name = "btnCPR0"
        Me.btnCPR0.UseVisualStyleBackColor = True
        '
        'btnCPW1
        '
        resources.ApplyResources(Me.btnCPW1, "btnCPW1")
        Me.btnCPW1.Name = "btnCPW1"
        Me.btnCPW1.UseVisualStyleBackColor = True
        '
        'btnCPW0
        '
        resources.ApplyResources(Me.btnCPW0, "btnCPW0")
        Me.btnCPW0.Name = "btnCPW0"
        Me.btnCPW0.UseVisualStyleBackColor = True
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'nudCP1
        '
        resources.ApplyResources(Me.nudCP1, "nudCP1")
        Me.nudCP1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudCP1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudCP1.Name = "nudCP1"
        Me.nudCP1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'nudCP0
        '
        resources.ApplyResources(Me.nudCP0, "nudCP0")
        Me.nudCP0.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudCP0.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudCP0.Name = "nudCP0"
        Me.nudCP0.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'grpHF
        '
        Me.grpHF.Controls.Add(Me.btnHFR)
        Me.grpHF.Controls.Add(Me.btnHFW)
        Me.grpHF.Controls.Add(Me.Label49)
        Me.grpHF.Controls.Add(Me.Label48)
        Me.grpHF.Controls.Add(Me.nudHF2)
        Me.grpHF.Controls.Add(Me.nudHF1)
        resources.ApplyResources(Me.grpHF, "grpHF")
        Me.grpHF.Name = "grpHF"
        Me.grpHF.TabStop = False
        '
        'btnHFR
        '
        resources.ApplyResources(Me.btnHFR, "btnHFR")
        Me.btnHFR.Name = "btnHFR"
        Me.btnHFR.UseVisualStyleBackColor = True
        '
        'btnHFW
        '
        resources.ApplyResources(Me.btnHFW, "btnHFW")
        Me.btnHFW.Name = "btnHFW"
        Me.btnHFW.UseVisualStyleBackColor = True
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'nudHF2
        '
        resources.ApplyResources(Me.nudHF2, "nudHF2")
        Me.nudHF2.Maximum = New Decimal(New Integer() {944, 0, 0, 0})
        Me.nudHF2.Minimum = New Decimal(New Integer() {54, 0, 0, 0})
        Me.nudHF2.Name = "nudHF2"
        Me.nudHF2.ReadOnly = True
        Me.nudHF2.Value = New Decimal(New Integer() {54, 0, 0, 0})
        '
        'nudHF1
        '
        resources.ApplyResources(Me.nudHF1, "nudHF1")
        Me.nudHF1.Maximum = New Decimal(New Integer() {944, 0, 0, 0})
        Me.nudHF1.Minimum = New Decimal(New Integer() {54, 0, 0, 0})
        Me.nudHF1.Name = "nudHF1"
        Me.nudHF1.ReadOnly = True
        Me.nudHF1.Value = New Decimal(New Integer() {54, 0, 0, 0})
        '
        'Factory
        '
        resources.ApplyResources(Me.Factory, "Factory")
        Me.Factory.Controls.Add(Me.chkG8)
        Me.Factory.Controls.Add(Me.pnlINHN)
        Me.Factory.Controls.Add(Me.chkLF)
        Me.Factory.Controls.Add(Me.chkX7_1)
        Me.Factory.Controls.Add(Me.chkX7_0)
        Me.Factory.Controls.Add(Me.chkXE)
        Me.Factory.Controls.Add(Me.grpRadio)
        Me.Factory.Controls.Add(Me.pnlAltevio)
        Me.Factory.Controls.Add(Me.Label32)
        Me.Factory.Controls.Add(Me.txtBN)
        Me.Factory.Controls.Add(Me.cmbBN)
        Me.Factory.Controls.Add(Me.lblBN)
        Me.Factory.Controls.Add(Me.chkDispCalMax)
        Me.Factory.Controls.Add(Me.grpOU)
        Me.Factory.Controls.Add(Me.chkH9)
        Me.Factory.Controls.Add(Me.chkWarmupCorrection)
        Me.Factory.Controls.Add(Me.pnlBLEtest)
        Me.Factory.Controls.Add(Me.cmbHY)
        Me.Factory.Controls.Add(Me.btnHE)
        Me.Factory.Controls.Add(Me.btnHY)
        Me.Factory.Controls.Add(Me.pnlCompare)
        Me.Factory.Controls.Add(Me.chkBLEfunction)
        Me.Factory.Controls.Add(Me.grpNVI)
        Me.Factory.Controls.Add(Me.GroupBox13)
        Me.Factory.Controls.Add(Me.btnClearLog)
        Me.Factory.Controls.Add(Me.btnRestoreFactory)
        Me.Factory.Controls.Add(Me.btnDefault)
        Me.Factory.Controls.Add(Me.btnFalshCheck)
        Me.Factory.Controls.Add(Me.btnClearPower)
        Me.Factory.Controls.Add(Me.btnFRAM)
        Me.Factory.Controls.Add(Me.btnFlash)
        Me.Factory.Controls.Add(Me.chkSaveDefault)
        Me.Factory.Name = "Factory"
        Me.Factory.UseVisualStyleBackColor = True
        '
        'chkG8
        '
        resources.ApplyResources(Me.chkG8, "chkG8")
        Me.chkG8.Name = "chkG8"
        Me.chkG8.UseVisualStyleBackColor = True
        '
        'pnlINHN
        '
        Me.pnlINHN.Controls.Add(Me.txtHNlast)
        Me.pnlINHN.Controls.Add(Me.Label14)
        Me.pnlINHN.Controls.Add(Me.txtSerialNo)
        Me.pnlINHN.Controls.Add(Me.Label8)
        Me.pnlINHN.Controls.Add(Me.txtHN)
        Me.pnlINHN.Controls.Add(Me.pnlINHNbtn)
        resources.ApplyResources(Me.pnlINHN, "pnlINHN")
        Me.pnlINHN.Name = "pnlINHN"
        '
        'txtHNlast
        '
        resources.ApplyResources(Me.txtHNlast, "txtHNlast")
        Me.txtHNlast.Name = "txtHNlast"
        Me.txtHNlast.ReadOnly = True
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
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtHN
        '
        resources.ApplyResources(Me.txtHN, "txtHN")
        Me.txtHN.Name = "txtHN"
        Me.txtHN.TabStop = False
        '
        'pnlINHNbtn
        '
        Me.pnlINHNbtn.Controls.Add(Me.chkCopySerialNo)
        Me.pnlINHNbtn.Controls.Add(Me.btnNextNo)
        Me.pnlINHNbtn.Controls.Add(Me.btnNextIN)
        resources.ApplyResources(Me.pnlINHNbtn, "pnlINHNbtn")
        Me.pnlINHNbtn.Name = "pnlINHNbtn"
        '
        'chkCopySerialNo
        '
        resources.ApplyResources(Me.chkCopySerialNo, "chkCopySerialNo")
        Me.chkCopySerialNo.Name = "chkCopySerialNo"
        Me.chkCopySerialNo.UseVisualStyleBackColor = True
        '
        'btnNextNo
        '
        resources.ApplyResources(Me.btnNextNo, "btnNextNo")
        Me.btnNextNo.Name = "btnNextNo"
        Me.btnNextNo.UseVisualStyleBackColor = True
        '
        'btnNextIN
        '
        resources.ApplyResources(Me.btnNextIN, "btnNextIN")
        Me.btnNextIN.Name = "btnNextIN"
        Me.btnNextIN.UseVisualStyleBackColor = True
        '
        'chkLF
        '
        resources.ApplyResources(Me.chkLF, "chkLF")
        Me.chkLF.Name = "chkLF"
        Me.chkLF.UseVisualStyleBackColor = True
        '
        'chkX7_1
        '
        resources.ApplyResources(Me.chkX7_1, "chkX7_1")
        Me.chkX7_1.Name = "chkX7_1"
        Me.chkX7_1.UseVisualStyleBackColor = True
        '
        'chkX7_0
        '
        resources.ApplyResources(Me.chkX7_0, "chkX7_0")
        Me.chkX7_0.Name = "chkX7_0"
        Me.chkX7_0.UseVisualStyleBackColor = True
        '
        'chkXE
        '
        resources.ApplyResources(Me.chkXE, "chkXE")
        Me.chkXE.Name = "chkXE"
        Me.chkXE.UseVisualStyleBackColor = True
        '
        'grpRadio
        '
        Me.grpRadio.Controls.Add(Me.dgvRadioString)
        resources.ApplyResources(Me.grpRadio, "grpRadio")
        Me.grpRadio.Name = "grpRadio"
        Me.grpRadio.TabStop = False
        '
        'dgvRadioString
        '
        Me.dgvRadioString.AllowUserToAddRows = False
        Me.dgvRadioString.AllowUserToDeleteRows = False
        Me.dgvRadioString.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRadioString.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        resources.ApplyResources(Me.dgvRadioString, "dgvRadioString")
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
        'pnlAltevio
        '
        Me.pnlAltevio.Controls.Add(Me.txtSPENo)
        Me.pnlAltevio.Controls.Add(Me.Label39)
        resources.ApplyResources(Me.pnlAltevio, "pnlAltevio")
        Me.pnlAltevio.Name = "pnlAltevio"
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
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'txtBN
        '
        resources.ApplyResources(Me.txtBN, "txtBN")
        Me.txtBN.Name = "txtBN"
        '
        'cmbBN
        '
        Me.cmbBN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBN.FormattingEnabled = True
        Me.cmbBN.Items.AddRange(New Object() {resources.GetString("cmbBN.Items"), resources.GetString("cmbBN.Items1"), resources.GetString("cmbBN.Items2"), resources.GetString("cmbBN.Items3"), resources.GetString("cmbBN.Items4")})
        resources.ApplyResources(Me.cmbBN, "cmbBN")
        Me.cmbBN.Name = "cmbBN"
        '
        'lblBN
        '
        resources.ApplyResources(Me.lblBN, "lblBN")
        Me.lblBN.Name = "lblBN"
        '
        'chkDispCalMax
        '
        resources.ApplyResources(Me.chkDispCalMax, "chkDispCalMax")
        Me.chkDispCalMax.Name = "chkDispCalMax"
        '
        'grpOU
        '
        Me.grpOU.Controls.Add(Me.Label28)
        Me.grpOU.Controls.Add(Me.Label23)
        Me.grpOU.Controls.Add(Me.nudMinutes)
        Me.grpOU.Controls.Add(Me.nudHour)
        resources.ApplyResources(Me.grpOU, "grpOU")
        Me.grpOU.Name = "grpOU"
        Me.grpOU.TabStop = False
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'nudMinutes
        '
        resources.ApplyResources(Me.nudMinutes, "nudMinutes")
        Me.nudMinutes.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nudMinutes.Minimum = New Decimal(New Integer() {59, 0, 0, -2147483648})
        Me.nudMinutes.Name = "nudMinutes"
        '
        'nudHour
        '
        resources.ApplyResources(Me.nudHour, "nudHour")
        Me.nudHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudHour.Minimum = New Decimal(New Integer() {23, 0, 0, -2147483648})
        Me.nudHour.Name = "nudHour"
        '
        'chkH9
        '
        resources.ApplyResources(Me.chkH9, "chkH9")
        Me.chkH9.Name = "chkH9"
        Me.chkH9.UseVisualStyleBackColor = True
        '
        'chkWarmupCorrection
        '
        resources.ApplyResources(Me.chkWarmupCorrection, "chkWarmupCorrection")
        Me.chkWarmupCorrection.Name = "chkWarmupCorrection"
        Me.chkWarmupCorrection.UseVisualStyleBackColor = True
        '
        'pnlBLEtest
        '
        Me.pnlBLEtest.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBLEtest.Controls.Add(Me.btnBLEStop)
        Me.pnlBLEtest.Controls.Add(Me.btnBLEStart)
        Me.pnlBLEtest.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.pnlBLEtest, "pnlBLEtest")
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
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'cmbHY
        '
        Me.cmbHY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHY.FormattingEnabled = True
        Me.cmbHY.Items.AddRange(New Object() {resources.GetString("cmbHY.Items"), resources.GetString("cmbHY.Items1"), resources.GetString("cmbHY.Items2")})
        resources.ApplyResources(Me.cmbHY, "cmbHY")
        Me.cmbHY.Name = "cmbHY"
        '
        'btnHE
        '
        resources.ApplyResources(Me.btnHE, "btnHE")
        Me.btnHE.Name = "btnHE"
        Me.btnHE.UseVisualStyleBackColor = True
        '
        'btnHY
        '
        resources.ApplyResources(Me.btnHY, "btnHY")
        Me.btnHY.Name = "btnHY"
        Me.btnHY.UseVisualStyleBackColor = True
        '
        'pnlCompare
        '
        Me.pnlCompare.Controls.Add(Me.lvwComp)
        Me.pnlCompare.Controls.Add(Me.btnCompare)
        resources.ApplyResources(Me.pnlCompare, "pnlCompare")
        Me.pnlCompare.Name = "pnlCompare"
        '
        'lvwComp
        '
        Me.lvwComp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader67})
        Me.lvwComp.GridLines = True
        resources.ApplyResources(Me.lvwComp, "lvwComp")
        Me.lvwComp.Name = "lvwComp"
        Me.lvwComp.UseCompatibleStateImageBehavior = False
        Me.lvwComp.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = General_AppMessage.Setup13cmb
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
        'grpNVI
        '
        Me.grpNVI.Controls.Add(Me.dgvNCI)
        resources.ApplyResources(Me.grpNVI, "grpNVI")
        Me.grpNVI.Name = "grpNVI"
        Me.grpNVI.TabStop = False
        '
        'dgvNCI
        '
        Me.dgvNCI.AllowUserToAddRows = False
        Me.dgvNCI.AllowUserToDeleteRows = False
        Me.dgvNCI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNCI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.ColumnHi, Me.ColumnLo})
        resources.ApplyResources(Me.dgvNCI, "dgvNCI")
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
        'ColumnLo
        '
        Me.ColumnLo.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        resources.ApplyResources(Me.ColumnLo, "ColumnLo")
        Me.ColumnLo.Items.AddRange(New Object() {"OFF", "ON", "Download"})
        Me.ColumnLo.Name = "ColumnLo"
        Me.ColumnLo.ReadOnly = True
        Me.ColumnLo.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnLo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.rdo8M)
        Me.GroupBox13.Controls.Add(Me.rdo4_1M)
        Me.GroupBox13.Controls.Add(Me.rdo4M)
        resources.ApplyResources(Me.GroupBox13, "GroupBox13")
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabStop = False
        '
        'rdo8M
        '
        resources.ApplyResources(Me.rdo8M, "rdo8M")
        Me.rdo8M.Name = "rdo8M"
        Me.rdo8M.UseVisualStyleBackColor = True
        '
        'rdo4_1M
        '
        resources.ApplyResources(Me.rdo4_1M, "rdo4_1M")
        Me.rdo4_1M.Name = "rdo4_1M"
        Me.rdo4_1M.UseVisualStyleBackColor = True
        '
        'rdo4M
        '
        resources.ApplyResources(Me.rdo4M, "rdo4M")
        Me.rdo4M.Checked = True
        Me.rdo4M.Name = "rdo4M"
        Me.rdo4M.TabStop = True
        Me.rdo4M.UseVisualStyleBackColor = True
        '
        'btnClearLog
        '
        resources.ApplyResources(Me.btnClearLog, "btnClearLog")
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'btnRestoreFactory
        '
        resources.ApplyResources(Me.btnRestoreFactory, "btnRestoreFactory")
        Me.btnRestoreFactory.Name = "btnRestoreFactory"
        Me.btnRestoreFactory.UseVisualStyleBackColor = True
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
        'chkSaveDefault
        '
        resources.ApplyResources(Me.chkSaveDefault, "chkSaveDefault")
        Me.chkSaveDefault.ForeColor = System.Drawing.Color.Red
        Me.chkSaveDefault.Name = "chkSaveDefault"
        '
        'pnlParameterSetting1
        '
        resources.ApplyResources(Me.pnlParameterSetting1, "pnlParameterSetting1")
        Me.pnlParameterSetting1.Name = "pnlParameterSetting1"
        '
        'tpgSensorSetting
        '
        Me.tpgSensorSetting.Controls.Add(Me.ChControl7)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl6)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl5)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl4)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl3)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl2)
        Me.tpgSensorSetting.Controls.Add(Me.ChControl1)
        Me.tpgSensorSetting.Controls.Add(Me.chkAsAlarmDefault)
        Me.tpgSensorSetting.Controls.Add(Me.btnResetAlarm)
        resources.ApplyResources(Me.tpgSensorSetting, "tpgSensorSetting")
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        Me.tpgSensorSetting.UseVisualStyleBackColor = True
        '
        'chkAsAlarmDefault
        '
        resources.ApplyResources(Me.chkAsAlarmDefault, "chkAsAlarmDefault")
        Me.chkAsAlarmDefault.ForeColor = System.Drawing.Color.Red
        Me.chkAsAlarmDefault.Name = "chkAsAlarmDefault"
        '
        'btnResetAlarm
        '
        resources.ApplyResources(Me.btnResetAlarm, "btnResetAlarm")
        Me.btnResetAlarm.Name = "btnResetAlarm"
        Me.btnResetAlarm.UseVisualStyleBackColor = True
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
        Me.dgvStation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.No, Me.Station})
        resources.ApplyResources(Me.dgvStation, "dgvStation")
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
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUser.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        resources.ApplyResources(Me.dgvUser, "dgvUser")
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
        Me.tpgSensorState.Controls.Add(Me.lblLongitude)
        Me.tpgSensorState.Controls.Add(Me.lblLatitude)
        Me.tpgSensorState.Controls.Add(Me.txtLongitude)
        Me.tpgSensorState.Controls.Add(Me.txtLatitude)
        Me.tpgSensorState.Controls.Add(Me.tabSOBO)
        Me.tpgSensorState.Controls.Add(Me.Label47)
        Me.tpgSensorState.Controls.Add(Me.Label46)
        Me.tpgSensorState.Controls.Add(Me.txtVolt)
        Me.tpgSensorState.Controls.Add(Me.txtBatterySts)
        Me.tpgSensorState.Controls.Add(Me.chkDH)
        Me.tpgSensorState.Controls.Add(Me.btnDH)
        Me.tpgSensorState.Controls.Add(Me.lvwBodyStatus)
        Me.tpgSensorState.Controls.Add(Me.lvwCH6)
        Me.tpgSensorState.Controls.Add(Me.lvwCH5)
        Me.tpgSensorState.Controls.Add(Me.lvwCH4)
        Me.tpgSensorState.Controls.Add(Me.lvwCH3)
        Me.tpgSensorState.Controls.Add(Me.lvwCH2)
        Me.tpgSensorState.Controls.Add(Me.lvwCH1)
        Me.tpgSensorState.Controls.Add(Me.PnlCalCmd)
        resources.ApplyResources(Me.tpgSensorState, "tpgSensorState")
        Me.tpgSensorState.Name = "tpgSensorState"
        Me.tpgSensorState.UseVisualStyleBackColor = True
        '
        'lblLongitude
        '
        resources.ApplyResources(Me.lblLongitude, "lblLongitude")
        Me.lblLongitude.Name = "lblLongitude"
        '
        'lblLatitude
        '
        resources.ApplyResources(Me.lblLatitude, "lblLatitude")
        Me.lblLatitude.Name = "lblLatitude"
        '
        'txtLongitude
        '
        resources.ApplyResources(Me.txtLongitude, "txtLongitude")
        Me.txtLongitude.Name = "txtLongitude"
        Me.txtLongitude.ReadOnly = True
        '
        'txtLatitude
        '
        resources.ApplyResources(Me.txtLatitude, "txtLatitude")
        Me.txtLatitude.Name = "txtLatitude"
        Me.txtLatitude.ReadOnly = True
        '
        'tabSOBO
        '
        Me.tabSOBO.Controls.Add(Me.TabPage4)
        Me.tabSOBO.Controls.Add(Me.TabPage5)
        Me.tabSOBO.Controls.Add(Me.TabPage6)
        Me.tabSOBO.Controls.Add(Me.TabPage7)
        Me.tabSOBO.Controls.Add(Me.TabPage8)
        Me.tabSOBO.Controls.Add(Me.TabPage9)
        Me.tabSOBO.Controls.Add(Me.TabPage10)
        resources.ApplyResources(Me.tabSOBO, "tabSOBO")
        Me.tabSOBO.Name = "tabSOBO"
        Me.tabSOBO.SelectedIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lvwBO1)
        Me.TabPage4.Controls.Add(Me.lvwSO1)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lvwBO1
        '
        Me.lvwBO1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader21, Me.ColumnHeader22})
        resources.ApplyResources(Me.lvwBO1, "lvwBO1")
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
        'lvwSO1
        '
        Me.lvwSO1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
        resources.ApplyResources(Me.lvwSO1, "lvwSO1")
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
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lvwBO2)
        Me.TabPage5.Controls.Add(Me.lvwSO2)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lvwBO2
        '
        Me.lvwBO2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader23, Me.ColumnHeader24, Me.ColumnHeader25, Me.ColumnHeader26})
        resources.ApplyResources(Me.lvwBO2, "lvwBO2")
        Me.lvwBO2.GridLines = True
        Me.lvwBO2.Name = "lvwBO2"
        Me.lvwBO2.UseCompatibleStateImageBehavior = False
        Me.lvwBO2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader23
        '
        resources.ApplyResources(Me.ColumnHeader23, "ColumnHeader23")
        '
        'ColumnHeader24
        '
        resources.ApplyResources(Me.ColumnHeader24, "ColumnHeader24")
        '
        'ColumnHeader25
        '
        resources.ApplyResources(Me.ColumnHeader25, "ColumnHeader25")
        '
        'ColumnHeader26
        '
        resources.ApplyResources(Me.ColumnHeader26, "ColumnHeader26")
        '
        'lvwSO2
        '
        Me.lvwSO2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader27, Me.ColumnHeader28, Me.ColumnHeader29, Me.ColumnHeader30})
        resources.ApplyResources(Me.lvwSO2, "lvwSO2")
        Me.lvwSO2.GridLines = True
        Me.lvwSO2.Name = "lvwSO2"
        Me.lvwSO2.UseCompatibleStateImageBehavior = False
        Me.lvwSO2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader27
        '
        resources.ApplyResources(Me.ColumnHeader27, "ColumnHeader27")
        '
        'ColumnHeader28
        '
        resources.ApplyResources(Me.ColumnHeader28, "ColumnHeader28")
        '
        'ColumnHeader29
        '
        resources.ApplyResources(Me.ColumnHeader29, "ColumnHeader29")
        '
        'ColumnHeader30
        '
        resources.ApplyResources(Me.ColumnHeader30, "ColumnHeader30")
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.lvwBO3)
        Me.TabPage6.Controls.Add(Me.lvwSO3)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'lvwBO3
        '
        Me.lvwBO3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader31, Me.ColumnHeader32, Me.ColumnHeader33, Me.ColumnHeader34})
        resources.ApplyResources(Me.lvwBO3, "lvwBO3")
        Me.lvwBO3.GridLines = True
        Me.lvwBO3.Name = "lvwBO3"
        Me.lvwBO3.UseCompatibleStateImageBehavior = False
        Me.lvwBO3.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader31
        '
        resources.ApplyResources(Me.ColumnHeader31, "ColumnHeader31")
        '
        'ColumnHeader32
        '
        resources.ApplyResources(Me.ColumnHeader32, "ColumnHeader32")
        '
        'ColumnHeader33
        '
        resources.ApplyResources(Me.ColumnHeader33, "ColumnHeader33")
        '
        'ColumnHeader34
        '
        resources.ApplyResources(Me.ColumnHeader34, "ColumnHeader34")
        '
        'lvwSO3
        '
        Me.lvwSO3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader35, Me.ColumnHeader36, Me.ColumnHeader37, Me.ColumnHeader38})
        resources.ApplyResources(Me.lvwSO3, "lvwSO3")
        Me.lvwSO3.GridLines = True
        Me.lvwSO3.Name = "lvwSO3"
        Me.lvwSO3.UseCompatibleStateImageBehavior = False
        Me.lvwSO3.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader35
        '
        resources.ApplyResources(Me.ColumnHeader35, "ColumnHeader35")
        '
        'ColumnHeader36
        '
        resources.ApplyResources(Me.ColumnHeader36, "ColumnHeader36")
        '
        'ColumnHeader37
        '
        resources.ApplyResources(Me.ColumnHeader37, "ColumnHeader37")
        '
        'ColumnHeader38
        '
        resources.ApplyResources(Me.ColumnHeader38, "ColumnHeader38")
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.lvwBO4)
        Me.TabPage7.Controls.Add(Me.lvwSO4)
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'lvwBO4
        '
        Me.lvwBO4.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader39, Me.ColumnHeader40, Me.ColumnHeader41, Me.ColumnHeader42})
        resources.ApplyResources(Me.lvwBO4, "lvwBO4")
        Me.lvwBO4.GridLines = True
        Me.lvwBO4.Name = "lvwBO4"
        Me.lvwBO4.UseCompatibleStateImageBehavior = False
        Me.lvwBO4.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader39
        '
        resources.ApplyResources(Me.ColumnHeader39, "ColumnHeader39")
        '
        'ColumnHeader40
        '
        resources.ApplyResources(Me.ColumnHeader40, "ColumnHeader40")
        '
        'ColumnHeader41
        '
        resources.ApplyResources(Me.ColumnHeader41, "ColumnHeader41")
        '
        'ColumnHeader42
        '
        resources.ApplyResources(Me.ColumnHeader42, "ColumnHeader42")
        '
        'lvwSO4
        '
        Me.lvwSO4.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader43, Me.ColumnHeader44, Me.ColumnHeader45, Me.ColumnHeader46})
        resources.ApplyResources(Me.lvwSO4, "lvwSO4")
        Me.lvwSO4.GridLines = True
        Me.lvwSO4.Name = "lvwSO4"
        Me.lvwSO4.UseCompatibleStateImageBehavior = False
        Me.lvwSO4.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader43
        '
        resources.ApplyResources(Me.ColumnHeader43, "ColumnHeader43")
        '
        'ColumnHeader44
        '
        resources.ApplyResources(Me.ColumnHeader44, "ColumnHeader44")
        '
        'ColumnHeader45
        '
        resources.ApplyResources(Me.ColumnHeader45, "ColumnHeader45")
        '
        'ColumnHeader46
        '
        resources.ApplyResources(Me.ColumnHeader46, "ColumnHeader46")
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.lvwBO5)
        Me.TabPage8.Controls.Add(Me.lvwSO5)
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'lvwBO5
        '
        Me.lvwBO5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader47, Me.ColumnHeader48, Me.ColumnHeader49, Me.ColumnHeader50})
        resources.ApplyResources(Me.lvwBO5, "lvwBO5")
        Me.lvwBO5.GridLines = True
        Me.lvwBO5.Name = "lvwBO5"
        Me.lvwBO5.UseCompatibleStateImageBehavior = False
        Me.lvwBO5.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader47
        '
        resources.ApplyResources(Me.ColumnHeader47, "ColumnHeader47")
        '
        'ColumnHeader48
        '
        resources.ApplyResources(Me.ColumnHeader48, "ColumnHeader48")
        '
        'ColumnHeader49
        '
        resources.ApplyResources(Me.ColumnHeader49, "ColumnHeader49")
        '
        'ColumnHeader50
        '
        resources.ApplyResources(Me.ColumnHeader50, "ColumnHeader50")
        '
        'lvwSO5
        '
        Me.lvwSO5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader51, Me.ColumnHeader52, Me.ColumnHeader53, Me.ColumnHeader54})
        resources.ApplyResources(Me.lvwSO5, "lvwSO5")
        Me.lvwSO5.GridLines = True
        Me.lvwSO5.Name = "lvwSO5"
        Me.lvwSO5.UseCompatibleStateImageBehavior = False
        Me.lvwSO5.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader51
        '
        resources.ApplyResources(Me.ColumnHeader51, "ColumnHeader51")
        '
        'ColumnHeader52
        '
        resources.ApplyResources(Me.ColumnHeader52, "ColumnHeader52")
        '
        'ColumnHeader53
        '
        resources.ApplyResources(Me.ColumnHeader53, "ColumnHeader53")
        '
        'ColumnHeader54
        '
        resources.ApplyResources(Me.ColumnHeader54, "ColumnHeader54")
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.lvwBO6)
        Me.TabPage9.Controls.Add(Me.lvwSO6)
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'lvwBO6
        '
        Me.lvwBO6.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader55, Me.ColumnHeader56, Me.ColumnHeader57, Me.ColumnHeader58})
        resources.ApplyResources(Me.lvwBO6, "lvwBO6")
        Me.lvwBO6.GridLines = True
        Me.lvwBO6.Name = "lvwBO6"
        Me.lvwBO6.UseCompatibleStateImageBehavior = False
        Me.lvwBO6.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader55
        '
        resources.ApplyResources(Me.ColumnHeader55, "ColumnHeader55")
        '
        'ColumnHeader56
        '
        resources.ApplyResources(Me.ColumnHeader56, "ColumnHeader56")
        '
        'ColumnHeader57
        '
        resources.ApplyResources(Me.ColumnHeader57, "ColumnHeader57")
        '
        'ColumnHeader58
        '
        resources.ApplyResources(Me.ColumnHeader58, "ColumnHeader58")
        '
        'lvwSO6
        '
        Me.lvwSO6.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader59, Me.ColumnHeader60, Me.ColumnHeader61, Me.ColumnHeader62})
        resources.ApplyResources(Me.lvwSO6, "lvwSO6")
        Me.lvwSO6.GridLines = True
        Me.lvwSO6.Name = "lvwSO6"
        Me.lvwSO6.UseCompatibleStateImageBehavior = False
        Me.lvwSO6.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader59
        '
        resources.ApplyResources(Me.ColumnHeader59, "ColumnHeader59")
        '
        'ColumnHeader60
        '
        resources.ApplyResources(Me.ColumnHeader60, "ColumnHeader60")
        '
        'ColumnHeader61
        '
        resources.ApplyResources(Me.ColumnHeader61, "ColumnHeader61")
        '
        'ColumnHeader62
        '
        resources.ApplyResources(Me.ColumnHeader62, "ColumnHeader62")
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.lvwBO7)
        Me.TabPage10.Controls.Add(Me.lvwSO7)
        resources.ApplyResources(Me.TabPage10, "TabPage10")
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'lvwBO7
        '
        Me.lvwBO7.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader71, Me.ColumnHeader72, Me.ColumnHeader73, Me.ColumnHeader74})
        resources.ApplyResources(Me.lvwBO7, "lvwBO7")
        Me.lvwBO7.GridLines = True
        Me.lvwBO7.Name = "lvwBO7"
        Me.lvwBO7.UseCompatibleStateImageBehavior = False
        Me.lvwBO7.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader71
        '
        resources.ApplyResources(Me.ColumnHeader71, "ColumnHeader71")
        '
        'ColumnHeader72
        '
        resources.ApplyResources(Me.ColumnHeader72, "ColumnHeader72")
        '
        'ColumnHeader73
        '
        resources.ApplyResources(Me.ColumnHeader73, "ColumnHeader73")
        '
        'ColumnHeader74
        '
        resources.ApplyResources(Me.ColumnHeader74, "ColumnHeader74")
        '
        'lvwSO7
        '
        Me.lvwSO7.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader16, Me.ColumnHeader68, Me.ColumnHeader69, Me.ColumnHeader70})
        resources.ApplyResources(Me.lvwSO7, "lvwSO7")
        Me.lvwSO7.GridLines = True
        Me.lvwSO7.Name = "lvwSO7"
        Me.lvwSO7.UseCompatibleStateImageBehavior = False
        Me.lvwSO7.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader16
        '
        resources.ApplyResources(Me.ColumnHeader16, "ColumnHeader16")
        '
        'ColumnHeader68
        '
        resources.ApplyResources(Me.ColumnHeader68, "ColumnHeader68")
        '
        'ColumnHeader69
        '
        resources.ApplyResources(Me.ColumnHeader69, "ColumnHeader69")
        '
        'ColumnHeader70
        '
        resources.ApplyResources(Me.ColumnHeader70, "ColumnHeader70")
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
        'txtVolt
        '
        resources.ApplyResources(Me.txtVolt, "txtVolt")
        Me.txtVolt.Name = "txtVolt"
        Me.txtVolt.ReadOnly = True
        '
        'txtBatterySts
        '
        resources.ApplyResources(Me.txtBatterySts, "txtBatterySts")
        Me.txtBatterySts.Name = "txtBatterySts"
        Me.txtBatterySts.ReadOnly = True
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
        Me.lvwBodyStatus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHbody})
        Me.lvwBodyStatus.GridLines = True
        resources.ApplyResources(Me.lvwBodyStatus, "lvwBodyStatus")
        Me.lvwBodyStatus.Name = "lvwBodyStatus"
        Me.lvwBodyStatus.UseCompatibleStateImageBehavior = False
        Me.lvwBodyStatus.View = System.Windows.Forms.View.Details
        '
        'CHbody
        '
        resources.ApplyResources(Me.CHbody, "CHbody")
        '
        'lvwCH6
        '
        Me.lvwCH6.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH6})
        Me.lvwCH6.GridLines = True
        resources.ApplyResources(Me.lvwCH6, "lvwCH6")
        Me.lvwCH6.Name = "lvwCH6"
        Me.lvwCH6.UseCompatibleStateImageBehavior = False
        Me.lvwCH6.View = System.Windows.Forms.View.Details
        '
        'CH6
        '
        Me.CH6.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH6, "CH6")
        '
        'lvwCH5
        '
        Me.lvwCH5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH5})
        Me.lvwCH5.GridLines = True
        resources.ApplyResources(Me.lvwCH5, "lvwCH5")
        Me.lvwCH5.Name = "lvwCH5"
        Me.lvwCH5.UseCompatibleStateImageBehavior = False
        Me.lvwCH5.View = System.Windows.Forms.View.Details
        '
        'CH5
        '
        Me.CH5.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH5, "CH5")
        '
        'lvwCH4
        '
        Me.lvwCH4.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH4})
        Me.lvwCH4.GridLines = True
        resources.ApplyResources(Me.lvwCH4, "lvwCH4")
        Me.lvwCH4.Name = "lvwCH4"
        Me.lvwCH4.UseCompatibleStateImageBehavior = False
        Me.lvwCH4.View = System.Windows.Forms.View.Details
        '
        'CH4
        '
        Me.CH4.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH4, "CH4")
        '
        'lvwCH3
        '
        Me.lvwCH3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH3})
        Me.lvwCH3.GridLines = True
        resources.ApplyResources(Me.lvwCH3, "lvwCH3")
        Me.lvwCH3.Name = "lvwCH3"
        Me.lvwCH3.UseCompatibleStateImageBehavior = False
        Me.lvwCH3.View = System.Windows.Forms.View.Details
        '
        'CH3
        '
        Me.CH3.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH3, "CH3")
        '
        'lvwCH2
        '
        Me.lvwCH2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH2})
        Me.lvwCH2.GridLines = True
        resources.ApplyResources(Me.lvwCH2, "lvwCH2")
        Me.lvwCH2.Name = "lvwCH2"
        Me.lvwCH2.UseCompatibleStateImageBehavior = False
        Me.lvwCH2.View = System.Windows.Forms.View.Details
        '
        'CH2
        '
        Me.CH2.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH2, "CH2")
        '
        'lvwCH1
        '
        Me.lvwCH1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH1})
        Me.lvwCH1.GridLines = True
        resources.ApplyResources(Me.lvwCH1, "lvwCH1")
        Me.lvwCH1.Name = "lvwCH1"
        Me.lvwCH1.UseCompatibleStateImageBehavior = False
        Me.lvwCH1.View = System.Windows.Forms.View.Details
        '
        'CH1
        '
        Me.CH1.Text = General_AppMessage.Setup13cmb
        resources.ApplyResources(Me.CH1, "CH1")
        '
        'PnlCalCmd
        '
        Me.PnlCalCmd.Controls.Add(Me.btnTEBase)
        Me.PnlCalCmd.Controls.Add(Me.txtTEBase)
        Me.PnlCalCmd.Controls.Add(Me.lblH2)
        Me.PnlCalCmd.Controls.Add(Me.grpSpan)
        Me.PnlCalCmd.Controls.Add(Me.btnAir)
        Me.PnlCalCmd.Controls.Add(Me.txtH2conc)
        Me.PnlCalCmd.Controls.Add(Me.btnCO2Zero)
        Me.PnlCalCmd.Controls.Add(Me.txtH2calibration)
        Me.PnlCalCmd.Controls.Add(Me.btnH2Adjust)
        Me.PnlCalCmd.Controls.Add(Me.txtCO2Zero)
        Me.PnlCalCmd.Controls.Add(Me.txtAir)
        Me.PnlCalCmd.Controls.Add(Me.rdoH2Lo)
        Me.PnlCalCmd.Controls.Add(Me.rdoH2Hi)
        resources.ApplyResources(Me.PnlCalCmd, "PnlCalCmd")
        Me.PnlCalCmd.Name = "PnlCalCmd"
        '
        'btnTEBase
        '
        resources.ApplyResources(Me.btnTEBase, "btnTEBase")
        Me.btnTEBase.Name = "btnTEBase"
        Me.btnTEBase.Tag = General_AppMessage.Setup13cmb
        Me.btnTEBase.UseVisualStyleBackColor = True
        '
        'txtTEBase
        '
        resources.ApplyResources(Me.txtTEBase, "txtTEBase")
        Me.txtTEBase.Name = "txtTEBase"
        Me.txtTEBase.ReadOnly = True
        '
        'lblH2
        '
        resources.ApplyResources(Me.lblH2, "lblH2")
        Me.lblH2.Name = "lblH2"
        '
        'grpSpan
        '
        Me.grpSpan.Controls.Add(Me.GroupBox3)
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
        Me.grpSpan.Controls.Add(Me.rdoLo)
        Me.grpSpan.Controls.Add(Me.txtSpan)
        Me.grpSpan.Controls.Add(Me.cmbCylinderG)
        Me.grpSpan.Controls.Add(Me.rdoHi)
        Me.grpSpan.Controls.Add(Me.btnSpan)
        Me.grpSpan.Controls.Add(Me.btnBump)
        resources.ApplyResources(Me.grpSpan, "grpSpan")
        Me.grpSpan.Name = "grpSpan"
        Me.grpSpan.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdovol)
        Me.GroupBox3.Controls.Add(Me.rdoLEL)
        Me.GroupBox3.Controls.Add(Me.rdoppm)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'rdovol
        '
        resources.ApplyResources(Me.rdovol, "rdovol")
        Me.rdovol.Name = "rdovol"
        Me.rdovol.UseVisualStyleBackColor = True
        '
        'rdoLEL
        '
        resources.ApplyResources(Me.rdoLEL, "rdoLEL")
        Me.rdoLEL.Name = "rdoLEL"
        Me.rdoLEL.UseVisualStyleBackColor = True
        '
        'rdoppm
        '
        resources.ApplyResources(Me.rdoppm, "rdoppm")
        Me.rdoppm.Checked = True
        Me.rdoppm.Name = "rdoppm"
        Me.rdoppm.TabStop = True
        Me.rdoppm.UseVisualStyleBackColor = True
        '
        'nudThreshold
        '
        Me.nudThreshold.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudThreshold, "nudThreshold")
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
        'rdoLo
        '
        resources.ApplyResources(Me.rdoLo, "rdoLo")
        Me.rdoLo.Name = "rdoLo"
        Me.rdoLo.UseVisualStyleBackColor = True
        '
        'txtSpan
        '
        resources.ApplyResources(Me.txtSpan, "txtSpan")
        Me.txtSpan.Name = "txtSpan"
        Me.txtSpan.ReadOnly = True
        '
        'cmbCylinderG
        '
        Me.cmbCylinderG.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCylinderG.FormattingEnabled = True
        resources.ApplyResources(Me.cmbCylinderG, "cmbCylinderG")
        Me.cmbCylinderG.Name = "cmbCylinderG"
        '
        'rdoHi
        '
        resources.ApplyResources(Me.rdoHi, "rdoHi")
        Me.rdoHi.Name = "rdoHi"
        Me.rdoHi.UseVisualStyleBackColor = True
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
        'btnAir
        '
        resources.ApplyResources(Me.btnAir, "btnAir")
        Me.btnAir.Name = "btnAir"
        Me.btnAir.UseVisualStyleBackColor = True
        '
        'txtH2conc
        '
        resources.ApplyResources(Me.txtH2conc, "txtH2conc")
        Me.txtH2conc.Name = "txtH2conc"
        '
        'btnCO2Zero
        '
        resources.ApplyResources(Me.btnCO2Zero, "btnCO2Zero")
        Me.btnCO2Zero.Name = "btnCO2Zero"
        Me.btnCO2Zero.Tag = "u"
        Me.btnCO2Zero.UseVisualStyleBackColor = True
        '
        'txtH2calibration
        '
        resources.ApplyResources(Me.txtH2calibration, "txtH2calibration")
        Me.txtH2calibration.Name = "txtH2calibration"
        Me.txtH2calibration.ReadOnly = True
        '
        'btnH2Adjust
        '
        resources.ApplyResources(Me.btnH2Adjust, "btnH2Adjust")
        Me.btnH2Adjust.Name = "btnH2Adjust"
        Me.btnH2Adjust.UseVisualStyleBackColor = True
        '
        'txtCO2Zero
        '
        resources.ApplyResources(Me.txtCO2Zero, "txtCO2Zero")
        Me.txtCO2Zero.Name = "txtCO2Zero"
        Me.txtCO2Zero.ReadOnly = True
        '
        'txtAir
        '
        resources.ApplyResources(Me.txtAir, "txtAir")
        Me.txtAir.Name = "txtAir"
        Me.txtAir.ReadOnly = True
        '
        'rdoH2Lo
        '
        resources.ApplyResources(Me.rdoH2Lo, "rdoH2Lo")
        Me.rdoH2Lo.Name = "rdoH2Lo"
        Me.rdoH2Lo.UseVisualStyleBackColor = True
        '
        'rdoH2Hi
        '
        resources.ApplyResources(Me.rdoH2Hi, "rdoH2Hi")
        Me.rdoH2Hi.Name = "rdoH2Hi"
        Me.rdoH2Hi.UseVisualStyleBackColor = True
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
        Me.txtHeaderPCDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtHeaderPCDate, "txtHeaderPCDate")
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
        Me.lvwRomSumVer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader66, Me.ColumnHeader63, Me.ColumnHeader64, Me.ColumnHeader65})
        Me.lvwRomSumVer.GridLines = True
        Me.lvwRomSumVer.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvwRomSumVer.Items"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items1"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items2"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items3"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items4"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items5"), System.Windows.Forms.ListViewItem), CType(resources.GetObject("lvwRomSumVer.Items6"), System.Windows.Forms.ListViewItem)})
        resources.ApplyResources(Me.lvwRomSumVer, "lvwRomSumVer")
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
        Me.lblTimeDiff.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.lblTimeDiff, "lblTimeDiff")
        Me.lblTimeDiff.Name = "lblTimeDiff"
        '
        'ChControl1
        '
        resources.ApplyResources(Me.ChControl1, "ChControl1")
        Me.ChControl1.Name = "ChControl1"
        '
        'ChControl2
        '
        resources.ApplyResources(Me.ChControl2, "ChControl2")
        Me.ChControl2.Name = "ChControl2"
        '
        'ChControl3
        '
        resources.ApplyResources(Me.ChControl3, "ChControl3")
        Me.ChControl3.Name = "ChControl3"
        '
        'ChControl4
        '
        resources.ApplyResources(Me.ChControl4, "ChControl4")
        Me.ChControl4.Name = "ChControl4"
        '
        'ChControl5
        '
        resources.ApplyResources(Me.ChControl5, "ChControl5")
        Me.ChControl5.Name = "ChControl5"
        '
        'ChControl6
        '
        resources.ApplyResources(Me.ChControl6, "ChControl6")
        Me.ChControl6.Name = "ChControl6"
        '
        'ChControl7
        '
        resources.ApplyResources(Me.ChControl7, "ChControl7")
        Me.ChControl7.Name = "ChControl7"
        '
        'frmDeviceEagle3
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTimeDiff)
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
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtHeaderModel)
        Me.Controls.Add(Me.txtHeaderSerialNo)
        Me.Controls.Add(Me.txtHeaderUserID)
        Me.Controls.Add(Me.txtHeaderStationID)
        Me.Controls.Add(Me.txtHeaderDateTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmDeviceEagle3"
        Me.tabInstrument.ResumeLayout(False)
        Me.tpgParameterSetting.ResumeLayout(False)
        Me.tabOption.ResumeLayout(False)
        Me.DispMode.ResumeLayout(False)
        Me.DispMode.PerformLayout()
        Me.pnlBLE.ResumeLayout(False)
        Me.pnlBLE.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Setup.ResumeLayout(False)
        Me.Setup.PerformLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBacklight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudContrast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSensor.ResumeLayout(False)
        Me.grpSensor.PerformLayout()
        Me.grpBuzzer.ResumeLayout(False)
        Me.grpBuzzer.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.Setup2.ResumeLayout(False)
        Me.Setup2.PerformLayout()
        Me.grpTEbase.ResumeLayout(False)
        Me.grpTEbase.PerformLayout()
        Me.grpConfirm.ResumeLayout(False)
        Me.grpConfirm.PerformLayout()
        CType(Me.nudBeepTime, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.GasSelect.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.grpCH6.ResumeLayout(False)
        Me.grpCH6.PerformLayout()
        Me.grpCH5.ResumeLayout(False)
        Me.grpCH5.PerformLayout()
        Me.grpCH3.ResumeLayout(False)
        Me.grpCH3.PerformLayout()
        Me.grpCH2.ResumeLayout(False)
        Me.grpCH2.PerformLayout()
        Me.grpCH4.ResumeLayout(False)
        Me.grpCH4.PerformLayout()
        Me.grpCH1.ResumeLayout(False)
        Me.grpCH1.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.Pump.ResumeLayout(False)
        Me.pnlManualThreshold.ResumeLayout(False)
        Me.grpCP.ResumeLayout(False)
        Me.grpCP.PerformLayout()
        CType(Me.nudCP1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCP0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHF.ResumeLayout(False)
        Me.grpHF.PerformLayout()
        CType(Me.nudHF2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHF1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Factory.ResumeLayout(False)
        Me.Factory.PerformLayout()
        Me.pnlINHN.ResumeLayout(False)
        Me.pnlINHN.PerformLayout()
        Me.pnlINHNbtn.ResumeLayout(False)
        Me.pnlINHNbtn.PerformLayout()
        Me.grpRadio.ResumeLayout(False)
        CType(Me.dgvRadioString, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAltevio.ResumeLayout(False)
        Me.pnlAltevio.PerformLayout()
        Me.grpOU.ResumeLayout(False)
        Me.grpOU.PerformLayout()
        CType(Me.nudMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHour, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBLEtest.ResumeLayout(False)
        Me.pnlBLEtest.PerformLayout()
        Me.pnlCompare.ResumeLayout(False)
        Me.grpNVI.ResumeLayout(False)
        CType(Me.dgvNCI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.tpgSensorSetting.ResumeLayout(False)
        Me.tpgSensorSetting.PerformLayout()
        Me.tpgStationUser.ResumeLayout(False)
        CType(Me.dgvStation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpgSensorState.ResumeLayout(False)
        Me.tpgSensorState.PerformLayout()
        Me.tabSOBO.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.PnlCalCmd.ResumeLayout(False)
        Me.PnlCalCmd.PerformLayout()
        Me.grpSpan.ResumeLayout(False)
        Me.grpSpan.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
