Partial Class frmDeviceGX6100
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents rdoUO0 As System.Windows.Forms.RadioButton
    Friend WithEvents chkU7 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLEL As System.Windows.Forms.ComboBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPJ As System.Windows.Forms.CheckBox
    Friend WithEvents dgvPK As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents chkAutoZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkDemanZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkFF As System.Windows.Forms.CheckBox
    Friend WithEvents lvwRadioIcon As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpRadio As System.Windows.Forms.GroupBox
    Friend WithEvents dgvRadioString As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grpInert As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdo3rdHi As System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarmH As System.Windows.Forms.TextBox
    Friend WithEvents lbl3rd As System.Windows.Forms.Label
    Friend WithEvents rdo3rdLo As System.Windows.Forms.RadioButton
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents pnlWarning As System.Windows.Forms.Panel
    Friend WithEvents rdo1stHi As System.Windows.Forms.RadioButton
    Friend WithEvents txtWarning As System.Windows.Forms.TextBox
    Friend WithEvents rdo1stLo As System.Windows.Forms.RadioButton
    Friend WithEvents lbl1st As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblTWA As System.Windows.Forms.Label
    Friend WithEvents rdoTWAHi As System.Windows.Forms.RadioButton
    Friend WithEvents txtTWA As System.Windows.Forms.TextBox
    Friend WithEvents rdoTWALo As System.Windows.Forms.RadioButton
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents rdoSTELHi As System.Windows.Forms.RadioButton
    Friend WithEvents lblSTEL As System.Windows.Forms.Label
    Friend WithEvents txtSTEL As System.Windows.Forms.TextBox
    Friend WithEvents rdoSTELLo As System.Windows.Forms.RadioButton
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents rdo2ndHi As System.Windows.Forms.RadioButton
    Friend WithEvents txtAlarm As System.Windows.Forms.TextBox
    Friend WithEvents lbl2nd As System.Windows.Forms.Label
    Friend WithEvents rdo2ndLo As System.Windows.Forms.RadioButton
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents pnlH2cal As System.Windows.Forms.Panel
    Friend WithEvents grpNotice As System.Windows.Forms.GroupBox
    Friend WithEvents btnStartNotice As System.Windows.Forms.Button
    Friend WithEvents chkVibration As System.Windows.Forms.CheckBox
    Friend WithEvents chkBuzzer As System.Windows.Forms.CheckBox
    Friend WithEvents chkLED As System.Windows.Forms.CheckBox
    Friend WithEvents txtVibration As System.Windows.Forms.TextBox
    Friend WithEvents btnEndNotice As System.Windows.Forms.Button
    Friend WithEvents Factory_3 As System.Windows.Forms.TabPage
    Friend WithEvents chkNoticeAll As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBLEtest As System.Windows.Forms.Panel
    Friend WithEvents btnBLEStop As System.Windows.Forms.Button
    Friend WithEvents btnBLEStart As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents grpAccelerometer As System.Windows.Forms.GroupBox
    Friend WithEvents lvwAccelerometer As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkHA_ As System.Windows.Forms.CheckBox
    Friend WithEvents btnHA_ As System.Windows.Forms.Button
    Friend WithEvents lblTimeDiff As System.Windows.Forms.Label
    Friend WithEvents btnNextNo As System.Windows.Forms.Button
    Friend WithEvents chkCopySerialNo As System.Windows.Forms.CheckBox
    Friend WithEvents pnlStationUser As System.Windows.Forms.Panel
    Friend WithEvents btnNextIN As System.Windows.Forms.Button
End Class
