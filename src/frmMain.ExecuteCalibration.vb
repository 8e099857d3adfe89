' Runs one complete calibration pass over every docked device whose status is CalibrationStandby,
' returning 0 on completion or when nothing is waiting and -1 when an error escapes to the outer
' handler. It first moves those devices to Calibration, sets their cradle LEDs and stops polling.
' It then runs a zero-air step and walks dtbSolenoidAndGas row by row, switching each device's
' pump and solenoid valve to the current cylinder before calling doCal. Between phases
' setProcErrorLog records progress under the timestamp calDatePc. The run ends with a purge, a
' pump stop that waits for each device's reader thread, result logging and calibration-history
' inserts for devices that ended in CalibrationError.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' 校正実行
    Private Function ExecuteCalibration(ByRef calDatePc As Date) As Integer

        ' Reassigned from each cradle at the top of every loop, so after a loop it holds the last
        ' cradle's device; handlers that use it must reassign it first.
        Dim dev As BaseDevice
        Dim i As Integer
        Dim ret As Integer
        ' Only ChangeGASPause receives this flag and can change it. When it is True, the general
        ' error handler skips marking devices as failed, skips the final step log and skips the
        ' closing purge.
        Dim cancelsource As Boolean = False

        Dim cancelcalibrationflag As Boolean = False
        ' Becomes True once any device's solenoid valve is switched to a gas cylinder. Both
        ' failure handlers run the closing purge only in that case, so no purge happens if no gas
        ' valve was ever opened.
        Dim isSuccessful As Boolean
        ' Set True as soon as any device finishes a gas with err = 0, whether its verdict was
        ' success or fail. It gates the Message577 log and getCalResult in the Finally block, is
        ' passed to CalResult, and feeds AirTime to size the purge.
        Dim isFail As Boolean = False

        Dim AirTimeStart As Integer
        Dim AirTimeEnd As Integer
        Dim ErrorCode As Integer

        Const EXECUTE_CALIBRATION_ERROR As Integer = -1
        Const EXECUTE_CALIBRATION_SUCCESS As Integer = 0

        Dim TotalAirTime As Integer = 0
        Dim dbConDetail As OleDbCon = Nothing
        Dim strMsg As String
        ' One timestamp for the whole run, handed back to the caller through ByRef. Every
        ' setProcErrorLog, AirCal, history insert and result call below uses it, so all records of
        ' this run share the same key.
        calDatePc = Now
        Try

            Dim solenoidNo As Integer
            Dim valveNo As Integer
            Dim CradleNo As Integer
            Dim cylinderNo As Integer
            Dim valveOpenTimeAirCalibration As Integer
            Dim valveOpenTimePurgeCalibration As Integer
            Dim valveOpenTimeAirCalibration2 As Integer
            Dim valveOpenTimePurgeCalibration2 As Integer
            Dim drowCal As DataRow
            Dim drowCal2 As DataRow
            Dim crdl As BaseCradle

            '<<v1.0.1.18>> Change (Start) 
            Dim intThreadCount As Integer
            Dim strLastGas As String
            Dim lCount As Integer
            Dim numRow As Integer
            Dim loopFlag As Integer
            Dim seqIndex As Short
            Dim findCylinder As Boolean
            Dim BlnGas1 As Boolean
            Dim BlnGas2 As Boolean
            Dim BlnGas3 As Boolean
            Dim BlnGas4 As Boolean
            Dim CancelSelectedCylinder As Integer
            Dim canceleDeviceNo As Integer
            Dim chooseDev As Boolean
            Dim i1 As Integer
            Dim iTmp2 As Integer
            Dim selDeviceChoices As Boolean
            Dim gs As Integer
            Dim MakeErrHeaderDone As Boolean
            Dim mostCommonErrorCode As Integer
            Dim CurrentPosition As Integer
            Dim btmp2 As BaseCommunication.StructureCommandResponse7

            'fix 1207 to avoid bump to cal
            '<<v1.0.1.17>>スレッド開始フラグをたてる(Start)
            For CradleNo = 0 To g_Cradles.Count - 1
                dev = g_Cradles.Item(CradleNo).Device
                If dev Is Nothing = False Then
                    dev.intTmp2 = -1
                    dev.err = 0
                    dev.Did = False
                    If dev.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                        dev.Status = BaseDevice.EnumStatus.Calibration           '[2006/11/28]
                        ' Polling is turned off before the 500 ms pause, so the cradle is quiet
                        ' before LastStatus is captured and the LED commands are sent. The LED
                        ' commands make CAL blink orange and switch BUMP and ALARM off.
                        dev.Cradle.EnablePolling = False

                        System.Threading.Thread.Sleep(500)

                        dev.LastStatus = dev.Status                              '[2006/12/25]
                        dev.BumpToCal = False
                        dev.CalibrationIsFail = False
                        ' intTmp2 stays -1 for devices not taking part; participating devices take
                        ' the value of FlammablePattern.Data1.
                        dev.intTmp2 = dev.FlammablePattern.Data1
                        ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
                        ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.BUMP)
                        ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.ALARM)
                        dev.IsSelected = True
                        dev.initSDMDataCal()
                        dev.debugCommanIn("校正開始")

                        '<<v1.0.1.10>>
                    Else
                        dev.IsSelected = False
                    End If
                End If
            Next
            RefreshDeviceListStatus()
            m_EnableAutoProcess = True
            ' Builds a comma-joined list of serial numbers. cSelDevice is empty for the first
            ' match and "," after it, so serials A1 and B2 give "A1,B2" with no leading comma.
            ' Here the list is only tested for being empty.
            Dim cSelDevice As String = ""
            Dim cSelDevice1 As String = ""
            For Each crdl In g_Cradles
                dev = crdl.Device
                If dev Is Nothing = False Then
                    chooseDev = (dev.Status = BaseDevice.EnumStatus.Calibration)
                    If chooseDev = True Then
                        cSelDevice1 = cSelDevice1 & cSelDevice & dev.SerialNo
                        cSelDevice = ","
                    End If

                End If
            Next
            ''<<v1.0.1.15>>スレッド開始フラグをたてる(End)
            ''<<v1.0.1.24 change>>
            If cSelDevice1 = "" Then
                Return 0
            End If
            strMsg = g_ClsAppMessage.GetMessage("Message062")
            WriteLogList(1, strMsg)
            drowCal = Nothing
            drowCal2 = Nothing
            RefreshDeviceListStatus()
            ' Reads the air and purge valve-open times from the settings once. setAirOpenTime
            ' receives them here, the zero step uses the air time, and the closing purge passes
            ' the purge time through AirTime.
            valveOpenTimeAirCalibration = g_Setting.ValveOpenTimeAirCalibration
            valveOpenTimePurgeCalibration = g_Setting.ValveOpenTimePurgeCalibration
            setAirOpenTime(0, valveOpenTimeAirCalibration, 0, valveOpenTimePurgeCalibration)
            solenoidNo = 0
            ''<<v1.0.1.47>>add eTIM DB
            Try
                ' This connection is shared by every setProcErrorLog, AirCal and doCal call in the
                ' run. The Finally block below disconnects it on every exit path.
                dbConDetail = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

                ''v1.1.0.82 add check D+ before open SGO_SVN V1.1.1.20
                For Each crdl In g_Cradles
                    dev = crdl.Device
                    If dev Is Nothing = False Then
                        If dev.Status = BaseDevice.EnumStatus.Calibration Then
                            btmp2 = dev.GasCombination
                            btmp2.keep.Sensor(0) = dev.GasCombination.Read.Sensor(0)
                            ' Unless g_SHisDryGasZero is 1, each calibrating device's pump is
                            ' started before the zero-air step. A write failure is logged and
                            ' marks that device DeviceNotResponding without stopping the others.
                            If g_SHisDryGasZero <> 1 Then
                                ret = dev.BalvePompWrite(1)
                                If ret <> 0 Then
                                    strMsg = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, strMsg)
                                    dev.err = BaseDevice.Errors.DeviceNotResponding
                                End If

                            End If
                        End If

                    End If
                Next
                ' Records step 0 (before any gas). A non-zero result raises the shared error
                ' number, which jumps to the exProc handler; those handlers compare Err.Number
                ' with it to avoid logging the same failure twice.
                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, 0, BaseDevice.EnumStatus.Standby)
                If ret <> 0 Then Err.Raise(-2147220991)
                'v1.1.0.49
                ret = AirCal(0, valveOpenTimeAirCalibration, g_SHisDryGasZero, calDatePc, dbConDetail)
                If ret <> 0 Then
                End If
                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, 0, BaseDevice.EnumStatus.Standby)
                If ret <> 0 Then Err.Raise(-2147220991)
                For Each crdl In g_Cradles
                    dev = crdl.Device
                    If dev Is Nothing = False Then
                        ' After the zero step, pumps are stopped only on devices whose first
                        ' CylinderGasMap entry has no "1", meaning they take no gas from the first
                        ' row. Devices that use the first gas keep pumping into it.
                        If dev.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(dev.CylinderGasMap(0), "1") = 0 Then 'v1.1.0.52
                            ret = dev.BalvePompWrite(0)
                            If ret <> 0 Then
                                strMsg = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, strMsg)
                                dev.err = BaseDevice.Errors.DeviceNotResponding
                            End If

                        End If

                    End If
                Next
                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, 0, BaseDevice.EnumStatus.Standby)
                If ret <> 0 Then Err.Raise(-2147220991)
                'v1.1.0.18end
                lCount = 0
                findCylinder = True
                seqIndex = 1
                BlnGas2 = False
                BlnGas3 = False
                BlnGas4 = False

                ' Rows with Application of 0 or less are skipped for gas delivery but still
                ' advance seqIndex, keeping seqIndex aligned with row position.
                For Each drowCal In dtbSolenoidAndGas.Rows
                    If drowCal("Application") > 0 Then
                        ' This gas-change block runs only after an earlier applicable row set
                        ' findCylinder to False, so seqIndex is at least 2 here and index seqIndex
                        ' - 2 (the previous row) is never negative.
                        If findCylinder = False Then
                            intThreadCount = 0
                            For Each crdl In g_Cradles
                                dev = crdl.Device
                                If dev Is Nothing = False Then
                                    Try
                                        dev.booleanTmp2 = False
                                        '(2014.01.15) v1.0.1.40 Start
                                        If dev.Status = BaseDevice.EnumStatus.Calibration _
                                                    AndAlso InStr(dev.CylinderGasMap(seqIndex - 2), "1") <> 0 Then
                                            'Do nothing
                                        ElseIf dev.Status = BaseDevice.EnumStatus.Calibration _
                                                    AndAlso InStr(dev.CylinderGasMap(seqIndex - 1), "1") <> 0 Then
                                            ret = dev.BalvePompWrite(1)
                                            If ret <> 0 Then
                                                strMsg = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, strMsg)
                                                dev.err = BaseDevice.Errors.DeviceNotResponding
                                                ' Raising the shared error number sends control to
                                                ' the Catch just below. That Catch leaves dev.err as
                                                ' DeviceNotResponding instead of overwriting it with
                                                ' -9, and the loop continues with the next cradle.
                                                Err.Raise(-2147220991, Nothing, strMsg)
                                            End If
                                        End If

                                    Catch ex As System.Exception
                                        ' Errors other than the shared number are unexpected. The
                                        ' device gets err -9 with a tagged description, the stack
                                        ' trace is logged, and the loop moves on so one device
                                        ' cannot stop the others.
                                        If Err.Number <> -2147220991 Then
                                            dev.err = -9
                                            dev.ErrDescription = "4517:ExecuteCalibration() " & ex.Message
                                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                        End If
                                    End Try
                                End If
                            Next

                            Do Until intThreadCount <= 0
                                For Each crdl In g_Cradles
                                    dev = crdl.Device
                                    If dev Is Nothing = False Then
                                        Try
                                            System.Threading.Thread.Sleep(100)

                                        Catch ex As System.Threading.ThreadAbortException
                                            intThreadCount -= 1
                                        Catch ex As Exception
                                            If Err.Number <> -2147220991 Then
                                                dev.err = -9
                                                dev.ErrDescription = "5187:ExecuteCalibration() " & ex.Message
                                            End If
                                            intThreadCount -= 1
                                        End Try
                                    End If
                                Next

                            Loop
                            ' When the incoming row uses solenoid 2 and g_SHisDryGasZero is not
                            ' -1, a further zero-air step (mode -1) runs before the switch. Its
                            ' progress is recorded under the current seqIndex.
                            If g_SHisDryGasZero <> -1 And drowCal("SolenoidNo") = 2 Then
                                ret = AirCal(0, valveOpenTimeAirCalibration, -1, calDatePc, dbConDetail)
                                If ret <> 0 Then
                                End If

                                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, seqIndex, BaseDevice.EnumStatus.Standby)
                                If ret <> 0 Then Err.Raise(-2147220991)

                            End If
                            For Each crdl In g_Cradles
                                dev = crdl.Device
                                If dev Is Nothing = False Then
                                    Try
                                        '(2014.01.15) v1.0.1.40 Start
                                        If dev.Status = BaseDevice.EnumStatus.Calibration _
                                                    AndAlso InStr(dev.CylinderGasMap(seqIndex - 2), "1") <> 0 Then

                                            ' A device that used the previous gas but not this one
                                            ' is sent back to valve 0, the dry-gas line, and the
                                            ' solenoid 1 lamp turns green. Errors here are
                                            ' swallowed per device.
                                            If InStr(dev.CylinderGasMap(seqIndex - 1), "1") = 0 Then
                                                'Dry Gas
                                                ret = dev.Cradle.ElectromagneticValveControlWrite(0)
                                                If ret <> 0 Then
                                                    strMsg = g_ClsAppMessage.GetMessage("Message061")
                                                    WriteLogList(1, strMsg)
                                                    dev.err = BaseDevice.Errors.DeviceNotResponding
                                                    Err.Raise(-2147220991, Nothing, strMsg)
                                                End If
                                                Call SolenoidSignal("sigSolenoid1", Signal.EnumSignal.GREEN)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If

                        ' The gas-change pause is skipped in auto-process mode. It is also skipped
                        ' when the row's cylinder is the common inlet for its solenoid. Example:
                        ' SolenoidNo 3 and CylinderIdx 1 give i1 = 1 and cylinderNo = 2, so if
                        ' CommonInlet(1) = 2 no pause is shown. A CommonInlet value of 0 always
                        ' forces the pause.
                        If g_InAutoProcess = False Then
                            ' [2006/10/27]
                            i1 = drowCal("SolenoidNo") - 2
                            cylinderNo = drowCal("CylinderIdx") + 1
                            If g_Setting.CommonInlet(i1) = 0 OrElse cylinderNo <> g_Setting.CommonInlet(i1) Then

                                '<<v1.0.1.4>> change (end)
                                ChangeGASPause(drowCal, seqIndex, cancelsource)
                                If cancelsource = True Then
                                    StopThread()
                                End If
                            End If
                        End If

                        ' Only devices whose map has "1" at this row are switched to the gas. The
                        ' pump is started first and the valve second, so a pump failure keeps the
                        ' valve on its previous line.
                        solenoidNo = drowCal("SolenoidNo")
                        For Each crdl In g_Cradles
                            dev = crdl.Device
                            If dev Is Nothing = False Then
                                Try
                                    If dev.Status = BaseDevice.EnumStatus.Calibration Then
                                        If InStr(dev.CylinderGasMap(seqIndex - 1), "1") <> 0 Then    '[2006/11/13]
                                            ret = dev.BalvePompWrite(1)
                                            If ret <> 0 Then
                                                strMsg = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, strMsg)
                                                dev.err = BaseDevice.Errors.DeviceNotResponding
                                                Err.Raise(-2147220991, Nothing, strMsg)
                                            End If
                                            ' Valve numbers are one less than solenoid numbers:
                                            ' solenoid 2 opens valve 1, and valve 0 is the dry-gas
                                            ' line used above.
                                            valveNo = solenoidNo - 1
                                            ret = dev.Cradle.ElectromagneticValveControlWrite(valveNo)
                                            If ret <> 0 Then
                                                strMsg = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, strMsg)
                                                Err.Raise(-2147220991, Nothing, strMsg)
                                            Else
                                                isSuccessful = True
                                            End If
                                        End If

                                    End If
                                Catch ex As Exception
                                    If Err.Number <> -2147220991 Then
                                        dev.err = -9
                                        dev.ErrDescription = "4580:ExecuteCalibration() " & ex.Message
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                    End If
                                End Try
                            End If
                        Next
                        RemainAirRefresh(seqIndex, EnumStatus.CANCEL)
                        ' Exactly one of the lamps for solenoids 2 to 4 ends up green. The other
                        ' two are switched off first, and when solenoid 3 is used its cylinder
                        ' name is also stored as g_Setting.LastGas.
                        If solenoidNo = 2 Then
                            Call SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
                            Call SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
                        ElseIf solenoidNo = 3 Then
                            Call SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
                            Call SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
                            'DY-2009-028S3 [2010/10/27]
                            g_Setting.LastGas = drowCal("CylinderName")
                        ElseIf solenoidNo = 4 Then
                            Call SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
                            Call SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
                        End If
                        Call SolenoidSignal("sigSolenoid" & CStr(solenoidNo), Signal.EnumSignal.GREEN)

                        strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), _
                                            drowCal("CylinderName"), _
                                            "", _
                                            "")
                        WriteLogList(1, strMsg)
                        ' Cradle error counters are cleared before each gas, so counts kept during
                        ' doCal apply to this gas only.
                        For Each crdl In g_Cradles
                            crdl.CradleErrorCount = 0
                        Next
                        '(2016.05.25)  Start
                        doCal(seqIndex, drowCal, dbConDetail, 0)
                        '(2016.05.25)  End

                        findCylinder = False
                        ' Records the finished step under seqIndex. A failure here does not raise:
                        ' the remaining rows are skipped through Exit For, but the closing purge
                        ' and pump stop still run.
                        ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, seqIndex, BaseDevice.EnumStatus.Standby)

                        For Each crdl In g_Cradles
                            dev = crdl.Device
                            If dev Is Nothing = False Then
                                ' Only devices without an error get a verdict stored in LastStatus
                                ' and Did = True. A device that took several gases gets LastStatus
                                ' overwritten by the last of them.
                                If dev.Status = BaseDevice.EnumStatus.Calibration AndAlso _
                                    InStr(dev.CylinderGasMap(seqIndex - 1), "1") <> 0 Then
                                    If dev.err = 0 Then
                                        If dev.CalibrationIsFail = False Then
                                            dev.LastStatus = BaseDevice.EnumStatus.CalibrationSuccess
                                        Else
                                            dev.LastStatus = BaseDevice.EnumStatus.CalibrationFail


                                        End If
                                        isFail = True
                                        dev.Did = True


                                    Else
                                        dev.debugCommanIn("dev.err<> 0")
                                    End If
                                End If
                            End If
                        Next
                        If ret <> 0 Then Exit For

                    End If
                    ' These flags take the solenoid of the most recent applicable row, so a
                    ' skipped row (Application of 0 or less) repeats the previous row's flag.
                    If solenoidNo = 2 Then
                        BlnGas2 = True
                    ElseIf solenoidNo = 3 Then
                        BlnGas3 = True
                    ElseIf solenoidNo = 4 Then
                        BlnGas4 = True
                    End If

                    drowCal2 = drowCal
                    seqIndex = CShort(seqIndex + 1)

                Next

                ' Closing purge through AirCal mode 2. The duration comes from AirTime, using
                ' isFail and the purge setting. A failure raises the shared error number into the
                ' exProc handler.
                ret = AirCal(2, AirTime(isFail, valveOpenTimePurgeCalibration, CancelSelectedCylinder), -1, calDatePc, dbConDetail)
                If ret <> 0 Then Err.Raise(-2147220991)

                '(2015.12.02)Add V1.0.1.42 (stop)(restart) GAS1-4 pump Start
                intThreadCount = 0
                ' Stops each device's pump in a fixed order. First WaitSendControl and
                ' WaitSendStatus are raised and the code waits for the device's flash-read thread.
                ' Then the pump is switched off. Then WaitSendStatus is lowered and the code waits
                ' for that thread to end.
                For Each crdl In g_Cradles
                    dev = crdl.Device
                    If dev Is Nothing = False Then
                        Try
                            dev.booleanTmp2 = False  '(2016.12.27)
                            If True Then
                                dev.debugCommanIn("停止依頼")
                                dev.WaitSendControl = True
                                dev.WaitSendStatus = True
                                'Wait for thread stop before pump stop
                                Do While dev.WaitSendControl And dev.WaitSendStatus
                                    If dev.threadFlashMemoryPartRead Is Nothing OrElse Not dev.threadFlashMemoryPartRead.IsAlive Then
                                        Exit Do
                                    End If
                                    System.Threading.Thread.Sleep(1000)
                                    System.Windows.Forms.Application.DoEvents()
                                Loop
                                dev.debugCommanIn("依頼完了")
                            End If
                            '(2016.12.24  Start
                            ret = dev.BalvePompWrite(0)
                            If ret <> 0 Then
                                strMsg = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, strMsg)
                                dev.err = BaseDevice.Errors.DeviceNotResponding
                                Err.Raise(-2147220991, Nothing, strMsg)
                            End If
                            If True Then
                                dev.debugCommanIn("再開依頼")
                                dev.WaitSendStatus = False
                                '(2016.12.24  End
                                Do While Not (dev.threadFlashMemoryPartRead Is Nothing OrElse Not dev.threadFlashMemoryPartRead.IsAlive)
                                    System.Threading.Thread.Sleep(1000)
                                    System.Windows.Forms.Application.DoEvents()

                                Loop
                            End If

                        Catch ex As Exception
                            If Err.Number <> -2147220991 Then
                                dev.err = -9
                                dev.ErrDescription = "4882:ExecuteCalibration() " & ex.Message
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                            End If
                        Finally
                            ' Runs for each device whether or not its pump stop failed, so the
                            ' CatOnOff call and the flag reset happen even after an exception.
                            If cancelcalibrationflag = True Then
                                'for cancel Gas24 1052
                                CatOnOff(True, dev, 1)
                                cancelcalibrationflag = False
                            End If
                        End Try
                    End If
                Next


                Do Until intThreadCount <= 0
                    For Each crdl In g_Cradles
                        dev = crdl.Device
                        If dev Is Nothing = False Then
                            Try
                                System.Threading.Thread.Sleep(100)

                            Catch ex As System.Threading.ThreadAbortException
                                intThreadCount -= 1
                            Catch ex As Exception
                                If Err.Number <> -2147220991 Then
                                    dev.err = -9
                                    dev.ErrDescription = "5187:ExecuteCalibration() " & ex.Message
                                End If
                                intThreadCount -= 1
                            End Try
                        End If
                    Next

                Loop
                '(2015.12.02)Add V1.0.1.42 (stop)(restart) GAS1-4 pump End

                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)

            Catch exAbort As System.Threading.ThreadAbortException
                ' Abort path: the start buttons are released through CommandEnable(-1). The purge
                ' runs only if a gas valve was ever opened. Every device's pump is then switched
                ' off, whatever its status, and no per-device error is recorded.
                strMsg = g_ClsAppMessage.GetMessage("Message093")
                WriteLogList(1, strMsg)
                CommandEnable(-1)
                If isSuccessful = True Then
                    ret = AirCal(2, AirTime(isFail, valveOpenTimePurgeCalibration, CancelSelectedCylinder), -1, calDatePc, dbConDetail)
                End If
                intThreadCount = 0
                For Each crdl In g_Cradles
                    dev = crdl.Device
                    If dev Is Nothing = False Then
                        dev.booleanTmp2 = False

                        ret = dev.BalvePompWrite(0)
                        If dev.Status = BaseDevice.EnumStatus.Calibration Then
                        End If
                        If cancelcalibrationflag = True Then
                            'for cancel Gas24 1052
                            CatOnOff(True, dev, 1)
                            cancelcalibrationflag = False
                        End If
                    End If
                Next

                Do Until intThreadCount <= 0
                    For Each crdl In g_Cradles
                        dev = crdl.Device
                        If dev Is Nothing = False Then
                            Try
                                System.Threading.Thread.Sleep(100)

                            Catch ex As System.Threading.ThreadAbortException
                                intThreadCount -= 1
                            Catch ex As Exception
                                If Err.Number <> -2147220991 Then
                                    dev.err = -9
                                    dev.ErrDescription = "5187:ExecuteCalibration() " & ex.Message
                                End If
                                intThreadCount -= 1
                            End Try
                        End If
                    Next

                Loop
            Catch exProc As System.Exception
                ' When the failure was not an operator cancel at a gas change, every calibrating
                ' device still at err 0 gets err -9, and the final step (row count + 1) is logged
                ' so the failure is stored for this run.
                If cancelsource = False Then
                    If Err.Number <> -2147220991 Then
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exProc.Message & vbCrLf & exProc.StackTrace)
                    End If
                    For Each crdl In g_Cradles
                        dev = crdl.Device
                        If dev Is Nothing = False Then
                            If dev.Status = BaseDevice.EnumStatus.Calibration Then

                                If dev.err = 0 Then
                                    dev.err = -9
                                    dev.ErrDescription = "5545:ExecuteCalibration()"
                                End If
                            End If
                        End If
                    Next
                    ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)
                End If

                strMsg = g_ClsAppMessage.GetMessage("Message093")
                WriteLogList(1, strMsg)
                CommandEnable(-1)
                ' Same cleanup as the abort path, except that the purge is also skipped after an
                ' operator cancel.
                If isSuccessful = True And cancelsource = False Then
                    ret = AirCal(2, AirTime(isFail, valveOpenTimePurgeCalibration, CancelSelectedCylinder), -1, calDatePc, dbConDetail)
                End If
                intThreadCount = 0
                For Each crdl In g_Cradles
                    dev = crdl.Device
                    If dev Is Nothing = False Then
                        dev.booleanTmp2 = False

                        ret = dev.BalvePompWrite(0)

                        If dev.Status = BaseDevice.EnumStatus.Calibration Then
                        End If

                        If cancelcalibrationflag = True Then
                            'for cancel Gas24 1052
                            CatOnOff(True, dev, 1)
                            cancelcalibrationflag = False
                        End If
                    End If
                Next

                Do Until intThreadCount <= 0
                    For Each crdl In g_Cradles
                        dev = crdl.Device
                        If dev Is Nothing = False Then
                            Try
                                System.Threading.Thread.Sleep(100)

                            Catch ex As System.Threading.ThreadAbortException
                                intThreadCount -= 1
                            Catch ex As Exception
                                If Err.Number <> -2147220991 Then
                                    dev.err = -9
                                    dev.ErrDescription = "5187:ExecuteCalibration() " & ex.Message
                                End If
                                intThreadCount -= 1
                            End Try
                        End If
                    Next
                Loop
            Finally
                ' Runs on success, abort and error alike. getCalResult and the Message577 log
                ' happen only when at least one device finished a gas cleanly.
                If isFail = True Then
                    strMsg = g_ClsAppMessage.GetMessage("Message577")
                    WriteLogList(1, strMsg)
                    getCalResult(calDatePc, dbConDetail)
                End If

                '<<v1.0.1.10>>
                If Not dbConDetail Is Nothing Then
                    dbConDetail.Disconnect()
                    dbConDetail = Nothing
                End If

                '<<v1.0.1.47>>
                dbConDetail = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
                Try
                For Each crdl In g_Cradles

                    dev = crdl.Device
                    ' Only devices selected at the start of this run that ended in
                    ' CalibrationError with a non-zero err get a history row. Temperature and
                    ' humidity are read and the error header is built before the insert, which is
                    ' keyed by cradle serial number and calDatePc.
                    If Not dev Is Nothing AndAlso dev.IsSelected Then
                        If dev.Status = BaseDevice.EnumStatus.CalibrationError And dev.err <> 0 Then
                            crdl.TemperHumidRead()
                            dev.MakeCalErrHeader(calDatePc)
                            dev.InsertCalHist(dbConDetail, dev.Cradle.SerialNumber.Read, calDatePc)
                        End If

                    End If
                Next

                Finally
                '<<v1.0.1.47>>
                If Not dbConDetail Is Nothing Then
                    dbConDetail.Disconnect()
                    dbConDetail = Nothing
                End If
                End Try

            End Try

            ' Reached after the inner Try completes on any of its paths. It shows results for this
            ' timestamp and logs the end-of-calibration message.
            CalResult(calDatePc, isFail)
            ShowResult(1)
            ' [2007/02/15]
            strMsg = g_ClsAppMessage.GetMessage("Message063")
            WriteLogList(1, strMsg)
        Catch exTDtbSelDevice As Threading.ThreadAbortException
            ' Outer abort handler: it logs the interrupted-run message and records results, and
            ' shows the result view only when at least one device finished a gas.
            strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String063"), "", "")
            WriteLogList(1, strMsg)
            CalResult(calDatePc, isFail)
            If isFail = True Then
                ShowResult(1)
            End If
        Catch ex As System.Exception
            ' Outer error handler: any calibrating device still at err 0 gets err -9 and sets
            ' cancelByDockingFault, which triggers one final step-log write on a short-lived
            ' connection.
            If Err.Number <> -2147220991 Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                strMsg = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, strMsg)
            End If
            Dim cancelByDockingFault As Boolean = False
            Dim crd As BaseCradle

            For Each crd In g_Cradles
                dev = crd.Device
                If dev Is Nothing = False Then
                    If dev.Status = BaseDevice.EnumStatus.Calibration Then
                        If dev.err = 0 Then
                            '<<v1.0.1.36>>
                            dev.err = -9
                            dev.ErrDescription = "5297:ExecuteCalibration() ?"
                            cancelByDockingFault = True
                        End If
                    End If
                End If
            Next

            If cancelByDockingFault Then
                '<<v1.0.1.32>>
                dbConDetail = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
                ret = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, dbConDetail, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)
                dbConDetail.Disconnect()
                dbConDetail = Nothing
            End If

            ' For devices left in CalibrationError with an error, the auto power-off time is set
            ' to now plus the configured wait in seconds. Every docked device then has err cleared
            ' and polling re-enabled before -1 is returned.
            For Each crd In g_Cradles
                dev = crd.Device
                If dev Is Nothing = False Then
                    If dev.Status = BaseDevice.EnumStatus.CalibrationError And dev.err <> 0 Then
                        dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    End If
                    dev.err = 0
                    dev.Cradle.EnablePolling = True
                End If
            Next
            ShowResult(1)
            strMsg = g_ClsAppMessage.GetMessage("Message092")
            WriteLogList(1, strMsg)
            Return EXECUTE_CALIBRATION_ERROR
        Finally

        End Try
        ' Reached after the inner Try has finished and the results have been shown. The early
        ' return above also gives 0, so callers cannot tell an empty run apart from a completed
        ' one by this value alone.
        Return EXECUTE_CALIBRATION_SUCCESS

    End Function

End Class
