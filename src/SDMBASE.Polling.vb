' Runs the endless polling loop for one cradle and its docked device, switching between two modes
' on EnablePolling. While polling is enabled, a check runs once every InquiryInterval seconds: it
' confirms the port, reads the cradle's identity and syncs its clock on a fresh plug-in, then
' calls CradleCheck. While polling is paused, the loop carries out a single pending request,
' chosen by Device.Status or, with no Device, by CradleStatus. Most request branches hand polling
' back by setting EnablePolling to True. The loop ends only after a successful cradle power-off or
' an exception that reaches the outer handler.
Imports System.Data.OleDb
Imports System.Threading
Imports DockingE2.BaseCradle
Imports DockingE2.BaseDevice
Imports DockingE2.General

Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Blocks its calling thread for as long as the cradle is polled. Each pass does at most one
    ''' branch of work, then sleeps for 100 ms.
    ''' </summary>
    Friend Sub Polling()
        Dim lstrMessage As String
        Dim lintErrCode As Integer   'Error Code
        ' Next time an inquiry is due. Starting at Now makes the first enabled pass poll at once.
        Dim PollTime As Date
        Dim blnResult As Boolean

        Try
            PollTime = Now
            ' The 1 converts to True, so only Exit While or an escaping exception leaves the loop.
            ' The 100 ms sleep sets how often state is rechecked, while PollTime limits the actual
            ' inquiries.
            While (1)
                'Pause polling while this cradle is busy
                If EnablePolling = True Then
                    'Read Production Data
                    'If the Cradle is newly-plugged in and the Serial Number has not been read, then read
                    If Now >= PollTime Then
                        ' A failed port check still lets PollTime advance below, so a lost port is
                        ' retried once per interval rather than on every 100 ms pass.
                        If ConfirmCommPort() = True Then    'Try to reconnect lost communication port
                            'SDMA Device newly-plugged in case
                            If SerialNumber.Read Is Nothing OrElse RomNumber.Read Is Nothing OrElse SUMValue.Read Is Nothing Then
                                ' The identity block runs whenever any of the three values is
                                ' Nothing, so it repeats on each due pass until all three have
                                ' been read.
                                ReadCradle()

                                'Multiple Solenoid
                                ReadCradle2()

                                'Auto adjust Cradle RTC after plug-in Cradle
                                'Write RTC of PC to SDMA 
                                DateTimeWrite(Now)

                                'Read SolenoidType after the cradle plug-in
                                SolenoidTypeRead()
                            End If
                            ' Runs on every due pass where the port is confirmed, whether or not
                            ' the identity block ran first.
                            CradleCheck()
                        End If 'Try to reconnect lost communication port

                        ' The next poll is timed from the end of this pass. For example, with
                        ' InquiryInterval 5 and a check taking 2 s, polls start about 7 s apart.
                        PollTime = Now.AddSeconds(g_Setting.InquiryInterval)
                    End If

                Else
                    ' With polling paused, the device status decides the work. Without a Device,
                    ' only a cradle-level power-off request is acted on, and any other state
                    ' leaves the loop idle and paused.
                    If Not Device Is Nothing Then
                        ' Download: the LEDs blink orange, then the logs are pulled from the
                        ' device.
                        If Device.Status = BaseDevice.EnumStatus.Download Then
                            Try
                                'Disable SDMA Communication on the Device
                                g_MainForm.RefreshDeviceList()

                                'Set LED of SDMR to BLINK-ORANGE
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.CAL)
                                ' LED write failures are only logged, and the work goes on. CAL
                                ' and BUMP are written separately, and each failure is reported
                                ' with the cradle's serial number.
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.BUMP)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If

                                ' Exceptions from the download are logged, and polling is
                                ' turned back on in Finally whatever the outcome.
                                Device.DownloadLogs()

                            Catch exp As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                                ' The status is reset only when an exception occurs, so a later
                                ' pause does not start the failed download again.
                                If Not Device Is Nothing Then Device.Status = BaseDevice.EnumStatus.Standby
                            Finally
                                'Enable SDMA Communication
                                EnablePolling = True
                            End Try
                        ElseIf Device.Status = BaseDevice.EnumStatus.GoOff Then
                            Try
                                ' GoOff: if the device power-off command fails, it is logged and
                                ' the device stays registered. Either way, polling resumes through
                                ' the Finally block.
                                lintErrCode = Device.PowerOffWrite()
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsAppMessage.GetMessage("Message061")
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                Else
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message589"), Trim(Device.SerialNo))
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                    ' The device is dropped from the global list and from this
                                    ' cradle. Later paused passes therefore fall into the
                                    ' cradle-only branch.
                                    g_Cradles.RemoveDeviceByID(Device.ID)
                                    ' Device.SerialNo was read above, before this line clears the
                                    ' reference. The LED failures below report the cradle's
                                    ' SerialNumber instead.
                                    Device = Nothing

                                    'Should update PollTime
                                    PollTime = Now.AddSeconds(g_Setting.InquiryInterval)

                                    'Should update device list
                                    g_MainForm.RefreshDeviceList()

                                    'Set LED of SDMR to OFF
                                    lintErrCode = CradleLEDWrite(EnumLED.OFF, EnumLEDPosition.CAL)
                                    If lintErrCode <> EnumError.NO_ERR Then
                                        lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                        g_MainForm.WriteLogList(1, lstrMessage)
                                    End If
                                    lintErrCode = CradleLEDWrite(EnumLED.OFF, EnumLEDPosition.BUMP)
                                    If lintErrCode <> EnumError.NO_ERR Then
                                        lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                        g_MainForm.WriteLogList(1, lstrMessage)
                                    End If
                                End If
                            Catch exp As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                            Finally
                                'Enable SDMA Communication
                                EnablePolling = True
                            End Try
                        ElseIf Device.Status = BaseDevice.EnumStatus.Reload Then

                            ' Reload: the device's parameters are read again while the LEDs blink
                            ' orange. The LEDs are then turned off whether the read succeeded or
                            ' failed.
                            Try
                                lstrMessage = g_ClsAppMessage.GetMessage("Message684")
                                g_MainForm.WriteLogList(1, lstrMessage)

                                'Disable cradle communication when device do reload parameter from file
                                g_MainForm.RefreshDeviceListStatus()

                                'Set LED of SDMR to BLINK-ORANGE
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.CAL)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.BUMP)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If

                                ' On failure the error is logged with the device serial, and
                                ' PollTime and the device list are left unchanged. Both outcomes
                                ' still fall through to Standby below.
                                lintErrCode = Device.getAllParameter()
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Device.SerialNo)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                Else
                                    'Should update PollTime
                                    PollTime = Now.AddSeconds(g_Setting.InquiryInterval)
                                    g_MainForm.RefreshDeviceList()
                                End If

                                ' Going back to Standby on both paths means a failed reload is not
                                ' retried by itself.
                                Device.Status = BaseDevice.EnumStatus.Standby
                                g_MainForm.RefreshDeviceListStatus()

                                'Set LED of SDMR to OFF
                                lintErrCode = CradleLEDWrite(EnumLED.OFF, EnumLEDPosition.CAL)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If
                                lintErrCode = CradleLEDWrite(EnumLED.OFF, EnumLEDPosition.BUMP)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If

                            Catch exp As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                            Finally
                                'Enable SDMA Communication
                                EnablePolling = True
                            End Try
                        ElseIf Device.Status = BaseDevice.EnumStatus.ClearLogs Then

                            ' ClearLogs: the clear command is sent, then the loop waits for the
                            ' device to report completion of "XC" or for the status to change.
                            Try
                                'Set LED of SDMR to BLINK-ORANGE
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.CAL)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If
                                lintErrCode = CradleLEDWrite(EnumLED.BLINK_ORANGE, EnumLEDPosition.BUMP)
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If

                                'From now on, Device.Status will determine whether clearlog is complete
                                lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), Trim(Device.SerialNo))
                                g_MainForm.WriteLogList(1, lstrMessage)

                                ' If the command fails, setting Standby makes the wait loop below
                                ' exit after one CheckComplete call, without waiting the full
                                ' minute.
                                lintErrCode = Device.DataLogClearExec()
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), Trim(Device.SerialNo))
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                    Device.Status = BaseDevice.EnumStatus.Standby
                                End If

                                'Polling the cradle if command complete, for up to one minute
                                Dim deadline As Date = Now.AddMinutes(1)
                                ' The loop checks about once a second. For example, with a clear
                                ' that never completes, the deadline passes after roughly sixty
                                ' checks. Status then becomes Standby and the loop exits without
                                ' the completion message or the orange LEDs.
                                While 1
                                    ' When completion is seen, the status is set to Standby inside
                                    ' this block, which makes the test below exit the loop.
                                    If Device.CheckComplete("XC") Then
                                        lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), Trim(Device.SerialNo))
                                        g_MainForm.WriteLogList(1, lstrMessage)

                                        'Recover the device status 
                                        Device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                                        ' The auto power-off countdown is restarted from now, so
                                        ' the time spent clearing does not count toward it.
                                        Device.Status = BaseDevice.EnumStatus.Standby
                                        g_MainForm.RefreshDeviceListStatus()

                                        'Set SDMA LED to ORANGE                                
                                        lintErrCode = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.CAL)
                                        ' Solid orange marks the end of the clear, not OFF as in
                                        ' the reload branch.
                                        If lintErrCode <> EnumError.NO_ERR Then
                                            lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                            g_MainForm.WriteLogList(1, lstrMessage)
                                        End If
                                        lintErrCode = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.BUMP)
                                        If lintErrCode <> EnumError.NO_ERR Then
                                            lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read)
                                            g_MainForm.WriteLogList(1, lstrMessage)
                                        End If
                                    End If
                                    ' A clear not reported done within the minute is set back to
                                    ' Standby, as a failed clear is above.
                                    If Now > deadline Then Device.Status = BaseDevice.EnumStatus.Standby
                                    ' The status is read again on each pass, so a change made
                                    ' elsewhere to Device.Status also ends the wait.
                                    If Device.Status <> BaseDevice.EnumStatus.ClearLogs Then
                                        'The only exit is either complete ('XC') OR a change of the device status
                                        Exit While
                                    Else
                                        Thread.Sleep(1000)
                                    End If
                                End While
                            Catch exp As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                                ' Returning to Standby on an exception keeps a later pause from
                                ' restarting the clear.
                                If Not Device Is Nothing Then Device.Status = BaseDevice.EnumStatus.Standby
                            Finally
                                'Enable SDMA Communication
                                EnablePolling = True
                            End Try
                        ElseIf EnablePrepare = True AndAlso (Device.Status = BaseDevice.EnumStatus.CalibrationStandby OrElse Device.Status = BaseDevice.EnumStatus.BumpStandby) Then

                            Try
                                ' This branch has no Finally and does not set EnablePolling. The
                                ' loop stays paused and calls PrepareCZY again on every 100 ms
                                ' pass while EnablePrepare is True and the status stays
                                ' CalibrationStandby or BumpStandby.
                                blnResult = PrepareCZY()
                            Catch exp As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                            End Try
                        End If
                    Else
                        ' Cradle-level power-off, handled only when no Device is attached.
                        If CradleStatus = EnumStatus.STS_GO_OFF Then
                            Try
                                ' On success the cradle is removed from the list for its port and
                                ' the loop exits below. On failure only the error is logged.
                                lintErrCode = PowerOffWrite()
                                If lintErrCode <> EnumError.NO_ERR Then
                                    lstrMessage = g_ClsAppMessage.GetMessage("Message061")
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                Else
                                    'Cradle Remove from Comm Port
                                    g_Cradles.RemoveByPort(CommPort)

                                    ' The success message identifies the cradle by its Address.
                                    lstrMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message699"), CStr(Address))
                                    g_MainForm.WriteLogList(1, lstrMessage)
                                End If

                                ' The status is reset on both outcomes, so a failed power-off is
                                ' not retried unless STS_GO_OFF is set again.
                                CradleStatus = EnumStatus.STS_NORMAL
                                ' Leaves the loop only when the power-off command succeeded,
                                ' so polling for this cradle ends here; this and an
                                ' exception reaching the outer handler are the only ways out.
                                If lintErrCode = EnumError.NO_ERR Then
                                    ' This ends Polling, and the cradle is no longer polled by
                                    ' this thread.
                                    Exit While
                                End If
                                ' Only reached after a failed power-off; polling then resumes as
                                ' normal.
                                EnablePolling = True
                            Catch exp As Exception
                                ' An exception here skips both the status reset and the polling
                                ' resume if it happens before them. In that case the next pass
                                ' tries the power-off again.
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
                            End Try
                        End If
                    End If
                End If

                ' The sleep runs on every pass, including idle paused passes, so the loop does not
                ' spin.
                Thread.Sleep(100)
            End While

        Catch exp As Exception
            ' An exception that reaches here ends the loop for good. It is logged, and Polling
            ' returns without restarting.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "in Polling()")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.NewLine & exp.StackTrace)
        End Try
    End Sub

End Class
