' Sends the settings edited on this form to a connected Welretro device, then replaces that
' device's stored rows in the database with a fresh log. The single function first confirms the
' unit's serial number. It then reads each sensor grid row and form control and issues one device
' write per setting, stopping at the first nonzero status. After the values are sent, it asks the
' device to commit them to EEPROM, optionally saves them as factory or alarm defaults, and calls
' ReGet on the cradle, waiting a few seconds after each step while still pumping window messages.
' Last, under a lock shared with every SyncLock on the same literal, it deletes and reinserts the
' database rows in one transaction.
Imports DockingE2.General
Imports System.Threading
Imports System.Drawing.Printing

Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 on success. Returns -1 when the serial read, any device write or an unexpected
    ''' error fails, and -2 when the unit's serial does not match. Returns -9 when the database
    ''' stage fails and is rolled back. Writes stop at the first nonzero status, so settings already
    ''' sent stay on the device even when a later one fails.
    ''' </summary>
    Private Function SettingDeviceAndInsertDeviceLog(ByRef dev As Welretro) As Integer
        Dim strError As String = ""
        Dim intStatus As Integer
        Dim bIDDiff As Boolean
        Dim op As Integer
        Dim cmd As Integer
        Dim arrL(2) As Integer
        Dim db2 As DockingE2.General.OleDbCon = Nothing
        Dim SensorCount As Integer
        Dim cnt As Integer
        Dim btime As Date = Now
        ' arrH is reused for each per-sensor threshold block, and only its first SensorCount
        ' entries are refilled each time. arrHDate is declared one slot longer than arrH because
        ' the date writes also carry a value at index 2.
        Dim arrH(dev.SensorCmdCount - 1) As Single
        Dim arrHInt(dev.SensorCmdCount - 1) As Integer
        Dim arrHDate(dev.SensorCmdCount) As String
        Dim arrHString() As String
        ' SensorCount bounds every grid loop below, so grid rows beyond it are never read.
        SensorCount = dev.SensorCount
        ' The serial must be read without error and match the SerialNumber.Read value before
        ' anything is written. A read failure gives -1 and a mismatch gives -2, and in both cases
        ' nothing is written and no database connection is opened.
        intStatus = dev.SerialNumberRead()
        If intStatus <> 0 Then
            Return -1
        ElseIf dev.SerialNo <> dev.SerialNumber.Read Then
            Return -2
        Else
            bIDDiff = False
            If txtSerialNo.Text <> dev.SerialNo Then bIDDiff = True
            Try
                ' The start and end entries in the main log list bracket the whole write, and the
                ' end entry is only written once the database rows have been replaced.
                Call g_MainForm.WriteLogList(2, "Write to " & Trim(txtSerialNo.Text) & " start")


                '       Alarm1
                For op = 0 To SensorCount - 1
                    ' Any cell that IsNumericComma rejects is sent as -121 instead of a value. The
                    ' same substitution applies to the second and third alarm, STEL, TWA and
                    ' auto-calibration blocks that follow.
                    If IsNumericComma(dgvSensor.Item("Warning", op).Value) Then
                        arrH(op) = dgvSensor.Item("Warning", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.FirstAlarmWrite(arrH)
                If intStatus <> 0 Then Return -1

                '       Alarm2
                For op = 0 To SensorCount - 1
                    If IsNumericComma(dgvSensor.Item("Alarm", op).Value) Then
                        arrH(op) = dgvSensor.Item("Alarm", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.SecondAlarmWrite(arrH)
                If intStatus <> 0 Then Return -1

                '       Alarm3
                For op = 0 To SensorCount - 1
                    If IsNumericComma(dgvSensor.Item("AlarmH", op).Value) Then
                        arrH(op) = dgvSensor.Item("AlarmH", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.ThirdAlarmWrite(arrH)
                If intStatus <> 0 Then Return -1

                '       STEL
                For op = 0 To SensorCount - 1
                    If IsNumericComma(dgvSensor.Item("STEL", op).Value) Then
                        arrH(op) = dgvSensor.Item("STEL", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.STELAlarmWrite(arrH)
                If intStatus <> 0 Then Return -1
                '       TWA
                For op = 0 To SensorCount - 1
                    If IsNumericComma(dgvSensor.Item("TWA", op).Value) Then
                        arrH(op) = dgvSensor.Item("TWA", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.TWAAlarmWrite(arrH)
                If intStatus <> 0 Then Return -1

                '       AutoCal
                For op = 0 To SensorCount - 1
                    If IsNumericComma(dgvSensor.Item("AUTO_CAL", op).Value) Then
                        arrH(op) = dgvSensor.Item("AUTO_CAL", op).Value
                    Else
                        arrH(op) = -121
                    End If
                Next
                intStatus = dev.AutoCALDensityWrite(arrH)
                If intStatus <> 0 Then Return -1


                '       CAL_GROUP
                For cnt = 0 To SensorCount - 1
                    ' Group letters become zero-based numbers by subtracting the character code of
                    ' "A": "A" gives 65 - 65 = 0, "B" gives 66 - 65 = 1, and "C" gives 2. Asc uses
                    ' only the first character of the cell text.
                    arrL(cnt) = Asc(dgvSensor.Item("CAL_GROUP", cnt).Value) - 65
                Next
                intStatus = dev.CalGroupWrite(arrL)
                If intStatus <> 0 Then Return -1

                '       ZERO_SUPPRESS
                Dim arrLOnOff(2) As Integer

                ' Slots below SensorCount hold each sensor's switch, where the exact text "On"
                ' gives 1 and anything else gives 0. Slot 2 is then set from the display checkbox.
                ' The same array is refilled the same way for the zero-follower write.
                For op = 0 To SensorCount - 1
                    arrLOnOff(op) = IIf(dgvSensor.Item("ZERO_SUPPRESS", op).Value = "On", 1, 0)
                Next

                arrLOnOff(2) = IIf(chkDispSuppress.Checked, 1, 0)
                intStatus = dev.ZeroSuppressWrite(arrLOnOff)

                If intStatus <> 0 Then Return -1

                '       ZERO_FOLLOWER
                For op = 0 To SensorCount - 1
                    arrLOnOff(op) = IIf(dgvSensor.Item("ZERO_FOLLOWER", op).Value = "On", 1, 0)
                Next


                arrLOnOff(2) = IIf(chkDispFollower.Checked, 1, 0)
                intStatus = dev.ZeroFollowerWrite(arrLOnOff)
                If intStatus <> 0 Then Return -1

                '       MAINTE_DATE
                For op = 0 To SensorCount - 1
                    ' Each sensor's maintenance date is passed as the grid's text without
                    ' reformatting.
                    arrHDate(op) = dgvSensor.Item("MAINTE_DATE", op).Value
                Next
                intStatus = dev.MainteDateWrite(arrHDate)
                If intStatus <> 0 Then Return -1

                '       SENSOR_DATE
                ReDim arrHDate(dev.SensorCmdCount)
                For op = 0 To SensorCount - 1
                    arrHDate(op) = dgvSensor.Item("SENSOR_DATE", op).Value
                Next

                ' The ReDim above clears the array, so no maintenance date carries over into the
                ' sensor-date write. Slot 2 is set to the battery date, which the yyMMdd format
                ' turns into a six-digit string of two-digit year, month and day.
                arrHDate(2) = Format(dtpBattery.Value, "yyMMdd")
                intStatus = dev.PartsDateWrite(arrHDate)
                If intStatus <> 0 Then Return -1

                '       UserID
                intStatus = dev.UserIDWrite(txtUserID.Text)
                If intStatus <> 0 Then Return -1

                '           StationID
                intStatus = dev.StationIDWrite(txtStationID.Text)
                If intStatus <> 0 Then Return -1

                '           SPE_No
                intStatus = dev.SPENoWrite(txtSPENo.Text)
                If intStatus <> 0 Then Return -1

                '           Destination
                intStatus = dev.DestinationWrite(cmbDestination.SelectedIndex)
                ' Destination is sent as the combo box's zero-based selected index, so the order
                ' of its items matters to the device.
                If intStatus <> 0 Then Return -1

                '           LCDBacklightTime
                intStatus = dev.LCDBacklightTimeWrite(Convert.ToInt32(nudBacklight.Value))
                If intStatus <> 0 Then Return -1

                '           SpanDisp
                intStatus = dev.SpanDispWrite(IIf(chkDispCalMax.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           AlarmPattern
                intStatus = dev.AlarmPatternWrite(IIf(chkAlarmLatching.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           TWA_A1H
                intStatus = dev.TWA_A1HWrite(IIf(rdoA1H.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           AlarmFunction
                intStatus = dev.AlarmFunctionWrite(IIf(chkAlarmFunction.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           Stealth
                intStatus = dev.StealthWrite(IIf(chkStealth.Checked, 1, 0), IIf(chkVibration.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           Buzzer
                intStatus = dev.BuzzerWrite(IIf(rdoBuzzerHigh.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           Beep
                intStatus = dev.SetConfirmationBeepWrite(cmbBeep.SelectedIndex, IIf(nudBeepTime.Value = 0.5, 0, nudBeepTime.Value))
                ' In the beep write just above, a spinner value of 0.5 is sent as 0 and any other
                ' value is sent unchanged (for example, 2 stays 2). The mode is the combo's
                ' zero-based index.
                If intStatus <> 0 Then Return -1

                '           CalibrationInterval
                op = Convert.ToInt32(nudCalInterval.Value)
                intStatus = dev.CalibrationIntervalWrite(op)
                If intStatus <> 0 Then Return -1

                '           CalibrationReminder
                intStatus = dev.CalibrationReminderWrite(IIf(chkCalLimitDisp.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                'CalibrationPeriodCheckMethod
                If rdoCalLimitTypeEnable.Checked = True Then
                    op = 0
                ElseIf rdoCalLimitTypeDisable.Checked = True Then
                    op = 1
                ElseIf rdoCalLimitTypeNone.Checked = True Then
                    op = 2
                End If
                ' op is 0, 1 or 2 for the Enable, Disable or None radio button. If none of the
                ' three is checked, op still holds the calibration interval assigned above, and
                ' that value is what gets sent.
                intStatus = dev.CalibrationPeriodCheckMethodWrite(op)
                If intStatus <> 0 Then Return -1

                '           BumpInterval
                intStatus = dev.BumpIntervalWrite(Convert.ToInt32(nudBumpInterval.Value))
                If intStatus <> 0 Then Return -1

                '           BumpReminder
                intStatus = dev.BumpReminderWrite(IIf(chkBumpRemainder.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                'BumpPeriodCheckMethod
                If rdoBumpLimitTypeEnable.Checked = True Then
                    op = 0
                ElseIf rdoBumpLimitTypeDisable.Checked = True Then
                    op = 1
                ElseIf rdoBumpLimitTypeNone.Checked = True Then
                    op = 2
                End If
                ' Same mapping as the calibration method. With no radio button checked, op keeps
                ' the calibration method value chosen above.
                intStatus = dev.BumpPeriodCheckMethodWrite(op)
                If intStatus <> 0 Then Return -1

                '           Notice
                arrL(0) = Convert.ToInt32(nudNoticeInterval.Value)
                arrL(1) = IIf(chkNotice.Checked, 1, 0)
                If rdoNoticeLimitTypeEnable.Checked = True Then
                    op = 0
                ElseIf rdoNoticeLimitTypeDisable.Checked = True Then
                    op = 1
                ElseIf rdoNoticeLimitTypeNone.Checked = True Then
                    op = 2
                End If
                ' The three slots of arrL are reused here for the notice interval, its on/off flag
                ' and its 0/1/2 check method, in that order.
                arrL(2) = op
                intStatus = dev.NoticeWrite(arrL)
                If intStatus <> 0 Then Return -1

                '           BumpCond
                intStatus = dev.BumpCondWrite(Convert.ToInt32(nudBumpTime.Value), Convert.ToInt32(nudBumpThreshold.Value), Convert.ToInt32(nudCalAfterBump.Value), IIf(chkCalAfterBump.Checked, 1, 0))

                ' The bump condition sends time, threshold and post-bump calibration value as
                ' whole numbers, plus the post-bump calibration switch as 1 or 0.
                If intStatus <> 0 Then Return -1

                ' The Bluetooth, IrDA, advertise, suspend and priority writes are sent only when
                ' the device reports one of these two models. Other models skip the whole block.
                If dev.Model = "CX-04BT" Or dev.Model = "CO-04BT(C-)" Then

                    ' ver1.1.0.0
                    '   BLE Function
                    intStatus = dev.BLEWrite(IIf(chkBTFunction.Checked, 1, 0))
                    If intStatus <> 0 Then Return -1

                    '       IrDA Anytime
                    intStatus = dev.AnyTimeIrDAWrite(IIf(chkIrDAAnytime.Checked, 1, 0))
                    If intStatus <> 0 Then Return -1

                    '       Advertise
                    intStatus = dev.WriteBLEadvertise(IIf(chkAdvertise.Checked, 1, 0))
                    If intStatus <> 0 Then Return -1

                    '       BLESUSPEND
                    intStatus = dev.WriteBLEsuspendON(IIf(chkBLEsuspendON.Checked, 1, 0))
                    If intStatus <> 0 Then Return -1

                    ' ver1.2.0.0
                    '       Priority
                    intStatus = dev.DevicePriorityWrite(IIf(chkPriority.Checked, 1, 0), Convert.ToInt32(nudOP.Value))
                    If intStatus <> 0 Then Return -1
                End If

                '               ID Visible On/Off
                intStatus = dev.IDVisibleOnOffWrite(IIf(chkIDDisp.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '               LCHBreak On/Off
                intStatus = dev.LaunchBreakOnOffWrite(IIf(chkLunchBreak.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           KeySound
                intStatus = dev.KeySoundWrite(IIf(chkKeyTone.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           DispSetting
                intStatus = dev.DispSettingWrite(IIf(chkDModeSetting.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           AutoZero
                intStatus = dev.AutoZeroWrite(IIf(chkAutoZero.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           DemandZero
                op = IIf(chkDemanZero.Checked, 1, 0)
                intStatus = dev.DemandZeroWrite(op)
                If intStatus <> 0 Then Return -1

                '           InitialGo
                intStatus = dev.InitialGoWrite(IIf(chkBumpInitialGo.Checked, 1, 0), IIf(chkCalInitialGo.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           AutoWakeup
                intStatus = dev.AutoWakeupWrite(IIf(chkWakeuop.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           CalGroupOnOff
                intStatus = dev.CalGroupOnOffWrite(IIf(chkCalgroup.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           UserPasswordSet
                intStatus = dev.UserPasswordSetWrite(IIf(chkUserPassword.Checked, 1, 0), txtUserPassword.Text)
                If intStatus <> 0 Then Return -1

                '           MaintePasswordSet
                If txtHeaderModel.Text <> "CX-04BT" And txtHeaderModel.Text <> "CO-04BT(C-)" Then
                    ' The maintenance password is written only for models other than these two.
                    ' The model is judged here by the header text box, not by dev.Model.
                    intStatus = dev.PasswordSetWrite(IIf(chkMaintePassword.Checked, 1, 0), txtMaintePassword.Text)
                    If intStatus <> 0 Then Return -1
                End If


                '           PasswordOn
                intStatus = dev.PasswordProtectWrite(IIf(chkPasswordProtection.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                '           Sam_Interval
                intStatus = dev.IntervalTrendCycleWrite(Convert.ToInt32(nudSamInterval.Value))
                If intStatus <> 0 Then Return -1

                '           DataLogOverWrite
                op = IIf(chkLogOverwirte.Checked, 1, 0)
                intStatus = dev.DataLogOverwriteOnOffWrite(op)
                If intStatus <> 0 Then Return -1

                '           EN
                intStatus = dev.ENWrite(IIf(chkEN.Checked, 1, 0))
                If intStatus <> 0 Then Return -1

                ' ver1.1.9.0
                '   Wakeup Date
                intStatus = dev.WakeUpDateWrite(txtWakeup.Text)
                If intStatus <> 0 Then Return -1

                ' ver1.2.0.0
                '   OneTouch
                intStatus = dev.OnetouchWrite(Convert.ToInt32(nudOneTouch.Value))
                If intStatus <> 0 Then Return -1


                ' The station list is written only when its flag is set. Each entry comes from
                ' column 1 of one grid row, and the array is resized to the grid's row count
                ' first.
                If m_StationIDRead = True Then
                    ReDim arrHString(dgvStation.Rows.Count - 1)
                    For cnt = 0 To dgvStation.Rows.Count - 1
                        arrHString(cnt) = dgvStation.Item(1, cnt).Value
                    Next
                    intStatus = dev.StationIDWrite(arrHString)
                    If intStatus <> 0 Then Return -1
                End If

                ' The user list follows the same rule, taking column 1 of each dgvUser row when
                ' its flag is set.
                If m_UserIDRead = True Then
                    ReDim arrHString(dgvUser.Rows.Count - 1)
                    For cnt = 0 To dgvUser.Rows.Count - 1
                        arrHString(cnt) = dgvUser.Item(1, cnt).Value
                    Next
                    intStatus = dev.UserIDWrite(arrHString)
                    If intStatus <> 0 Then Return -1
                End If


                '           SerialNumber
                intStatus = dev.SerialNumberWrite(txtSerialNo.Text)
                ' The serial number is the last setting written, just before the EEPROM commit.
                If intStatus <> 0 Then Return -1

                '   EEPROM write 
                intStatus = dev.EEPROMWrite()
                If intStatus <> 0 Then Return -1
                btime = Now
                ' After the EEPROM write, this loop waits about three seconds, sleeping 10 ms at a
                ' time and calling DoEvents so the form keeps repainting and handling input. The
                ' same wait follows each default save.
                Do While (DateDiff(DateInterval.Second, btime, Now) < 3)
                    Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                Loop


                Dim bFactoryReset As Boolean
                Dim bAlarmReset As Boolean
                ' Both checkboxes are read once. Factory defaults take precedence, so the
                ' alarm-only save runs only when the factory save is not chosen.
                bFactoryReset = chkSaveDefault.Checked
                bAlarmReset = chkAsAlarmDefault.Checked
                '   Setting as Factory Default
                If bFactoryReset = True Then
                    intStatus = dev.SaveFactorySettings()
                    If intStatus <> 0 Then Return -1
                    btime = Now
                    Do While (DateDiff(DateInterval.Second, btime, Now) < 3)
                        Thread.Sleep(10)
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If

                If bFactoryReset = False And bAlarmReset = True Then
                    intStatus = dev.SaveAlarmSettings()
                    If intStatus <> 0 Then Return -1
                    btime = Now
                    Do While (DateDiff(DateInterval.Second, btime, Now) < 3)
                        Thread.Sleep(10)
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If


                ' ReGet is called through the cradle cast to SDMBASE. If the cradle is of another
                ' type, DirectCast throws and the outer handler turns that into -1.
                intStatus = DirectCast(dev.Cradle, SDMBASE).ReGet()
                If intStatus <> 0 Then Return -1

                Dim dateTarget As Date
                ' This wait uses a fixed deadline three seconds ahead, again pumping messages
                ' every 10 ms.
                dateTarget = Now.AddSeconds(3)
                Do
                    Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Now > dateTarget

                ' Identical string literals are interned, so every SyncLock on "DB_PASSWORD"
                ' shares one lock. Database updates from different threads therefore run one at a
                ' time.
                SyncLock "DB_PASSWORD"
                    ' db2 is assigned only here, so the Finally block disconnects only when this
                    ' database stage was reached.
                    db2 = New DockingE2.General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD", 1000, 10)
                    Dim lngId As Long
                    lngId = g_deviceID
                    ' g_deviceID is advanced while the lock is held, so two threads cannot read
                    ' the same value.
                    g_deviceID = g_deviceID + 1

                    db2.BeginTrans()
                    Try


                        ' getLastDataIds runs on the open transaction before the deletes.
                        Call dev.getLastDataIds(db2)

                        Dim sql As String
                        ' The old IDS, PORT and WELRETRO rows for Id are deleted and the new log
                        ' inserted in one transaction. A failure in any step rolls back all of
                        ' them.
                        sql = "DELETE"
                        sql = sql & " FROM IDS"
                        sql = sql & " WHERE ID = " & Id
                        db2.ExecuteSql(sql)

                        sql = "DELETE"
                        sql = sql & " FROM PORT"
                        sql = sql & " WHERE ID = " & Id
                        db2.ExecuteSql(sql)

                        sql = "DELETE"
                        sql = sql & " FROM WELRETRO"
                        sql = sql & " WHERE ID = " & Id
                        db2.ExecuteSql(sql)

                        ' The new log row is inserted with the current time, after the old rows
                        ' are gone.
                        dev.InsertDeviceLog(1, Id, db2, Now)

                        ' A cradle left in the failure state is set back to normal after a
                        ' successful write, and the main device list is refreshed so it shows the
                        ' change.
                        If dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE Then
                            dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
                            g_MainForm.RefreshDeviceList()
                        End If
                        Call g_MainForm.WriteLogList(2, "Write to " & Trim(txtSerialNo.Text) & " end")


                        ' The commit comes last, after the log entry, so any error before it
                        ' leaves the tables unchanged.
                        db2.CommitTrans()
                    Catch exp As System.Threading.ThreadAbortException

                    Catch exp As Exception
                        ' A database error is logged with its stack trace, the transaction is
                        ' rolled back, and a message is added to the main log list. Returning -9
                        ' lets callers tell a database failure apart from a device failure.
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.CrLf & exp.StackTrace)
                        db2.RollbackTrans()

                        Dim strMsg As String = g_ClsAppMessage.GetMessage("Message568")
                        Call g_MainForm.WriteLogList(1, strMsg)
                        Return -9
                    End Try
                    ' This line is reached after a successful commit and marks the release of the
                    ' lock in the application log.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end SettingDeviceAndInsertDeviceLog " & Trim(txtSerialNo.Text))
                End SyncLock

                Return 0

            Catch exp As Exception
                ' Errors outside the transaction, such as failed grid reads or conversions, are
                ' only logged and reported as -1. Device writes made before the error are not
                ' undone.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.CrLf & exp.StackTrace)
                Return -1
            Finally
                ' Finally runs on every return, including the early -1 returns before any
                ' connection exists. The check skips Disconnect while db2 is still Nothing.
                If db2 Is Nothing = False Then
                    db2.Disconnect()
                End If

            End Try
        End If



    End Function


End Class
