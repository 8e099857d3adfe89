''' <summary>
''' Shown while the polling threads stop before a dialog opens. The caller shows it, waits for
''' PollingEnable(False) and disposes it; the form has no logic of its own.
''' </summary>
Public Class frmWaiting

End Class
