' Reads the full configuration and status of a connected GW3 device through a long, fixed chain of
' per-parameter read calls, then sets the device clock and records the session in the database.
' Each read uses the same guard, and only GasTable also accepts -6. A nonzero result marks the
' session as failed and asks the cradle to confirm the device is still attached; the run stops
' only when that check fails or reports "NOTUSED". After all the reads, a single transaction under
' a process-wide lock deletes the rows held for this device ID in the IDS, PORT and GW3 tables and
' inserts a device log entry. Data and event logs can then be downloaded, and the time taken is
' logged.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Threading

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Returns 0 when the sequence runs to its end, whatever the optional log download returns.
    ''' Returns the cradle check's code when a failed read ends the run, -9 when the database step
    ''' fails or the thread is aborted, and -10 for any other exception.
    ''' </summary>
    Friend Overrides Function getAllParameter() As Integer
        Dim i As Integer
        Dim sMessage, sSQL As String
        Dim nowDate As DateTime
        ' Starts as Nothing so the Finally block can tell whether a connection was ever opened
        ' before it tries to disconnect it.
        Dim oleCon As General.OleDbCon = Nothing
        ' Holds only the duration of the optional log download, for the timing log line.
        Dim ts As TimeSpan

        ' Fills the Sensor labels from whatever AllGasData already holds, before any device
        ' communication, so the labels exist even if the run returns early. A gas "CO" with unit
        ' "ppm" becomes "CO(ppm)", and an empty gas name gives an empty label instead of "()".
        For i = 0 To SensorCount - 1
            If AllGasData.Read.GasName(i) <> "" Then
                Sensor(i) = AllGasData.Read.GasName(i) & "(" & AllGasData.Read.Unit(i) & ")"
            Else
                Sensor(i) = ""
            End If
        Next i
        Try
            ' TypeRead goes first; like every read below, a nonzero result does not stop the run
            ' by itself.
            i = TypeRead()
            If i <> 0 Then
                ' ErrorOccured is never cleared here once set. After the database write it
                ' switches the cradle status to failure and adds Message598 to the log list.
                ErrorOccured = True
                ' The read's code is replaced by the connection check's code, so the caller sees
                ' the check result, not the failed read's. A read returning -3 followed by a check
                ' returning 0, with a value other than "NOTUSED", moves on to the next read; a
                ' check returning 0 with "NOTUSED" returns 0 at once.
                i = Cradle.DeviceConnectionConfirmRead()
                ' VB's Or evaluates both sides, and the return covers both a failed check and a
                ' cradle that reports "NOTUSED".
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' Fills AllGasData with gas names and units, which the loop right after depends on.
            i = AllGasDataRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' Rebuilds the Sensor labels from the freshly read gas data, replacing the labels set
            ' before the Try.
            For i = 0 To SensorCount - 1
                If AllGasData.Read.GasName(i) <> "" Then
                    Sensor(i) = AllGasData.Read.GasName(i) & "(" & AllGasData.Read.Unit(i) & ")"
                Else
                    Sensor(i) = ""
                End If
            Next
            i = GasTable()
            ' From GasTable, -6 counts as success: it sets no error flag and triggers no
            ' connection check. Any other nonzero code goes through the usual guard.
            If i <> 0 And i <> -6 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' From here to the end of the read chain, every read repeats the same guard unchanged;
            ' the order below is the order in which requests go to the device.
            i = FirstAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SecondAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = ThirdAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = STELAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = TWAAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LimitAlarmRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LimitSTELRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LimitTWARead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = AutoCALDensityRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LimitCalConsRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = CalGroupRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = ZeroSuppressRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = ZeroFollowerRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LastCalibrationRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SDMSnoRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LastBumpRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SDMSnoBumpRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = MainteDateRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = ZeroCalibrationRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = GasCalibrationRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = PartsDateRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' SerialNumberRead runs here and again near the end, and the later call supplies the
            ' value compared with SerialNo.
            i = SerialNumberRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = ManufactureNumberRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SPENoRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = DestinationRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LCDBacklightTimeRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SpanDispRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = AlarmPatternRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = TWA_A1HRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = AlarmFunctionRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = StealthRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = BuzzerRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SetConfirmationBeepRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = CalibrationIntervalRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = CalibrationReminderRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = CalibrationPeriodCheckMethodRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = BumpIntervalRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = BumpReminderRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = BumpPeriodCheckMethodRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = NoticeRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = BumpCondRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = AnyTimeIrDARead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = IDVisibleOnOffRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = LaunchBreakOnOffRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = KeySoundRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = DispSettingRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If

            i = AutoZeroRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = DemandZeroRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = InitialGoRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = AutoWakeupRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = CalGroupOnOffRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = UserPasswordSetRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = MaintePasswordSetRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = PasswordProtectRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If

            i = IntervalTrendCycleRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = DataLogOverwriteOnOffRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' The device clock is read before DateTimeWrite overwrites it later in the run.
            i = DateTimeRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            nowDate = Now()
            i = RomNumberRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = SUMValueRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = WakeUpDateRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            i = OnetouchRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If
            ' Read again last, so the serial comparison uses the value fetched at the end of the
            ' session.
            i = SerialNumberRead()
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If


            ' A mismatch between the expected SerialNo and the serial the device reports does not
            ' abort. It only marks the session as failed, so the rest still runs and the failure
            ' message is logged later.
            If SerialNo <> SerialNumber.Read Then ErrorOccured = True

            ' The same timestamp goes to the device clock and to InsertDeviceLog, so the stored
            ' log entry and the device clock agree.
            nowDate = Now()
            ' A failed clock write goes through the same guard as the reads.
            i = DateTimeWrite(nowDate)
            If i <> 0 Then
                ErrorOccured = True
                i = Cradle.DeviceConnectionConfirmRead()
                If i <> 0 Or Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Return i
            End If

            ' This Finally closes the connection on every exit from the database step, including
            ' the Return -9 in the inner handler and a thread abort.
            Try

                'トランザクションテーブルに書き込み
                SyncLock ("<DB_PASSWORD>")
                    ' Equal string literals are interned to one object, so this SyncLock
                    ' serializes the block with any other code that locks on the same literal. The
                    ' start and end markers bracket the locked section in the application log, but
                    ' the end marker is not written when the inner handler returns early.
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " & SerialNo)
                    ' A new connection is opened on each call and belongs to this method until
                    ' Finally disconnects it.
                    oleCon = New General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
                    ' The deletes, the device log insert and the status messages share one
                    ' transaction: either everything commits together or the deletes are rolled
                    ' back.
                    oleCon.BeginTrans()
                    Try

                        'データロガー内のデータの最終ID取得
                        Call getLastDataIds(oleCon)
                        ' getLastDataIds has already run on the same connection and transaction,
                        ' so it sees the rows before these deletes remove them; ID is turned into
                        ' SQL text with CStr.
                        sSQL = "DELETE"
                        sSQL = sSQL & " FROM IDS"
                        sSQL = sSQL & " WHERE ID = " & CStr(ID)
                        oleCon.ExecuteSql(sSQL)


                        ' PORT rows for the same ID are cleared the same way, inside the same
                        ' transaction.
                        sSQL = "DELETE"
                        sSQL = sSQL & " FROM PORT"
                        sSQL = sSQL & " WHERE ID = " & CStr(ID)
                        oleCon.ExecuteSql(sSQL)

                        'パラメータテーブルのデータを削除

                        sSQL = "DELETE"
                        ' These deletes run before InsertDeviceLog, so nothing it writes under
                        ' this ID in this call is removed by them.
                        sSQL = sSQL & " FROM GW3"
                        sSQL = sSQL & " WHERE ID = " & CStr(ID)
                        oleCon.ExecuteSql(sSQL)

                        ' nowDate is the value just written to the device clock, so both sides
                        ' carry the same time.
                        InsertDeviceLog(0, ID, oleCon, nowDate)
                        ' Read errors are reported only after the database changes are issued, so
                        ' a failed session is still recorded; the cradle status becomes failure
                        ' and Message598 names the trimmed serial.
                        If ErrorOccured = True Then
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE
                            sMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")

                            g_MainForm.WriteLogList(1, sMessage)
                        End If

                        ' Message100 with the trimmed serial is added on every path that reaches
                        ' here, after Message598 when there were errors.
                        sMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")

                        g_MainForm.WriteLogList(1, sMessage)
                        ' On a thread abort the inner handler skips both commit and rollback. The
                        ' runtime raises ThreadAbortException again at the end of that catch, so
                        ' the outer handler still returns -9 after Finally closes the connection.
                        oleCon.CommitTrans()
                    Catch exx As Threading.ThreadAbortException
                    Catch ex As Exception
                        ' Any other database error is logged with its stack trace, the transaction
                        ' is rolled back, Message568 is shown and -9 is returned, so the log
                        ' download is skipped.
                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        oleCon.RollbackTrans()
                        sMessage = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, sMessage)
                        Return -9
                    End Try
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " & SerialNo)
                End SyncLock
            Finally
                If oleCon IsNot Nothing Then
                    oleCon.Disconnect()
                    oleCon = Nothing
                End If
            End Try

            ' The log download runs only when intTmp is 1, and only after the connection is closed
            ' and the lock released, so a long download holds neither.
            If intTmp = 1 Then
                ' datetimeTmp marks the start time, and the DEBUG lines stamp the start and end
                ' with the current time.
                datetimeTmp = Now
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.DEBUG, "S " & Now)
                i = DownloadLogs() 'データログ・イベントログを取得する。
                ' Fix truncates TotalMinutes, so partial minutes show up in the seconds field: a
                ' 90.5 second download gives TotalMinutes 1.508, Fix 1 and Seconds 30, logged as
                ' "01:30".
                ts = Now.Subtract(datetimeTmp)
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.DEBUG, "E " & Now)
                ' The total minutes and the seconds are shown, so 1 h 2 min 5 s is logged as
                ' "62:05".
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.IMPORTANT, "Download DM->PC (" & Trim(SerialNo) & ") " & Format(Fix(ts.TotalMinutes), "00") & ":" & Format(ts.Seconds, "00"))
            End If


        Catch exx As ThreadAbortException
            ' Reached when an abort happens during any read or the database step; Message571 is
            ' formatted with String171 as its first argument, and -9 is returned.
            sMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")


            g_MainForm.WriteLogList(1, sMessage)
            Return -9
        Catch ex As Exception
            ' Any other exception is logged with its stack trace, Message000 is added to the log
            ' list and -10 is returned; the cradle status is not changed here.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            sMessage = g_ClsAppMessage.GetMessage("Message000")

            g_MainForm.WriteLogList(1, sMessage)
            Return -10
        End Try

    End Function
End Class
