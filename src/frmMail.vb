''' <summary>
''' Edits the station's own mail settings (send results, only failures, server, time zone, from
''' and to). frmSDMConfig fills the controls before ShowDialog and reads them back after OK; the
''' station itself sends the mails.
''' </summary>
Public Class frmMail

    Private Sub frmMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
    End Sub

    Private Sub chkMailFuntion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMailFuntion.CheckedChanged
        ' The settings are edited only while mailing is on.
        pnlSetting.Enabled = chkMailFuntion.Checked
    End Sub

End Class
