' Pushes the settings edited on the GW3 device form to the connected instrument, then records the
' device in the log database. SettingDeviceAndInsertDeviceLog first checks that the instrument
' answers with the expected serial number. It then reads grid rows and controls one group at a
' time and sends each group through a matching write method on the GW3 object, stopping at the
' first nonzero result. After the serial number write, EEPROMWrite, optional default saves and a
' cradle status refresh, it pauses while pumping UI messages. Finally it replaces the device's
' database rows inside one transaction, so the database is touched only after every device call
' has succeeded.
Option Explicit On

Imports DockingE2.General

Imports System.Threading
Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form
#Region "Setting Device And InsertData Log"
    ''' <summary>
    ''' Returns 0 when every write and the database update succeed. It returns -2 when the serial
    ''' read back does not match the serial held on dev, -9 when the database transaction fails and
    ''' is rolled back, and -1 for any failed device call or other exception. Sensor loops run over
    ''' SensorCount rows of dgvSensor, but the arrays are sized from SensorCmdCount, so any entries
    ''' past the sensor rows are sent with their default value.
    ''' </summary>
    Private Function SettingDeviceAndInsertDeviceLog(ByRef dev As GW3) As Integer
        Dim calCycle As Integer
        Dim ret As Integer

        Dim ret_bool As Boolean
        Dim cycle_array() As Integer
        Dim zero_array() As Integer
        Dim alarm_array() As Single
        Dim cal_group_char_array() As String
        Dim cal_group_array() As Integer
        Dim maint_date_array() As String
        Dim str_station() As String
        Dim onedata() As String
        Dim log_obj As OleDbCon
        Dim select_str As String
        Dim delete_str As String
        Dim tmp_wakeup_date As String
        Dim i As Integer
        Dim dt As DateTime
        ReDim alarm_array(dev.SensorCmdCount - 1)
        ReDim cycle_array(dev.SensorCmdCount - 1)
        ' This array has one more slot than the alarm arrays. The parts-date step later reuses it
        ' and puts the battery date at index 2.
        ReDim maint_date_array(dev.SensorCmdCount)
        log_obj = Nothing
        ' Three entries, upper bound 2. It is used for calibration groups and later reused for the
        ' notice triple of interval, on/off flag and limit type.
        ReDim cal_group_array(2)

        dt = Now
        ' Row j of dgvSensor maps to sensor j in every array filled below.
        i = dev.SensorCount
        '0.SerialNo read
        ret = dev.SerialNumberRead
        ' Any nonzero status from the serial read aborts the method before a single setting is
        ' sent.
        If ret <> 0 Then
            Return -1
        End If

        ' Compares the serial cached on dev with the value just read. A mismatch returns -2, so no
        ' setting is written to that unit.
        If dev.SerialNo <> dev.SerialNumber.Read Then
            Return -2
        End If

        ret_bool = False
        If txtSerialNo.Text <> dev.SerialNo Then
            ret_bool = True
        End If
        Try

            g_MainForm.WriteLogList(LogMode.Command, "Write to " & Trim(txtSerialNo.Text) & " start")

            '1.First Alarm write
            For j As Integer = 0 To i - 1
                ' A cell that IsNumericComma rejects is sent as -121 instead of a threshold. The
                ' next five threshold groups repeat this pattern, each reusing alarm_array.
                If IsNumericComma(dgvSensor("Warning", j).Value) = True Then
                    alarm_array(j) = dgvSensor("Warning", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ' Each write returns 0 on success. The first failure returns -1 and leaves every later
            ' setting unsent, so the instrument can end up only partly updated.
            ret = dev.FirstAlarmWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '2.Second Alarm write
            For j As Integer = 0 To i - 1
                If IsNumericComma(dgvSensor("Alarm", j).Value) = True Then
                    alarm_array(j) = dgvSensor("Alarm", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ret = dev.SecondAlarmWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '3.Third Alarm write
            For j As Integer = 0 To i - 1
                If IsNumericComma(dgvSensor("AlarmH", j).Value) = True Then
                    alarm_array(j) = dgvSensor("AlarmH", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ret = dev.ThirdAlarmWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '4.STEL write
            For j As Integer = 0 To i - 1
                If IsNumericComma(dgvSensor("STEL", j).Value) = True Then
                    alarm_array(j) = dgvSensor("STEL", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ret = dev.STELAlarmWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '5.TWA write
            For j As Integer = 0 To i - 1
                If IsNumericComma(dgvSensor("TWA", j).Value) = True Then
                    alarm_array(j) = dgvSensor("TWA", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ret = dev.TWAAlarmWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '6.Auto cal density write
            For j As Integer = 0 To i - 1
                If IsNumericComma(dgvSensor("AUTO_CAL", j).Value) = True Then
                    alarm_array(j) = dgvSensor("AUTO_CAL", j).Value
                Else
                    alarm_array(j) = -121
                End If
            Next
            ret = dev.AutoCALDensityWrite(alarm_array)
            If ret <> 0 Then
                Return -1
            End If

            '7.Cal Group Write
            For j As Integer = 0 To i - 1
                ' Turns the group letter into a zero-based index by its character-code distance
                ' from "A". For example, "A" gives 0 and "C" gives 2.
                cal_group_array(j) = Asc(dgvSensor("CAL_GROUP", j).Value) - Asc("A"c)
            Next
            ret = dev.CalGroupWrite(cal_group_array)
            If ret <> 0 Then
                Return -1
            End If

            '8.Zero Suppress
            ReDim zero_array(2)
            ' Sensor rows fill zero_array from index 0. Index 2 carries the display flag from the
            ' check box, not a sensor value.
            For j As Integer = 0 To i - 1
                zero_array(j) = IIf(dgvSensor("ZERO_SUPPRESS", j).Value = "On", 1, 0)
            Next
            zero_array(2) = IIf(chkDispSuppress.Checked = True, 1, 0)
            ret = dev.ZeroSuppressWrite(zero_array)
            If ret <> 0 Then
                Return -1
            End If

            '9.Zero follower
            For j As Integer = 0 To i - 1
                ' The same array is reused here. Sensor entries are overwritten and index 2 is
                ' replaced by the follower display flag.
                zero_array(j) = IIf(dgvSensor("ZERO_FOLLOWER", j).Value = "On", 1, 0)
            Next
            zero_array(2) = IIf(chkDispFollower.Checked = True, 1, 0)
            ret = dev.ZeroFollowerWrite(zero_array)
            If ret <> 0 Then
                Return -1
            End If

            '10.Maint Date
            For j As Integer = 0 To i - 1
                maint_date_array(j) = dgvSensor("MAINTE_DATE", j).Value
            Next
            ret = dev.MainteDateWrite(maint_date_array)
            If ret <> 0 Then
                Return -1
            End If

            '11.Parts Date
            ReDim maint_date_array(dev.SensorCmdCount)
            For j As Integer = 0 To i - 1
                maint_date_array(j) = dgvSensor("SENSOR_DATE", j).Value
            Next
            maint_date_array(2) = Format(dtpBattery.Value, "yyMMdd")
            ret = dev.PartsDateWrite(maint_date_array)
            If ret <> 0 Then
                Return -1
            End If

            '12.User ID
            ret = dev.UserIDWrite(txtUserID.Text)
            If ret <> 0 Then
                Return -1
            End If

            '13.Station ID
            ret = dev.StationIDWrite(txtStationID.Text)
            If ret <> 0 Then
                Return -1
            End If

            ' Sent from its own text box right after the single station ID, with the same
            ' stop-on-failure rule.
            ret = dev.SPENoWrite(txtSPENo.Text)
            If ret <> 0 Then
                Return -1
            End If

            '14.Destination
            ret = dev.DestinationWrite(cmbDestination.SelectedIndex)
            If ret <> 0 Then
                Return -1
            End If

            '15.LCD BackLight
            ret = dev.LCDBacklightTimeWrite(nudBacklight.Value)
            If ret <> 0 Then
                Return -1
            End If

            '16.Span Display
            ret = dev.SpanDispWrite(IIf(chkDispCalMax.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '17.Alarm Pattern
            ret = dev.AlarmPatternWrite(IIf(chkAlarmLatching.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '18.TWA Alarm Pattern
            ret = dev.TWA_A1HWrite(IIf(rdoA1H.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '19.Alarm Function
            ret = dev.AlarmFunctionWrite(IIf(chkAlarmFunction.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '20.Stealth and Vibration
            ret = dev.StealthWrite(IIf(chkStealth.Checked = True, 1, 0), IIf(chkVibration.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '21.Buzzer
            ret = dev.BuzzerWrite(IIf(rdoBuzzerHigh.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '22.Conformation Beep
            ret = dev.SetConfirmationBeepWrite(cmbBeep.SelectedIndex, IIf(nudBeepTime.Value = 0.5, 0, nudBeepTime.Value))
            If ret <> 0 Then
                Return -1
            End If

            '23.Cal Cycle
            calCycle = nudCalInterval.Value
            ret = dev.CalibrationIntervalWrite(calCycle)
            If ret <> 0 Then
                Return -1
            End If

            '24.Cal Limit Display
            ret = dev.CalibrationReminderWrite(IIf(chkCalLimitDisp.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            ' calCycle now serves as scratch space, since the interval has already been sent.
            ' Enable gives 0, Disable gives 1 and None gives 2, and the bump and notice groups
            ' below use the same encoding.
            If rdoCalLimitTypeEnable.Checked = True Then
                calCycle = 0
            ElseIf rdoCalLimitTypeDisable.Checked = True Then
                calCycle = 1
            ElseIf rdoCalLimitTypeNone.Checked = True Then
                calCycle = 2
            End If

            '25.Cal Limit Lock
            ret = dev.CalibrationPeriodCheckMethodWrite(calCycle)
            If ret <> 0 Then
                Return -1
            End If

            '26.Bump Interval
            ret = dev.BumpIntervalWrite(nudBumpInterval.Value)
            If ret <> 0 Then
                Return -1
            End If

            '27.Bump Reminder
            ret = dev.BumpReminderWrite(IIf(chkBumpRemainder.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            If rdoBumpLimitTypeEnable.Checked = True Then
                calCycle = 0
            ElseIf rdoBumpLimitTypeDisable.Checked = True Then
                calCycle = 1
            ElseIf rdoBumpLimitTypeNone.Checked = True Then
                calCycle = 2
            End If

            '28.Bump Limit Lock
            ret = dev.BumpPeriodCheckMethodWrite(calCycle)
            If ret <> 0 Then
                Return -1
            End If

            '29.Notice
            cal_group_array(0) = nudNoticeInterval.Value
            cal_group_array(1) = IIf(chkNotice.Checked = True, 1, 0)
            If rdoNoticeLimitTypeEnable.Checked = True Then
                calCycle = 0
            ElseIf rdoNoticeLimitTypeDisable.Checked = True Then
                calCycle = 1
            ElseIf rdoNoticeLimitTypeNone.Checked = True Then
                calCycle = 2
            End If

            cal_group_array(2) = calCycle
            ret = dev.NoticeWrite(cal_group_array)
            If ret <> 0 Then
                Return -1
            End If

            '30.Bump Cond write
            ret = dev.BumpCondWrite(nudBumpTime.Value, nudBumpThreshold.Value, nudCalAfterBump.Value, IIf(chkCalAfterBump.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '31.IrDA anytime enable
            ret = dev.AnyTimeIrDAWrite(IIf(chkIrDAAnytime.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '32.ID Display
            ret = dev.IDVisibleOnOffWrite((IIf(chkIDDisp.Checked = True, 1, 0)))
            If ret <> 0 Then
                Return -1
            End If

            '33.Has break
            ret = dev.LaunchBreakOnOffWrite((IIf(chkLunchBreak.Checked = True, 1, 0)))
            If ret <> 0 Then
                Return -1
            End If

            '34.Key sound
            ret = dev.KeySoundWrite((IIf(chkKeyTone.Checked = True, 1, 0)))
            If ret <> 0 Then
                Return -1
            End If

            '35.Disp mode setting
            ret = dev.DispSettingWrite((IIf(chkDModeSetting.Checked = True, 1, 0)))
            If ret <> 0 Then
                Return -1
            End If

            '36.Auto zero Ox-Combo
            ret = dev.AutoZeroWrite((IIf(chkAutoZero.Checked = True, 1, 0)))
            If ret <> 0 Then
                Return -1
            End If

            '36.demand zero Ox-Combo
            calCycle = (IIf(chkDemanZero.Checked = True, 1, 0))
            ret = dev.DemandZeroWrite((calCycle))
            If ret <> 0 Then
                Return -1
            End If

            'initial go
            ret = dev.InitialGoWrite(IIf(chkBumpInitialGo.Checked = True, 1, 0), IIf(chkCalInitialGo.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If
            '37.Auto wake up
            ret = dev.AutoWakeupWrite(IIf(chkWakeuop.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '38.Cal Group Auth
            ret = dev.CalGroupOnOffWrite(IIf(chkCalgroup.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '39.UserPassword
            ret = dev.UserPasswordSetWrite(IIf(chkUserPassword.Checked = True, 1, 0), txtUserPassword.Text)
            If ret <> 0 Then
                Return -1
            End If

            '40.Maint Password
            ret = dev.PasswordSetWrite(IIf(chkMaintePassword.Checked = True, 1, 0), txtMaintePassword.Text)
            If ret <> 0 Then
                Return -1
            End If

            '41.Maint Password Protection
            ret = dev.PasswordProtectWrite(IIf(chkPasswordProtection.Checked = True, 1, 0))
            If ret <> 0 Then
                Return -1
            End If

            '10.Sampling Interval
            ret = dev.IntervalTrendCycleWrite(nudSamInterval.Value)
            If ret <> 0 Then
                Return -1
            End If

            '11.Log Overwrite
            calCycle = IIf(chkLogOverwirte.Checked = True, 1, 0)
            ret = dev.DataLogOverwriteOnOffWrite(calCycle)
            If ret <> 0 Then
                Return -1
            End If

            '12.Wake up Date
            ret = dev.WakeUpDateWrite(txtWakeup.Text)
            If ret <> 0 Then
                Return -1
            End If


            '13.One touch
            ret = dev.OnetouchWrite(nudOneTouch.Value)
            If ret <> 0 Then
                Return -1
            End If

            '15.Station ID Read
            If m_StationIDRead = True Then
                ' Runs only when the station list was read earlier and m_StationIDRead is set.
                ' Column 1 of every grid row is sent as an array through the StationIDWrite
                ' overload, unlike the single text value sent above.
                ReDim onedata(dgvStation.Rows.Count - 1)
                For j As Integer = 0 To dgvStation.Rows.Count - 1
                    onedata(j) = dgvStation(1, j).Value
                Next
                ret = dev.StationIDWrite(onedata)
                If ret <> 0 Then
                    Return -1
                End If
            End If

            '14.User ID Read
            If m_UserIDRead = True Then
                ' The same pattern applies to the user list, gated by m_UserIDRead. It takes
                ' column 1 of each dgvUser row.
                ReDim onedata(dgvUser.Rows.Count - 1)
                For j As Integer = 0 To dgvUser.Rows.Count - 1
                    onedata(j) = dgvUser(1, j).Value
                Next
                ret = dev.UserIDWrite(onedata)
                If ret <> 0 Then
                    Return -1
                End If
            End If

            '42.Serial number write
            ret = dev.SerialNumberWrite(txtSerialNo.Text)
            If ret <> 0 Then
                Return -1
            End If
            ' Issued once after every setting write. A nonzero status aborts before the waits and
            ' the database work.
            ret = dev.EEPROMWrite
            If ret <> 0 Then
                Return -1
            End If
            ' Waits until three whole seconds have elapsed. It sleeps 10 ms at a time and calls
            ' DoEvents so the form keeps repainting, which also lets other UI handlers run during
            ' the wait.
            dt = Now
            Do While DateDiff(DateInterval.Second, dt, Now) < 3
                Thread.Sleep(10)
                Application.DoEvents()
            Loop

            Dim fromFactory As Boolean
            Dim fromAlarm As Boolean

            fromFactory = chkSaveDefault.Checked
            fromAlarm = chkAsAlarmDefault.Checked
            ' Saving as factory defaults takes precedence. The alarm-default save below runs only
            ' when this box is unchecked.
            If fromFactory = True Then
                '43.Save settings as Factory defaults
                ret = dev.SaveFactorySettings()
                If ret <> 0 Then
                    Return -1
                End If

                dt = Now
                Do While DateDiff(DateInterval.Second, dt, Now) < 3
                    Thread.Sleep(10)
                    Application.DoEvents()
                Loop

            End If

            ' Each optional save is followed by the same three-second pumped wait before the next
            ' device call.
            If fromFactory = False And fromAlarm = True Then
                '44.Save settings as Alarm defaults
                ret = dev.SaveAlarmSettings()
                If ret <> 0 Then
                    Return -1
                End If

                dt = Now
                Do While DateDiff(DateInterval.Second, dt, Now) < 3
                    Thread.Sleep(10)
                    Application.DoEvents()
                Loop
            End If

            '45.cradle Status Read
            ret = dev.Cradle.ReGet
            If ret <> 0 Then
                Return -1
            End If

            '2009/02/18
            '消費電流対策
            Dim goTime As DateTime = Now.AddSeconds(3)
            ' Another three-second pause, measured against a fixed deadline instead of elapsed
            ' seconds.
            Do
                Thread.Sleep(10)
                Application.DoEvents()

            Loop Until Now > goTime


            ' String literals are interned, so this lock serialises with any other code that locks
            ' the same literal. The connection is opened here, and its reference is kept for the
            ' Finally block.
            SyncLock "<database-password>"
                log_obj = New OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)

                g_deviceID += 1
                ' The deletes and the insert share one transaction, so they succeed or fail
                ' together.
                log_obj.BeginTrans()
                Try
                    dev.getLastDataIds(log_obj)

                    ' Existing rows for Id are removed from IDS, PORT and GW3 before
                    ' InsertDeviceLog. Registering the same device again therefore replaces its
                    ' rows instead of adding duplicates.
                    delete_str = "DELETE"
                    delete_str += " FROM IDS"
                    delete_str = delete_str + " WHERE ID = " & Id
                    log_obj.ExecuteSql(delete_str)

                    delete_str = "DELETE"
                    delete_str += " FROM PORT"
                    delete_str = delete_str + " WHERE ID = " & Id
                    log_obj.ExecuteSql(delete_str)

                    delete_str = "DELETE"
                    delete_str += " FROM GW3"
                    delete_str = delete_str + " WHERE ID = " & Id
                    log_obj.ExecuteSql(delete_str)

                    ' Writes the fresh device record under Id, using the same connection and
                    ' transaction, stamped with the current time.
                    dev.InsertDeviceLog(AppCode.DockingE2, Id, log_obj, Now)

                    ' A cradle left in failure state is reset to normal once the write succeeded.
                    ' The main device list is refreshed so it shows the change.
                    If dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE Then
                        dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
                        g_MainForm.RefreshDeviceList()
                    End If

                    g_MainForm.WriteLogList(LogMode.Command, "Write to " & Trim(txtSerialNo.Text) & " end")

                    ' Committed only after every statement and the end-of-write log line have run
                    ' without an exception.
                    log_obj.CommitTrans()
                Catch ex As ThreadAbortException
                Catch ex As Exception
                    ' Any other exception is logged with its stack trace, the transaction is
                    ' rolled back, a failure message goes to the list and -9 is returned. A thread
                    ' abort is caught separately above, without these steps.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbCrLf & ex.StackTrace)

                    log_obj.RollbackTrans()

                    Dim Msg As String = g_ClsAppMessage.GetMessage("Message568")
                    g_MainForm.WriteLogList(LogMode.Failure, Msg)

                    Return -9

                End Try
                ' Reached only on the success path, after the commit.
                g_AppLog.WriteLine(AppLog.EnumLogMode.Release, "SyncLock end SettingDeviceAndInsertDeviceLog " & Trim(txtSerialNo.Text))

            End SyncLock
            ' Zero signals that the device and the database were both updated.
            Return 0
        Catch ex As Exception
            ' Exceptions from the device calls or the UI reads end up here and are logged with a
            ' stack trace and returned as -1.
            g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbCrLf & ex.StackTrace)
            Return -1
        Finally
            ' Runs on every exit, including the early returns and the -9 path. log_obj is still
            ' Nothing when the method stopped before the database step, so Disconnect is then
            ' skipped.
            If Not log_obj Is Nothing Then
                log_obj.Disconnect()
            End If
        End Try

    End Function
#End Region

End Class
