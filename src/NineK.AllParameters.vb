Imports System.Threading
Imports DockingE2.General

Partial Public Class NineK : Inherits BaseDevice
    ''' <summary>
    ''' Reads every setting and status value from the docked detector, sets its clock, then stores
    ''' the result in the database in one transaction. Returns -9 if the thread is aborted or the
    ''' database work fails, and -10 for any other exception. Otherwise the function value is never
    ''' assigned, so it returns 0, including on the early exits below, which also skip the database
    ''' write.
    ''' </summary>
    Friend Overrides Function getAllParameter() As Integer
        ' Declared outside the Try so that both Catch blocks below can build their log text in it.
        ' It is assigned just before each WriteLogList call that uses it, so no path reads it
        ' unset.
        Dim strMessage As String
        Try
            ' Holds the result of the latest call and is reused for every step. After a failed
            ' read it is overwritten by the confirm read's result, so the read's own error code is
            ' no longer kept anywhere once the confirm check has run.
            Dim Ret As Integer
            ' One counter shared by every loop in the function, both the per-sensor loops bounded
            ' by SensorCount and the fixed-count loops. Each For statement restarts it at 0, and
            ' the check after the database step reads the value the last loop leaves in it.
            Dim intTmp As Integer
            ' Inner counter for the gas table entries 0 to 29 within each sensor of the
            ' SensorCmd7Count loop. It is used nowhere else.
            Dim intTMP1 As Integer
            ' Later reused as the start time of the download block after the database step. By
            ' then InsertDeviceLog has already received the earlier value.
            Dim datetimeTmp As Date

            ' Every read below follows the same rule. A non-zero result marks the run as failed
            ' through ErrorOccured, and the cradle's connection-confirm value is then read. The
            ' function stops only if that confirm read succeeds and returns something other than
            ' "NOTUSED". If the confirm read itself fails, or returns "NOTUSED", reading goes on
            ' with the next item.
            Ret = Me.DateTimeRead
            ' Worked case: DateTimeRead returns a non-zero code, ErrorOccured becomes True, and
            ' the confirm read runs. If that confirm read returns 0 and its value is anything but
            ' "NOTUSED", the function leaves here with 0, having read nothing else and written
            ' nothing to the database.
            If Ret <> 0 Then
                ' ErrorOccured is only ever set to True in this function and never cleared. A True
                ' already present when the call starts therefore survives and still leads to
                ' STS_FAILURE and Message598 at the end.
                Me.ErrorOccured = True
                ' Ret now holds the confirm read's result instead of the read's error code. The
                ' test below asks whether the confirm read worked, not anything about the failed
                ' read.
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        ' The string test is exact. A value of exactly "NOTUSED" lets reading go
                        ' on, and any other text ends the whole sequence at this step.
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' The time is taken after the detector's own clock has been read and before any write.
            ' It is the timestamp later passed to InsertDeviceLog, not the time the database is
            ' written.
            datetimeTmp = Now

            ' From here on the same check follows each call, and only the call differs. A change
            ' to the failure rule has to be made in every block, including those inside the
            ' per-sensor and fixed-count loops.
            Ret = Me.DateFormatRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.RomNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.SUMValueRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.SUBSUMValueRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' No comparison with SerialNo follows this read. The only comparison comes after the
            ' second SerialNumberRead near the end of the sequence.
            Ret = Me.SerialNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ManufactureNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.SPENoRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.DestinationRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ENRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BuzzerRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ADValueRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If
            ' The conversion runs even if ADValueRead failed, so m_BaseFlowSingle then comes from
            ' whatever ADValue.Read already held.
            With Me.ADValue
                ' Index 8 of ADValue.Read.Ch is the only element used, and nothing else in this
                ' function reads ADValue. The line therefore only has to stay after ADValueRead.
                Me.m_BaseFlowSingle = Hex2Single(.Read.Ch(8))
            End With

            Ret = Me.ZeroCalibrationRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.GasCalibrationRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.AllGasDataRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' Builds one label per sensor from AllGasData, so it must come after AllGasDataRead. A
            ' gas name "CO" with unit "ppm" gives "CO(ppm)". An empty gas name gives an empty
            ' label, and its unit is ignored.
            For intTmp = 0 To Me.SensorCount - 1
                ' If SensorCount is 0, the range 0 To -1 is empty, the body never runs, and no
                ' Sensor entry is touched. With SensorCount 4, indices 0 to 3 are labelled.
                With Me.AllGasData
                    ' The test is on the name only. A name "CO" with an empty unit still gives
                    ' "CO()".
                    If .Read.GasName(intTmp) <> "" Then
                        Me.Sensor(intTmp) = .Read.GasName(intTmp) & "(" & .Read.Unit(intTmp) & ")"
                    Else
                        Me.Sensor(intTmp) = ""
                    End If
                End With
            Next

            Ret = Me.HCmodeRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ReadHcTableNo
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LELTypeRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LifeTimeCheckRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LifeTimeFlagRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ZeroFollowerRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ZeroSuppressRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' AlarmPatternRead and AlarmFunctionRead each run once, before the per-sensor
            ' AlarmRead loop. This function keeps that order but does not itself use their values.
            Ret = Me.AlarmPatternRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.AlarmFunctionRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' Per-sensor reads run once for each index from 0 to SensorCount - 1. A failure on one
            ' sensor is checked on its own, and the loop goes on to the next sensor unless the
            ' confirm check stops the function.
            For intTmp = 0 To Me.SensorCount - 1
                ' With SensorCount 3 this calls AlarmRead(0), AlarmRead(1) and AlarmRead(2). If
                ' AlarmRead(1) fails and the confirm value is "NOTUSED", AlarmRead(2) is still
                ' tried. If the confirm value is anything else, the loop and everything after it
                ' are skipped.
                Ret = Me.AlarmRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            ' InertRead sits between the two per-sensor alarm loops. It runs once after all
            ' AlarmRead calls and before any LimitAlarmRead call.
            Ret = Me.InertRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            For intTmp = 0 To Me.SensorCount - 1
                ' Same per-sensor pattern as AlarmRead. With SensorCount 0, no LimitAlarmRead call
                ' is made and nothing in this loop can mark the run as failed.
                Ret = Me.LimitAlarmRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            Ret = Me.LimitInertRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.SUBRomNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.IntervalTrendCycleRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LaunchBreakOnOffRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.AlternativeGasRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.CalGroupRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            For intTmp = 0 To Me.SensorCount - 1
                ' LimitCylinderGRead takes the sensor index as its only argument. As in the other
                ' per-sensor loops, a failure at one index is reported through ErrorOccured but
                ' does not skip the remaining indices unless the confirm check stops the function.
                Ret = Me.LimitCylinderGRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            Ret = Me.SetConfirmationBeepRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' A result of -3 from this read and from NCIstatusRead is treated like success. It
            ' neither marks the run as failed nor triggers the confirm check.
            Ret = Me.NCItypeRead
            ' And evaluates both comparisons, and neither has side effects. Trace: Ret -3 gives
            ' True And False, which is False, so the block is skipped. Ret -1 gives True And True
            ' and enters it. Ret 0 gives False and skips it.
            If Ret <> 0 And Ret <> -3 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.NCIstatusRead
            ' Same -3 exception as for NCItypeRead. The two checks are independent, so -3 from one
            ' and any other non-zero code from the other still marks the run as failed.
            If Ret <> 0 And Ret <> -3 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BumpCondRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LCDInverseRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LCDUpsideDownRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.contrastRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.IRAirRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.CO2AirConcentrationRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.PortChannelRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ReadLeakDispType
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            ' This loop runs a fixed three times, whatever SensorCount is.
            For intTmp = 0 To 2
                ' Each of the three GasNameRead failures goes through the full confirm check like
                ' any other read, even though the index range here is not tied to SensorCount.
                Ret = Me.GasNameRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            ' Reads up to 30 table entries, 0 to 29, for each of SensorCmd7Count sensors. A
            ' failure only ends that sensor's entries and moves on to the next sensor. It does not
            ' set ErrorOccured or run the confirm check, so a short table never fails the run.
            For intTmp = 0 To Me.SensorCmd7Count - 1
                ' Trace with SensorCmd7Count 2: sensor 0 reads entries 0 to 29 if all succeed. If
                ' sensor 1 fails at entry 12, that sensor ends after entries 0 to 11 and entry 12
                ' is not retried. With SensorCmd7Count 0 the outer range is empty and no table
                ' entry is read.
                For intTMP1 = 0 To 29
                    Ret = Me.GasTableRead(intTmp, intTMP1)
                    If Ret <> 0 Then
                        ' Exit For leaves only this inner entry loop, and the outer sensor loop
                        ' continues with its next index. Ret is left non-zero here, but the next
                        ' call below replaces it before it is tested.
                        Exit For
                    End If
                Next
            Next

            For intTmp = 0 To Me.SensorCount - 1
                ' AutoCALDensityRead and LimitCalConsRead each make one full pass over the
                ' SensorCount range, in that order. They do not interleave sensor by sensor, so
                ' every AutoCALDensityRead call comes before the first LimitCalConsRead call.
                Ret = Me.AutoCALDensityRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            For intTmp = 0 To Me.SensorCount - 1
                Ret = Me.LimitCalConsRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next

            ' The three password reads run back to back and are checked one by one. A failure in
            ' UserPasswordSetRead does not stop MaintePasswordSetRead unless the confirm check
            ' ends the function.
            Ret = Me.UserPasswordSetRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.MaintePasswordSetRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.PasswordProtectRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.LanguageRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.EnableChineseRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.DispSettingRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.InitialGoRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LeakRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.CalibrationIntervalRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.CalibrationReminderRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.CalibrationPeriodCheckMethodRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.SWRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LastCalibrationRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BumpIntervalRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BumpReminderRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BumpPeriodCheckMethodRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.BWRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LastBumpRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            Ret = Me.NoticeRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.MainteDateRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' BLERomNumberRead, BLERead and ReadBLEsuspendON run whatever BLE holds. Only the
            ' advertise read after OGRead depends on BLE.
            Ret = Me.BLERomNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.BLERead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ReadBLEsuspendON
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.OGRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' The advertise setting is read only when BLE equals 1, so it is skipped for every
            ' other value.
            If Me.BLE = 1 Then
                ' BLE is tested after BLERead has run in this same sequence, so the decision uses
                ' the value present at that point. That includes the case where BLERead failed and
                ' reading went on.
                Ret = Me.ReadBLEadvertise
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            End If
            ' ANRead sits outside the If, so it runs whether or not the advertise read above did.
            Ret = Me.ANRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.EBRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.ReadBuzzerSilence
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.OHRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.StealthRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.LCDBacklightTimeRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.KeySoundRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.AnyTimeIrDARead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            ' Fixed counts of six and three entries, independent of SensorCount.
            For intTmp = 0 To 5
                ' A stop inside this loop or the V1Read loop below skips every later index and
                ' every read after it. A "NOTUSED" confirm value lets the loop continue with the
                ' next index.
                Ret = Me.RadioRuleStringRead(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next
            For intTmp = 0 To 2
                Ret = Me.V1Read(intTmp)
                If Ret <> 0 Then
                    Me.ErrorOccured = True
                    Ret = Cradle.DeviceConnectionConfirmRead
                    If Ret = 0 Then
                        With Cradle.DeviceConnectionConfirm
                            If .Read <> "NOTUSED" Then Exit Function
                        End With
                    End If
                End If
            Next


            Ret = Me.AutoZeroRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.DemandZeroRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.M9Read
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.FFRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            Ret = Me.HBRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' FlowValueThresholdRead is the last settings read. Only the second serial number read
            ' and the clock write follow it before the database step.
            Ret = Me.FlowValueThresholdRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If

            ' The serial number is read a second time at the end of the sequence. The comparison
            ' below therefore uses the detector present now, not the one present when reading
            ' started.
            Ret = Me.SerialNumberRead
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If
            ' A mismatch with SerialNo only marks the run as failed. The clock is still written
            ' and the data still stored.
            With Me.SerialNumber
                ' SerialNo itself is not changed here. A mismatch sets ErrorOccured, which later
                ' gives STS_FAILURE and Message598 alongside the normal Message100 completion
                ' entry.
                If Me.SerialNo <> .Read Then
                    Me.ErrorOccured = True
                End If
            End With
            ' The clock is set only after every read, so the earlier date-time read captured the
            ' detector's own time before it was overwritten.
            Ret = Me.DateTimeWrite(Now)
            ' Now is taken again at this call, so the time written to the detector is later than
            ' datetimeTmp by the length of the whole read sequence. The database stamp and the
            ' detector's new clock therefore differ by that span.
            If Ret <> 0 Then
                Me.ErrorOccured = True
                Ret = Cradle.DeviceConnectionConfirmRead
                If Ret = 0 Then
                    With Cradle.DeviceConnectionConfirm
                        ' A stop here comes after every read has succeeded or been passed over.
                        ' Even so, nothing read is stored, because the database step below is
                        ' skipped.
                        If .Read <> "NOTUSED" Then Exit Function
                    End With
                End If
            End If


            ' Everything from here on runs only if no read sequence stopped early.
            Dim objDb As DockingE2.General.OleDbCon = Nothing
            ' objDb is set to Nothing before this Try so that the Finally can tell whether a
            ' connection was ever created.
            Try
                ' The lock object is a string literal. Literals are interned, so every SyncLock on
                ' the same literal anywhere in the process shares this one lock and serialises
                ' these database writes.
                SyncLock ("<DB_PASSWORD>")
                    ' This start entry is written before the connection is opened, so it appears
                    ' in the application log even when opening fails.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start getAllParameter " & SerialNo)

                    ' A new connection is opened for each call and only while the lock is held. If
                    ' this constructor throws, objDb stays Nothing and the Finally skips
                    ' Disconnect. The exception then reaches the outer Catch ex, which returns -10
                    ' rather than -9.
                    objDb = New DockingE2.General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
                    ' The deletes and the new device log are committed or rolled back together. A
                    ' failure therefore leaves the earlier rows for this ID in place.
                    objDb.BeginTrans()

                    Dim tmpSQL As String
                    ' BeginTrans sits outside this inner Try. A failure in BeginTrans skips
                    ' RollbackTrans and Message568 and goes to the outer Catch ex with -10, while
                    ' the Finally still disconnects.
                    Try
                        ' Runs on the same connection inside the open transaction, before the rows
                        ' for ID are removed.
                        Call getLastDataIds(objDb)
                        ' Clears this ID's rows in IDS, PORT and GX6100, so that InsertDeviceLog
                        ' writes a fresh set instead of adding to older ones.
                        tmpSQL = "DELETE"
                        tmpSQL = tmpSQL & " FROM IDS"
                        ' ID is appended as text, so with ID 42 the statement reads "DELETE FROM
                        ' IDS WHERE ID = 42". The same ID is used for PORT and GX6100, in the
                        ' order IDS, PORT, GX6100.
                        tmpSQL = tmpSQL & " WHERE ID = " & ID
                        objDb.ExecuteSql(tmpSQL)
                        tmpSQL = "DELETE"
                        tmpSQL = tmpSQL & " FROM PORT"
                        tmpSQL = tmpSQL & " WHERE ID = " & ID
                        objDb.ExecuteSql(tmpSQL)
                        tmpSQL = "DELETE"
                        tmpSQL = tmpSQL & " FROM GX6100"
                        tmpSQL = tmpSQL & " WHERE ID = " & ID
                        ' If any of these statements throws, the later deletes and InsertDeviceLog
                        ' are skipped. The rollback in Catch ex then undoes the deletes that
                        ' already ran.
                        objDb.ExecuteSql(tmpSQL)
                        ' Record type 0, stamped with the time taken just after the detector's
                        ' clock was read.
                        Call InsertDeviceLog(0, ID, objDb, datetimeTmp)

                        ' A failed run is still committed. Whatever values were read are stored,
                        ' the cradle is marked STS_FAILURE, and Message598 is logged.
                        If Me.ErrorOccured Then
                            ' CradleStatus is set before CommitTrans. If the commit then throws,
                            ' the rollback runs, but the cradle keeps STS_FAILURE and Message598
                            ' has already been logged.
                            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE
                            ' The trimmed serial number is passed as the first value to
                            ' FormatMessage, with the two other values left empty.
                            strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), Trim(SerialNo), "", "")
                            g_MainForm.WriteLogList(1, strMessage)
                        End If

                        ' The completion message is logged whether or not the run failed. In a
                        ' failed run it follows Message598.
                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), Trim(SerialNo), "", "")
                        ' Message100 is logged before CommitTrans. It therefore also appears when
                        ' the commit then fails and Message568 follows it.
                        g_MainForm.WriteLogList(1, strMessage)
                        ' The runtime re-raises a ThreadAbortException at the end of its empty
                        ' handler. It then reaches the outer handler, which returns -9, and the
                        ' Finally below still disconnects.
                        objDb.CommitTrans()
                    Catch exThread As Threading.ThreadAbortException
                    Catch ex As Exception
                        ' Any other failure in the database step rolls back, logs Message568 and
                        ' returns -9. Leaving through Exit Function still releases the SyncLock
                        ' and runs the Finally.
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        ' If RollbackTrans itself throws, that exception leaves this handler and
                        ' reaches the outer Catch ex. The return value then becomes -10 and
                        ' Message568 is not logged, though the Finally still disconnects.
                        objDb.RollbackTrans()
                        ' Message568 is logged without the serial number, unlike Message598 and
                        ' Message100.
                        strMessage = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, strMessage)
                        getAllParameter = -9
                        Exit Function
                    End Try

                    ' Reached only when the commit succeeded.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end getAllParameter " & SerialNo)
                End SyncLock
            Finally
                ' Disconnects on every path out of the database step, including rollback and
                ' abort.
                If Not objDb Is Nothing Then
                    ' Disconnect runs after End SyncLock has released the lock, because this
                    ' Finally belongs to the Try that encloses the SyncLock. Another caller may
                    ' therefore take the lock while this connection is still being closed.
                    objDb.Disconnect()
                    objDb = Nothing
                End If
            End Try


            ' When this block runs, it times DownloadLogs using datetimeTmp as the start and logs
            ' the start and end at DEBUG level.
            If intTmp = 1 Then

                datetimeTmp = Now                'ログのダウンロード時間を求める（取扱注意）2007.09.27追加
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & Now)
                ' The function's own return value and ErrorOccured do not depend on what
                ' DownloadLogs returns.
                Ret = DownloadLogs()             'ログのダウンロードをコールするとツリーView 41 が更新されるため。。。
                Dim ts As TimeSpan = Now.Subtract(datetimeTmp) '所要時間を求める（取扱注意）2007.09.27追加
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & Now)
                ' Fix drops the fraction of TotalMinutes, and Seconds is the 0 to 59 remainder. A
                ' run of 3 minutes 7.8 seconds logs "03:07", and 125 seconds logs "02:05". A run
                ' of 100 minutes or more shows three minute digits.
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download DM->PC (" & Trim(Me.SerialNo) & ") " & Format(Fix(ts.TotalMinutes), "00") & ":" & Format(ts.Seconds, "00"))

            End If


        Catch exThread As Threading.ThreadAbortException
            ' A thread abort at any point, during the reads or the database step, is reported as
            ' Message571 and returns -9.
            strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            g_MainForm.WriteLogList(1, strMessage)
            ' The Finally below changes only Status. The -9 set here is therefore the value this
            ' handler leaves as the function result.
            getAllParameter = -9
            Exit Function
        Catch ex As Exception
            ' The exception text and stack trace go to the application log at RELEASE level, while
            ' the user-facing list gets only the generic Message000 text.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ' Any other unexpected exception returns -10, which callers can tell apart from the -9
            ' of a database failure or abort.
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMessage)
            getAllParameter = -10
            Exit Function
        Finally
            ' Runs on every exit, including the early exits after a confirm check. The device
            ' always returns to Standby whatever the outcome.
            Me.Status = EnumStatus.Standby
        End Try

    End Function

End Class
