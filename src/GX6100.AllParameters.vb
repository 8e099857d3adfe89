' Reads every setup parameter from a connected GX6100 over its cradle, stores the result in the
' database, and then optionally downloads the instrument logs. getAllParameter calls the device
' read methods one after another in a fixed order, and each read fills class state that later
' steps use, such as ADValue, AllGasData, Sensor and SerialNumber. When a read fails, ErrorOccured
' is set and the cradle's connection-confirm value decides whether to stop at ErrFinish or carry
' on. After all reads succeed or are tolerated, the method writes the PC clock to the device. It
' then replaces this device's database rows inside one transaction held under a shared SyncLock,
' and runs DownloadLogs only when intTmp is 1.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports Microsoft.VisualBasic
Imports DockingE2.CmdTreeGX6100.clsItem
Imports DockingE2.General

Partial Public Class GX6100
    Inherits BaseDevice

    '*********************************************************************************
    'Summary  : Upload Data from Device to g_Setting.DataLocation
    '           Reads all setup parameters from the device and registers them in the database,
    '           then downloads the logs when requested
    'Inputs   : None
    'Returns  : 
    '           <0 : Fail
    '                  -9 : Interrupted By User or Database Update Fail
    '                 -10 : Exception
    '           0 : Otherwise
    '*********************************************************************************
    Friend Overrides Function getAllParameter() As Integer
        ' Holds the formatted text of the last user-facing log message; it is rebuilt before each
        ' WriteLogList call and carries no state between steps.
        Dim errStep As String
        ' Return code of the most recent device or cradle call. Each failure block overwrites it
        ' with the result of DeviceConnectionConfirmRead, so it must not be read later as the
        ' original read's error code.
        Dim res As Integer
        Dim sql As String
        ' Time captured right after the first clock read; it is later passed to InsertDeviceLog,
        ' so all rows written for this upload share one instant no matter how long the reads take.
        Dim timestamp As Date
        ' Connection owned by this method alone. It is created inside the lock and always closed
        ' in the Finally below, including when the inner handler leaves the function early.
        Dim dbcon As OleDbCon
        ' j indexes per-sensor reads, k indexes gas-table entries and g indexes other fixed-range
        ' loops; each loop reassigns its variable, so they are not shared between steps.
        Dim j As Integer
        Dim k As Integer
        Dim g As Integer

        ' Any ThreadAbortException or other exception raised by the reads or the database work
        ' lands in the handlers at the end, and the outer Finally resets Status on every exit
        ' path.
        Try
            ' The clock read comes first so that timestamp, taken on the next lines, reflects the
            ' moment the upload actually began talking to the device.
            res = DateTimeRead()

            ' Every read below is followed by this same pattern. A non-zero result flags
            ' ErrorOccured, and the cradle is then asked for its connection-confirm state to
            ' decide whether to abort or keep going.
            If res <> 0 Then
                ErrorOccured = True
                ' The cradle query result replaces res, so the abort test below looks only at the
                ' cradle reply and not at why the device read failed.
                res = Cradle.DeviceConnectionConfirmRead()
                ' Abort only when the cradle query itself succeeds and its value is anything other
                ' than "NOTUSED". If the cradle query fails, or it reports "NOTUSED", the upload
                ' continues with ErrorOccured already set.
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    ' ErrFinish sits after the outer Try, so jumping there skips the database
                    ' update and the log download. The outer Finally still runs and sets Status to
                    ' Standby, and the result stays at 0 because no error code is assigned on this
                    ' path.
                    GoTo ErrFinish
                End If
            End If
            ' Now is taken once here, not at insert time, so a slow upload does not shift the
            ' stored time.
            timestamp = Now
            res = DateFormatRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = RomNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = SUMValueRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = SUBSUMValueRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = SerialNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ManufactureNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = SPENoRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = DestinationRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ENRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = BuzzerRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' ADValueRead must succeed or be tolerated before the next line, which reads channel
            ' index 8 of the stored AD values.
            res = ADValueRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Converts the hex text stored in ADValue.Read.Ch(8) to a Single and keeps it in
            ' m_BaseFlowSingle. If ADValueRead failed but the upload went on, this uses whatever
            ' ADValue held beforehand.
            m_BaseFlowSingle = Hex2Single(ADValue.Read.Ch(8))
            res = ZeroCalibrationRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = GasCalibrationRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' AllGasDataRead fills the gas names and units that the loop below turns into the
            ' Sensor labels, so it must run before that loop.
            res = AllGasDataRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Builds one display label per sensor index from 0 to SensorCount - 1; when
            ' SensorCount is 0 the loop body never runs.
            For j = 0 To SensorCount - 1
                ' A sensor with no gas name gets an empty label, not "()". For example, name "H2S"
                ' with unit "ppm" gives "H2S(ppm)", while an empty name gives "".
                If AllGasData.Read.GasName(j) <> "" Then
                    Sensor(j) = AllGasData.Read.GasName(j) & "(" & AllGasData.Read.Unit(j) & ")"
                Else
                    Sensor(j) = ""
                End If
            Next
            res = HCmodeRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ReadHcTableNo()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LELTypeRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LifeTimeCheckRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LifeTimeFlagRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ZeroFollowerRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ZeroSuppressRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = AlarmPatternRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = AlarmFunctionRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' One AlarmRead per sensor index; a failure on any index is handled like a single
            ' read, so an abort skips the remaining indexes and everything after.
            For j = 0 To SensorCount - 1
                res = AlarmRead(j)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            res = InertRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Same per-sensor pattern as AlarmRead. With SensorCount = 4 this issues
            ' LimitAlarmRead(0) through LimitAlarmRead(3).
            For j = 0 To SensorCount - 1
                res = LimitAlarmRead(j)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            res = LimitInertRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = SUBRomNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = IntervalTrendCycleRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LaunchBreakOnOffRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = AlternativeGasRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = CalGroupRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Per-sensor LimitCylinderGRead, run after CalGroupRead in the shown order.
            For j = 0 To SensorCount - 1
                res = LimitCylinderGRead(j)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            res = SetConfirmationBeepRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' NCItypeRead and NCIstatusRead treat a result of -3 as acceptable. A -3 neither sets
            ' ErrorOccured nor triggers the cradle check, while any other non-zero result follows
            ' the usual failure path.
            res = NCItypeRead()
            ' The non-short-circuit And evaluates both comparisons, which is harmless here because
            ' both only test res.
            If res <> 0 And res <> -3 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If

            ' Same -3 tolerance as NCItypeRead just above.
            res = NCIstatusRead()
            If res <> 0 And res <> -3 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If

            res = BumpCondRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LCDInverseRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LCDUpsideDownRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = contrastRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = IRAirRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = CO2AirConcentrationRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = PortChannelRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ReadLeakDispType()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Fixed range of three calls, indexes 0, 1 and 2, independent of SensorCount.
            For g = 0 To 2
                res = GasNameRead(g)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            ' Gas tables are read for indexes 0 to SensorCmd7Count - 1, with up to 30 entries (k =
            ' 0 to 29) each. Unlike every other read, a failure here never sets ErrorOccured and
            ' never triggers the cradle check.
            For g = 0 To SensorCmd7Count - 1
                For k = 0 To 29
                    ' Entries for one table index are read in ascending k until the first non-zero
                    ' result.
                    res = GasTableRead(g, k)
                    If res <> 0 Then
                        ' Leaves only the inner k loop: the remaining entries of this table index
                        ' are skipped and the next g starts at k = 0. If table 1 fails at k = 5,
                        ' entries 5 to 29 of table 1 are not read, and table 2 is still tried.
                        Exit For
                    End If
                Next
            Next

            'AutoCalDensityRead
            For g = 0 To SensorCount - 1
                ' Per-sensor read with the usual failure handling; an abort here skips
                ' LimitCalConsRead and all later reads.
                res = AutoCALDensityRead(g)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next

            'Limit Cal Cons Read
            For g = 0 To SensorCount - 1
                ' Per-sensor read after AutoCALDensityRead.
                res = LimitCalConsRead(g)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next


            res = UserPasswordSetRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = MaintePasswordSetRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = PasswordProtectRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LanguageRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = EnableChineseRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = DispSettingRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = InitialGoRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LeakRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = CalibrationIntervalRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = CalibrationReminderRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If

            res = CalibrationPeriodCheckMethodRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If

            res = SWRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LastCalibrationRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = BumpIntervalRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = BumpReminderRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            
            res = BumpPeriodCheckMethodRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            
            res = BWRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LastBumpRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = NoticeRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = MainteDateRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = BLERomNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = BLERead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ReadBLEsuspendON()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = OGRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' The advertise read is issued only when BLE equals 1. Any other value skips it
            ' silently, without touching res or ErrorOccured.
            If BLE = 1 Then
                res = ReadBLEadvertise()
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            End If
            res = ANRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = EBRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = ReadBuzzerSilence()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = OHRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = StealthRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = LCDBacklightTimeRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = KeySoundRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = AnyTimeIrDARead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' Six fixed calls, indexes 0 to 5, each with the usual failure handling.
            For g = 0 To 5
                res = RadioRuleStringRead(g)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            ' Three fixed calls, indexes 0 to 2.
            For g = 0 To 2
                res = V1Read(g)
                If res <> 0 Then
                    ErrorOccured = True
                    res = Cradle.DeviceConnectionConfirmRead()
                    If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                        GoTo ErrFinish
                    End If
                End If
            Next
            res = AutoZeroRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = DemandZeroRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = M9Read()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = FFRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = HBRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            res = FlowValueThresholdRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' The serial number is read a second time at the end of the sequence, so the value
            ' compared below is what the device reports after all the other reads.
            res = SerialNumberRead()
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If
            ' A mismatch between the stored SerialNo and the freshly read value only flags
            ' ErrorOccured. It does not abort, so the database update still runs and marks the
            ' cradle as failed.
            If SerialNo <> SerialNumber.Read Then
                ErrorOccured = True
            End If
            ' The device clock is set to the PC time only after all reads, so the clock value read
            ' at the start reflects the device's own time before this upload changed it.
            res = DateTimeWrite(Now())
            If res <> 0 Then
                ErrorOccured = True
                res = Cradle.DeviceConnectionConfirmRead()
                If res = 0 AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    GoTo ErrFinish
                End If
            End If

            ' Cleared before the Try so that the Finally can test for Nothing when the constructor
            ' throws before assignment.
            dbcon = Nothing
            ' This Try exists only for its Finally, which closes the connection on every path out
            ' of the lock, including the Exit Function in the inner handler.
            Try
                ' String literals are interned by the runtime, so every caller that locks on this
                ' same literal in the process shares one lock. Database updates from different
                ' device instances therefore run one at a time.
                SyncLock "DB_PASSWORD_PLACEHOLDER"

                    ' The RELEASE-level start and end lines bracket the time spent holding the
                    ' lock, tagged with the serial number.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " + SerialNo)
                    ' The connection is opened inside the lock, so only the lock holder works on
                    ' g_Setting.DataLocation through this path.
                    dbcon = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
                    ' The deletes, the insert and the status logging below form one unit:
                    ' CommitTrans applies them together, and RollbackTrans in the handler discards
                    ' them together.
                    dbcon.BeginTrans()
                    Try
                        ' getLastDataIds runs on the same connection and transaction before any
                        ' row for this ID is removed, so it still sees the rows being replaced.
                        getLastDataIds(dbcon)
                        ' The three deletes clear every row in IDS, PORT and GX6100 keyed by this
                        ' ID before InsertDeviceLog runs. Because they share the transaction, a
                        ' failure afterwards restores the old rows.
                        sql = "DELETE"
                        sql = sql & " FROM IDS"
                        sql = sql & " WHERE ID = " & CStr(ID)
                        dbcon.ExecuteSql(sql)

                        sql = "DELETE"
                        sql = sql & " FROM PORT"
                        sql = sql & " WHERE ID = " & CStr(ID)
                        dbcon.ExecuteSql(sql)

                        sql = "DELETE"
                        sql = sql & " FROM GX6100"
                        sql = sql & " WHERE ID = " & CStr(ID)
                        dbcon.ExecuteSql(sql)


                        ' InsertDeviceLog gets the same connection, so its writes join the open
                        ' transaction, and the timestamp captured at the start of the upload.
                        Call InsertDeviceLog(0, ID, dbcon, timestamp)

                        ' Errors tolerated during the reads, or a serial mismatch, do not stop the
                        ' commit. They set the cradle status to failure and log a message with the
                        ' trimmed serial number before the normal completion message.
                        If (ErrorOccured) Then
                            ' The cradle status is set inside the lock and before commit, so it is
                            ' already changed even if the commit then throws and the handler rolls
                            ' back.
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE
                            errStep = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")
                            g_MainForm.WriteLogList(1, errStep)

                        End If

                        ' The completion message is logged whether or not ErrorOccured was set, so
                        ' a failed upload shows both messages.
                        errStep = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, errStep)
                        ' Commit is the last step in the block; anything that throws before it
                        ' leaves the transaction uncommitted for the handler to roll back.
                        dbcon.CommitTrans()

                    Catch ex As ThreadAbortException
                    Catch ex As Exception
                        ' Any database failure is written with its stack trace to the application
                        ' log before the rollback, so the cause survives even though the user sees
                        ' only a generic message.
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        ' Undoes the deletes and inserts, so the rows for this ID stay as they
                        ' were before the upload.
                        dbcon.RollbackTrans()
                        errStep = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, errStep)
                        ' -9 covers database failure as well as user interruption. Exit Function
                        ' releases the SyncLock, and the outer Finally then disconnects and the
                        ' last Finally sets Status to Standby.
                        getAllParameter = -9
                        Exit Function
                    End Try

                    ' Reached only after a successful commit; the handler path exits before this
                    ' line, so the end marker is missing from the log when a rollback happened.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " + SerialNo)

                End SyncLock
            Finally
                ' Disconnect runs once per created connection and the reference is cleared, so a
                ' later path through this code cannot reuse a closed connection.
                If Not (dbcon Is Nothing) Then
                    dbcon.Disconnect()
                    dbcon = Nothing
                End If
            End Try

            ' Logs are downloaded only when intTmp is 1, and only after the parameters are
            ' committed and the lock is released, so a long download does not block other devices'
            ' database updates. DownloadLogs' result is stored in res but does not change this
            ' method's return value.
            If intTmp = 1 Then
                ' datetimeTmp is not declared in this method, so the download start time stays in
                ' shared state rather than a local variable.
                datetimeTmp = Now
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & Now)
                ' The DEBUG lines before and after the call record the raw start and end times;
                ' the STANDARD line below records only the elapsed time.
                res = DownloadLogs()
                Dim datetimeArrive As Date
                datetimeArrive = Now()
                ' Elapsed time is end minus start. For a 45-second download, Fix(TotalMinutes) is
                ' 0 and Seconds is 45, so the log shows "00:45"; past 99 minutes the "00" format
                ' simply prints more digits, such as "125:10".
                Dim interval As TimeSpan = datetimeArrive.Subtract(datetimeTmp)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & Now)
                ' The total minutes and the seconds are printed. For example, 1 h 2 min 5 s prints
                ' as "62:05".
                g_AppLog.WriteLine(AppLog.EnumLogMode.STANDARD, "Download DM->PC (" & Trim(SerialNo) & ") " & Format(Fix(interval.TotalMinutes), "00") & ":" & Format(interval.Seconds, "00"))
            End If
        Catch ex As ThreadAbortException
            ' AbortException
            errStep = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            ' An abort during the reads, the database step or the download reports an interruption
            ' to the user, and the function returns -9.
            g_MainForm.WriteLogList(1, errStep)
            ' The runtime raises a ThreadAbortException again at the end of each catch block, so
            ' an abort caught by the empty inner handler during the database step also ends up
            ' here.
            getAllParameter = -9
            Exit Function
        Catch ex As Exception
            ' Unexpected error.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            errStep = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, errStep)
            ' Any other unexpected exception returns -10 after a generic message; the stack trace
            ' is already in the application log.
            getAllParameter = -10
            Exit Function
        Finally
            ' Runs on every exit from the Try: normal completion, the -9 and -10 returns, the
            ' inner Exit Function and the GoTo ErrFinish jump, so the device never stays in a busy
            ' status after this method.
            Status = EnumStatus.Standby
        End Try
' Target of every abort jump. Nothing runs after the label, so the function ends with whatever
' result was assigned, which is 0 on the abort paths.
ErrFinish:
    End Function

End Class
