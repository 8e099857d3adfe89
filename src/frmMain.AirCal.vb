' Runs a timed purge-and-zero cycle over every cradle in g_Cradles, and holds the bump button
' handler and two status checks that decide whether a device may start an action. AirCal first
' turns all cradle valves off and works out a deadline. It then polls each cradle until that
' deadline, either checking flow and sampling density or reading flash and AD data, depending on
' CalFlag. When CalFlag is 0 it ends by writing a zero calibration to every eligible device and
' polling until each finishes or fails. Per-device results travel through BaseDevice fields such
' as err, ReadFlag, booleanTmp and the zero-result arrays, not through the return value.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports BRAVANIA
Imports BRAVANIA.BaseCommunication
Imports BRAVANIA.mdlEnum

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' CalFlag picks the work done in the wait loop: 0 checks flow on every active device and then
    ''' zero-calibrates; 1 checks flow only on devices whose cylinder gas map uses a gas; 2 or more
    ''' reads flash and AD data instead. Returns -2 only when a valve-off write fails, and 0
    ''' otherwise, even when individual devices were marked with an error.
    ''' </summary>
    Private Function AirCal(ByVal CalFlag As Short, ByVal OpenSec As Integer, ByVal isSHdry As Integer, ByVal calDatePc As DateTime, ByVal logOleDB As OleDbCon) As Integer
        Dim dev As BaseDevice = Nothing
        Dim errCode As Integer
        Dim ErrText As String
        Dim retVal As Integer = 0

        ExclusiveSolenoid("sigSolenoid1")

        ' isSHdry = 1 only changes the logged message here, but in the loops it also suppresses
        ' the gas-usage check and the zero calibration write.
        If isSHdry = 1 Then
            ErrText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message118"), "", "", "")
        Else
            ErrText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message086"), "", "", "")
        End If
        WriteLogList(EnumLogMode.DEBUG, ErrText)

        '*********************************************
        'Set All Cradle Solenoid Valve OFF
        '*********************************************

        For Each Cradle As BaseCradle In g_Cradles

            dev = Cradle.Device
            If Not dev Is Nothing Then
                ' A failed write on any cradle aborts at once with -2, so later cradles keep their
                ' valve state and no waiting or zeroing takes place.
                errCode = dev.Cradle.ElectromagneticValveControlWrite(0)
                If Not errCode = 0 Then
                    ErrText = g_ClsAppMessage.GetMessage("Message061")
                    WriteLogList(EnumLogMode.DEBUG, ErrText)
                    Return -2
                End If
                ' Clearing the counter here makes low-flow counting start fresh for this run; it
                ' is not reset after a good reading inside the loop.
                dev.Cradle.CradleErrorCount = 0

                Dim secondsLeft As Integer = 0
                ' For a device already in Calibration, retVal becomes the longest time left in a
                ' 40-second window from its StartTime. Example: started 15 s ago gives an end 25 s
                ' ahead, so secondsLeft = 25. Windows already past give negative values, which
                ' never beat the initial 0.
                If dev.Status = BaseDevice.EnumStatus.Calibration Then
                    Dim bumpStartTime As DateTime = dev.StartTime
                    Dim bumpEndTime As DateTime = bumpStartTime.AddSeconds(40)
                    Dim ts As TimeSpan = bumpEndTime.Subtract(Now)
                    secondsLeft = ts.TotalSeconds
                    If secondsLeft > retVal Then
                        retVal = secondsLeft
                    End If
                End If
            End If
        Next

        ' The deadline is fixed before stabirizeWait runs, so that wait uses up part of the
        ' polling window. Example: OpenSec = 60 and retVal = 25 give a loop that ends 85 s from
        ' now.
        Dim time2 As DateTime = Now.AddSeconds(OpenSec + retVal)

        If CalFlag < 2 Then
            stabirizeWait(g_Setting.FlowCheckStartTime)
        End If

        For Each Cradle As BaseCradle In g_Cradles
            dev = Cradle.Device
            If Not dev Is Nothing Then
                ' ReadFlag marks devices that get a single flash read in the CalFlag >= 2 branch;
                ' the flag is cleared after that read so it happens only once.
                If dev.Status = BaseDevice.EnumStatus.Calibration OrElse dev.BumpToCal Then
                    dev.ReadFlag = True
                Else
                    dev.ReadFlag = False
                End If
            End If
        Next


        ' Each pass sleeps 10 ms, plus 50 ms per sampled device (CalFlag < 2) or 100 ms per cradle
        ' (otherwise), so a pass can run past the deadline before the check is made again.
        While (Now < time2)
            If CalFlag < 2 Then

                '*********************************************
                'Value Flow Check On  (Flow = 0 Device Error )
                '*********************************************


                For Each Cradle As BaseCradle In g_Cradles
                    dev = Cradle.Device
                    If Not dev Is Nothing Then
                        Try
                            ' Devices already marked with an error, including those failed by this
                            ' loop, drop out of later passes.
                            If ((dev.Status = BaseDevice.EnumStatus.Calibration) Or (dev.Status = BaseDevice.EnumStatus.Bump)) And dev.err = 0 Then
                                Dim usedGas As Boolean = False
                                If isSHdry <> 1 Then
                                    ' usedGas turns True if any entry of the gas map, across the
                                    ' rows of dtbSolenoidAndGas, contains "1". With isSHdry = 1 it
                                    ' stays False, so CalFlag = 1 samples no device.
                                    For index As Integer = 0 To dtbSolenoidAndGas.Rows.Count - 1
                                        If InStr(dev.CylinderGasMap(index), "1") > 0 Then usedGas = True
                                    Next
                                End If
                                If CalFlag = 0 OrElse (CalFlag = 1 And usedGas = True) Then
                                    errCode = dev.Cradle.FlowVolumeRead()

                                    ' Low-flow readings add up over the whole run, not only in a
                                    ' row. Example: TimeOutB = 3 means the fourth failed check
                                    ' sets err to -4 and raises. The raise is caught below, which
                                    ' skips this device's density sampling for that pass.
                                    If Not FlowCheck(dev) Then
                                        Dim tmpError As Short = dev.Cradle.CradleErrorCount
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.WARNING, "Low Flow (" & Trim(dev.SerialNo) & ") [" & CStr(tmpError) & "] " & CStr(dev.Cradle.FlowVolume.Read) + " < " & CStr(dev.Cradle.FlowValueThreshold.Read))
                                        dev.Cradle.CradleErrorCount += 1

                                        If dev.Cradle.CradleErrorCount > g_Setting.TimeOutB Then
                                            ErrText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message050"), Trim(dev.SerialNo), "", "")
                                            WriteLogList(EnumLogMode.DEBUG, ErrText)
                                            dev.err = -4
                                            dev.Cradle.CradleErrorCount = 0
                                            Err.Raise(vbObjectError + 513, , ErrText)
                                        End If
                                    End If

                                    ' BeforeZero is overwritten on every pass, so after the loop
                                    ' it holds the last density reading taken before the zero
                                    ' calibration.
                                    dev.NowDensityValueRead()
                                    For i As Short = 0 To dev.SensorCount - 1
                                        dev.BeforeZero(i) = dev.NowDensityValue.Read.SensorValue(i)
                                    Next
                                    dev.Cradle.TemperHumidRead()

                                    System.Threading.Thread.Sleep(50)
                                End If
                            End If
                        Catch ex As System.Threading.ThreadAbortException
                            ' Abort is only left to unwind here; the runtime rethrows
                            ' ThreadAbortException at the end of the handler.
                            Exit Try
                        Catch ex As Exception
                            ' Errors raised with vbObjectError + 513 have already set dev.err and
                            ' logged their text, so only unexpected exceptions are turned into err
                            ' -9 with a location tag.
                            If Not Err.Number = vbObjectError + 513 Then
                                dev.err = -9
                                dev.ErrDescription = "6606:AirCal() " & ex.Message
                            End If
                        End Try
                    End If
                Next

            Else

                '*********************************************
                'Value Flow Check On  (Flow = 0 Device Error )
                '*********************************************
                For Each Cradle As BaseCradle In g_Cradles
                    dev = Cradle.Device
                    If Not dev Is Nothing Then
                        Try
                            If (dev.Status = BaseDevice.EnumStatus.Calibration) Or (dev.Status = BaseDevice.EnumStatus.Bump) Then
                                ' On the first pass for a flagged device, the logger pointer and
                                ' flash contents are read into
                                ' StartupDirectory\log\<serial>_<model>.DAT. On later passes, AD
                                ' values are read only when no flash-read thread exists or it has
                                ' finished, so the two reads never overlap.
                                If dev.ReadFlag AndAlso (dev.Status = BaseDevice.EnumStatus.Calibration OrElse dev.BumpToCal) Then
                                    Dim metaDataFlag As Boolean = True ' check Metadata
                                    If metaDataFlag = True Then
                                        errCode = dev.LoggerPointerRead()
                                        Dim flashFullFileName As String = StartupDirectory & "\log\" & ValideName(dev.SerialNo) & "_" & dev.Model & ".DAT"
                                        errCode = dev.threadFlashRead(flashFullFileName, dev.Cradle.SerialNumber.Read, calDatePc)
                                    End If
                                    dev.ReadFlag = False
                                ElseIf dev.threadFlashMemoryPartRead Is Nothing OrElse Not dev.threadFlashMemoryPartRead.IsAlive Then
                                    errCode = dev.ADValueRead()
                                End If
                            End If
                        Catch ex As Exception
                            If Not Err.Number = vbObjectError + 513 Then
                                dev.err = -9
                                dev.ErrDescription = "8334:AirCal() " & ex.Message
                            End If
                        End Try
                    End If
                    ' This sleep runs for every cradle, including empty ones, so each pass lasts
                    ' at least 100 ms per cradle.
                    System.Threading.Thread.Sleep(100)
                Next

            End If

            System.Threading.Thread.Sleep(10)
        End While

        ' Zero calibration happens only for CalFlag = 0, and only when isSHdry is not 1.
        If CalFlag = 0 Then
            Dim trycount As Integer = 0
            For Each Cradle As BaseCradle In g_Cradles
                dev = Cradle.Device
                If Not dev Is Nothing Then
                    Try
                        ' booleanTmp marks a device whose zero write succeeded and is still
                        ' waiting for a result; trycount counts these devices, and the polling
                        ' loop below runs until it drops to zero.
                        dev.booleanTmp = False
                        If (dev.Status = BaseDevice.EnumStatus.Calibration Or dev.Status = BaseDevice.EnumStatus.Bump) And dev.err = 0 Then
                            If isSHdry <> 1 Then

                                ErrText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message085"), Trim(dev.SerialNo), "", "")
                                WriteLogList(EnumLogMode.DEBUG, ErrText)

                                errCode = dev.ZeroCalibrationWrite
                                If Not errCode = 0 Then
                                    ErrText = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(EnumLogMode.DEBUG, ErrText)
                                    dev.err = BaseDevice.Errors.DeviceNotResponding
                                    Err.Raise(vbObjectError + 513, , ErrText)
                                End If

                                dev.booleanTmp2 = False
                                dev.booleanTmp = True
                                trycount += 1
                            End If
                        End If
                    Catch ex As System.Threading.ThreadAbortException
                    Catch ex As Exception
                        If Not Err.Number = vbObjectError + 513 Then
                            dev.err = -9
                            dev.ErrDescription = "6674:AirCal() " & ex.Message
                        End If
                    End Try
                End If
            Next

            ' timeOutCount is shared by all devices. Each in-progress poll adds one and sleeps 1
            ' s, so after about 61 such polls in total, whichever device is pending at that moment
            ' is failed with err -6.
            Dim timeOutCount As Integer = 0
            Do While trycount > 0
                For Each Cradle As BaseCradle In g_Cradles
                    dev = Cradle.Device
                    If Not dev Is Nothing Then
                        Try
                            If (dev.Status = BaseDevice.EnumStatus.Calibration Or dev.Status = BaseDevice.EnumStatus.Bump) And dev.err = 0 And dev.booleanTmp Then
                                errCode = dev.ZeroCalibrationCheck()
                                ' -5 is treated as "not finished yet": the device stays pending
                                ' and is polled again on the next sweep.
                                If Not errCode = -5 Then
                                    If Not errCode = 0 Then
                                        ErrText = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(EnumLogMode.DEBUG, ErrText)
                                        dev.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , ErrText)
                                    End If
                                    dev.NowDensityValueRead()

                                    ' The loop is 1-based, so arrays are indexed with i - 1.
                                    ' Sensors with an empty name are skipped. The first failing
                                    ' sensor raises, so later sensors on that device are not
                                    ' judged, and the catch still reduces trycount.
                                    For i As Integer = 1 To dev.SensorCount
                                        If Not dev.Sensor(i - 1) = "" Then
                                            With dev.ZeroCalibration
                                                If .Write.SensorIsOK(i - 1) = EnumOX.X Then
                                                    WriteLogList(EnumLogMode.WARNING, "Zero Calibration failed")
                                                    ErrText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message581"), Trim(dev.SerialNo), "", "")

                                                    If dev.Status = BaseDevice.EnumStatus.Bump Then
                                                        dev.BRAVANIADataBumpZero(i - 1) = EnumSuccessOrFail.FAIL
                                                    Else
                                                        dev.BRAVANIADataCalZero(i - 1) = EnumSuccessOrFail.FAIL
                                                    End If

                                                    ' Results are written to the bump arrays or the
                                                    ' calibration arrays depending on the device's
                                                    ' current status, while JudgeZero and AfterZero are
                                                    ' set in both cases.
                                                    dev.JudgeZero(i - 1) = EnumCalibrationResult.FAIL
                                                    dev.AfterZero(i - 1) = dev.NowDensityValue.Read.SensorValue(i - 1)

                                                    WriteLogList(EnumLogMode.DEBUG, ErrText)
                                                    dev.err = -6
                                                    Err.Raise(vbObjectError + 513, , ErrText)
                                                Else
                                                    dev.booleanTmp2 = True
                                                    If dev.Status = BaseDevice.EnumStatus.Bump Then
                                                        dev.BRAVANIADataBumpZero(i - 1) = EnumSuccessOrFail.SUCCESS
                                                    Else
                                                        dev.BRAVANIADataCalZero(i - 1) = EnumSuccessOrFail.SUCCESS
                                                    End If

                                                    ' A passing zero is marked Wait, not a final pass,
                                                    ' and booleanTmp2 records that at least one sensor
                                                    ' passed.
                                                    dev.JudgeZero(i - 1) = EnumCalibrationResult.Wait
                                                    dev.AfterZero(i - 1) = dev.NowDensityValue.Read.SensorValue(i - 1)

                                                End If
                                            End With
                                        End If
                                    Next

                                    ' Clearing booleanTmp and reducing trycount happen together,
                                    ' so each device is counted off exactly once on success; the
                                    ' catches below count it off on failure or abort.
                                    dev.booleanTmp = False
                                    trycount -= 1

                                Else
                                    If timeOutCount > 60 Then
                                        WriteLogList(EnumLogMode.WARNING, "Zero Calibration Timeout")
                                        ErrText = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(EnumLogMode.DEBUG, ErrText)
                                        dev.err = -6
                                        Err.Raise(vbObjectError + 513, , ErrText)
                                    End If
                                    timeOutCount += 1

                                    System.Threading.Thread.Sleep(1000)
                                End If
                            End If
                        Catch ex As System.Threading.ThreadAbortException
                            trycount -= 1
                        Catch ex As Exception
                            If Not Err.Number = vbObjectError + 513 Then
                                dev.err = -9
                                dev.ErrDescription = "6746:AirCal() " & ex.Message
                            End If
                            trycount -= 1
                        End Try
                    End If
                Next
            Loop
            Dim tryCount2 As Integer = 0
            Do Until tryCount2 <= 0
                For Each Cradle As BaseCradle In g_Cradles
                    dev = Cradle.Device
                    If Not dev Is Nothing Then
                        Try
                            System.Threading.Thread.Sleep(100)
                        Catch ex As System.Threading.ThreadAbortException
                            tryCount2 -= 1
                        Catch ex As Exception
                            If Not Err.Number = vbObjectError + 513 Then
                                dev.err = -9
                                dev.ErrDescription = "6790:AirCal() " & ex.Message
                            End If

                            tryCount2 -= 1
                        End Try
                    End If
                Next
            Loop
        End If

        ' Per-device outcomes are left in dev.err and the result arrays, so callers must inspect
        ' the devices, not this value.
        Return 0
    End Function

    ''' <summary>
    ''' Refuses to start a manual bump while this form owns any open child form. Exceptions from
    ''' ManualBump are logged with their stack trace and shown only as a generic message.
    ''' </summary>
    Private Sub btnBump_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBump.Click
        Try
            Dim ErrText As String
            Try

                'Checks for child forms
                If OwnedForms.GetUpperBound(0) >= 0 Then
                    ErrText = g_ClsAppMessage.GetMessage("Message040")
                    MessageBox.Show(ErrText, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Exit Sub
                End If

                ManualBump()


            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)

                ErrText = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(ErrText, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)

            End Try
        Finally
        End Try
    End Sub

    '켈리브 가능 조건

    Private Function canNewAction(ByVal dev As BaseDevice) As Boolean
        ' Blocks a new action only for devices in a communication, hardware, initial-setup, or
        ' zero/full calibration error status. A device that is busy calibrating or paused still
        ' returns True here.
        Select Case dev.Status
            Case BaseDevice.EnumStatus.CommunicationError, BaseDevice.EnumStatus.HardwareError, _
            BaseDevice.EnumStatus.InitialThreshold, BaseDevice.EnumStatus.InitialDensityValue, BaseDevice.EnumStatus.ZeroCalibrationError
                canNewAction = False
            Case BaseDevice.EnumStatus.FullCalibrationError
                canNewAction = False
            Case Else
                canNewAction = True
        End Select
    End Function
    ''' <summary>
    ''' Stricter than canNewAction: it also returns False while the device is busy (zero
    ''' calibration, calibration, DECON steps, gas test, pause, channel initialization) or after a
    ''' bump error. Only the statuses left over return True.
    ''' </summary>
    Private Function canAction(ByVal dev As BaseDevice) As Boolean
        Select Case dev.Status
            Case BaseDevice.EnumStatus.InitialDensityValue, _
                BaseDevice.EnumStatus.CommunicationError, BaseDevice.EnumStatus.HardwareError, BaseDevice.EnumStatus.InitialThreshold
                canAction = False
            Case BaseDevice.EnumStatus.ZeroCalibration, BaseDevice.EnumStatus.Calibration
                canAction = False
            Case BaseDevice.EnumStatus.CubeChannelInitialized
                canAction = False
            Case BaseDevice.EnumStatus.DECON_BaseLine, BaseDevice.EnumStatus.DECON_Bump, BaseDevice.EnumStatus.DECON_ZeroCalibration
                canAction = False
            Case BaseDevice.EnumStatus.ZeroCalibrationError, BaseDevice.EnumStatus.FullCalibrationError
                canAction = False
            Case BaseDevice.EnumStatus.Pause
                canAction = False
            Case BaseDevice.EnumStatus.GasTest, BaseDevice.EnumStatus.BumpError
                canAction = False
            Case Else
                canAction = True
        End Select
    End Function

End Class
