Partial Class frmDeviceEagle3
    Inherits System.Windows.Forms.Form

End Class
