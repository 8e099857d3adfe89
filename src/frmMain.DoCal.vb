' Runs gas calibration for one cylinder across every cradle's device. doCal works in phases. First
' it polls flow and density until the gas deadline. Then it writes calibration points computed
' from the cylinder's data row and polls each device that was written until its check result
' arrives. Last, it waits for the air-flush pumps to stop. Devices that take no gas from this
' cylinder go through each phase's second branch, where their pump is switched off once the air
' deadline passes; AirPumpRemains then rechecks all cradles and turns solenoid 1 off when no such
' pump is left. Phases share state through the per-device fields err and booleanTmp, and any
' non-success err drops a device from the flow, write, check and pump steps.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub doCal(ByVal cylinderCnt As Short, ByVal datRow As System.Data.DataRow, ByVal logOleDB As General.OleDbCon, ByVal BaseTime As Short)
        Dim S As BaseDevice
        Dim cnt As Integer = 0
        Dim errCnt As Integer
        Dim SerialNoStr As String
        Dim ErrMessage As String
        Dim ErrCode As Short
        Dim i As Integer

        Dim itemChk As Boolean
        Dim y As Integer
        Dim ExecuteCalibration As Boolean

        Dim waitIndex As Short
        Dim solenoidNo = CInt(datRow("SolenoidNo"))
        Dim valveOpenTime_Calibration_Air As Integer = g_Setting.ValveOpenTimeAirCalibration
        Dim valveOpenTime_Calibration As Integer
        Dim pumpOffEndTimeAir As Date
        Dim pumpOffEndTime As Date

        ' The air window is the larger of the setting and the row's AirFlush. For example, a
        ' setting of 60 and AirFlush of 90 gives 90.
        If valveOpenTime_Calibration_Air < datRow("AirFlush") Then
            valveOpenTime_Calibration_Air = datRow("AirFlush")
        End If

        ' 20090402 - Modify for DBF time change < start >
        valveOpenTime_Calibration = g_Setting.ValveOpenTimeCalibration
        ' A CalGasSuction of zero or less keeps the configured gas window; any positive value
        ' replaces it.
        If datRow.Item("CalGasSuction") > 0 Then
            valveOpenTime_Calibration = datRow.Item("CalGasSuction")
        End If

        ' Both windows are shortened by BaseTime seconds. For example, CalGasSuction 120 with
        ' BaseTime 30 leaves a 90-second gas window.
        valveOpenTime_Calibration = valveOpenTime_Calibration - BaseTime
        valveOpenTime_Calibration_Air = valveOpenTime_Calibration_Air - BaseTime
        ' 20090402 - Modify for DBF time change < end >

        pumpOffEndTime = Now.AddSeconds(valveOpenTime_Calibration)
        ' Both deadlines are fixed before the stabilize wait below, so time spent in that wait
        ' counts against them.
        pumpOffEndTimeAir = Now.AddSeconds(valveOpenTime_Calibration_Air)

        If BaseTime = 0 Then
            stabirizeWait(g_Setting.FlowCheckStartTime)
        End If

        Dim pumpOff As Boolean = False

        ' Each pass visits every cradle and sleeps 500 ms per matching calibrating device, so the
        ' last pass can run past the deadline by up to one full pass.
        Do While Now.Compare(Now, pumpOffEndTime) < 0
            For Each Cradle As BaseCradle In g_Cradles

                S = Cradle.Device
                If Not S Is Nothing Then
                    Try
                        ' And binds tighter than AndAlso, and under Option Strict Off the InStr
                        ' position And the Boolean gives that position when err is success (True
                        ' is -1) and 0 otherwise. A non-zero result counts as True.
                        If S.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") And S.err = General.g_ERR_SUCCESS Then
                            y = S.Cradle.FlowVolumeRead '$$Return 0-> sucess, 1-> Daq Busy
                            ' Setting err before raising removes the device from every later
                            ' branch, since they all require success. The raise code 513 tells the
                            ' Catch that the error is already logged.
                            If Not y = General.g_ERR_SUCCESS Then
                                ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, ErrMessage)

                                S.err = BaseDevice.Errors.DeviceNotResponding
                                Err.Raise(vbObjectError + 513, , ErrMessage)
                            End If
                            If Not FlowCheck(S) Then '$$Check Flow
                                ErrCode = S.Cradle.CradleErrorCount
                                ' The count goes up on each failed flow check and is reset only
                                ' when the limit trips. With TimeOutB of 3, the fourth failure
                                ' closes the valves.
                                S.Cradle.CradleErrorCount += 1

                                If S.Cradle.CradleErrorCount > g_Setting.TimeOutB Then
                                    ' The valves are closed before err is set to -4 and the raise
                                    ' skips the density read for this device.
                                    S.Cradle.ElectromagneticValveControlWrite(0)
                                    ErrMessage = g_ClsStringHandler.FormatMessage( _
                                        g_ClsAppMessage.GetMessage("Message050") _
                                        , Trim(S.SerialNo) _
                                        , "" _
                                        , "" _
                                        )
                                    WriteLogList(1, ErrMessage)
                                    S.err = -4
                                    S.Cradle.CradleErrorCount = 0
                                    Err.Raise(vbObjectError + 513, , ErrMessage)
                                End If
                            End If
                            ' Density is still read after a failed flow check that has not yet
                            ' reached the limit.
                            y = S.NowDensityValueRead '$$Return 0-> sucess, 1-> Daq Busy
                            If Not y = General.g_ERR_SUCCESS Then
                                ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, ErrMessage)

                                S.err = BaseDevice.Errors.DeviceNotResponding
                                Err.Raise(vbObjectError + 513, , ErrMessage)
                            Else
                                SerialNoStr = S.SerialNo & " = "
                                ' Builds a log line of the form "serial = v1 v2 ..." from every
                                ' sensor value read.
                                For waitIndex = 0 To S.NowDensityValue.Read.SensorValue.Length - 1 Step 1
                                    SerialNoStr = SerialNoStr & S.NowDensityValue.Read.SensorValue(waitIndex) & " "
                                Next
                                WriteLogList(2, "DN " + SerialNoStr)
                            End If
                            Threading.Thread.Sleep(500)
                        ElseIf (S.Status = BaseDevice.EnumStatus.Calibration Or S.Status = BaseDevice.EnumStatus.Bump) AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.err = General.g_ERR_SUCCESS Then

                            If S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                                If Now >= pumpOffEndTimeAir Then
                                    y = S.BalvePompWrite(SDM.Station.EnumStatusYesNo.No)
                                    If Not y = General.g_ERR_SUCCESS Then
                                        ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, ErrMessage)

                                        S.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , ErrMessage)
                                    End If

                                    pumpOff = AirPumpRemains(cylinderCnt)
                                Else
                                    ' A pump still running before its deadline keeps pumpOff True,
                                    ' which makes the final loop wait for it.
                                    pumpOff = True
                                End If

                            End If

                        Else
                            ' By elimination, any calibrating device that reaches this point has a
                            ' non-success err. Its AD read is attempted and any failure is
                            ' swallowed.
                            Try
                                If S.Status = BaseDevice.EnumStatus.Calibration Then
                                    y = S.ADValueRead() '$$For Performance
                                End If
                            Catch ex As System.Exception
                                'Ignore this command
                            End Try
                        End If
                    Catch ex As System.Exception
                        ' Errors raised above with code 513 were already logged and flagged. Only
                        ' unexpected exceptions set err to -9 and write the stack trace.
                        If Err.Number <> vbObjectError + 513 Then
                            S.err = -9
                            S.ErrDescription = "6044:doCal() " & ex.Message
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                        End If
                    End Try
                End If

            Next
        Loop

        cnt = 0
        ' Paired with CommandEnable(1) at the end of the method.
        CommandEnable(-2)
        For Each Cradle As BaseCradle In g_Cradles

            S = Cradle.Device
            If Not S Is Nothing Then
                ' booleanTmp marks a device as counted for the check phase. It is cleared first so
                ' that skipped or failing devices are never polled.
                S.booleanTmp = False
                Try

                    If S.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") And S.err = General.g_ERR_SUCCESS Then
                        Dim point() As Single
                        Dim checked() As Boolean
                        ' One slot per sensor, indexed from 0, while the loops below count sensors
                        ' from 1.
                        ReDim point(S.SensorCmdCount - 1)
                        ReDim checked(S.SensorCmdCount - 1)

                        Dim polled As Integer = 0

                        If isApplicationCylinder(S, datRow("CylinderIdx") + 1, polled, "") = -1 Then
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "CylinderIdx+1=" & datRow("CylinderIdx") + 1)
                            Continue For
                        End If

                        ' polled is the value it holds after the isApplicationCylinder call above.
                        If polled <> solenoidNo - 1 Then
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "skip (solenoid <> " & solenoidNo - 1 & ")")
                            Continue For
                        End If

                        Dim sensor As SDMBASE = Cradle

                        For i = 1 To S.SensorCmdCount

                            ' Mid is 1-based, so character i of the cylinder map selects sensor
                            ' i-1 in the arrays.
                            If Mid(S.CylinderGasMap(cylinderCnt - 1), i, 1) = "1" Then

                                Dim gasName As String = Trim(S.Name.Read.Data(i - 1))
                                Debug.Print(gasName)
                                ' The value is taken from the data row column named after the
                                ' sensor's gas and multiplied by the cradle's getRangeFc result.
                                ' It is then passed through TrancatePoint with the sensor's Point
                                ' and DigitToFormat with its Digit.
                                point(i - 1) = datRow(gasName) * sensor.getRangeFc(S.Name.Read.Data(i - 1), g_ClsOther.CodeUnitStr(S.Unit.Read.Data(i - 1)), CSng(datRow(gasName)), Cradle.Model)
                                point(i - 1) = g_ClsOther.TrancatePoint(point(i - 1), S.Point.Read.Point(i - 1))
                                point(i - 1) = g_ClsOther.DigitToFormat(point(i - 1), S.Digit.Read.Data(i - 1), False)
                                checked(i - 1) = True
                            Else
                                ' -1 marks a sensor that this cylinder does not calibrate. The
                                ' scan below and the write rely on that marker.
                                point(i - 1) = -1
                                checked(i - 1) = False
                            End If
                        Next

                        ' This stops at the first selected point. If none is found, the loop ends
                        ' with i = SensorCmdCount + 1.
                        For i = 1 To S.SensorCmdCount
                            If point(i - 1) <> -1 Then
                                Exit For
                            End If
                        Next

                        ' Example: map "0110" with four sensors gives points [-1, a, b, -1], the
                        ' scan stops at i = 2, and the write goes ahead.
                        If i <= S.SensorCmdCount Then '0:Fail(Positive Gas Fail,IR Gas Fail) or Sensor Gas Fail  1:Positive Success 2:Positive Success, IR Success
                            itemChk = False
                            If itemChk Then
                                S.NowDensityValueRead()
                            End If

                            SerialNoStr = g_ClsStringHandler.FormatMessage( _
                                g_ClsAppMessage.GetMessage("Message064") _
                                , Trim(S.SerialNo) _
                                , "" _
                                , "" _
                                )

                            WriteLogList(1, SerialNoStr)

                            ' The whole array, -1 entries included, is sent in one write.
                            y = S.GasCalibrationWrite2(point)
                            If Not y = General.g_ERR_SUCCESS Then

                                ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, ErrMessage)

                                S.err = BaseDevice.Errors.DeviceNotResponding
                                Err.Raise(vbObjectError + 513, , ErrMessage)
                            End If
                        End If

                        ' The device is counted whether or not a write was sent. A raise before
                        ' this line leaves it uncounted.
                        S.booleanTmp = True
                        cnt += 1
                    End If

                Catch ex As System.Exception
                    If Err.Number <> vbObjectError + 513 Then
                        S.err = -9
                        S.ErrDescription = "4755:ExecuteCalibration() " & ex.Message
                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                    End If
                End Try
            End If
        Next

        errCnt = 0
        ' The loop runs until every counted device has either reported a result or raised. Its own
        ' Catch decrements for the latter.
        While cnt > 0
            For Each Cradle As BaseCradle In g_Cradles

                S = Cradle.Device
                If Not S Is Nothing Then
                    Try
                        S.booleanTmp2 = False

                        If S.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") And S.booleanTmp And S.err = General.g_ERR_SUCCESS Then


                            ' -5 means no result yet. The device keeps booleanTmp and is polled
                            ' again after the 500 ms sleep on a later pass.
                            y = S.GasCalibrationCheck()
                            If Not y = -5 Then

                                '1:Normal success 2:IR success
                                If Not y = General.g_ERR_SUCCESS Then

                                    ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, ErrMessage)

                                    S.err = BaseDevice.Errors.DeviceNotResponding
                                    Err.Raise(vbObjectError + 513, , ErrMessage)
                                End If
                                itemChk = False
                                If itemChk Then
                                    S.DateTimeRead()
                                End If

                                For i = 1 To S.SensorCmdCount

                                    If Mid(S.CylinderGasMap(cylinderCnt - 1), i, 1) = "1" Then

                                        ' One selected sensor with a zero result marks the whole
                                        ' device as failed. booleanTmp2 turns True if any selected
                                        ' sensor passed, and it is cleared again at the start of
                                        ' each pass.
                                        If S.GasCalibration.Write.SensorIsOK(i - 1) = 0 Then
                                            S.CalibrationIsFail = True
                                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, S.SerialNo & " " & S.CylinderGasMap(cylinderCnt - 1) & "-" & i)
                                        Else
                                            S.booleanTmp2 = True
                                        End If
                                    End If
                                Next
                                ' Clearing the flag and decrementing together makes sure each
                                ' counted device lowers cnt exactly once.
                                S.booleanTmp = False

                                cnt -= 1

                            Else 'No Sensor = -5

                                ' 20090402 - Modify for DBF time change < start >
                                Threading.Thread.Sleep(500) '0.5 sec
                                ' 20090402 - Modify for DBF time change < end >
                            End If

                        ElseIf (S.Status = BaseDevice.EnumStatus.Calibration Or S.Status = BaseDevice.EnumStatus.Bump) AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.err = General.g_ERR_SUCCESS Then

                            If S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                                If Now >= pumpOffEndTimeAir Then
                                    y = S.BalvePompWrite(SDM.Station.EnumStatusYesNo.No)
                                    If Not y = General.g_ERR_SUCCESS Then
                                        ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, ErrMessage)

                                        S.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , ErrMessage)
                                    End If

                                    pumpOff = AirPumpRemains(cylinderCnt)
                                Else
                                    pumpOff = True
                                End If

                            End If

                        End If

                    Catch ex As System.Exception
                        If Err.Number <> vbObjectError + 513 Then
                            S.err = -9
                            S.ErrDescription = "6181:doCal() " & ex.Message
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                        End If
                        ' The count drops when a counted device raises as well, so a device that
                        ' keeps failing cannot hold the loop open.
                        If S.booleanTmp Then
                            S.booleanTmp = False
                            cnt -= 1
                        End If
                    End Try
                End If
            Next
        End While

        cnt = 0

        ' Clears the flag on every device so that none stays set after this call.
        For Each Cradle As BaseCradle In g_Cradles

            S = Cradle.Device
            If Not S Is Nothing Then
                S.booleanTmp = False
            End If
        Next

        Do While cnt > 0
            For Each Cradle As BaseCradle In g_Cradles

                S = Cradle.Device
                If Not S Is Nothing Then
                    Try
                        S.booleanTmp2 = False

                        If S.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") And S.booleanTmp And S.err = General.g_ERR_SUCCESS Then

                            Threading.Thread.Sleep(1000)

                        ElseIf (S.Status = BaseDevice.EnumStatus.Calibration Or S.Status = BaseDevice.EnumStatus.Bump) AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.err = General.g_ERR_SUCCESS Then

                            If S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                                If Now >= pumpOffEndTimeAir Then
                                    y = S.BalvePompWrite(SDM.Station.EnumStatusYesNo.No)
                                    If Not y = General.g_ERR_SUCCESS Then
                                        ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, ErrMessage)

                                        S.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , ErrMessage)
                                    End If

                                    pumpOff = RemainAirRefresh(cylinderCnt, EnumStatus.CANCEL)
                                Else
                                    pumpOff = True
                                End If

                            End If

                        End If

                    Catch ex As System.Exception
                        If Err.Number <> vbObjectError + 513 Then
                            S.err = -9
                            S.ErrDescription = "6181:doCal() " & ex.Message
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                        End If
                        cnt -= 1
                    End Try
                End If
            Next
        Loop

        ' Loops until AirPumpRemains finds no pump still on. Before the air-flush deadline it
        ' keeps passing over the cradles without pausing.
        While pumpOff

            ' Unlike the earlier phases, a pump that is still before its deadline sets nothing
            ' here. pumpOff keeps its last value, and the loop simply makes another pass.
            For Each Cradle As BaseCradle In g_Cradles

                S = Cradle.Device
                If Not S Is Nothing Then
                    Try
                        If (S.Status = BaseDevice.EnumStatus.Calibration Or S.Status = BaseDevice.EnumStatus.Bump) AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.err = General.g_ERR_SUCCESS Then

                            If S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                                If Now >= pumpOffEndTimeAir Then
                                    ' If this write fails, the device's err is set, so
                                    ' AirPumpRemains stops counting it and the loop can still end.
                                    y = S.BalvePompWrite(SDM.Station.EnumStatusYesNo.No)
                                    If Not y = General.g_ERR_SUCCESS Then
                                        ErrMessage = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, ErrMessage)

                                        S.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , ErrMessage)
                                    End If

                                    pumpOff = AirPumpRemains(cylinderCnt)
                                    ' There is no need to visit the remaining cradles once no
                                    ' qualifying pump is on.
                                    If Not pumpOff Then Exit For
                                End If

                            End If

                        End If

                    Catch ex As System.Exception
                        If Err.Number <> vbObjectError + 513 Then
                            S.err = -9
                            S.ErrDescription = "6181:doCal() " & ex.Message
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                        End If
                        ' The recheck after any exception keeps the loop condition current. An err
                        ' set by the failure removes that device from the count.
                        pumpOff = AirPumpRemains(cylinderCnt)
                    End Try
                End If
            Next

        End While

        If errCnt < 0 Then
            ExecuteCalibration = False
        End If

        ' Runs after every pump has been handled.
        CommandEnable(1)
    End Sub

    ''' <summary>
    ''' Unlike AirPumpRemains, this matches only the given Status and ignores err, so an errored
    ''' device whose pump reads on still keeps it True.
    ''' </summary>
    Private Function RemainAirRefresh(ByVal cylinderCnt As Integer, ByVal Status As EnumStatus) As Boolean
        Dim S As BaseDevice
        Dim pumpOn As Boolean = False
        For Each Cradle As BaseCradle In g_Cradles
            S = Cradle.Device
            If Not S Is Nothing Then
                If S.Status = Status AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                    pumpOn = True
                End If
            End If
        Next

        ' Solenoid 1 is switched off only when no matching device reports its pump on.
        If Not pumpOn Then
            SolenoidSignal("sigSolenoid1", Signal.EnumSignal.OFF)
        End If

        Return pumpOn

    End Function

    ''' <summary>
    ''' Returns True while any calibrating or bump device without error and with no gas from this
    ''' cylinder still has its pump on. Solenoid 1 is switched off only when none is left.
    ''' </summary>
    Private Function AirPumpRemains(ByVal cylinderCnt As Integer) As Boolean
        Dim S As BaseDevice
        Dim pumpOn As Boolean = False
        ' Every cradle is scanned without stopping early. The result is True if at least one
        ' device qualifies.
        For Each Cradle As BaseCradle In g_Cradles
            S = Cradle.Device
            If Not S Is Nothing Then
                ' The criteria mirror the air branches in doCal. A device with a non-success err
                ' never holds the result True, even if its pump still reads on.
                If (S.Status = BaseDevice.EnumStatus.Calibration Or S.Status = BaseDevice.EnumStatus.Bump) AndAlso InStr(S.CylinderGasMap(cylinderCnt - 1), "1") = 0 And S.err = General.g_ERR_SUCCESS And S.BalvePomp.Read = SDM.Station.EnumStatusYesNo.Yes Then
                    pumpOn = True
                End If
            End If
        Next

        If Not pumpOn Then
            SolenoidSignal("sigSolenoid1", Signal.EnumSignal.OFF)
        End If

        Return pumpOn
    End Function

End Class
