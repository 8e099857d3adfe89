' Reads every setting, record and identity value from a connected GXForce unit through a long,
' fixed sequence of read calls, records the run in the local database, and can then download the
' unit's logs. Each read stores its result in this object's own state, and later steps use that
' state: the gas data builds the Sensor labels, BLE decides whether the advertise read runs, and
' ADValue feeds m_BaseFlowSingle. A failed read sets ErrorOccured, but the sequence goes on as
' long as the cradle still reports a usable connection; otherwise the run stops early. After the
' reads, the PC's current time is passed to DateTimeWrite. Then, inside one transaction and under
' a lock, the rows for this ID are deleted from three tables and InsertDeviceLog is called. The
' outcome is written to the main form's log list, and Status goes back to Standby on every exit.
Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice

#Region "DM->PC"
#Region "Candidates for Download"
    ''' <summary>
    ''' Returns 0 after a full run without a log download, or the result of DownloadLogs when intTmp
    ''' is 1. It returns -9 when the run stops early, on a database error, or on a thread abort, and
    ''' -10 on any other exception. Read failures that pass the cradle check do not change the
    ''' return value; they show up only through ErrorOccured, the STS_FAILURE cradle status and
    ''' Message598.
    ''' </summary>
    Friend Overrides Function getAllParameter() As Integer
        Dim clsOleDbCon As DockingE2.General.OleDbCon
        Dim theTime As DateTime
        ' iRet holds each read's result and then the cradle check's result. After a failure that
        ' passes the check, iRet therefore holds 0 from the check, not the read's error code, and
        ' nothing later in the method sees that code.
        Dim iRet, ii, SS As Integer
        ' sTmp is used both for the SQL statements and for the log-list messages, and each use
        ' builds it again from the start.
        Dim sTmp As String
        Dim tsTmp As TimeSpan
        Try

            '基本機能
            iRet = AllGasDataRead()
            ' Every read below follows this pattern. A failure sets ErrorOccured, then the
            ' cradle connection is checked. Work goes on only if that check returns 0 and the
            ' answer is not "NOTUSED"; any other outcome leaves through Exit Try. That skips
            ' the database update, the clock write and the log download, and still runs
            ' Finally. That path then returns -9 from the line after the outer Try.
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' Builds one label per sensor from the gas data just read. For example, gas name CO
            ' with unit ppm becomes "CO(ppm)". An empty gas name leaves that slot as an empty
            ' string, so unused sensor positions get no label. This loop also runs when
            ' AllGasDataRead failed but the cradle check passed; the labels then come from
            ' whatever AllGasData.Read held at that moment.
            For SS = 0 To SensorCount - 1
                If AllGasData.Read.GasName(SS) <> "" Then
                    Sensor(SS) = AllGasData.Read.GasName(SS) & "(" & AllGasData.Read.Unit(SS) & ")"
                Else
                    Sensor(SS) = ""
                End If
            Next
            ' GasTable runs after the labels are built, and the labels depend only on AllGasData.
            ' Moving this read above the loop would not change them.
            iRet = GasTable()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ReadHcTableNo()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' IsobutaneTable's result is overwritten by the first AlarmRead without being checked.
            ' A non-zero result here therefore neither sets ErrorOccured nor ends the run.
            iRet = IsobutaneTable()
            ' Each per-sensor block visits indexes 0 to SensorCount - 1 in order. When one
            ' sensor's read fails but the cradle check passes, the loop moves on to the next
            ' sensor. When the check fails, Exit Try leaves at once, skipping the remaining
            ' sensors and every later read. With SensorCount at 0, these loops do nothing.
            For SS = 0 To SensorCount - 1
                iRet = AlarmRead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            For SS = 0 To SensorCount - 1
                iRet = LimitAlarmRead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            For SS = 0 To SensorCount - 1
                iRet = LimitSTELRead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            For SS = 0 To SensorCount - 1
                iRet = LimitTWARead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            For SS = 0 To SensorCount - 1
                iRet = AutoCALDensityRead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            For SS = 0 To SensorCount - 1
                iRet = LimitCalConsRead(SS)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            ' From CalGroupRead onward, each read is made once for the unit rather than once per
            ' sensor, with the same failure handling as above.
            iRet = CalGroupRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ZeroSuppressRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ZeroFollowerRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = LastCalibrationRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SDMSnoRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = LastBumpRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SDMSnoBumpRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            'Maintenance
            iRet = MainteDateRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ZeroCalibrationRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = GasCalibrationRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = PartsDateRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' The serial number is read here and again near the end, just before the comparison
            ' with SerialNo. The comparison uses the later read, so this one only fills
            ' SerialNumber earlier in the sequence.
            iRet = SerialNumberRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ManufactureNumberRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SPENoRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = DestinationRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            'Inspection
            iRet = LCDBacklightTimeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = HCLongLifeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = HCLongLifeDispRead()
            ' A result of -3 from this read counts as a normal outcome: it neither sets
            ' ErrorOccured nor runs the cradle check. NCItypeRead and NCIstatusRead get the same
            ' allowance for -3, and ReadLeakDispType gets it for -6. Any other non-zero code goes
            ' through the usual check.
            If iRet <> 0 And iRet <> -3 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = LELTypeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = HCmodeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SpanDispRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = AlarmPatternRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = TWA_A1HRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = AlarmFunctionRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = StealthRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BuzzerRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SetConfirmationBeepRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = NCItypeRead()
            If iRet <> 0 And iRet <> -3 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = NCIstatusRead()
            If iRet <> 0 And iRet <> -3 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = CalibrationIntervalRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = CalibrationReminderRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = CalibrationPeriodCheckMethodRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BumpIntervalRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BumpReminderRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BumpPeriodCheckMethodRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = NoticeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BumpCondRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BLERead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = AnyTimeIrDARead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' The advertise read is attempted only when BLE equals 1, and this check sits after
            ' BLERead in the sequence. With any other BLE value, both ReadBLEadvertise and its
            ' failure handling are skipped, and the run continues with ReadBLEsuspendON, which
            ' always runs.
            If BLE = 1 Then
                iRet = ReadBLEadvertise()
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            End If
            iRet = ReadBLEsuspendON()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = IDVisibleOnOffRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            'Launch時に送る
            iRet = LaunchBreakOnOffRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = KeySoundRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = DispSettingRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = AutoZeroRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = DemandZeroRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = InitialGoRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = PumpOffDisplayRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ReadBuzzerSilence()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = LeakRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = UserPasswordSetRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = MaintePasswordSetRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = PasswordProtectRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = IntervalTrendCycleRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = DataLogOverwriteOnOffRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' Reads exactly six radio rule strings, at indexes 0 through 5. This count is fixed
            ' and does not follow SensorCount. A failure at one index that passes the cradle check
            ' moves on to the next index.
            For ii = 0 To 5
                iRet = RadioRuleStringRead(ii)
                If iRet <> 0 Then
                    ErrorOccured = True
                    iRet = Cradle.DeviceConnectionConfirmRead()
                    If iRet = 0 AndAlso _
                        Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                    Else
                        Exit Try
                    End If
                End If
            Next
            iRet = DateTimeRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' Taken once, right after DateTimeRead and before the ROM number reads, and later
            ' handed to InsertDeviceLog. It is separate from newWatch, which is taken after every
            ' read and goes to DateTimeWrite.
            theTime = Now() 'ユーザ操作時刻保存
            'infrared
            iRet = RomNumberRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SUBRomNumberRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = BLERomNumberRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            'Confirmation
            iRet = ReadGasTableVer()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SUMValueRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = SUBSUMValueRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ReadGasTableSUM()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ENRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = FlowValueThresholdRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            iRet = ADValueRead()
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' Converts channel 8 of the AD values into m_BaseFlowSingle, so ADValueRead must stay
            ' before this line. The conversion also runs when ADValueRead failed but the cradle
            ' check passed; it then works on whatever ADValue.Read held.
            m_BaseFlowSingle = modHexSingle.Hex2Single(ADValue.Read.Ch(8))
            iRet = ReadLeakDispType()
            If iRet <> 0 And iRet <> -6 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            'ID
            '通信環境では、他のは問題なくても、ここでサイレントエラーになるケースが多かったので、
            'ErrlveがTrueでも処理を継続させる（GasID/CalID用のデータ作成を考慮）
            '送信環境によっては返信する度数が多い傾向がある（おそらくサイレントエラー？）
            'シリアル番号がIDに使っているが、読み出し不可だといろいろ困るため、優先的に読み出し。同じパケットが２度返されるエラーにも適用される。
            'よって、このエラーが発生しているといろいろ面倒。GasIdもCalibＩＤも作成されず、ファイル読み込みか中断されちゃう。
            'シリアルだけ読めず、残り読めた場合に中断になるのは、あまり良し悪しを感じないが、
            'ここでシリアルの読み出し失敗の項目確認は必要と思われ。
            iRet = SerialNumberRead() '重複して２回返されることに対する回避？
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If
            ' A difference between the serial number held by this object and the one just read
            ' sets ErrorOccured but does not stop the run. The clock write and the database block
            ' still run for this object's ID, and the failure is then reported through STS_FAILURE
            ' and Message598.
            If SerialNo <> SerialNumber.Read Then
                ErrorOccured = True
            End If
            'IDs
            Dim newWatch As DateTime
            'OverWriteはバックアップに任せる
            newWatch = Now
            ' This is the last call to the device before the database work. An early exit from its
            ' failure check therefore skips the database update and the log download, like any
            ' earlier read failure.
            iRet = DateTimeWrite(newWatch)
            If iRet <> 0 Then
                ErrorOccured = True
                iRet = Cradle.DeviceConnectionConfirmRead()
                If iRet = 0 AndAlso _
                    Cradle.DeviceConnectionConfirm.Read <> "NOTUSED" Then
                Else
                    Exit Try
                End If
            End If

            ' Set to Nothing before the inner Try so that its Finally can tell whether a
            ' connection was created. If the constructor throws, the reference stays Nothing and
            ' Disconnect is not called.
            clsOleDbCon = Nothing
            Try
                ' Locks on a string literal. Equal literals are interned to one object, so this
                ' block is serialized against any other code in the process that locks on the same
                ' literal text. The lock covers connection setup, the whole transaction and the
                ' log entries made inside it.
                SyncLock "<db-password>"
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " & SerialNo)
                    ' Opens the database at g_Setting.DataLocation. The transaction begun next
                    ' groups the lookup, the three deletes and the insert, so they commit or roll
                    ' back together.
                    clsOleDbCon = New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
                    clsOleDbCon.BeginTrans()
                    Try
                        ' getLastDataIds runs first, on the same connection and inside the
                        ' transaction. ID is read only after it, in the deletes and in the
                        ' InsertDeviceLog call, so this call must stay ahead of them.
                        getLastDataIds(clsOleDbCon)
                        'データが存在する場合に削除
                        sTmp = "DELETE"
                        sTmp = sTmp & " FROM IDS"
                        sTmp = sTmp & " WHERE ID = " & ID
                        ' By this point, rows from an earlier run with the same ID have been
                        ' removed from IDS, PORT and GXFORCE, before InsertDeviceLog is called.
                        ' When no such rows exist, the deletes affect nothing. ID is joined into
                        ' the SQL text directly, not passed as a parameter.
                        clsOleDbCon.ExecuteSql(sTmp)
                        sTmp = "DELETE"
                        sTmp = sTmp & " FROM PORT"
                        sTmp = sTmp & " WHERE ID = " & ID
                        clsOleDbCon.ExecuteSql(sTmp)
                        sTmp = "DELETE"
                        sTmp = sTmp & " FROM GXFORCE"
                        sTmp = sTmp & " WHERE ID = " & ID
                        clsOleDbCon.ExecuteSql(sTmp)
                        ' Runs after the deletes and inside the same transaction. An exception
                        ' here reaches the handler below, which rolls back the deletes as well.
                        InsertDeviceLog(0, ID, clsOleDbCon, theTime)

                        '各種イベント処理
                        If ErrorOccured Then
                            ' ErrorOccured may have been set by any read failure that passed the
                            ' cradle check, or by the serial number mismatch. In either case the
                            ' cradle is marked STS_FAILURE and Message598 is shown with the
                            ' trimmed serial number. The Message100 line after this block is shown
                            ' whether or not an error occurred.
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE
                            sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")
                            g_MainForm.WriteLogList(1, sTmp)
                        End If
                        sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, sTmp)

                        ' The commit comes after the log-list messages. If writing them throws,
                        ' the handler below rolls back the database changes, even though some
                        ' messages may already be on screen. A thread abort in this block is
                        ' caught without a commit, and the runtime raises it again at the end of
                        ' that handler, so the outer abort handler still runs.
                        clsOleDbCon.CommitTrans()
                    Catch exp As Threading.ThreadAbortException
                        'Do nothing
                    Catch ex As Exception
                        ' Any other exception rolls back the transaction, shows Message568 and
                        ' returns -9. The inner Finally still disconnects and the outer Finally
                        ' still sets Standby, but the SyncLock end entry below is not logged on
                        ' this path.
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        clsOleDbCon.RollbackTrans()
                        sTmp = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, sTmp)
                        Return -9
                    End Try
                    ' Logged only when the transaction block finishes without an exception. The
                    ' lock is released whenever the block is left, by this path or by the return
                    ' above.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " & SerialNo)
                End SyncLock
            Finally
                ' Runs on every exit from the database block, including the -9 return and a thread
                ' abort, so the connection never outlives this method.
                If Not clsOleDbCon Is Nothing Then
                    clsOleDbCon.Disconnect()
                    clsOleDbCon = Nothing
                End If
            End Try
            'ログタスクはアウトライ→高速のため
            'アプリケーションもPCB側も待つようにする 2014/03/10
            If intTmp = 1 Then
                ' intTmp and datetimeTmp are not declared in this method. The log download starts
                ' only after the transaction has committed and the lock has been released, and
                ' only when intTmp is 1. When intTmp has any other value, iRet still holds 0 from
                ' the steps above and the method returns 0.
                datetimeTmp = Now
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & Now)
                ' The download result is placed in iRet and returned by the method.
                iRet = DownloadLogs()
                ' Whole minutes from the total are logged, so a run of 1 h 5 min 3 s is
                ' logged as 65:03.
                tsTmp = Now.Subtract(datetimeTmp)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & Now)
                ' Only this INFO line carries the serial number and the elapsed time. The two
                ' DEBUG lines just mark the start and end of the download with timestamps.
                g_AppLog.WriteLine(AppLog.EnumLogMode.INFO, "Download DM->PC (" & Trim(SerialNo) & ") " & Format(Math.Floor(tsTmp.TotalMinutes), "00") & ":" & Format(tsTmp.Seconds, "00"))
            End If
            ' Leaves the Try normally. Finally sets Standby, and the function returns iRet.
            Return iRet
        Catch exp As Threading.ThreadAbortException
            ' A thread abort anywhere in the run, including one raised again from the database
            ' block, ends here. Message571 is built around String171 and written to the log list,
            ' and Finally still sets Standby.
            sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            g_MainForm.WriteLogList(1, sTmp)
            Return -9
        Catch ex As Exception
            ' Any other exception not handled inside the run is logged with its stack trace and
            ' reported as Message000. This is the only path that returns -10.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            sTmp = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, sTmp)
            Return -10
        Finally
            ' Runs on every exit, including the returns inside the Try and in each handler.
            ' Callers therefore see Status as Standby once this method has returned, whatever its
            ' result.
            Status = EnumStatus.Standby
        End Try
        Return -9
    End Function

#End Region 'Candidates for Download

#End Region 'DM->PC

End Class
