' Pulls the complete configuration and history of a docked unit into this object through a long,
' fixed sequence of device reads. Each read stores its result on the object for later use, and
' reads that apply to only some units are gated on m_Type, on the BLE ROM number or on the model
' string. After the reads, the unit's clock is set from the PC. The stored data is then rewritten
' to the database under a process-wide lock and inside one transaction. Log download is optional
' and comes last. A failed read is recorded and skipped, and the run is abandoned only when the
' cradle can no longer confirm the connection.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports System.Threading
Imports Common.ConstValue

Partial Public Class Welretro
    Inherits BaseDevice
    ''' <summary>
    ''' Reads every setting and record from the docked unit, sets the unit's clock, then
    ''' replaces its rows in IDS, PORT and WELRETRO in one transaction, and downloads logs when
    ''' Me.intTmp is 1. ErrorOccured collects failures from single steps without stopping the
    ''' run. The result is -9 when the database block throws, -10 for other exceptions, and ret
    ''' as it stands otherwise.
    ''' </summary>
    Friend Overrides Function getAllParameter() As Integer

        ' Only the two outer handlers and the database handler assign ret, so it keeps its Integer
        ' default of 0 on the normal path and also when a communication check jumps to
        ' CommErrorHandle. In that second case only ErrorOccured shows that the run failed.
        Dim ret As Integer
        Dim sSql As String
        Dim sMsg As String
        ' PC time taken right after the device clock has been read. InsertDeviceLog receives it as
        ' the connection time.
        Dim datetimeConnect As DateTime
        ' This local shadows the class field of the same name, which is why the log-download test
        ' further down has to write Me.intTmp. It holds only the status of the most recent call.
        Dim intTmp As Integer
        ' The Finally block disconnects this only if it is not Nothing, so it must start as
        ' Nothing before the database Try is entered.
        Dim databaseObject As OleDbCon
        ' PC time that is written to the unit's clock once all reads are done.
        Dim datetimeSystem As DateTime

        Try

            ' Every read in this method follows the same rule: 0 means success, and any other
            ' value sets ErrorOccured and leads to a connection check. If the check passes, the
            ' run moves on to the next read, so one bad setting does not stop the others from
            ' being collected.
            intTmp = TypeRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                ' This call overwrites intTmp, so the failing read's own status code is lost from
                ' here on and is never reported.
                intTmp = Cradle.DeviceConnectionConfirmRead()
                ' Because OrElse short-circuits, the cached DeviceConnectionConfirm.Read is
                ' inspected only when the query itself returned 0. Either a failed query or a
                ' reported value of "NOTUSED" ends the run.
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    ' Jumping out of the Try to the label skips the clock write, the database
                    ' update and the log download, and the method returns ret, which is still 0.
                    GoTo CommErrorHandle
                End If
            End If

            ' The gas names and units that the loop below turns into sensor labels come from this
            ' read. If it fails but the connection check passes, the loop uses whatever
            ' AllGasData.Read held beforehand.
            intTmp = AllGasDataRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            Dim myCount As Integer
            ' Visits slots 0 to SensorCount - 1. With a SensorCount of 0 the loop body never runs
            ' and Sensor is left unchanged.
            For myCount = 0 To SensorCount - 1
                If AllGasData.Read.GasName(myCount) <> "" Then
                    ' The label combines the name with its unit in brackets. For example, a name
                    ' "CO" with unit "ppm" gives "CO(ppm)".
                    Me.Sensor(myCount) = AllGasData.Read.GasName(myCount) & "(" & AllGasData.Read.Unit(myCount) & ")"
                Else
                    ' An empty gas name clears the slot rather than leaving an older label there,
                    ' so every index still matches the device's sensor position.
                    Me.Sensor(myCount) = "" '2016.06.15  for separate configuration cal gas  '2016.06.15
                End If
            Next

            '==================================================
            intTmp = GasTable()
            ' A status of -6 is accepted here as if it were success. Neither ErrorOccured nor the
            ' connection check is triggered for it. And evaluates both comparisons, which is
            ' harmless here because both are plain integer tests.
            If intTmp <> 0 And intTmp <> -6 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' These table-number and isobutane-table reads happen only when m_Type is 8.
            If m_Type = 8 Then
                intTmp = ReadHcTableNo()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
                intTmp = IsobutaneTable()

            End If

            ' These six reads happen only when m_Type is 7. Each is checked on its own, so a
            ' failure in one still lets the following ones run as long as the connection holds.
            If m_Type = 7 Then
                intTmp = ReadSCGas()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = ReadB4Gas()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = ReadCurveNo()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = CurveData()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                ' Compensation is read twice, with indexes 0 and 1. A failure on index 0 does not
                ' stop index 1 from being read.
                intTmp = ReadCompensation(0)
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = ReadCompensation(1)
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

            End If

            '=================================================================
            intTmp = FirstAlarmRead()
            ' The alarm-level reads follow, in the same fixed order, with the same failure rule as
            ' every earlier read.
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = SecondAlarmRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = ThirdAlarmRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = STELAlarmRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = TWAAlarmRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LimitAlarmRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LimitSTELRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = LimitTWARead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' Calibration-related settings are read next. Only a lost connection, not a single
            ' failing value, stops the sequence.
            intTmp = AutoCALDensityRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LimitCalConsRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = CalGroupRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = ZeroSuppressRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = ZeroFollowerRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' The stored calibration and bump records are read here, each paired with its own
            ' number read.
            intTmp = LastCalibrationRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = SDMSnoRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LastBumpRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = SDMSnoBumpRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = MainteDateRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = ZeroCalibrationRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = GasCalibrationRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' The first serial number read stores the value used for the saved record. The same
            ' read is repeated near the end so the two can be compared.
            intTmp = PartsDateRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = SerialNumberRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = ManufactureNumberRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' This read happens only when m_Type is 9. The same gate is used later for IRUnitRead,
            ' IRAirRead, IRRomNumberRead and IRSUMValueRead.
            If m_Type = 9 Then
                intTmp = IRMnoRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If

            intTmp = SPENoRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = DestinationRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LCDBacklightTimeRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' These four reads happen only when m_Type is 8, the same gate as the table reads near
            ' the top.
            If m_Type = 8 Then
                intTmp = HCLongLifeRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = HCLongLifeDispRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
                intTmp = LELTypeRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
                intTmp = HCmodeRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If

            ' SpanDispRead runs for every m_Type.
            intTmp = SpanDispRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            If m_Type = 9 Then
                intTmp = IRUnitRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = IRAirRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If

            ' The alarm behaviour and sound settings are read next. All of them are unconditional
            ' and use the same failure rule.
            intTmp = AlarmPatternRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = TWA_A1HRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = AlarmFunctionRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = StealthRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BuzzerRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = SetConfirmationBeepRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' The interval, reminder and check-method settings are read in pairs, first for
            ' calibration and then for bump.
            intTmp = CalibrationIntervalRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = CalibrationReminderRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = CalibrationPeriodCheckMethodRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BumpIntervalRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BumpReminderRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BumpPeriodCheckMethodRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = NoticeRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BumpCondRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = BLERomNumberRead()
            ' A status of -6 is tolerated here, as it was for GasTable. In that case no error is
            ' raised and the check below decides whether the Bluetooth group runs.
            If intTmp <> 0 And intTmp <> -6 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' The whole Bluetooth-related group depends on BLERomNumberRead having left a
            ' non-Nothing value. When it is Nothing, none of the five reads inside run and none of
            ' them can set ErrorOccured.
            If Not IsNothing(m_BLERomNumber.Read) Then
                intTmp = BLERead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
                intTmp = AnyTimeIrDARead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
                ' BLE is tested only after BLERead and AnyTimeIrDARead have run, and the advertise
                ' setting is read only when BLE equals 1.
                If BLE = 1 Then
                    intTmp = ReadBLEadvertise()
                    If intTmp <> 0 Then
                        ErrorOccured = True
                        intTmp = Cradle.DeviceConnectionConfirmRead()
                        If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                            GoTo CommErrorHandle
                        End If
                    End If
                End If
                intTmp = ReadBLEsuspendON()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If

                intTmp = DevicePriorityRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If
            ' The general operating settings that follow apply to every unit.
            intTmp = IDVisibleOnOffRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = LaunchBreakOnOffRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = KeySoundRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = DispSettingRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = AutoZeroRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = DemandZeroRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = InitialGoRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = AutoWakeupRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = CalGroupOnOffRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = UserPasswordSetRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' The maintenance password read is skipped for the two model strings named here. Every
            ' other model reads it.
            If Not (Model = "CX-04BT") And Not (Model = "CO-04BT(C-)") Then
                intTmp = MaintePasswordSetRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If
            intTmp = PasswordProtectRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = IntervalTrendCycleRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' The device clock is read just before datetimeConnect is taken from the PC, so the
            ' two values are as close together in time as this sequence allows.
            intTmp = DataLogOverwriteOnOffRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            intTmp = DateTimeRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            datetimeConnect = Now

            ' The ROM number and sum values are read here. The IR variants are read only when
            ' m_Type is 9.
            intTmp = RomNumberRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            If m_Type = 9 Then
                intTmp = IRRomNumberRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If

            intTmp = SUMValueRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            If m_Type = 9 Then
                intTmp = IRSUMValueRead()
                If intTmp <> 0 Then
                    ErrorOccured = True
                    intTmp = Cradle.DeviceConnectionConfirmRead()
                    If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                        GoTo CommErrorHandle
                    End If
                End If
            End If

            ' The remaining record reads run before the serial number is checked again.
            intTmp = ENRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = WakeUpDateRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            intTmp = OnetouchRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' The serial number is read a second time so it can be compared with the value the run
            ' started with.
            intTmp = SerialNumberRead()
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If
            ' A mismatch marks the run as failed but does not stop it, so the clock is still
            ' written and the record is still saved under the same ID. If the repeated read failed
            ' but the connection check passed, the comparison uses whatever SerialNumber.Read
            ' holds.
            If SerialNo <> SerialNumber.Read Then ErrorOccured = True

            ' PC time is captured immediately before the write so the unit receives the current
            ' time. This write is the last device step before the database block.
            datetimeSystem = Now
            intTmp = DateTimeWrite(datetimeSystem)  ' M->D10 
            If intTmp <> 0 Then
                ErrorOccured = True
                intTmp = Cradle.DeviceConnectionConfirmRead()
                If intTmp <> 0 OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then
                    GoTo CommErrorHandle
                End If
            End If

            ' Reset here so that, if the OleDbCon constructor throws, the Finally block sees
            ' Nothing and skips Disconnect.
            databaseObject = Nothing
            Try
                ' VB interns string literals, so every SyncLock on this same literal anywhere in
                ' the process shares one lock. Concurrent runs for different units therefore
                ' perform their database updates one at a time. The start and end log lines show
                ' how long the lock was held.
                SyncLock "YOUR_DB_PASSWORD"
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " & SerialNo)

                    ' The connection is opened inside the lock, so a unit waiting for the lock
                    ' holds no connection in the meantime.
                    databaseObject = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)

                    ' The transaction starts before the inner Try, so the rollback in its handler
                    ' covers every delete and insert below.
                    databaseObject.BeginTrans()
                    Try

                        ' Runs on the same connection and inside the transaction, before the
                        ' deletes, so it sees this ID's rows as they were before they are removed.
                        getLastDataIds(databaseObject)
                        '========================
                        ' Delete the parts table including the same calibrated device.
                        sSql = "DELETE"
                        sSql = sSql & " FROM IDS"
                        ' ID is joined into the SQL text through CStr instead of being passed as a
                        ' parameter. The same pattern is used for the PORT and WELRETRO deletes.
                        sSql = sSql & " WHERE ID = " & CStr(ID)
                        databaseObject.ExecuteSql(sSql)

                        ' Delete the instrument information table including the same calibrated device.
                        sSql = "DELETE"
                        sSql = sSql & " FROM PORT"
                        sSql = sSql & " WHERE ID = " & CStr(ID)
                        databaseObject.ExecuteSql(sSql)

                        sSql = "DELETE"
                        sSql = sSql & " FROM WELRETRO"
                        sSql = sSql & " WHERE ID = " & CStr(ID)
                        databaseObject.ExecuteSql(sSql)


                        ' The deletes must come before this insert so the fresh rows for this ID
                        ' are not removed again. Connection time 0 is the first argument passed.
                        InsertDeviceLog(0, ID, databaseObject, datetimeConnect)
                        ' ErrorOccured can be set by any failed read that did not end the run, or
                        ' by the serial mismatch. The record is still saved, but the cradle is
                        ' marked as failed and an extra message is logged.
                        If ErrorOccured = True Then
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE

                            sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")
                            g_MainForm.WriteLogList(1, sMsg)
                        End If

                        ' This message is written on every path that reaches this point, even when
                        ' the failure message was also written. It is logged before the commit, so
                        ' it appears even if CommitTrans then throws.
                        sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, sMsg)

                        ' Only a successful commit makes the deletes and the insert permanent
                        ' together.
                        databaseObject.CommitTrans()


                    Catch threadEx As ThreadAbortException
                        '=== Abort exception ===
                    Catch ex As Exception
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        ' Rolling back here restores the deleted rows. It happens before the
                        ' Finally block disconnects the connection.
                        databaseObject.RollbackTrans()

                        sMsg = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, sMsg)

                        ' Exit Function still runs the enclosing Finally and releases the lock,
                        ' but the log-download step and the end-of-lock log line below are
                        ' skipped.
                        ret = -9
                        getAllParameter = ret
                        Exit Function
                    End Try
                    ' This line is reached only when the transaction either committed or was
                    ' interrupted by an abort.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " & SerialNo)
                End SyncLock
            Finally
                ' This runs on the commit path, on the Exit Function path and when an exception
                ' escapes, so the connection is always released before the method leaves this
                ' block.
                If Not databaseObject Is Nothing Then
                    databaseObject.Disconnect()
                    databaseObject = Nothing
                End If
            End Try


            ' This is the class field, not the local status variable, and it must equal 1 for logs
            ' to be downloaded.
            If Me.intTmp = 1 Then
                ' datetimeTmp is not declared in this method. Together with the span below, it
                ' times the download.
                datetimeTmp = Now

                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & Now)
                ' The download runs after the database lock is released, so it does not hold up
                ' other units' saves. Its status is stored but not tested, so it never changes ret
                ' or ErrorOccured.
                intTmp = DownloadLogs()
                Dim span As TimeSpan = Now.Subtract(datetimeTmp)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & Now)

                ' The total minutes and the Seconds component of the span are printed. A download
                ' of 1 h 5 min 7 s appears as 65:07.
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download DM->PC (" _
                    & Trim(SerialNo) & ") " _
                    & Format(Fix(span.TotalMinutes), "00") _
                    & ":" & Format(span.Seconds(), "00"))

            End If

        Catch threadEx As ThreadAbortException

            ' An abort raised inside the database block also reaches this point. Its empty handler
            ' there does not stop it, because the runtime raises ThreadAbortException again at the
            ' end of every catch block.
            sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            g_MainForm.WriteLogList(1, sMsg)
            ' Set to the same -9 that a database failure produces, so a caller reading the result
            ' cannot tell the two cases apart.
            ret = -9

        Catch ex As Exception
            ' Any other exception ends up here, including exceptions thrown by the connection
            ' constructor or by DownloadLogs.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            sMsg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, sMsg)
            ' If the exception came from DownloadLogs, the database commit has already happened,
            ' so -10 can be returned even though the parameters were saved.
            ret = -10

        End Try

' Both the normal path and every failed connection check arrive here. ret is still 0 in both cases
' unless one of the handlers assigned it.
CommErrorHandle:
        ' The result is 0, -9 or -10. ErrorOccured and the cradle status carry the per-read
        ' failures that this value does not.
        Return ret

    End Function


End Class
