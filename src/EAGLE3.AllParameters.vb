' Reads the full configuration and state of a connected EAGLE3 device through the cradle, one read
' command after another. It then replaces the device's stored rows in the database, logs the
' outcome and writes the PC's current time to the device. When intTmp is 1, it also downloads the
' device logs. Every read uses the same recovery rule: a failed read sets ErrorOccured and asks
' the cradle whether the device is still connected, and the sequence goes on only if that check
' succeeds and does not answer "NOTUSED". Some reads leave results in members (AllGasData,
' ADValue, SerialNumber) that later steps use, so their order matters. The database update runs
' under a SyncLock inside one transaction, and Status is reset to Standby however the method ends.
Imports DockingE2.BaseCommunication
Imports DockingE2.General
Imports DockingE2.Cradle.V1
Imports DockingE2.Eagle.V3

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "Methods"

    ''' <summary>
    ''' Runs the whole read sequence and then the database refresh. It returns -9 when the database
    ''' step throws or the thread is aborted, and -10 for any other exception. An early Exit
    ''' Function and a normal finish both return the Integer default of 0, so per-read failures show
    ''' up through ErrorOccured (and, on the database path, Cradle.CradleStatus) rather than the
    ''' return value.
    ''' </summary>
    Friend Overrides Function getAllParameter() As Integer
        ' errRet is reused for each step. After a failed read it holds the connection-check
        ' result, not the failed read's code.
        Dim errRet As Integer
        Dim msg As String
        Try

            ' The device date and time comes first. If it fails, the same connection check used
            ' after every later read decides whether the rest of the sequence is attempted at all.
            errRet = DateTimeRead()
            If errRet <> RTN_OK Then
                ' ErrorOccured is only ever set to True in this method, never cleared, so one
                ' failed read anywhere marks the whole retrieval as failed even though the
                ' remaining reads still run.
                ErrorOccured = True
                ' A failed read does not by itself stop the sequence. The cradle is asked to
                ' confirm the device connection, and only that answer decides whether to continue.
                errRet = Cradle.DeviceConnectionConfirmRead
                ' Continue only when the confirm read returns RTN_OK and its value is anything
                ' other than "NOTUSED". A failed confirm read, or a "NOTUSED" answer, leaves the
                ' function at once without touching the database. Status still returns to Standby
                ' through the outer Finally.
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If
            Dim calltime As Date
            ' The timestamp is taken once, right after the date/time read, and later passed to
            ' InsertDeviceLog. The log row therefore records when retrieval started, not when the
            ' database was written.
            calltime = Now
            errRet = DateFormatRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Each block from here on repeats the read, flag, confirm, abort pattern above. Adding
            ' a new read means copying that whole block so it keeps the same abort behaviour.
            errRet = RomNumberRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = SUMValueRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = SUBSUMValueRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = SerialNumberRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = ManufactureNumberRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = SPENoRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = DestinationRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BuzzerRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' ADValueRead must stay before the BaseFlow conversion below, which reads its result.
            errRet = ADValueRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Converts the BaseFlow channel of the AD values from its hex text into a Single with
            ' Hex2Single. If ADValueRead failed but the connection check passed, this converts
            ' whatever ADValue already held.
            m_BaseFlowSingle = Hex2Single(ADValue.Read.Ch(EnumEagleAdValue.BaseFlow))
            '=====TIME ZERO=========
            errRet = ZeroCalibrationRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' GasCalibrationRead and AllGasDataRead both come before the sensor-label loop. The
            ' loop builds its strings from AllGasData, so it must run after AllGasDataRead.
            errRet = GasCalibrationRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' AllGasData supplies the per-sensor gas name and unit arrays used just below.
            errRet = AllGasDataRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Builds one display label per sensor slot, indices 0 to SensorCount - 1, overwriting
            ' every entry of Sensor.
            For intTmp As Integer = 0 To SensorCount - 1
                If AllGasData.Read.GasName(intTmp) <> "" Then
                    ' A gas name "CO" with unit "ppm" gives the label "CO(ppm)". The unit is
                    ' appended without a check, so an empty unit yields "CO()".
                    Sensor(intTmp) = AllGasData.Read.GasName(intTmp) & "(" & AllGasData.Read.Unit(intTmp) & ")"
                Else
                    ' A slot with no gas name gets an empty label rather than "()", so unused
                    ' sensor positions stay blank.
                    Sensor(intTmp) = ""
                End If
            Next

            '=====REQUEST 4=========


            errRet = HCmodeRead()
            ' Reads from here to LCDInverseRead cover mode, alarm, limit and calibration-group
            ' settings, each under the same abort rule.
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LELTypeRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LifeTimeCheckRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LifeTimeFlagRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = ZeroFollowerRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = ZeroSuppressRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = AlarmPatternRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = AlarmFunctionRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Per-sensor reads: a failure on one index flags the error and checks the connection,
            ' then the loop moves on to the next index. It does not retry the failed one.
            For intTmp As Integer = 0 To SensorCount - 1
                errRet = AlarmRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            ' Same per-index pattern as the alarm loop, applied to the limit alarm of each sensor
            ' slot.
            For intTmp As Integer = 0 To SensorCount - 1
                errRet = LimitAlarmRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            errRet = SUBRomNumberRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If


            errRet = IntervalTrendCycleRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LaunchBreakOnOffRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = AlternativeGasRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = CalGroupRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' LimitCylinderGRead is read for every sensor slot with the same continue-or-abort
            ' handling.
            For intTmp As Integer = 0 To SensorCount - 1
                errRet = LimitCylinderGRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            errRet = SetConfirmationBeepRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' A return of -3 from this read is accepted as if it had succeeded. It neither sets
            ' ErrorOccured nor triggers the connection check; every other non-OK code takes the
            ' usual path.
            errRet = NCItypeRead()
            If errRet <> RTN_OK And errRet <> -3 Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Like NCItypeRead, the status read treats -3 as acceptable and skips error handling
            ' for it.
            errRet = NCIstatusRead()
            If errRet <> RTN_OK And errRet <> -3 Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BumpCondRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            '===Begin EAGLE3========
            errRet = LCDInverseRead()
            ' The reads after the EAGLE3 marker handle display, IR, port, leak display and
            ' gas-table settings, still under the same abort rule.
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = contrastRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = IRAirRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = PortChannelRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = ReadLeakDispType()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Reads exactly three gas-name entries, indices 0 to 2. This count is fixed and does
            ' not follow SensorCount.
            For intTmp As Integer = 0 To 2
                errRet = GasNameRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            ' For each of the SensorCmd7Count sensors, tries up to 30 gas-table entries, indices 0
            ' to 29.
            For intTmp As Integer = 0 To SensorCmd7Count - 1
                For intTmp1 As Integer = 0 To 29
                    errRet = GasTableRead(intTmp, intTmp1)
                    ' A failed table entry ends that sensor's inner loop and moves to the next
                    ' sensor. Unlike every other read, it neither sets ErrorOccured nor runs the
                    ' connection check, so a short or missing gas table does not mark the
                    ' retrieval as failed.
                    If errRet <> RTN_OK Then Exit For
                Next
            Next

            For intTmp As Integer = 0 To SensorCount - 1
                ' Per-sensor auto-calibration density, followed by per-sensor calibration
                ' concentration limits. Both keep going past a single failed index.
                errRet = AutoCALDensityRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            For intTmp As Integer = 0 To SensorCount - 1
                errRet = LimitCalConsRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            ' The user and maintenance password settings are read as ordinary parameters, with the
            ' same abort rule.
            errRet = UserPasswordSetRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = MaintePasswordSetRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LanguageRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = InitialGoRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LeakRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Calibration, then bump settings, are read in matching groups of interval, reminder,
            ' check method, a switch read and last date.
            errRet = CalibrationIntervalRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = CalibrationReminderRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = CalibrationPeriodCheckMethodRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = SWRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LastCalibrationRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BumpIntervalRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BumpReminderRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BumpPeriodCheckMethodRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BWRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LastBumpRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' The BLE group (ROM number, BLE read, suspend setting) comes before the advertise
            ' read, which is guarded by BLE below.
            errRet = BLERomNumberRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = BLERead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = ReadBLEsuspendON()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = OGRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' The advertise settings are requested only when BLE equals 1. For any other value
            ' this read is skipped entirely and cannot raise ErrorOccured.
            If BLE = 1 Then
                errRet = ReadBLEadvertise()
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            End If
            ' Reads from here to FlowValueThresholdRead cover buzzer silence, stealth, backlight,
            ' key sound, radio strings and zero settings.
            errRet = EBRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = ReadBuzzerSilence()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = StealthRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = LCDBacklightTimeRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = KeySoundRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' Reads six radio-rule strings, indices 0 to 5. Each failure is handled on its own,
            ' like the per-sensor loops.
            For intTmp As Integer = 0 To 5
                errRet = RadioRuleStringRead(intTmp)
                If errRet <> RTN_OK Then
                    ErrorOccured = True
                    errRet = Cradle.DeviceConnectionConfirmRead
                    If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                        'Abort process if receive no responce command 
                        Exit Function
                    End If
                End If
            Next

            ' AutoZeroRead and DemandZeroRead are separate reads, so either can fail while the
            ' other succeeds.
            errRet = AutoZeroRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = DemandZeroRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = HBRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            errRet = FlowValueThresholdRead()
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            '==EDSN
            errRet = SerialNumberRead()
            ' The serial number is read a second time here, after all parameters, so the
            ' comparison below uses the device's answer at the end of the sequence.
            If errRet <> RTN_OK Then
                ErrorOccured = True
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            ' If the freshly read serial number differs from the SerialNo this object was created
            ' for, the retrieval is flagged as failed. The database refresh still runs, under
            ' SerialNo's ID.
            If SerialNo <> SerialNumber.Read Then
                ErrorOccured = True
            End If


            'DATE & TIME
            errRet = DateTimeWrite(Now)
            ' Writes the PC's current time to the device after all reads. A failure here follows
            ' the same flag-and-confirm rule, so a lost connection at this point still prevents
            ' the database refresh.
            If errRet <> RTN_OK Then
                ErrorOccured = True
                ' Check sum error or device error?
                errRet = Cradle.DeviceConnectionConfirmRead
                If Not (errRet = RTN_OK AndAlso Cradle.DeviceConnectionConfirm.Read <> "NOTUSED") Then
                    'Abort process if receive no responce command 
                    Exit Function
                End If
            End If

            '==Refresh Lastxx and SUBLastxx 
            '=====REQUEST 7========
            Dim conn As General.OleDbCon = Nothing
            ' The outer Try/Finally exists only to disconnect the connection. It runs whether the
            ' inner block commits, rolls back and returns -9, or is left by an abort.
            Try
                ' SyncLock on a string literal: literals are interned, so every SyncLock in the
                ' program on this same literal shares one lock. That serialises this database
                ' refresh with any other code locking on it.
                SyncLock "DB_PASSWORD_PLACEHOLDER"
                    ' The start and end log lines carry SerialNo so that overlapping retrievals
                    ' for different devices can be told apart in the application log.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " & SerialNo)
                    conn = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
                    ' The deletes and the new log insert run in one transaction, so the device's
                    ' old rows are either all replaced or, after a rollback, all kept.
                    conn.BeginTrans()
                    Try
                        ' getLastDataIds takes the open connection and runs before the DELETE
                        ' statements, so it works on the IDS, PORT and EAGLE3 rows as they were
                        ' before this refresh.
                        getLastDataIds(conn)

                        ' IDS, PORT and EAGLE3 rows are removed by the numeric ID of this device.
                        ' The ID is concatenated straight into the SQL text.
                        Dim strSQL As String = "DELETE FROM IDS WHERE ID = " & Me.ID
                        conn.ExecuteSql(strSQL)

                        strSQL = "DELETE FROM PORT WHERE ID = " & Me.ID
                        conn.ExecuteSql(strSQL)

                        strSQL = "DELETE FROM EAGLE3 WHERE ID = " & Me.ID
                        conn.ExecuteSql(strSQL)

                        ' Inserts the device log entry using the calltime captured at the start of
                        ' the read sequence, inside the same transaction as the deletes.
                        InsertDeviceLog(0, ID, conn, calltime)
                        ' A failed read anywhere above now marks the cradle as STS_FAILURE and
                        ' adds Message598 for this serial number. The data is still committed.
                        If ErrorOccured Then
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE
                            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")
                            g_MainForm.WriteLogList(1, msg)
                        End If
                        ' Message100 is written for every refresh that reaches this point,
                        ' including ones that also logged Message598.
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, msg)
                        ' If the thread is aborted before this commit, the empty
                        ' ThreadAbortException handler lets the runtime re-raise the abort when
                        ' the handler ends. Neither commit nor rollback runs here, and the outer
                        ' handler reports it.
                        conn.CommitTrans()
                    Catch ex As System.Threading.ThreadAbortException
                    Catch ex As Exception
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        ' Rolling back restores the deleted IDS, PORT and EAGLE3 rows. Message568
                        ' is then shown and -9 returned.
                        conn.RollbackTrans()
                        msg = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, msg)
                        ' Returning from inside the SyncLock releases the lock. The Finally below
                        ' still disconnects, and the outer Finally resets Status.
                        Return -9
                    End Try
                    ' Only the successful path writes this end-of-lock line. A rollback or abort
                    ' leaves a start entry with no matching end.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " & SerialNo)
                End SyncLock
            Finally
                ' Disconnects and clears the connection whether or not it was committed. The check
                ' covers the case where the constructor itself threw and conn was never assigned.
                If conn IsNot Nothing Then
                    conn.Disconnect()
                    conn = Nothing
                End If
            End Try


            ' intTmp here is not any of the loop counters above, whose scope ends with their
            ' loops. It refers to a member, and a value of 1 requests the log download after the
            ' refresh.
            If intTmp = 1 Then
                datetimeTmp = Now
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & Now)
                ' DownloadLogs runs after the database commit and outside the lock. Its duration
                ' is measured from datetimeTmp and written to the debug log.
                errRet = DownloadLogs()
                Dim ts As TimeSpan = Now.Subtract(datetimeTmp)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & Now)
                ' The total minutes and the seconds are printed, so a download of 1 h 2 min 5 s
                ' logs "62:05".
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download DM->PC (" & Trim(SerialNo) & ") " & Format(Fix(ts.TotalMinutes), "00") & ":" & Format(ts.Seconds, "00"))
            End If

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort anywhere in the sequence, including one re-raised from the inner
            ' handler, is reported as Message571 with String171 as its argument, and -9 is
            ' returned.
            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            g_MainForm.WriteLogList(1, msg)
            Return -9
        Catch ex As Exception
            ' Any other exception is logged with its stack trace, shown as Message000, and
            ' reported to the caller as -10.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, msg)
            Return -10
        Finally
            ' Runs on every exit: normal end, each Exit Function abort, and both exception
            ' returns. The device is always back in Standby once the method returns.
            Status = EnumStatus.Standby
        End Try
    End Function

#End Region


End Class
