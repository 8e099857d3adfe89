Partial Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkBumpInitialGo As System.Windows.Forms.CheckBox
    Friend WithEvents dtpBattery As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkEN As System.Windows.Forms.CheckBox
End Class
