' Drives one GHOST-SDM cradle over a serial port at 921600 baud with even parity, and tracks the
' single instrument docked in it. The constructor builds a device object for the model it is given
' and starts a background thread running Polling, which loops until an exception escapes it.
' Polling switches between two modes on the EnablePolling flag. While the flag is True, it
' regularly confirms that the USB serial port still exists and then calls CradleCheck. While it is
' False, it carries out the action the device Status asks for, then sets the flag back to True.
' All cradle traffic goes through MakeCmdStrAndSendCmdStr, which frames, checksums, checks and
' retries each command.
Option Explicit On
Imports DockingE2.General

Public Class GhostSDM
    Inherits BaseCradle
    ''' <summary>
    ''' Serial settings handed to the BaseCradle constructor; as constants, every instance uses the
    ''' same ones.
    ''' </summary>
    Protected Const m_BaudRate As Integer = 921600
    Protected Const m_Parity As String = "EVEN"

    ''' <summary>
    ''' pt is the port name and device is the model string that selects the instrument class. A
    ''' string that matches none of the four names, is04 or isGW3 leaves Device unset, and
    ''' CradleCheck then asks the cradle for the model instead.
    ''' </summary>
    Public Sub New(ByVal pt As String, device As String)
        MyBase.New(pt, m_BaudRate, m_Parity)
        m_Model = "GHOST-SDM"
        m_SolenoidCount = 0 'SOLENOIDコマンドは存在する(パラメータ系)
        mdlCalibrationStation.g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "★Ghost " & pt & " Connect")
        ' The status code is discarded, so a cradle that does not answer is still built and
        ' polled. The model this stores in DeviceConnectionConfirm.Read is not used here; the
        ' device argument decides the class.
        DeviceConnectionConfirmRead()
        m_CradlesCreated += 1
        ' m_Address is the negative of the incremented m_CradlesCreated. A count of 0 before this gives
        ' address -1 and a thread named "Polling-1".
        m_Address = m_CradlesCreated * (-1)
        ' SerialNumberRead does nothing in this class, so this placeholder is what
        ' SerialNumber.Read holds, for example in the Message573 text CradleCheck builds when the
        ' cradle query fails.
        m_SerialNumber.Read = "-"
        System.Diagnostics.Debug.Print(m_Address)

        Dim _device As BaseDevice = Nothing
        Select Case device
            Case "GX-6100" : _device = New GX6100
            Case "9000Series" : _device = New NineK
            Case "EAGLE3" : _device = New EAGLE3
            Case "GX-Force" : _device = New GXForce
            Case Else
                If mdlCalibrationStation.is04(device) = True Then
                    _device = New Welretro(device)
                ElseIf mdlCalibrationStation.isGW3(device) = True Then
                    ' GW3 gets an empty string, not the model name, so the GW-3 subtype found by
                    ' DeviceConnectionConfirmRead is not passed on here.
                    _device = New GW3("")
                End If
        End Select

        If Not _device Is Nothing Then
            Me.Device = _device
        End If

        ' Must be True before the thread starts, or the first pass of Polling would take the
        ' Status-driven branch instead of running CradleCheck.
        EnablePolling = True
        m_PollingThread = New System.Threading.Thread(AddressOf Polling)
        ' As a background thread, it does not keep the process alive once the foreground threads
        ' end.
        m_PollingThread.IsBackground = True
        m_PollingThread.Name = "Polling" & m_Address
        m_PollingThread.Start()

    End Sub

    ''' <summary>
    ''' Checks a reply laid out as STX … ETX, two checksum characters and one terminator. InStr
    ''' gives a 1-based position that is used as the Substring length, so the summed part runs
    ''' through ETX inclusive. The received sum is the two characters just before the last one. For
    ''' STX 0001RC,R,X ETX ab EOT, the first 12 characters are summed and compared with "ab".
    ''' </summary>
    Private Function CheckSum(cmdStr As String) As Boolean
        Dim tmpStr As String
        Dim receivedSum As String
        Dim calculatedSum As String

        tmpStr = cmdStr.Substring(0, InStr(cmdStr, ChrW(3)))
        receivedSum = cmdStr.Substring(cmdStr.Length - 3, 2)
        calculatedSum = CalculateSum(tmpStr)

        If calculatedSum = receivedSum Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a frame of STX, address "00", chnl, cmd, comma, subcmd, comma, data and ETX, then the
    ''' two-character CalculateSum of all of that, then endStr. It sends the frame up to
    ''' g_Setting.MaxRetry times, and retStr receives the raw reply of the last attempt. Returns
    ''' STB_OK, -1 timeout, -2 checksum, -3 NAK, -4 header mismatch, -5 CAN, or another code passed
    ''' up by SendCommand. The fixed offsets below (an 8-character header and data at index 10)
    ''' assume a two-character cmd and a one-character subcmd, as in RC,R and U2,R.
    ''' </summary>
    Private Function MakeCmdStrAndSendCmdStr(cmd As String, subcmd As String, data As String, endStr As String, ByRef retStr As String, Optional chnl As String = "01") As Integer
        Dim address = "00"
        Dim sendCmdStr As String
        Dim reTryCount As Integer
        Dim errStr As String
        Dim stbint As Integer

        ' For RC,R on channel 01 with no data, this gives STX 0001RC,R, ETX before the sum is
        ' appended.
        sendCmdStr = ChrW(2) & address & chnl & cmd & "," & subcmd & "," & data & ChrW(3)
        sendCmdStr &= CalculateSum(sendCmdStr) & endStr


        ' If MaxRetry is below 1, nothing is sent and stbint keeps its default 0.
        For reTryCount = 1 To g_Setting.MaxRetry

            If reTryCount > 1 Then
                If Me.m_EnablePrepare = False Then
                    g_MainForm.WriteLogList(2, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & reTryCount & ") ]")
                End If
            End If

            'detect the number of active communications
            If Me.m_EnablePrepare = False Then g_MainForm.SetPortSignal = True

            retStr = ""
            stbint = SendCommand(sendCmdStr, retStr)


            If Me.m_EnablePrepare = False Then g_MainForm.SetPortSignal = False

            ' A timeout gets its own RELEASE log line on each attempt, in addition to the ERR line
            ' written below.
            If stbint = -1 Then
                errStr = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, errStr)
            End If

            If stbint = STB_OK Then
                ' The header checks run in order, and each is skipped once an earlier one has
                ' failed: at least 10 characters, STX first, then the first 8 characters (STX,
                ' address, channel, cmd and its comma) equal to those sent. Checking the length
                ' first keeps Substring(0, 8) within the reply.
                If retStr.Length < 10 Then
                    stbint = -4
                End If

                If stbint = STB_OK AndAlso retStr.Substring(0, 1) <> ChrW(2) Then
                    stbint = -4
                End If

                If stbint = STB_OK AndAlso retStr.Substring(0, 8) <> sendCmdStr.Substring(0, 8) Then
                    stbint = -4
                End If

            End If

            If stbint = STB_OK Then
                ' The checksum is tested only on a reply whose header already matched.
                If CheckSum(retStr) = False Then
                    stbint = -2
                End If
            End If

            If stbint = STB_OK Then
                ' Index 10 is the first character after STX, address, channel, cmd, comma, subcmd
                ' and comma, which is the data field. A NAK there becomes -3, except for a frame
                ' whose characters 5 to 8 are "PC,E"; that frame accepts a NAK as STB_OK.
                If retStr.Substring(10, 1) = ChrW(&H15) Then 'NAK
                    If sendCmdStr.Substring(5, 4) <> "PC,E" Then
                        stbint = -3
                    End If
                End If
                ' CAN is tested on the same character as NAK, so only one of the two can apply; -5
                ' ends the retries and is returned like success.
                If retStr.Substring(10, 1) = ChrW(&H1A) Then 'CAN
                    stbint = -5
                End If
            End If

            ' Every retried attempt is logged even when it succeeds, so a line showing (2)
            ' followed by the STB_OK value marks a command that recovered.
            If reTryCount > 1 Or stbint <> STB_OK Then
                If Me.m_EnablePrepare = False Then
                    g_MainForm.WriteLogList(2, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & reTryCount & ") -> " & stbint & " ]")
                End If
                g_AppLog.WriteLine(AppLog.EnumLogMode.ERR, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & reTryCount & ") -> " & stbint & " ]")
            End If

            ' Only STB_OK and CAN end the loop early; every other code, including NAK -3, uses up
            ' another attempt.
            If stbint = STB_OK Or stbint = -5 Then
                Return stbint
            End If

            ' Chooses the frame for the next attempt. A code below STB_OK that is not -1, -3 or
            ' -4, such as checksum error -2, puts the NAK byte in place of the data. A timeout,
            ' NAK or header error resends the original data. The frame is rebuilt in both cases,
            ' so a NAK frame from the previous attempt does not carry over.
            If (stbint < STB_OK AndAlso stbint <> -1) And stbint <> -3 And stbint <> -4 Then
                'NAKの場合もやりバグれる
                sendCmdStr = ChrW(2) & address & chnl & cmd & "," & subcmd & "," & ChrW(&H15) & ChrW(3)
                sendCmdStr &= CalculateSum(sendCmdStr) & endStr
            Else
                sendCmdStr = ChrW(2) & address & chnl & cmd & "," & subcmd & "," & data & ChrW(3)
                sendCmdStr &= CalculateSum(sendCmdStr) & endStr
            End If
        Next

        ' Only the code of the final attempt is reported; any code outside -1 to -4 is logged as
        ' COM error.
        errStr = "Command " & cmd & " "
        Select Case stbint
            Case -1
                errStr &= "Timeout error"
            Case -2
                errStr &= "Check sum error"
            Case -3
                errStr &= "Response error"
            Case -4
                errStr &= "Header error"
            Case Else
                errStr &= "COM error"
        End Select
        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, errStr)

        Return stbint

    End Function

    ''' <summary>
    ''' Thread body started by the constructor, looping every 100 ms. The outer Catch logs any
    ''' exception that reaches it, and the thread then ends. Exceptions inside the four action
    ''' branches are caught there and do not end the thread. Each action branch's Finally sets
    ''' EnablePolling back to True, so the next turn of the loop returns to regular checking.
    ''' </summary>
    Friend Sub Polling()
        Dim ret As Integer
        Dim msg As String

        Try
            Dim DateTimePollingStart As DateTime

            ' Starting at Now makes the first check run on the first pass. Later checks are timed
            ' from when the previous one finished, not from when it started. With an interval of 5
            ' and a CradleCheck that takes 2 seconds, checks start about 7 seconds apart.
            DateTimePollingStart = Now
            While (1)
                If Me.EnablePolling = True Then
                    If Now >= DateTimePollingStart Then
                        ' A missing port skips CradleCheck but still pushes the next check out by
                        ' a full interval.
                        If ConfirmCommPort() Then CradleCheck()
                        DateTimePollingStart = Now.AddSeconds(g_Setting.InquiryInterval)
                    End If
                Else
                    ' The action branches need a device. With Device set to Nothing and polling
                    ' off, the loop only sleeps.
                    If Me.Device Is Nothing = False Then
                        If Me.Device.Status = BaseDevice.EnumStatus.Download Then

                            Try
                                g_MainForm.RefreshDeviceList()
                                ' Exceptions from the download are logged, the status returns
                                ' to Standby and EnablePolling is restored.
                                Me.Device.DownloadLogs()
                            Catch ex As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                If Not Me.Device Is Nothing Then Me.Device.Status = BaseDevice.EnumStatus.Standby
                            Finally
                                Me.EnablePolling = True
                            End Try
                        ElseIf Me.Device.Status = BaseDevice.EnumStatus.GoOff Then

                            Try
                                ' Only a result of 0 removes the device from g_Cradles and clears
                                ' Device. On a failure, Device keeps its GoOff status, and this
                                ' branch runs again whenever polling is next switched off. A
                                ' success also makes the next CradleCheck wait a full interval.
                                ret = Me.Device.PowerOffWrite()

                                If ret <> 0 Then
                                    msg = g_ClsAppMessage.GetMessage("Message061")
                                    g_MainForm.WriteLogList(1, msg)
                                Else
                                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message589"), Trim(Me.Device.SerialNo))
                                    g_MainForm.WriteLogList(1, msg)
                                    g_Cradles.RemoveDeviceByID(Me.Device.ID)
                                    Me.Device = Nothing
                                    DateTimePollingStart = Now.AddSeconds(g_Setting.InquiryInterval)
                                    g_MainForm.RefreshDeviceList()
                                End If
                            Catch ex As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                            Finally
                                Me.EnablePolling = True
                            End Try

                        ElseIf Me.Device.Status = BaseDevice.EnumStatus.Reload Then

                            Try
                                msg = g_ClsAppMessage.GetMessage("Message684") 'Loading Setting.
                                g_MainForm.WriteLogList(1, msg)
                                g_MainForm.RefreshDeviceListStatus()
                                ' Status goes back to Standby whether the parameter read failed or
                                ' not; only a success delays the next check by an interval.
                                ret = Me.Device.getAllParameter()
                                If ret <> 0 Then
                                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Me.Device.SerialNo)
                                    g_MainForm.WriteLogList(1, msg)
                                Else
                                    DateTimePollingStart = Now.AddSeconds(g_Setting.InquiryInterval)
                                    g_MainForm.RefreshDeviceList()
                                End If
                                Me.Device.Status = BaseDevice.EnumStatus.Standby
                                g_MainForm.RefreshDeviceListStatus()
                            Catch ex As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                            Finally
                                Me.EnablePolling = True
                            End Try
                        ElseIf Me.Device.Status = BaseDevice.EnumStatus.ClearLogs Then

                            Try
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), Trim(Me.Device.SerialNo))
                                g_MainForm.WriteLogList(1, msg)
                                ret = Me.Device.DataLogClearExec()
                                If ret <> 0 Then
                                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), Trim(Me.Device.SerialNo)) 'Command failed. Serial number = [xxxxx]
                                    g_MainForm.WriteLogList(1, msg)
                                    Me.Device.Status = BaseDevice.EnumStatus.Standby
                                End If
                                ' Checks once a second for up to one minute. The wait ends when
                                ' CheckComplete reports XC done or Status leaves ClearLogs. A
                                ' failed clear has already set Standby above, so it makes one
                                ' pass only; a clear not reported done within the minute is set
                                ' back to Standby the same way.
                                Dim deadline As Date = Now.AddMinutes(1)
                                While 1
                                    If Me.Device.CheckComplete("XC") = True Then
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), Trim(Me.Device.SerialNo))
                                        g_MainForm.WriteLogList(1, msg)
                                        ' A completed clear restarts the auto power-off countdown,
                                        ' setting it WaitingTimeForAutoPowerOff seconds from now.
                                        Me.Device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                                        Me.Device.Status = BaseDevice.EnumStatus.Standby
                                        g_MainForm.RefreshDeviceListStatus()
                                    End If
                                    If Now > deadline Then Me.Device.Status = BaseDevice.EnumStatus.Standby
                                    If Me.Device.Status <> BaseDevice.EnumStatus.ClearLogs Then Exit While
                                    Threading.Thread.Sleep(1000)
                                End While
                            Catch ex As Exception
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                If Not Me.Device Is Nothing Then Me.Device.Status = BaseDevice.EnumStatus.Standby
                            Finally
                                Me.EnablePolling = True
                            End Try
                        ElseIf Me.EnablePrepare = True AndAlso (Me.Device.Status = BaseDevice.EnumStatus.CalibrationStandby OrElse Me.Device.Status = BaseDevice.EnumStatus.BumpStandby) Then
                            Try

                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
                ' This sleep runs on every pass, so a change to EnablePolling or Status is noticed
                ' within about 100 ms once any work in progress has returned.
                Threading.Thread.Sleep(100)
            End While
        Catch ex As Exception
            ' Reaching this Catch leaves the While loop, so the polling thread ends after logging.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "in Polling()")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' One inquiry pass for the docked instrument. It finds the model, builds a fresh device object
    ''' of that model with temporary ID -1, and reads its serial number. It then compares that
    ''' serial with the serial of the current Device. A new serial on an empty cradle adopts the
    ''' device. A different serial removes the old one through Delete_object. The same serial either
    ''' finishes a load or hands the device to AutoPowerOff. Failures raise errors that the inner
    ''' Catch logs, and any ID -1 object still held is dropped from g_Cradles.
    ''' </summary>
    Friend Sub CradleCheck()
        Dim msg As String
        Dim retVal As Integer
        Dim TempDeviceOld As BaseDevice
        Dim TempDeviceNew As BaseDevice
        Dim TempCradle As BaseCradle
        Dim SerialNumberStrOld As String
        Dim SerialNumberStrNew As String
        Dim ModelStr As String
        Dim ts As TimeSpan
        Dim tm As DateTime
        Dim DataError As BaseCradle.EnumErrString

        Try
            TempDeviceOld = Nothing
            TempDeviceNew = Nothing
            TempCradle = Nothing

            SerialNumberStrOld = ""
            SerialNumberStrNew = ""

            ModelStr = ""

            Try
                ' When a device is already docked, its own Model is reused, so the cradle's RC
                ' query is sent only for an empty cradle.
                If Me.Device Is Nothing = False Then
                    TempDeviceOld = Me.Device
                    SerialNumberStrOld = TempDeviceOld.SerialNo
                    ModelStr = TempDeviceOld.Model
                Else
                    TempDeviceOld = Nothing
                    SerialNumberStrOld = ""
                    ModelStr = ""
                End If


                ' The error state is reset to Standby on each pass, and DuplicateSerialNo is set
                ' again below only while that condition still holds.
                DataError = Me.CradleErrString
                Me.CradleErrString = BaseCradle.EnumErrString.Standby


                ' Repeated before each step that talks to the device, so this pass stops before
                ' its next command once EnablePolling has been switched off.
                If Me.EnablePolling = False Then Exit Sub

                If ModelStr = "" Then
                    retVal = Me.DeviceConnectionConfirmRead

                    ' Any nonzero status counts as failure, including the negative codes from
                    ' MakeCmdStrAndSendCmdStr, because a nonzero Integer converts to True.
                    If retVal Then
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.SerialNumber.Read)
                        Err.Raise(-2147220991, , msg)
                    End If
                    With Me.DeviceConnectionConfirm
                        ModelStr = .Read
                    End With

                End If

                ' When the cradle reports "NOTUSED" or "BUSY", no device object is created and
                ' nothing else happens on this pass.
                If ModelStr <> "NOTUSED" And ModelStr <> "BUSY" Then

                    If Me.EnablePolling = False Then Exit Sub

                    Select Case ModelStr
                        Case "GX-6100"
                            TempDeviceNew = New GX6100
                        Case "9000Series"
                            TempDeviceNew = New NineK
                        Case "EAGLE3"
                            TempDeviceNew = New EAGLE3
                        Case "GX-Force"
                            TempDeviceNew = New GXForce
                        Case Else
                            If is04(ModelStr) Then
                                TempDeviceNew = New Welretro(ModelStr)
                            ElseIf isGW3(ModelStr) Then
                                TempDeviceNew = New GW3("")
                            End If
                    End Select

                    ' ID -1 marks the object as not yet adopted; the Catch blocks remove ID -1
                    ' from g_Cradles if this pass fails. datetimeTmp records when the object was
                    ' created.
                    TempDeviceNew.Cradle = Me
                    TempDeviceNew.ID = -1
                    TempDeviceNew.datetimeTmp = Now

                    retVal = TempDeviceNew.DeviceConnectionConfirmRead

                    If retVal Then
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
                        Err.Raise(-2147220991, , msg)
                    End If
                    retVal = TempDeviceNew.SerialNumberRead

                    If retVal Then
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
                        Err.Raise(-2147220991, , msg)
                    End If

                    ' A serial already held by a cradle on a different port is a duplicate. The
                    ' slot is emptied, CradleErrString is set to DuplicateSerialNo, and the raised
                    ' error ends the pass. A serial found on a cradle using this same port is not
                    ' a duplicate.
                    TempCradle = g_Cradles.cradleByDeviceSerialNo(TempDeviceNew.SerialNumber.Read)
                    If Not TempCradle Is Nothing AndAlso TempCradle.PortName <> PortName Then
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message580"), Trim(TempDeviceNew.SerialNumber.Read))
                        g_MainForm.WriteLogList(1, msg)
                        TempDeviceNew = Nothing
                        Me.Device = TempDeviceNew
                        TempCradle = Nothing
                        CradleErrString = BaseCradle.EnumErrString.DuplicateSerialNo
                        g_MainForm.RefreshDeviceList()

                        Err.Raise(-2147220991, , msg)
                    Else
                        TempDeviceNew.SerialNo = TempDeviceNew.SerialNumber.Read
                        SerialNumberStrNew = TempDeviceNew.SerialNumber.Read
                    End If

                    If Me.EnablePolling = False Then Exit Sub

                    ' The serial comparison decides the outcome. With no old serial and a new one
                    ' present, the new object becomes Device and reads its preparation data. With
                    ' both present but different, Delete_object is called for the old serial and
                    ' the new object is not assigned here. With the same serial, the new object is
                    ' dropped and the existing Device is kept. An empty new serial does nothing.
                    If SerialNumberStrOld = "" And SerialNumberStrNew <> "" Then
                        Me.Device = TempDeviceNew
                        TempDeviceNew.Prepare_read()
                    ElseIf SerialNumberStrOld <> "" And SerialNumberStrNew <> "" And SerialNumberStrNew <> SerialNumberStrOld Then
                        Delete_object(SerialNumberStrOld)
                    ElseIf SerialNumberStrOld <> "" And SerialNumberStrNew <> "" And SerialNumberStrNew = SerialNumberStrOld Then
                        TempDeviceNew = Nothing
                        ' Only a device in Load status gets the finishing sequence; any other
                        ' status goes to AutoPowerOff.
                        If Me.EnablePolling = True And TempDeviceOld.Status = BaseDevice.EnumStatus.Load Then

                            tm = Now
                            ' Elapsed time since the old Device's datetimeTmp was set.
                            ts = tm.Subtract(TempDeviceOld.datetimeTmp)

                            ' The total minutes are logged, so 1 h 5 min 3 s is logged as "65:03".
                            g_AppLog.WriteLine(AppLog.EnumLogMode.DETAIL, "Download (" & TempDeviceOld.SerialNo & ") " & Format(Fix(ts.TotalMinutes), "00") & ":" & Format(ts.Seconds, "00"))

                            ' A nonzero result raises an error, and the parameter read is not
                            ' attempted.
                            retVal = TempDeviceOld.BalvePompWrite(0)

                            If retVal Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
                                Err.Raise(-2147220991, , msg)
                            End If

                            ' EnablePolling is False only while getAllParameter runs, and it is
                            ' set back to True when getAllParameter returns normally.
                            Me.EnablePolling = False
                            retVal = TempDeviceOld.getAllParameter()
                            Me.EnablePolling = True

                            If retVal Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), SerialNumberStrOld)
                                Err.Raise(-2147220991, , msg)
                            Else
                                ' Logs are cleared only when this device reports Downloaded and
                                ' the ClearLogAfterStored setting is on.
                                If TempDeviceOld.Downloaded = True And g_Setting.ClearLogAfterStored Then
                                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), SerialNumberStrNew)
                                    g_MainForm.WriteLogList(1, msg)
                                    ' The clear runs here on the polling thread, without going
                                    ' through the ClearLogs branch in Polling. The pass waits
                                    ' for XC completion a second at a time, for up to one
                                    ' minute, before going on.
                                    TempDeviceOld.Status = BaseDevice.EnumStatus.ClearLogs
                                    retVal = TempDeviceOld.DataLogClearExec()
                                    ' On a failed DataLogClearExec, only the failure is logged and
                                    ' Status stays at ClearLogs.
                                    If retVal Then
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), TempDeviceOld.SerialNo)
                                        g_MainForm.WriteLogList(1, msg)
                                    Else
                                        Dim deadline As Date = Now.AddMinutes(1)
                                        While Now < deadline
                                            If TempDeviceOld.CheckComplete("XC") = True Then
                                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), TempDeviceOld.SerialNo)
                                                g_MainForm.WriteLogList(1, msg)
                                                Exit While
                                            End If
                                            Threading.Thread.Sleep(1000)
                                        End While
                                        ' Set after the wait whether XC completed or the minute
                                        ' ran out.
                                        TempDeviceOld.Status = BaseDevice.EnumStatus.Standby
                                    End If
                                End If
                                ' Runs after every successful parameter read, whether or not a log
                                ' clear took place.
                                AutoCheck(TempDeviceOld)
                            End If
                            g_MainForm.RefreshDeviceList()
                        Else
                            If Me.EnablePolling = False Then Exit Sub
                            ' AutoPowerOff receives the existing device, since the freshly built
                            ' object was discarded above.
                            AutoPowerOff(TempDeviceOld)
                            If Me.EnablePolling = False Then Exit Sub
                        End If
                    End If
                End If
            Catch te As System.Threading.ThreadAbortException
                ' The runtime raises ThreadAbortException again at the end of this Catch, so the
                ' outer te2 Catch also sees it after the temporary device is removed.
                If Not TempDeviceNew Is Nothing Then
                    g_Cradles.RemoveDeviceByID(-1)
                    TempDeviceNew = Nothing
                End If
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

                ' Every failed pass ends here, including the Err.Raise calls above; ID -1 is
                ' removed only if a temporary object is still held at this point.
                If Not TempDeviceNew Is Nothing Then
                    g_Cradles.RemoveDeviceByID(-1)
                    TempDeviceNew = Nothing
                End If

                ' An Exit Sub inside a Catch still runs the Finally below.
                If Not Me.EnablePolling = True Then Exit Sub

            Finally

                ' CradleErrorCount is not raised in this class. Once it is above TimeOutB, it is
                ' pinned at TimeOutB + 1, so the Message573 warning and the refresh repeat on
                ' every pass while it stays there. With TimeOutB 3 and a count of 7, the count
                ' becomes 4.
                If CradleErrorCount > g_Setting.TimeOutB Then
                    CradleErrorCount = g_Setting.TimeOutB + 1
                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_CommPort)
                    g_MainForm.WriteLogList(1, msg)
                    g_MainForm.RefreshDeviceList()
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "STS_ERROR Cradle")
                End If

            End Try
        Catch te2 As System.Threading.ThreadAbortException
        Catch ex2 As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex2.Message & vbCrLf & ex2.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, msg)
        End Try


    End Sub

    ''' <summary>
    ''' Reports whether the COM port this cradle uses still belongs to a present USB device with ID
    ''' VID_10C4&amp;PID_EA60. It lists Win32_USBControllerDevice associations through WMI and turns
    ''' each matching Dependent path into that device's Enum registry key under HKLM. It then
    ''' compares the key's PortName value with m_CommPort. Any exception is logged and leaves the
    ''' result False unless a match was already found.
    ''' </summary>
    Friend Function ConfirmCommPort() As Boolean
        Dim msg As String
        Dim index As Integer
        Dim found As Boolean

        Dim strEnumRoot As String
        Dim strDeviceInstanceId As String
        Dim posDeviceInstanceId As Integer

        found = False
        strEnumRoot = ""
        Try

            Dim serchStr As String = "root\CIMV2"
            ' オブジェクトの検索範囲を指定
            Dim query As String = "SELECT * FROM Win32_USBControllerDevice"

            Dim mobj As System.Management.ManagementObject

            Try

                Using searcher As New System.Management.ManagementObjectSearcher(serchStr, query)
                Using results As System.Management.ManagementObjectCollection = searcher.Get()

                ' クエリの実行結果を取得
                ' "Dependent"に要素が格納されている
                For Each mobj In results
                    ' Uppercasing makes the ID search ignore case; the PortName comparison below
                    ' is still exact.
                    strDeviceInstanceId = CType(mobj("Dependent"), String).ToUpper()

                    posDeviceInstanceId = InStr(strDeviceInstanceId, "VID_10C4&PID_EA60")

                    If posDeviceInstanceId Then
                        ' Mid is 1-based. The start skips the 17-character ID plus one more
                        ' character, and the next line drops the final character. If the text
                        ' after the ID is a backslash, XYZ and a closing quote, str_tmp becomes
                        ' XYZ.
                        Dim str_tmp As String = Mid(strDeviceInstanceId, posDeviceInstanceId + Len("VID_10C4&PID_EA60") + 1)
                        str_tmp = Mid(str_tmp, 1, Len(str_tmp) - 1)
                        strEnumRoot = "SYSTEM\CurrentControlSet\Enum\USB\VID_10C4&PID_EA60\" & str_tmp & "\Device Parameters"
                    End If

                    If posDeviceInstanceId Then
                        ' Opened read-only; OpenSubKey returns Nothing when the key does not
                        ' exist, which the next check handles.
                        Dim deviceParamsKey As Microsoft.Win32.RegistryKey = _
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strEnumRoot)

                        ' キーが存在するか確認する
                        If deviceParamsKey Is Nothing = False Then

                            Dim subkeys As String() = deviceParamsKey.GetValueNames()


                            Dim name As String
                            ' Every value name is scanned. found only ever turns True, so a later
                            ' device with a different PortName cannot undo an earlier match.
                            For index = 0 To subkeys.GetUpperBound(0)
                                If subkeys(index) = "PortName" Then
                                    name = CType(deviceParamsKey.GetValue(subkeys(index)), String)
                                    If Me.m_CommPort = name Then
                                        found = True
                                    End If
                                End If

                            Next

                            deviceParamsKey.Close()
                        End If
                    End If
                Next
                End Using
                End Using

            Catch ex As System.UnauthorizedAccessException
                ' Access denied is logged without a message to the user, and the result stays
                ' False unless a match was found first.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Catch UnauthorizedAccessException")
            Catch ex As System.Management.ManagementException
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                msg = g_ClsAppMessage.GetMessage("Message000")
                g_MainForm.WriteLogList(1, msg)
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            End Try
            ' Logged at DEBUG level only, so a missing port is otherwise silent apart from
            ' CradleCheck being skipped.
            If found = False Then g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "★Cradle " & m_Address & " Not found ???")

            Return found


        Finally

        End Try

    End Function

    ''' <summary>
    ''' Asks the cradle which instrument model is docked and stores it in
    ''' DeviceConnectionConfirm.Read. It sends RC,R on channel 01 with an EOT terminator, using the
    ''' TimeOutA timeout. For GW-3 it also sends U2,R on channel 02 and replaces the model with a
    ''' subtype name chosen by a two-digit code. Returns the command status on failure, 0 once the
    ''' exchange succeeded even if the reply had an unexpected shape, and -9 on an exception. Read
    ''' is reset to Nothing first, so a failed query leaves no stale model.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        Dim ret As Integer
        Dim stat As Integer
        Dim cmd As String
        Dim subCmd As String
        Dim data As String
        Dim sendStr As String
        Dim retStr As String
        Dim outVals() As String

        Try
            retStr = ""
            m_DeviceConnectionConfirm.Read = Nothing


            ' The timeout stays set after this call, so later commands on this cradle also use
            ' TimeOutA unless something else changes it.
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "RC"
            subCmd = "R"
            data = ""
            sendStr = ""

            ' sendStr receives the reply through the ByRef parameter.
            stat = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, ChrW(4), sendStr, "01")
            If stat <> STB_OK Then
                Return stat

            Else
                ' Dropping the last four characters removes ETX, the two checksum characters and
                ' EOT. A reply such as STX 0001RC,R,GX-6100 then splits into exactly three fields.
                ' A model text containing a comma gives more fields and is ignored, leaving Read
                ' as Nothing.
                sendStr = Mid(sendStr, 1, Len(sendStr) - 4)
                outVals = Split(sendStr, ",")

                If outVals.Length = 3 Then

                    ' Substring(10) starts at the data field; only the text before any comma is
                    ' kept, trimmed.
                    outVals = Split(sendStr.Substring(10), ",")
                    m_DeviceConnectionConfirm.Read = Trim(outVals(0))

                    If m_DeviceConnectionConfirm.Read = "GW-3" Then

                        cmd = "U2"
                        subCmd = "R"
                        stat = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, ChrW(4), sendStr, "02")

                        If stat <> STB_OK Then
                            Return stat
                        Else

                            ' ret keeps its initial 0 when IsNumericComma rejects the two
                            ' characters, which maps to CMS-4. A numeric code outside 0 to 6
                            ' leaves the model as GW-3. The two-character string is converted to
                            ' Integer implicitly.
                            If IsNumericComma(sendStr.Substring(10, 2)) Then ret = sendStr.Substring(10, 2)

                            Select Case ret
                                Case 0 : m_DeviceConnectionConfirm.Read = "CMS-4"
                                Case 1 : m_DeviceConnectionConfirm.Read = "GW-3(CO)"
                                Case 2 : m_DeviceConnectionConfirm.Read = "GW-3(HS)"
                                Case 3 : m_DeviceConnectionConfirm.Read = "GW-3(OX)"
                                Case 4 : m_DeviceConnectionConfirm.Read = "GW-3(O2)"
                                Case 5 : m_DeviceConnectionConfirm.Read = "GW-3(CX)"
                                Case 6 : m_DeviceConnectionConfirm.Read = "GW-3(C-)"
                            End Select

                        End If
                    End If

                    ' For GW-3, this logs the raw U2 reply; otherwise it logs the RC reply with
                    ' its last four characters removed.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, sendStr)
                End If

            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Like every override from here to the end of the class, it returns 0 without sending any
    ''' command, so callers of these BaseCradle operations see success and no stored value changes.
    ''' </summary>
    Public Overrides Function RomNumberRead() As Integer 'BaseCradle.RomNumberRead
        Return 0
    End Function


    Public Overrides Function SUMValueRead() As Integer 'BaseCradle.SUMValueRead
        Return 0
    End Function


    ''' <summary>
    ''' m_SerialNumber.Read stays at the "-" set in the constructor; CradleCheck reads serial
    ''' numbers from the device object instead.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer 'BaseCradle.SerialNumberRead
        Return 0
    End Function


    Public Overrides Function SerialNumberWrite(sno As String) As Integer 'BaseCradle.SerialNumberWrite
        Return 0
    End Function


    Public Overrides Function ManufactureNumberRead() As Integer 'BaseCradle.ManufactureNumberRead
        Return 0
    End Function


    Public Overrides Function ManufactureNumberWrite(sno As String) As Integer 'BaseCradle.ManufactureNumberWrite
        Return 0
    End Function


    ''' <summary>
    ''' CradleCheck calls BalvePompWrite on the device object, not these cradle-level valve and pump
    ''' methods.
    ''' </summary>
    Public Overrides Function BalvePompCradleRead() As Integer 'BaseCradle.BalvePompCradleRead
        Return 0
    End Function


    Public Overrides Function BalvePompCradleWrite(value As Integer) As Integer 'BaseCradle.BalvePompCradleWrite
        Return 0
    End Function


    Public Overrides Function FlowValueThresholdRead() As Integer 'BaseCradle.FlowValueThresholdRead
        Return 0
    End Function


    Public Overrides Function FlowValueThresholdWrite(data As Integer) As Integer 'BaseCradle.FlowValueThresholdWrite
        Return 0
    End Function


    Public Overrides Function FlowVolumeRead() As Integer 'BaseCradle.FlowVolumeRead
        Return 0
    End Function

    Friend Overrides Function InstrumentDisplayRead() As Integer 'BaseCradle.InstrumentDisplayRead
        Return 0
    End Function

    ''' <summary>
    ''' dat is ignored; no display refresh is sent.
    ''' </summary>
    Friend Overrides Function RefreshDisplay(Optional dat As String = "01") As Integer 'BaseCradle.RefreshDisplay
        Return 0
    End Function


    Public Overrides Function ADValueRead() As Integer 'BaseCradle.ADValueRead
        Return 0
    End Function


    Public Overrides Function ChargeStateRead() As Integer 'BaseCradle.ChargeStateRead
        Return 0
    End Function


    ''' <summary>
    ''' No charge command exists here, so ChargeStart and ChargeStop both report success without
    ''' effect.
    ''' </summary>
    Public Overrides Function ChargeStart() As Integer 'BaseCradle.ChargeStart
        Return 0
    End Function


    Public Overrides Function ChargeStop() As Integer 'BaseCradle.ChargeStop
        Return 0
    End Function


    Public Overrides Function CradleLEDRead(position As EnumLEDPosition) As Integer 'BaseCradle.CradleLEDRead
        Return 0
    End Function

    ''' <summary>
    ''' LED requests are accepted and dropped for every Led value and position.
    ''' </summary>
    Public Overrides Function CradleLEDWrite(Led As EnumLED, position As EnumLEDPosition) As Integer 'BaseCradle.CradleLEDWrite
        Return 0
    End Function


    Public Overrides Function ElectromagneticValveControlRead() As Integer 'BaseCradle.ElectromagneticValveControlRead
        Return 0
    End Function


    Public Overrides Function ElectromagneticValveControlWrite(valveOpenFlag As Integer) As Integer 'BaseCradle.ElectromagneticValveControlWrite
        Return 0
    End Function


    Friend Overrides Function TemperHumidRead() As Integer 'BaseCradle.TemperHumidRead
        Return 0
    End Function


    Public Overrides Function PhotoSensorCountRead() As Integer 'BaseCradle.PhotoSensorCountRead
        ' Returns 0 like the others; no photo sensor count is read or stored.
        Return 0
    End Function

End Class
