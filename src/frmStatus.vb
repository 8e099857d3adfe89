''' <summary>
''' Result window of the tests: one row per detector that took part, one column per test (bump
''' test 0, calibration 1, alarm check 2). RefreshResult fills the column of the test just ended,
''' so a bump test followed by a calibration or an alarm check shows all of their results. While
''' the window is open the main window keeps the test buttons disabled; closing it enables them
''' again when the main window is idle.
''' </summary>
Public Class frmStatus

    Public Sub RefreshResult(ByVal value As Short)
        Dim column As Integer
        Select Case value
            Case 0
                column = chdBump.Index
            Case 1
                column = chdCalibration.Index
            Case Else
                column = chdAlarmCheck.Index
        End Select
        lblTitle.Text = lvwResult.Columns(column).Text & "  " & Format(Now, "yyyy/MM/dd HH:mm:ss")

        lvwResult.BeginUpdate()
        For Each cradle As BaseCradle In g_Cradles
            Dim dev As BaseDevice = cradle.Device
            If dev IsNot Nothing AndAlso dev.IsSelected Then
                Dim item As ListViewItem = Nothing
                For Each row As ListViewItem In lvwResult.Items
                    If row.SubItems(chdSerialNo.Index).Text = dev.SerialNo Then item = row
                Next
                If item Is Nothing Then
                    item = lvwResult.Items.Add(cradle.PortName)
                    item.UseItemStyleForSubItems = False
                    item.SubItems.Add(dev.Model)
                    item.SubItems.Add(dev.SerialNo)
                    item.SubItems.Add("")
                    item.SubItems.Add("")
                    item.SubItems.Add("")
                End If
                Select Case DeviceResult(dev, value)
                    Case FormResultStatus.STATUS_GOOD
                        item.SubItems(column).Text = "PASS"
                        item.SubItems(column).BackColor = Color.PaleGreen
                    Case FormResultStatus.STATUS_BAD
                        item.SubItems(column).Text = "FAIL"
                        item.SubItems(column).BackColor = Color.LightCoral
                    Case Else
                        item.SubItems(column).Text = "ERROR"
                        item.SubItems(column).BackColor = Color.Orange
                End Select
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
