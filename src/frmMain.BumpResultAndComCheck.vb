' Finishes automatic bump and calibration runs and watches for USB serial cradles being plugged in
' or removed. BumpResult goes through every cradle in g_Cradles. For each device it restores the
' status, sets the bump and calibration LEDs from the result, and queues result emails into one
' modMail batch that is sent once at the end. ComCheckStart keeps ComCheck running. ComCheck
' rescans the ports through GetCommPort about once a second and otherwise starts AutoProcessCheck
' when devices are waiting in a standby state. FlowCheck, lelvol, EnableCat and CatOnOff turn a
' device's readings and cylinder gas map into pass/fail results and device writes, and g_Cradles
' is the shared list that GetCommPort adds to and removes from.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Imports Microsoft.Win32
Imports System.Threading
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
   
#Region "Auto Process"

   
    ''' <summary>
    ''' forceCalibration adds a second, calibration-headed report and the CAL LED update. isAuto
    ''' makes each device go through CheckCalibrationDate. doneBump controls whether report text is
    ''' built and whether any mail is queued or sent.
    ''' </summary>
    Private Sub BumpResult(ByVal forceCalibration As Boolean, ByVal isAuto As Boolean, ByVal calDatePc As Date, ByVal doneBump As Boolean)
        Dim Ans As Integer
        Dim cnt As Integer = 0
        Dim comment As String = ""
        ' One mail object collects the results of every device in this pass, and cnt counts how
        ' many results were queued so Send runs only when there is something to send.
        Dim myMail As New modMail
        
       
        Try

            For Each csdm As BaseCradle In g_Cradles

                Dim sdm As BaseDevice = csdm.Device
                If Not sdm Is Nothing Then
                    ' A device counts as finished with bump if it is in Bump, or in Calibration
                    ' with BumpToCal set. Its status is reset from LastStatus before anything
                    ' else, so the Bump check further down only matches when LastStatus was itself
                    ' Bump.
                    If (sdm.Status = BaseDevice.EnumStatus.Bump) OrElse (sdm.BumpToCal And sdm.Status = BaseDevice.EnumStatus.Calibration) Then
                        sdm.Status = sdm.LastStatus

                        ' Without doneBump the comment text is not rebuilt, but every mail step
                        ' below is also gated on doneBump, so an old text is never mailed.
                        If doneBump Then
                            comment = SDMResultFormHead(sdm, calDatePc, "BUMP TEST")
                            comment = comment & SDMResultFormBump(sdm)
                        End If
                        If Not sdm.BumpIsFail Then
                            Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.GREEN, BaseCradle.EnumLEDPosition.BUMP)
                            ' Passing results are mailed only when SendOnlyFail is off, while the
                            ' failing branch below mails whenever SendEmail is on.
                            If doneBump AndAlso g_Setting.SendEmail AndAlso (Not g_Setting.SendOnlyFail) Then
                                myMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                myMail.addMailData("Result of " & sdm.SerialNumber.Read, comment)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, comment)
                                cnt += 1
                            End If

                        Else
                            Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.RED, BaseCradle.EnumLEDPosition.BUMP)
                            If doneBump AndAlso g_Setting.SendEmail Then
                                myMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                myMail.addMailData("Result of " & sdm.SerialNumber.Read, comment)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, comment)
                                cnt += 1
                            End If

                        End If
                        ' The calibration LED is chosen from LastStatus. Any LastStatus other than
                        ' CalibrationFail or CalibrationSuccess leaves the CAL LED and mail
                        ' unchanged.
                        If forceCalibration Then
                            If doneBump Then
                                comment = SDMResultFormHead(sdm, calDatePc, "CALIBRATION")
                                comment = comment & SDMResultFormBump(sdm)
                            End If
                            If sdm.LastStatus = BaseDevice.EnumStatus.CalibrationFail Then
                                Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.RED, BaseCradle.EnumLEDPosition.CAL)
                                If doneBump AndAlso g_Setting.SendEmail Then
                                    myMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                    myMail.addMailData("Result of " & sdm.SerialNumber.Read, comment)
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, comment)
                                    cnt += 1
                                End If

                            ElseIf sdm.LastStatus = BaseDevice.EnumStatus.CalibrationSuccess Then
                                Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.GREEN, BaseCradle.EnumLEDPosition.CAL)
                                If doneBump AndAlso g_Setting.SendEmail AndAlso (Not g_Setting.SendOnlyFail) Then
                                    myMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                    myMail.addMailData("Result of " & sdm.SerialNumber.Read, comment)
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, comment)

                                    cnt += 1
                                End If
                            End If


                        End If
                        ' This branch runs only when the restored status is still Bump. It moves
                        ' the device to Standby and shows orange at the bump position.
                        If sdm.Status = BaseDevice.EnumStatus.Bump Then
                            sdm.Status = BaseDevice.EnumStatus.Standby
                            Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.Bump)

                        End If

                    ElseIf (sdm.Status = BaseDevice.EnumStatus.BumpError) And (sdm.err <> 0) Then
                        ' This branch handles a BumpError device with a nonzero err. Error code -4
                        ' gives blinking green and any other nonzero code gives blinking red, and
                        ' the result is mailed whenever SendEmail is on, whatever SendOnlyFail
                        ' says.
                        If doneBump Then
                            comment = SDMResultFormHead(sdm, calDatePc, "BUMP TEST")
                            comment = comment & SDMResultFormBump(sdm)
                        End If
                        Select Case sdm.err
                            Case -4
                                Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_GREEN, BaseCradle.EnumLEDPosition.BUMP)
                            Case Else
                                Ans = sdm.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_RED, BaseCradle.EnumLEDPosition.BUMP)
                        End Select
                        If doneBump AndAlso g_Setting.SendEmail Then
                            myMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                            myMail.addMailData("Result of " & sdm.SerialNumber.Read, comment)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, comment)
                            cnt += 1
                        End If


                    End If
                    ' Every non-null device reaches this point whichever branch it took, so
                    ' polling is turned back on and the auto power-off deadline is moved forward.
                    ' For example, a WaitingTimeForAutoPowerOff of 300 sets it five minutes from
                    ' now.
                    sdm.Cradle.EnablePolling = True
                    If isAuto Then
                        CheckCalibrationDate(sdm, isAuto)
                    End If
                    sdm.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)

                End If
            Next
        Catch ex As Exception
            ' An exception stops the loop for the remaining cradles, but Finally still sends
            ' whatever mail was already queued.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            If doneBump AndAlso cnt > 0 Then myMail.Send()
            myMail = Nothing
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Returns True unless a low-flow condition is found. GX-Force compares analog channel 1 with
    ''' BaseFlowSingle minus 5, then minus 600. For example, with a base of 1000, a reading of 996
    ''' or 900 fails and 300 passes. GX-6100, 9000Series and EAGLE3 always pass, and any other model
    ''' compares the cradle's FlowVolume with FlowValueThreshold. errCount is used only in the log
    ''' text.
    ''' </summary>
    Private Function FlowCheck(ByVal dev As BaseDevice) As Boolean
        Dim errCount As Short
        FlowCheck = True
        errCount = dev.Cradle.CradleErrorCount
        If dev.Model = "GX-Force" Then
            ' Option Strict Off allows this implicit narrowing; it throws at run time if the
            ' device object is not a GXForce.
            Dim gx As GXForce = dev

            gx.ADValueRead()

            If (gx.BaseFlowSingle - 5) < Hex2Single(gx.ADValue.Read.Ch(1)) Then
                FlowCheck = False

                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Low Flow (" & Trim(dev.SerialNo) & ") [" & errCount & "] " & gx.BaseFlowSingle - 5 & " < " & Hex2Single(dev.ADValue.Read.Ch(1)))
            Else
                If (gx.BaseFlowSingle - 600) < Hex2Single(gx.ADValue.Read.Ch(1)) Then
                    FlowCheck = False

                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Low Flow (" & Trim(dev.SerialNo) & ") [" & errCount & "] " & gx.BaseFlowSingle - 600 & " > " & Hex2Single(dev.ADValue.Read.Ch(1)))
                End If
            End If

        ElseIf dev.Model = "GX-6100" Then
        ElseIf dev.Model = "9000Series" Then
        ElseIf dev.Model = "EAGLE3" Then
        Else
            If dev.Cradle.FlowVolume.Read < dev.Cradle.FlowValueThreshold.Read Then
                FlowCheck = False

                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Low Flow (" & Trim(dev.SerialNo) & ") [" & errCount & "] " & dev.Cradle.FlowVolume.Read & " < " & dev.Cradle.FlowValueThreshold.Read)
            End If
        End If
    End Function
    ''' <summary>
    ''' cylinderCnt is 1-based into CylinderGasMap. If character 1 is "1", it writes pattern 3, or 1
    ''' when FlammableNew is off, and adds 10 to gasF. Otherwise, if character 5 is "1", it writes
    ''' pattern 4 or 2 and adds 100. If neither is "1", gasF is reset to 1. Because gasF is ByRef it
    ''' adds up across calls, for example 0 → 10 → 110. The return value is the write result, or 0
    ''' when nothing was written or an exception was logged.
    ''' </summary>
    Private Function lelvol(ByRef dev As BaseDevice, ByVal cylinderCnt As Integer, ByRef gasF As Integer) As Integer
        lelvol = 0
        Try
            If Microsoft.VisualBasic.Mid(dev.CylinderGasMap(cylinderCnt - 1), 1, 1) = "1" Then
                If lelvol = 0 Then
                    If dev.FlammableNew Then
                        lelvol = dev.FlammablePatternWrite(3, 0)
                    Else
                        lelvol = dev.FlammablePatternWrite(1, 0)
                    End If
                End If

                gasF = gasF + 10
            Else
                If Microsoft.VisualBasic.Mid(dev.CylinderGasMap(cylinderCnt - 1), 5, 1) = "1" Then
                    If lelvol = 0 Then
                        If dev.FlammableNew Then
                            lelvol = dev.FlammablePatternWrite(4, 0)
                        Else
                            lelvol = dev.FlammablePatternWrite(2, 0)
                        End If
                    End If
                    gasF = gasF + 100
                Else
                    gasF = 1
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function
    ''' <summary>
    ''' Nothing happens when catOnOff is -100. ShowOn forces the value to 1. Otherwise the first
    ''' character of the cylinder's gas map decides between 1 and 0. Writing 1 stamps datetimeTmp
    ''' and sets booleanTmp; writing 0 only clears booleanTmp and leaves datetimeTmp as it was.
    ''' </summary>
    Private Sub EnableCat(ByVal ShowOn As Boolean, ByRef dev As BaseDevice, Optional ByVal cylinderCnt As Short = 1)
        If dev.catOnOff <> -100 Then

            If ShowOn = False Then
                If Microsoft.VisualBasic.Mid(dev.CylinderGasMap(cylinderCnt - 1), 1, 1) = "1" Then
                    dev.catOnOffWrite(1)
                    dev.datetimeTmp = Now
                    dev.booleanTmp = True
                Else
                    dev.catOnOffWrite(0)
                    dev.booleanTmp = False
                End If
            Else
                dev.catOnOffWrite(1)
                dev.datetimeTmp = Now
                dev.booleanTmp = True
            End If

        End If
    End Sub
    ''' <summary>
    ''' Unlike EnableCat, this looks at the individual sensors on the cylinder.
    ''' </summary>
    Private Sub CatOnOff(ByVal ShowOn As Boolean, ByRef dev As BaseDevice, Optional ByVal cylinderCnt As Short = 1)
        Dim Cylider As String
        Dim flage As Boolean = False
        Dim i As Integer
        Dim cnt(6) As Integer

        If dev.catOnOff <> -100 Then

            If ShowOn = False Then
                Cylider = dev.CylinderGasMap(cylinderCnt - 1)
                ' Sensors are scanned from index 4, and gas map character i+1 marks whether sensor
                ' i is on this cylinder. A marked sensor of type 6, or a type 4 sensor named CH4,
                ' IBU or HC with unit 0, sets flage, and flage turns the cat output off. If
                ' SensorCmdCount is 4 or less, the loop does not run and the output is turned on.
                For i = 4 To (dev.SensorCmdCount - 1)
                    If Microsoft.VisualBasic.Mid(Cylider, (i + 1), 1) = "1" Then
                        If dev.SensorType.Read.Type(i) = 6 Then
                            flage = True
                        ElseIf dev.SensorType.Read.Type(i) = 4 Then

                            If (dev.Name.Read.Data(i) = "CH4") Or (dev.Name.Read.Data(i) = "IBU") _
                        Or (dev.Name.Read.Data(i) = "HC") Then
                                If dev.Unit.Read.Data(i) = 0 Then
                                    flage = True
                                End If
                            End If
                        End If
                    End If
                Next


                If flage Then
                    dev.catOnOffWrite(0)
                    dev.booleanTmp = False
                Else
                    dev.catOnOffWrite(1)
                    dev.datetimeTmp = Now
                    dev.booleanTmp = True
                End If
            Else
                dev.catOnOffWrite(1)
                dev.datetimeTmp = Now
                dev.booleanTmp = True
            End If

        End If
    End Sub


    ''' <summary>
    ''' Enabling is refused with -1 while a frmConfig is among the owned forms; otherwise it calls
    ''' CommandEnable(0) and returns 0. Passing False does nothing except return 0.
    ''' </summary>
    Public Function PollingEnable(ByVal IsEnable As Boolean) As Integer
        If IsEnable Then
            For Each frm As Form In Me.OwnedForms
                If TypeOf frm Is frmConfig Then
                    Return -1
                End If
            Next

            CommandEnable(0)
        End If


        Return 0
    End Function

    ''' <summary>
    ''' Returns True as soon as any cradle's device has the given status. Cradles with no device are
    ''' skipped, and an empty list gives False.
    ''' </summary>
    Public Function checkStatus(ByVal sts As BaseDevice.EnumStatus) As Boolean
        Dim ret As Boolean = False
        Dim dev As BaseDevice
        For Each cSDM As BaseCradle In g_Cradles
            dev = cSDM.Device
            If Not dev Is Nothing Then
                If dev.Status = sts Then
                    ret = True
                    Exit For
                End If
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' ComCheck loops forever on its own, so this outer loop only comes round again after ComCheck
    ''' throws. Each exception is logged and followed by a 100 ms pause before restarting.
    ''' </summary>
    Private Sub ComCheckStart()
        While True
            Try
                ComCheck()
            Catch ue As UnauthorizedAccessException
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "UnauthorizedAccessException")
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, " " & "ComCheckStart" & " ")
            End Try
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(100)
        End While

    End Sub
    ''' <summary>
    ''' A 3-second delay comes before the first scan. Sec holds the time of the next port scan, and
    ''' while EnableComCheck is False the loop only sleeps.
    ''' </summary>
    Private Sub ComCheck()

        Dim Lvalue As String = Nothing
        Thread.Sleep(3000)
        Dim Sec As Date = Now
        While True
            If EnableComCheck Then
                If Now >= Sec Then
                    Try
                        Dim cradleCount As Short = g_Cradles.Count
                        ' GetCommPort returns False whenever it removes a cradle, so scanning
                        ' repeats every 10 ms until a pass removes nothing. The count taken before
                        ' the loop is then compared; for example, 3 cradles becoming 2 triggers
                        ' RefreshDeviceList.
                        Do Until GetCommPort()
                            System.Windows.Forms.Application.DoEvents()
                            Thread.Sleep(10)
                        Loop
                        ' The next scan is scheduled one second after the rescan loop settles;
                        ' between scans the Else branch below checks for auto processing.
                        Sec = Now.AddSeconds(1)
                        If cradleCount <> g_Cradles.Count Then
                            RefreshDeviceList()
                        End If
                    Catch ue As UnauthorizedAccessException
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "UnauthorizedAccessException")
                    Catch ex As Exception
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        ' No port is known here, so "?" is passed into the port position of the
                        ' formatted message.
                        Lvalue = "Message620"

                        Lvalue = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(Lvalue), "?", "", "")
                        WriteLogList(1, Lvalue)
                    End Try
                Else
                    Try
                        Dim flag As Boolean = False
                        Dim isBump As Boolean = False
                        Dim isCal As Boolean = False
                        ' flag records any device in a start, standby, stable, turn-on or
                        ' pre-calibration state. isBump and isCal record devices waiting for bump
                        ' or calibration.
                        For Each csdm As BaseCradle In g_Cradles
                            Dim StatusDevice As BaseDevice = csdm.Device
                            If Not StatusDevice Is Nothing Then

                                Select Case StatusDevice.Status
                                    Case BaseDevice.EnumStatus.CalibrationStart
                                        flag = True
                                    Case BaseDevice.EnumStatus.BumpStart
                                        flag = True
                                    Case BaseDevice.EnumStatus.Standby
                                        flag = True
                                    Case BaseDevice.EnumStatus.CalibrationStable
                                        flag = True
                                    Case BaseDevice.EnumStatus.CheckTurnOn
                                        flag = True
                                    Case BaseDevice.EnumStatus.PreCal
                                        flag = True
                                    Case BaseDevice.EnumStatus.BumpStandby
                                        isBump = True
                                    Case BaseDevice.EnumStatus.CalibrationStandby
                                        isCal = True
                                End Select

                            End If
                        Next
                        ' Auto processing needs at least one device in BumpStandby or
                        ' CalibrationStandby, no blocking device, and m_AutoProcessTime reached.
                        If (Not flag) AndAlso (isBump OrElse isCal) AndAlso (m_AutoProcessTime <= Now) Then
                            AutoProcessCheck(isBump, isCal)
                            ' After AutoProcessCheck returns, polling is turned back on for every
                            ' cradle.
                            For Each csdm As BaseCradle In g_Cradles
                                csdm.EnablePolling = True
                            Next
                        End If
                    Catch ex As Exception
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    Finally
                    End Try

                End If


            End If
            'ส่วนนี้เพื่อให้ระบบ รันLoopบ้าง
            Thread.Sleep(100)
        End While
    End Sub


    ''' <summary>
    ''' All cradles are first marked unconfirmed. WMI USB controller entries whose path contains the
    ''' fixed VID/PID text are then resolved to a port name through the registry. A known port
    ''' confirms its cradle, and an unknown port is probed with isSDM and added. Cradles still
    ''' unconfirmed at the end are removed. Returns False if any cradle was removed; if an exception
    ''' is caught, the value set so far is returned.
    ''' </summary>
    Private Function GetCommPort() As Boolean
        Dim strKey As String = ""
        Dim Index As Integer
        Dim Lvalue As String
        Dim i As Integer
        Dim classKey As String = ""
        Dim deviceID As String = ""
        Dim result As Boolean = True
        Try
            For Each csdm As BaseCradle In g_Cradles
                csdm.Confirm = False
            Next


            Using wmi = New Management.ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_USBControllerDevice")
            Using nodes As Management.ManagementObjectCollection = wmi.Get
            For Each node As Management.ManagementObject In nodes
                'we could also try getting the device description but hey, we just want the port name
                Dim commDevice As String = CType(node("Dependent"), String).ToUpper()

                Index = InStr(commDevice, "VID_10C4&PID_EA60")
                If Index <> 0 Then

                    ' The device ID is the text after the VID/PID marker, skipping one character
                    ' after it and dropping the final character of the path string; it then forms
                    ' the registry key that holds PortName.
                    deviceID = Mid(commDevice, Index + Len("VID_10C4&PID_EA60") + 1)
                    deviceID = Mid(deviceID, 1, Len(deviceID) - 1)
                    classKey = "SYSTEM\CurrentControlSet\Enum\USB\VID_10C4&PID_EA60\" & deviceID & "\Device Parameters"

                End If
                If Index <> 0 Then
                    Dim regKey As RegistryKey
                    regKey = Registry.LocalMachine.OpenSubKey(classKey)
                    Using regKey
                    If Not regKey Is Nothing Then
                        Dim ValueDevice() As String = regKey.GetValueNames


                        For i = 0 To ValueDevice.GetUpperBound(0)
                            If ValueDevice(i) = "PortName" Then
                                strKey = CType(regKey.GetValue(ValueDevice(i)), String)

                                ' A port that already has a cradle is only confirmed, so each new
                                ' device is probed and added just once.
                                Dim cradle As BaseCradle = g_Cradles.CradleByPort(strKey)
                                If cradle Is Nothing Then
                                    If InStr(commDevice, "VID_10C4&PID_EA60") Then


                                        addLog(strKey, strKey & " found")
                                        Dim model As String = isSDM(strKey)
                                        If Not model = "" Then

                                            ' A model containing "SDM-" becomes an SDMBASE and any
                                            ' other non-empty model becomes a GhostSDM. An empty
                                            ' model leaves the port unused; because it never
                                            ' enters g_Cradles, it is probed again on later scans.
                                            If (InStr(model, "SDM-") > 0) Then
                                                Dim sdm = New SDMBASE(strKey)
                                                sdm.deviceid = deviceID
                                                sdm.Confirm = True
                                                g_Cradles.Add(sdm)
                                                Lvalue = "Message625"
                                                Lvalue = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(Lvalue), sdm.CommPort, "", "")

                                                WriteLogList(1, Lvalue)

                                            ElseIf model <> "" Then
                                                Dim sdm = New GhostSDM(strKey, model)
                                                sdm.deviceid = deviceID
                                                sdm.Confirm = True
                                                g_Cradles.Add(sdm)
                                                Lvalue = "Message625"
                                                Lvalue = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(Lvalue), sdm.CommPort, "", "")

                                                WriteLogList(1, Lvalue)
                                            End If


                                        End If

                                    End If

                                Else
                                    cradle.Confirm = True
                                End If

                            End If
                        Next

                        regKey.Close()

                    End If
                    End Using

                End If

            Next
            End Using
            End Using
            ' The list is walked backwards so that RemoveByPort does not shift entries not yet
            ' visited. Polling is aborted before each removal.
            For i = g_Cradles.Count - 1 To 0 Step -1
                Dim cradle As BaseCradle = g_Cradles.Item(i)
                If Not cradle.Confirm Then
                    result = False
                    cradle.AbortPolling()
                    g_Cradles.RemoveByPort(cradle.CommPort)
                    Lvalue = "Message620"

                    Lvalue = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(Lvalue), cradle.CommPort, "", "")

                    WriteLogList(1, Lvalue)
                End If

            Next
        Catch ue As UnauthorizedAccessException
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Catch UnauthorizedAccessException")
        Catch te As ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

        End Try
        Return result

    End Function

End Class
