''' <summary>
''' Purge prompt before a calibration or bump test when the last gas used was CH4 in vol%
''' (frmMain opens it through its default instance). OK starts the test; Cancel or the close box
''' returns Abort, which stops it.
''' </summary>
Public Class frmGas2Purge

    Private Sub frmGas2Purge_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        lblMessage.Text = "The last gas used was " & g_Setting.LastGas & "." & vbNewLine & _
                          "Connect the CH4 tube and purge the gas line, then press OK to start."
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    Private Sub frmGas2Purge_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

End Class
