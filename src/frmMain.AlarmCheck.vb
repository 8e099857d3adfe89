' Runs an alarm check on every docked device that is waiting for one, then reports and mails the
' outcome. ExecuteAlarmCheck moves each waiting device from AlarmCheckStandby to AlarmCheck and
' stops its cradle polling. It then averages the cradle's analog readings after
' AlarmCheckStart("0,0,0") and again after AlarmCheckStart("1,1,0"), and compares the rises with
' the cradle's thresholds. Each device's two results go into m_AlarmCheckResults and the database.
' AlarmCheckResult then copies LastStatus back into Status and sets the ALARM LED. It builds a
' text report with SDMResultFormHead and SDMResultFormAlarmCheck, queues mail, and turns polling
' back on.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Imports System.Threading
Imports System.Collections.Generic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-device results as {Result1, Result2}, where 1 is pass, 0 is fail and -1 means no photo
    ''' sensors. The map is cleared at the start of each run and read by AlarmCheckResult, so a
    ''' report never shows a previous run's values.
    ''' </summary>
    Private m_AlarmCheckResults As New Dictionary(Of BaseDevice, Integer())

#Region "Operation Function-Alarm Check"
    ''' <summary>
    ''' Returns 0 on success or when no device was waiting, and -1 when a non-abort exception was
    ''' handled. calDatePc is the timestamp stored with every record and report.
    ''' </summary>
    Private Function ExecuteAlarmCheck(ByVal calDatePc As Date) As Integer
        Dim dev As BaseDevice
        Dim devCra As BaseCradle
        Dim rtnVal As Integer
        Dim Result, j As Integer
        Dim Result1, Result2 As Integer
        Dim dbCon As OleDbCon = Nothing
        Dim Msg As String
        Dim AlrmChIsCheckOK2 As Boolean = False
        Dim Data() As Double
        Dim DataF() As Double
        Dim DataCount, i As Integer
        Dim tmr As New DateTime
        Dim doneCheck As Boolean = False
        Dim isChkFail As Boolean = False
        Dim dtNow As Date = Now

        Dim IsTestCalBump As Boolean = (calDatePc = #12/31/1899#)  ' Test Cal at Bump Day
        ' The sentinel date is replaced by the run's start time, so records carry a real timestamp
        ' while IsTestCalBump still remembers the mode.
        If IsTestCalBump = True Then calDatePc = dtNow
        m_AlarmCheckResults.Clear()

        Try
            ' First pass over every docked device resets its per-run flags. Only devices in
            ' AlarmCheckStandby enter the check: their status changes, polling stops, LastStatus
            ' starts as AlarmCheck and the ALARM LED blinks orange. Every other device is
            ' deselected.
            For Each devCra In g_Cradles
                dev = devCra.Device
                If dev IsNot Nothing Then
                    dev.intTmp2 = -1
                    dev.err = 0
                    dev.Did = False
                    dev.BumpToCal = False
                    If dev.Status = BaseDevice.EnumStatus.AlarmCheckStandby Then
                        dev.Status = BaseDevice.EnumStatus.AlarmCheck
                        dev.Cradle.EnablePolling = False
                        Threading.Thread.Sleep(500)
                        dev.LastStatus = dev.Status
                        dev.AlarmCheckIsFail = False
                        rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.ALARM)

                        ' In test-cal-at-bump mode the BUMP and CAL LEDs are also switched off for
                        ' each device entering the check.
                        If IsTestCalBump Then
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.BUMP)
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.CAL)
                        End If

                        dev.IsSelected = True
                    Else
                        dev.IsSelected = False
                    End If
                End If
            Next

            RefreshDeviceListStatus()

            m_EnableAutoProcess = True

            Dim ActiveDevSN, DevSep As String
            ActiveDevSN = ""
            DevSep = ""
            ' The serial list is built only from devices now in AlarmCheck. An empty list means
            ' nothing was waiting, so the method returns 0 before opening the database or changing
            ' any report.
            For Each devCra In g_Cradles
                dev = devCra.Device
                If dev IsNot Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then
                        ActiveDevSN = ActiveDevSN & DevSep & dev.SerialNo
                        DevSep = ","
                    End If
                End If
            Next
            If ActiveDevSN = "" Then Return 0
            Msg = g_ClsAppMessage.GetMessage("Message649")
            WriteLogList(1, Msg)

            Try
                ' One connection is shared by every InsertAlarmCheck call in the loop. The Finally
                ' below closes it even when measurement throws.
                dbCon = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)
                Try

                    For Each devCra In g_Cradles
                        dev = devCra.Device
                        If dev IsNot Nothing Then
                            If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then
                                dev.Did = True
                                ' Baseline phase: after this call, the loop waits until DateDiff
                                ' reports more than one second. Application.DoEvents keeps the
                                ' form responsive during the wait.
                                dev.AlarmCheckStart("0,0,0")
                                tmr = Now
                                Do While DateDiff(DateInterval.Second, tmr, Now) <= 1
                                    Threading.Thread.Sleep(10)
                                    Application.DoEvents()
                                Loop
                                Dim TmpCount As Integer = 0
                                ' ReDim gives four zeroed slots. Slots 0 to 2 sum photo sensor i
                                ' from channel 10 - i (channels 10, 9, 8), and slot 3 sums channel
                                ' 6. The loop samples about every 50 ms. Its condition is true on
                                ' entry, so TmpCount is at least 1 before the divisions.
                                ReDim DataF(3)
                                tmr = Now
                                Do While DateDiff(DateInterval.Second, tmr, Now) <= 2
                                    devCra.ADValueRead()
                                    For i = 0 To devCra.PhotoSensorCount - 1
                                        DataF(i) = DataF(i) + Val(devCra.ADValue.Read.Ch(10 - i))
                                    Next i
                                    DataF(3) = DataF(3) + Val(devCra.ADValue.Read.Ch(6))
                                    TmpCount = TmpCount + 1
                                    System.Threading.Thread.Sleep(50)
                                    Application.DoEvents()
                                Loop
                                ' Each sum becomes a mean. For example, 40 samples summing 4800
                                ' give a baseline of 120.
                                DataF(0) = DataF(0) / TmpCount
                                DataF(1) = DataF(1) / TmpCount
                                DataF(2) = DataF(2) / TmpCount
                                DataF(3) = DataF(3) / TmpCount
                                ' Second phase after AlarmCheckStart("1,1,0"). It is sampled the
                                ' same way but for a window of more than four seconds, into Data
                                ' with DataCount as the divisor.
                                dev.AlarmCheckStart("1,1,0")
                                ReDim Data(3)
                                DataCount = 0
                                tmr = Now
                                Do While DateDiff(DateInterval.Second, tmr, Now) <= 4
                                    devCra.ADValueRead()
                                    For i = 0 To devCra.PhotoSensorCount - 1
                                        Data(i) = Data(i) + Val(devCra.ADValue.Read.Ch(10 - i))
                                    Next i
                                    Data(3) = Data(3) + Val(devCra.ADValue.Read.Ch(6))
                                    DataCount = DataCount + 1
                                    System.Threading.Thread.Sleep(50)
                                    Application.DoEvents()
                                Loop
                                Data(0) = Data(0) / DataCount
                                Data(1) = Data(1) / DataCount
                                Data(2) = Data(2) / DataCount
                                Data(3) = Data(3) / DataCount
                                ' TubeTest is always -1 here and is only passed through to
                                ' InsertAlarmCheck.
                                Dim TubeTest As Integer = -1

                                dev.AlarmCheckEnd()

                                ' doneCheck becomes true once any device finishes measuring. It
                                ' decides later whether reports, mail and ShowResult happen after
                                ' an abort.
                                doneCheck = True

                                ' With no photo sensors Result1 is -1 and the LED part cannot fail
                                ' the device. Otherwise every sensor's rise (on minus off) must
                                ' reach Data1. Example: an off reading of 120, an on reading of
                                ' 400 and a threshold of 250 give a rise of 280, which passes. The
                                ' first sensor short of the threshold sets 0, marks the device
                                ' failed and stops the loop.
                                If devCra.PhotoSensorCount = 0 Then
                                    Result1 = -1
                                Else
                                    For i = 0 To devCra.PhotoSensorCount - 1
                                        Debug.Print("LED OnAD(" & i & ")-OffAD(" & i & ") AlarmCheckThreshold.Data1 " & (Data(i) - DataF(i)) & " " & devCra.AlarmCheckThreshold.Data1)
                                        If Data(i) - DataF(i) >= devCra.AlarmCheckThreshold.Data1 Then
                                            Result1 = 1
                                        Else
                                            Result1 = 0
                                            dev.AlarmCheckIsFail = True
                                            Exit For
                                        End If
                                    Next i
                                End If
                                Debug.Print("LED OnAD(3)-OffAD(3) AlarmCheckThreshold.Data2 " & (Data(3) - DataF(3)) & " " & devCra.AlarmCheckThreshold.Data2)
                                ' Channel 6 is judged alone against Data2. A shortfall marks the
                                ' device failed even if the photo sensors passed.
                                If Data(3) - DataF(3) >= devCra.AlarmCheckThreshold.Data2 Then
                                    Result2 = 1
                                Else
                                    Result2 = 0
                                    dev.AlarmCheckIsFail = True
                                End If

                                ' Results are stored per device because Result1 and Result2 are
                                ' reused by the next device in the loop.
                                m_AlarmCheckResults(dev) = New Integer() {Result1, Result2}
                                dev.setHeaderBuffer()
                                ' setHeaderBuffer is called before the insert. The record is keyed
                                ' by the cradle serial and calDatePc.
                                dev.InsertAlarmCheck(dbCon, dev.Cradle.SerialNumber.Read, calDatePc, Result1, Result2, TubeTest)

                                ' LastStatus only stages the outcome; AlarmCheckResult copies it
                                ' into Status later.
                                If Not dev.AlarmCheckIsFail Then
                                    dev.LastStatus = BaseDevice.EnumStatus.AlarmCheckSuccess
                                Else
                                    dev.LastStatus = BaseDevice.EnumStatus.AlarmCheckFail
                                End If
                            End If
                        End If
                    Next

                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    Msg = g_ClsAppMessage.GetMessage("Message093")
                    WriteLogList(1, Msg)
                    ' Re-enables the form's commands before the devices are ended and the
                    ' exception is raised again.
                    CommandEnable(True)

                    ' The exception (a thread abort too) is raised again after these devices are
                    ' ended, so the outer handler still runs and reports results.
                    For Each devCra In g_Cradles
                        dev = devCra.Device
                        If dev IsNot Nothing Then
                            If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then
                                dev.AlarmCheckEnd()
                            End If
                        End If
                    Next
                    Throw
                End Try
            Finally
                If dbCon IsNot Nothing Then
                    dbCon.Disconnect()
                    dbCon = Nothing
                End If
            End Try
            ' Result1 and Result2 are overwritten for each device, so the values passed here are
            ' those of the last device checked; each device's own results are kept in m_AlarmCheckResults.
            AlarmCheckResult(calDatePc, Result1, Result2, doneCheck)
            ShowResult(2)

            Msg = g_ClsAppMessage.GetMessage("Message650")
            WriteLogList(1, Msg)

        Catch ex As Threading.ThreadAbortException
            ' For a thread abort the run is logged and devices are still restored through
            ' AlarmCheckResult. ShowResult runs only if some device completed measuring. The
            ' runtime raises the abort again when this handler ends.
            Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String193"), "", "")
            WriteLogList(1, Msg)
            AlarmCheckResult(calDatePc, Result1, Result2, doneCheck)
            If doneCheck Then ShowResult(2)

        Catch ex As Exception
            ' The log entry is skipped for one particular error number; the device cleanup below
            ' runs for every exception that reaches here.
            If Err.Number <> -2147220991 Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                Msg = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, Msg)
            End If

            ' Each device still in AlarmCheck without an error code gets err -9 and a description.
            ' If at least one did, a process error log is written through a fresh connection,
            ' separate from the one already closed.
            Dim CalErr As Boolean = False
            For Each devCra In g_Cradles
                dev = devCra.Device
                If dev IsNot Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then
                        If dev.err = 0 Then
                            dev.err = -9
                            dev.ErrDescription = "14807:ExecuteAlarmCheck() ?"
                            CalErr = True
                        End If

                    End If
                End If
            Next
            If CalErr = True Then
                dbCon = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)
                rtnVal = setProcErrorLog(dtNow, BaseDevice.EnumStatus.AlarmCheck, dbCon, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)
                dbCon.Disconnect()
                dbCon = Nothing
            End If

            ' Every docked device has err reset and polling re-enabled. Only devices in
            ' AlarmCheckError with a nonzero err get a new auto-power-off time, and that is
            ' checked before err is cleared.
            For Each devCra In g_Cradles
                dev = devCra.Device
                If dev IsNot Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.AlarmCheckError And dev.err <> 0 Then
                        dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    End If
                    dev.err = 0
                    dev.Cradle.EnablePolling = True
                End If
            Next
            ShowResult(2)
            Msg = g_ClsAppMessage.GetMessage("Message091")
            WriteLogList(1, Msg)
            Return -1
        End Try
        Return 0

    End Function

#End Region

#Region "Alarm Check Result"
    'Result Form After alarm Check
    Private Sub AlarmCheckResult(ByVal calDatePc As Date, ByVal LEDResult As Integer, ByVal BuzzerResult As Integer, ByVal doneCheck As Boolean)
        ' For each device still in AlarmCheck, Status is first restored from LastStatus and the
        ' ALARM LED shows green for pass or red for fail. When doneCheck is set, a report is built
        ' and queued as one mail item. Passing devices are mailed only when SendOnlyFail is off;
        ' failing devices are mailed whenever SendEmail is on. All queued items go out in one
        ' ED.Send in Finally.
        Dim dev As BaseDevice
        Dim devCra As BaseCradle
        Dim ED As modMail = New modMail
        Dim rtnVal, mailCount As Integer

        mailCount = 0

        Dim SDMResult As String = ""

        Try
            For Each devCra In g_Cradles
                dev = devCra.Device
                If dev IsNot Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then

                        ' Status changes here, before the branches. The test further down only
                        ' matches a device whose LastStatus was still AlarmCheck, meaning its
                        ' measurement never reached the pass/fail step.
                        dev.Status = dev.LastStatus

                        If doneCheck Then
                            SDMResult = SDMResultFormHead(dev, calDatePc, "ALARM CHECK")
                            Dim devResult() As Integer = Nothing
                            ' The method arguments are only a fallback. They hold the last
                            ' measured device's values, so a device missing from the map is
                            ' reported with those.
                            If m_AlarmCheckResults.TryGetValue(dev, devResult) Then
                                SDMResult &= SDMResultFormAlarmCheck(devResult(0), devResult(1))
                            Else
                                SDMResult &= SDMResultFormAlarmCheck(LEDResult, BuzzerResult)
                            End If
                        End If

                        If Not dev.AlarmCheckIsFail Then
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.GREEN, BaseCradle.EnumLEDPosition.ALARM)
                            'Send Mail
                            If doneCheck AndAlso g_Setting.SendEmail AndAlso Not g_Setting.SendOnlyFail Then
                                ' Init runs again for each queued item with the same settings. The
                                ' server address is passed twice, once with spaces removed and
                                ' once as stored.
                                ED.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                ED.addMailData("Result of " & dev.SerialNumber.Read, SDMResult)

                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, SDMResult)
                                mailCount += 1
                            End If
                        Else
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.RED, BaseCradle.EnumLEDPosition.ALARM)
                            'If check result is not OK, send Mail regardless of SendOnlyFail flag
                            If doneCheck AndAlso g_Setting.SendEmail Then
                                ED.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                ED.addMailData("Result of " & dev.SerialNumber.Read, SDMResult)

                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, SDMResult)
                                mailCount += 1
                            End If
                        End If

                        ' Example: the device list ends while a device's LastStatus is still
                        ' AlarmCheck, so it returns to Standby with a steady orange ALARM LED.
                        If dev.Status = BaseDevice.EnumStatus.AlarmCheck Then
                            dev.Status = BaseDevice.EnumStatus.Standby
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.ALARM)
                        End If
                    Else
                        ' Devices not in AlarmCheck get a report only if they are in
                        ' AlarmCheckError with an error code. The report passes -2 for both
                        ' results, so both print FAIL. The LED blinks red and mail ignores
                        ' SendOnlyFail.
                        If dev.Status = BaseDevice.EnumStatus.AlarmCheckError And dev.err <> 0 Then
                            rtnVal = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_RED, BaseCradle.EnumLEDPosition.ALARM)

                            If doneCheck Then
                                SDMResult = SDMResultFormHead(dev, calDatePc, "ALARM CHECK")
                                SDMResult &= SDMResultFormAlarmCheck(-2, -2)

                                ' If check result is error, send Mail regardless of SendOnlyFail flag
                                If g_Setting.SendEmail Then
                                    ED.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                    ED.addMailData("Result of " & dev.SerialNumber.Read, SDMResult)

                                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, SDMResult)
                                    mailCount += 1
                                End If
                            End If
                        End If
                    End If

                    ' Runs for every docked device, checked or not: polling resumes and the
                    ' auto-power-off countdown restarts.
                    dev.Cradle.EnablePolling = True

                    dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                End If
            Next

            ' Leaving early still runs Finally, so queued mail is sent on both the normal and the
            ' exception path.
            Exit Sub

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

        Finally
            ' Sending waits until every device is processed, so one failing device cannot block
            ' mail already queued for others.
            If mailCount > 0 AndAlso doneCheck Then ED.Send()
            ED = Nothing
        End Try
    End Sub

    Private Sub mniSDMOpen_Click(sender As System.Object, e As System.EventArgs) Handles mniSDMOpen.Click
        Try
            ' Errors opening the form are logged with their stack trace and shown to the user as a
            ' generic message box.
            ShowSDMForm()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim m As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(m, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'Print result in cal datapattern string
    Private Function SDMResultFormHead(ByRef dev As BaseDevice, ByVal calDatePc As Date, Item As String) As String
        ' Builds the report header as label, tab, value lines. PadRight pads short values but
        ' never truncates long ones. Right(Item, 11) keeps the last 11 characters, so "ALARM
        ' CHECK" passes through unchanged. The date and time are written as year/month/day and
        ' 24-hour time in two tab-separated fields.
        Dim SDMResult As String = ""
        SDMResult &= "Model        :" & vbTab & dev.Model.PadRight(9) & vbNewLine
        SDMResult &= "Serial No    :" & vbTab & dev.SerialNumber.Read.PadRight(20) & vbNewLine
        SDMResult &= "Station ID   :" & vbTab & dev.Station.PadRight(16) & vbNewLine
        SDMResult &= "User ID      :" & vbTab & dev.User.PadRight(16) & vbNewLine
        SDMResult &= "SDM Model    :" & vbTab & dev.Cradle.Model.PadRight(9) & vbNewLine
        SDMResult &= "SDM Serial No:" & vbTab & dev.Cradle.SerialNumber.Read.PadRight(20) & vbNewLine
        SDMResult &= "Date Time    :" & vbTab & Format(calDatePc, "yyyy/MM/dd") & vbTab & Format(calDatePc, "HH:mm:ss") & vbNewLine
        SDMResult &= "Item         :" & vbTab & Strings.Right(Item, 11) & vbNewLine
        Return SDMResult
    End Function

    ''' <summary>
    ''' Only a value of exactly 1 prints PASS; 0, -1 and -2 all print FAIL. For example, led = 1 and
    ''' buzzer = 0 give a PASS column under LED and a FAIL column under BUZZER.
    ''' </summary>
    Private Function SDMResultFormAlarmCheck(ByVal led As Integer, ByVal buzzer As Integer) As String
        Dim SDMResult As String = ""
        SDMResult &= "Test Type    :" & vbTab & "LED".PadRight(9) & vbTab & "BUZZER".PadRight(9) & vbNewLine
        SDMResult &= "Pass/Fail?   :" & vbTab & IIf(led = 1, "PASS", "FAIL").PadRight(4) & vbTab & IIf(buzzer = 1, "PASS", "FAIL").PadRight(4) & vbNewLine
        Return SDMResult
    End Function

#End Region


End Class
