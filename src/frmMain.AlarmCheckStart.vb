' Starts a manual alarm check on the devices selected in the device list and runs it on a
' background thread. ManualAlarmCheck validates the selection on the UI thread. It marks accepted
' devices AlarmCheckStandby after saving their previous status in intTmp, then asks for
' confirmation, and restores those statuses if the user cancels or the dialog throws. It then
' copies the selected serial numbers and models into m_selectedDeviceIDAry and m_selectedModelAry
' and starts ExecuteManualAlarmCheck, which calls StartAlarmCheckProcess. That method holds
' m_LockBGProcess while it clears m_EnableAutoProcess, EnableComCheck and each cradle's
' EnablePolling, runs ExecuteAlarmCheck and sets auto power-off times from the result.
Imports System.Threading

Partial Public Class frmMain
    Inherits Form

    Private Sub ManualAlarmCheck()
        Dim strPortList As String = ""
        Dim strSeparator As String = ""

        ' An empty selection stops here before any device is read or changed.
        If lvwDevice.SelectedItems.Count = 0 Then
            Dim msg As String

            msg = g_ClsAppMessage.GetMessage("Message044")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For Each item In lvwDevice.SelectedItems
            Dim device As BaseDevice

            device = g_Cradles.DeviceBySerialNo(item.SubItems(chdSerialNo.Index).Text, item.SubItems(chdModel.Index).Text)
            If device Is Nothing = False Then
                ' Only models accepted by is04 or isGW3 are inspected. After ADValueRead, the
                ' fourth character of CoverLever must be "1", or the cradle's address is appended
                ' to a comma-separated list; for example, failing addresses 3 and 5 give "3,5".
                If is04(device.Model) Or isGW3(device.Model) Then
                    Dim s4 As SDMBASE

                    s4 = device.Cradle
                    s4.ADValueRead()
                    With s4
                        If .CoverLever.Substring(3, 1) <> "1" Then
                            strPortList = strPortList & strSeparator & device.Cradle.Address
                            strSeparator = ","
                        End If
                    End With
                End If
            End If
        Next

        ' Any listed port aborts the whole run and names the ports in Message672. No device status
        ' has been changed yet, so nothing needs undoing.
        If strPortList <> "" Then
            Dim message As String

            message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message672"), _
                                                       strPortList, "", "")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' This checks the device on every cradle, not only the selected ones, so a single
        ' canNewAction failure anywhere blocks the run.
        For Each cradle As BaseCradle In g_Cradles
            Dim device As BaseDevice

            device = cradle.Device
            If device Is Nothing = False Then
                If canNewAction(device) = False Then
                    Dim message As String = g_ClsAppMessage.GetMessage("Message052")
                    MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If
        Next

        Dim i As Integer
        Dim haveSelectedItem As Boolean

        haveSelectedItem = False
        For Each item In lvwDevice.SelectedItems
            Dim device As BaseDevice

            device = g_Cradles.DeviceBySerialNo(item.SubItems(chdSerialNo.Index).Text, item.SubItems(chdModel.Index).Text)
            If device Is Nothing = False Then
                If canAction(device) Then
                    m_EnableAutoProcess = False

                    ' intTmp keeps the previous status so the cancel and exception paths below can
                    ' put it back. The fail flags are cleared so results from an earlier run do
                    ' not carry into this check.
                    device.intTmp = device.Status
                    device.Status = BaseDevice.EnumStatus.AlarmCheckStandby
                    haveSelectedItem = True

                    device.AlarmCheckIsFail = False
                    device.BumpIsFail = False
                    device.IsFail = False
                    device.CalibrationIsFail = False
                Else
                    ' Rows that canAction rejects are deselected, so they drop out of the serial
                    ' and model lists captured before the thread starts.
                    item.Selected = False
                End If
            End If
        Next

        ' Reached when no selected row produced an accepted device, so nothing was marked for the
        ' check.
        If haveSelectedItem = False Then
            Dim msg As String

            msg = g_ClsAppMessage.GetMessage("Message076")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            Dim msg As String

            msg = g_ClsAppMessage.GetMessage("Message120")
            ' Any answer other than OK counts as a cancel. Only devices still in AlarmCheckStandby
            ' get their saved status back, and then automatic processing is re-enabled.
            If (MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel) = DialogResult.OK) = False Then
                For Each item In lvwDevice.SelectedItems
                    Dim device As BaseDevice

                    device = g_Cradles.DeviceBySerialNo(item.SubItems(chdSerialNo.Index).Text, item.SubItems(chdModel.Index).Text)
                    If device Is Nothing = False Then
                        If device.Status = BaseDevice.EnumStatus.AlarmCheckStandby Then
                            device.Status = device.intTmp
                        End If
                    End If
                Next

                RefreshDeviceListStatus()
                m_EnableAutoProcess = True
                Exit Sub
            End If
        Catch ex As Exception
            ' An exception while asking for confirmation undoes the standby marking in the same
            ' way as a cancel.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)

            For Each item In lvwDevice.SelectedItems
                Dim device As BaseDevice

                device = g_Cradles.DeviceBySerialNo(item.SubItems(chdSerialNo.Index).Text, item.SubItems(chdModel.Index).Text)
                If device Is Nothing = False Then
                    If device.Status = BaseDevice.EnumStatus.AlarmCheckStandby Then
                        device.Status = device.intTmp
                    End If
                End If
            Next

            RefreshDeviceListStatus()
            m_EnableAutoProcess = True
            Exit Sub
        End Try

        PollingEnable(False)

        Dim i2 As Integer

        ' The lists are rebuilt from the current selection, which by now excludes rows deselected
        ' above. The two lists stay aligned by index, one serial number per model.
        m_selectedDeviceIDAry.Clear()
        m_selectedModelAry.Clear()
        For i2 = 0 To lvwDevice.SelectedIndices.Count - 1
            m_selectedDeviceIDAry.Add(lvwDevice.SelectedItems(i2).SubItems(chdSerialNo.Index).Text)
            m_selectedModelAry.Add(lvwDevice.SelectedItems(i2).SubItems(chdModel.Index).Text)
        Next

        ' The thread is a background thread, so it does not keep the process alive on exit;
        ' m_CommandThread keeps the reference to it.
        m_CommandThread = New Thread(AddressOf ExecuteManualAlarmCheck)
        m_CommandThread.Name = "ExecuteManualAlarmCheck"
        m_CommandThread.IsBackground = True
        m_CommandThread.Start()
    End Sub

    Private Sub ExecuteManualAlarmCheck()
        Dim dummyStartDt As Date
        Dim result As Boolean

        ' Now is passed on as calDatePc. A ThreadAbortException is swallowed silently, while other
        ' exceptions are logged and reported with Message000.
        dummyStartDt = Now
        result = True
        Try
            StartAlarmCheckProcess(dummyStartDt)
            RefreshDeviceListStatus()
        Catch ex1 As ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub StartAlarmCheckProcess(ByVal calDatePc As DateTime)
        Dim cradle As BaseCradle
        Dim device As BaseDevice

        ' Any other code that locks m_LockBGProcess waits until this check has finished.
        SyncLock m_LockBGProcess
            Dim message As String
            Dim result As Integer
            Dim obj As Short

            Try
                m_EnableAutoProcess = False
                EnableComCheck = False
                For Each cradle In g_Cradles
                    cradle.EnablePolling = False
                Next

                Status = EnumStatus.ALARM_CHECK

                obj = 1
                ' BackProcess_ui runs on the UI thread through Invoke, with 1 here and 0 in
                ' Finally.
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), obj)
                StatusButtonText(3)
                result = ExecuteAlarmCheck(calDatePc)
                ' A nonzero result takes this branch. Devices still in AlarmCheck become
                ' AlarmCheckError, and every device gets an auto power-off time
                ' WaitingTimeForAutoPowerOff seconds from now; for example, 60 gives one minute.
                If result Then
                    For Each cradle In g_Cradles
                        device = cradle.Device
                        If device Is Nothing = False Then
                            If device.Status = BaseDevice.EnumStatus.AlarmCheck Then
                                device.Status = BaseDevice.EnumStatus.AlarmCheckError
                            End If
                            device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                        End If
                    Next
                Else
                    ' On a zero result, a setting of 0 skips this step. Otherwise only devices
                    ' with Did set, AlarmCheckSuccess status and no calibration or general failure
                    ' get the after-success delay.
                    If g_Setting.WaitingTimeForAutoPowerOffAfterSuccess <> 0 Then
                        For Each cradle In g_Cradles
                            device = cradle.Device
                            If device Is Nothing = False Then
                                If device.Did = True And device.Status = BaseDevice.EnumStatus.AlarmCheckSuccess Then
                                    If device.CalibrationIsFail = False AndAlso device.IsFail = False Then
                                        device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOffAfterSuccess)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                ' This is reached only when no exception occurred, because Finally does not reset
                ' the button text.
                StatusButtonText(0)
            Catch ex As ThreadAbortException
                result = -2
            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                message = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, message)
            Finally
                ' This runs on every exit, including a thread abort. It restores the STANDBY
                ' status, automatic processing, communication checks and polling on every cradle.
                Status = EnumStatus.STANDBY

                obj = 0
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), obj)
                m_EnableAutoProcess = True
                EnableComCheck = True

                For Each cradle In g_Cradles
                    cradle.EnablePolling = True
                Next
            End Try
        End SyncLock
    End Sub
End Class
