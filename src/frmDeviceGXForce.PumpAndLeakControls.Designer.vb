Partial Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkCalInitialGo As System.Windows.Forms.CheckBox
    Friend WithEvents chkBumpInitialGo As System.Windows.Forms.CheckBox
    Friend WithEvents dtpPump As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkEN As System.Windows.Forms.CheckBox
    Friend WithEvents chkXA As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispPumpOff As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLeak As System.Windows.Forms.ComboBox
    Friend WithEvents dudFs As System.Windows.Forms.DomainUpDown
    Friend WithEvents chkLeakBuzzer As System.Windows.Forms.CheckBox
    Friend WithEvents chkLeak As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
