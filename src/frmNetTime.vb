''' <summary>
''' Edits the station's own time-server settings (on/off, server, time zone, daily time).
''' frmSDMConfig fills the controls before ShowDialog and reads them back after OK; the station
''' itself contacts the server.
''' </summary>
Public Class frmNetTime

    Private Sub frmNetTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
    End Sub

    Private Sub chkNetTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNetTime.CheckedChanged
        ' The settings are edited only while time setting is on.
        pnlSetting.Enabled = chkNetTime.Checked
    End Sub

End Class
