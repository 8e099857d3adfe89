''' <summary>
''' Result window after a bump test (0), calibration (1) or alarm check (2). It lists every docked
''' detector that took part in the test with its result. While it is open the main window keeps
''' the test buttons disabled; closing it enables them again when the main window is idle.
''' </summary>
Public Class frmStatus

    Public Sub RefreshResult(ByVal value As Short)
        Dim testName As String
        Select Case value
            Case 0
                testName = "Bump test"
            Case 1
                testName = "Calibration"
            Case Else
                testName = "Alarm check"
        End Select
        Me.Text = testName & " result"
        lblTitle.Text = testName & "  " & Format(Now, "yyyy/MM/dd HH:mm:ss")

        lvwResult.BeginUpdate()
        lvwResult.Items.Clear()
        For Each cradle As BaseCradle In g_Cradles
            Dim dev As BaseDevice = cradle.Device
            If dev IsNot Nothing AndAlso dev.IsSelected Then
                Dim item As New ListViewItem(cradle.PortName)
                item.SubItems.Add(dev.Model)
                item.SubItems.Add(dev.SerialNo)
                Select Case DeviceResult(dev, value)
                    Case FormResultStatus.STATUS_GOOD
                        item.SubItems.Add("PASS")
                        item.BackColor = Color.PaleGreen
                    Case FormResultStatus.STATUS_BAD
                        item.SubItems.Add("FAIL")
                        item.BackColor = Color.LightCoral
                    Case Else
                        item.SubItems.Add("ERROR")
                        item.BackColor = Color.Orange
                End Select
                lvwResult.Items.Add(item)
            End If
        Next
        lvwResult.EndUpdate()
    End Sub

    ''' <summary>
    ''' GOOD for a pass, BAD for a fail, ALARM when the test did not come to an end for the device.
    ''' </summary>
    Private Function DeviceResult(ByVal dev As BaseDevice, ByVal value As Short) As FormResultStatus
        Select Case value
            Case 0
                If dev.Status = BaseDevice.EnumStatus.BumpError OrElse Not dev.Did Then Return FormResultStatus.STATUS_ALARM
                If dev.BumpIsFail Then Return FormResultStatus.STATUS_BAD
            Case 1
                If dev.Status = BaseDevice.EnumStatus.CalibrationError OrElse Not dev.Did Then Return FormResultStatus.STATUS_ALARM
                If dev.CalibrationIsFail Then Return FormResultStatus.STATUS_BAD
            Case Else
                If dev.Status = BaseDevice.EnumStatus.AlarmCheckFail Then Return FormResultStatus.STATUS_BAD
                If dev.Status <> BaseDevice.EnumStatus.AlarmCheckSuccess Then Return FormResultStatus.STATUS_ALARM
        End Select
        Return FormResultStatus.STATUS_GOOD
    End Function

    ''' <summary>
    ''' Public: frmMain.CloseResult closes the window through this handler.
    ''' </summary>
    Public Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmStatus_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        g_MainForm.MinimizeBox = True
        If g_MainForm.Status = frmMain.EnumStatus.STANDBY Then g_MainForm.CommandEnable(0)
    End Sub

End Class
