' Polls one cradle and talks to it through a text command protocol. CradleCheck asks the cradle
' what is docked, builds a matching device object and reads its serial number. It then registers
' that device, drops a stale one, or services the one already known by writing the valve/pump
' setting, downloading parameters, optionally clearing logs and reading the charge state. The read
' and write functions each set the timeout, send a two-letter command with an "R" or "W"
' sub-command through MakeCmdStrAndSendCmdStr, and cut fixed-position fields out of the reply.
' CradleErrorCount and CradleStatus carry over between passes and move the cradle into and out of
' STS_ERROR.
Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Runs one polling pass. Failures are raised with Err.Raise and handled by the inner Catch
    ''' blocks, which discard the temporary probe object, re-query the cradle and count the failure.
    ''' The inner Finally runs on every exit, including each Exit Sub, and decides whether the count
    ''' has passed the error limit.
    ''' </summary>
    Friend Sub CradleCheck()
        Dim cradle As BaseCradle
        Dim gx As BaseDevice
        Dim gx_sno As String
        Dim gx_model As String
        Dim LastSerialNo As String
        Dim ComObj As BaseDevice

        Try
            ComObj = Nothing
            gx = Nothing
            cradle = Nothing

            gx_sno = ""
            LastSerialNo = ""
            gx_model = ""

            Try

                ' Snapshots the current device. Its model is taken only while its status is Load,
                ' so an empty gx_model below forces a fresh connection query to the cradle.
                If Not Device Is Nothing Then
                    gx = Device
                    gx_sno = gx.SerialNo
                    If gx.Status = BaseDevice.EnumStatus.Load Then
                        gx_model = gx.Model
                    Else
                        gx_model = ""
                    End If
                Else
                    gx = Nothing
                    gx_sno = ""
                    gx_model = ""
                End If

                Dim cradleerrstr As EnumErrString
                ' The error string is reset to Standby at the start of every pass, so a
                ' DuplicateSerialNo state shown by an earlier pass lasts only until the next poll.
                cradleerrstr = CradleErrString
                CradleErrString = EnumErrString.Standby

                ' EnablePolling is tested again between the slow steps below, so a pass stops
                ' early once polling is turned off.
                If Not EnablePolling Then
                    Exit Sub
                End If

                If gx_model = "" Then
                    Dim ret As Integer = DeviceConnectionConfirmRead()
                    If ret <> 0 Then
                        Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), SerialNumber.Read, "", "")
                        Err.Raise(vbObjectError + 513, , s)
                    End If
                    ' gx_model now holds the trimmed third comma field of the connection reply.
                    ' "NOTUSED" and "BUSY" mean there is no device to talk to.
                    gx_model = DeviceConnectionConfirm.Read
                End If

                If gx_model <> "NOTUSED" And gx_model <> "BUSY" Then

                    If Not EnablePolling Then
                        Exit Sub
                    End If

                    ' The device class is chosen from the reported model: an exact "GX-Force"
                    ' match, or else the is04 and isGW3 checks, tested in that order.
                    If gx_model = "GX-Force" Then
                        ComObj = New GXForce
                    ElseIf is04(gx_model) Then
                        ComObj = New Welretro(gx_model)
                    ElseIf isGW3(gx_model) Then
                        ComObj = New GW3("")
                    End If

                    ComObj.Cradle = Me
                    ' ID -1 marks this object as a temporary probe. Both Catch blocks remove ID -1
                    ' from g_Cradles when the pass fails. datetimeTmp becomes the start time for
                    ' the download timing log once this object is adopted as Device.
                    ComObj.ID = -1
                    ComObj.datetimeTmp = Now
                    Dim ret As Integer = ComObj.DeviceConnectionConfirmRead()
                    If ret <> 0 Then
                        Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address, "", "")
                        Err.Raise(vbObjectError + 513, , s)
                    End If

                    ret = ComObj.SerialNumberRead()
                    If ret <> 0 Then
                        Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address, "", "")
                        Err.Raise(vbObjectError + 513, , s)
                    End If

                    ' The serial is looked up across all cradles. A hit on a different port means
                    ' the same device serial is reported on two cradles, so Device is cleared, the
                    ' cradle shows DuplicateSerialNo and the pass is aborted through the Catch.
                    cradle = g_Cradles.cradleByDeviceSerialNo(ComObj.SerialNumber.Read)
                    If Not cradle Is Nothing Then
                        If Not cradle.PortName = PortName Then
                            'エラー
                            Dim ErrString As String
                            ErrString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message580"), Trim(ComObj.SerialNumber.Read), "", "")
                            g_MainForm.WriteLogList(1, ErrString)
                            ComObj = Nothing
                            Device = ComObj
                            cradle = Nothing
                            CradleErrString = EnumErrString.DuplicateSerialNo
                            g_MainForm.RefreshDeviceList()
                            Err.Raise(vbObjectError + 513, , ErrString)
                        Else
                            ComObj.SerialNo = ComObj.SerialNumber.Read
                            LastSerialNo = ComObj.SerialNumber.Read
                        End If

                    Else
                        ComObj.SerialNo = ComObj.SerialNumber.Read
                        LastSerialNo = ComObj.SerialNumber.Read
                    End If

                    If Not EnablePolling Then
                        Exit Sub
                    End If

                    ' Compares the known serial with the one just read. With no known device, the
                    ' probe is adopted and prepared. With a different serial, the old object is
                    ' deleted and the probe is not adopted in this pass. With the same serial, the
                    ' probe is discarded and the existing gx is serviced. Example: gx_sno "" and
                    ' LastSerialNo "A1" take the first branch.
                    If (gx_sno = "" And LastSerialNo <> "") Then
                        Device = ComObj
                        ComObj.Prepare_read()
                    ElseIf (gx_sno <> "" And LastSerialNo <> "" And LastSerialNo <> gx_sno) Then
                        Delete_object(gx_sno)
                    ElseIf (gx_sno <> "" And LastSerialNo <> "" And LastSerialNo = gx_sno) Then
                        ComObj = Nothing
                        ' Download work runs only while the known device is in Load. The elapsed
                        ' time is logged as minutes:seconds, so 125 seconds prints "02:05" (Fix of
                        ' 2.08 minutes, then 5 seconds).
                        If (EnablePolling And gx.Status = BaseDevice.EnumStatus.Load) Then
                            Dim et As TimeSpan = Now.Subtract(gx.datetimeTmp)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download GX->DM (" & gx.SerialNo & ") " & Format(Fix(et.TotalMinutes), "00") & ":" & Format(et.Seconds, "00"))

                            ' The valve/pump write with 0 must succeed before parameters are read.
                            ' Otherwise the pass is raised as a communication failure.
                            ret = gx.BalvePompWrite(0)
                            If (ret <> 0) Then
                                Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address, "", "")
                                Err.Raise(vbObjectError + 513, , s)
                            End If


                            ' If getAllParameter fails, Message570 is raised with the known serial
                            ' and the log clear below is skipped.
                            RefreshDisplay("01")
                            ret = gx.getAllParameter()
                            If (ret <> 0) Then
                                Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), gx_sno, "", "")
                                Err.Raise(vbObjectError + 513, , s)
                            Else
                                ' Logs are cleared only when the device reports a completed
                                ' download and the setting asks for it. The status stays ClearLogs
                                ' for as long as the clear runs.
                                If gx.Downloaded And g_Setting.ClearLogAfterStored Then
                                    Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), LastSerialNo, "", "")
                                    g_MainForm.WriteLogList(1, s)
                                    gx.Status = BaseDevice.EnumStatus.ClearLogs
                                    ret = gx.DataLogClearExec()
                                    If (ret <> 0) Then
                                        Dim s1 As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), gx.SerialNo, "", "")
                                        g_MainForm.WriteLogList(1, s1)
                                    Else

                                        ' This loop ends when CheckComplete("XC") returns True,
                                        ' or after one minute without it. It checks once a second,
                                        ' and EnablePolling is not tested here.
                                        Dim deadline As Date = Now.AddMinutes(1)
                                        While Now < deadline
                                            If gx.CheckComplete("XC") Then
                                                Dim s1 As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), gx.SerialNo, "", "")
                                                g_MainForm.WriteLogList(1, s1)
                                                Exit While
                                            End If
                                            System.Threading.Thread.Sleep(1000)
                                        End While

                                        ' Standby is set whether or not completion was seen within
                                        ' the minute.
                                        gx.Status = BaseDevice.EnumStatus.Standby
                                    End If
                                End If
                                ' AutoCheck runs after every successful parameter read, whether or
                                ' not logs were cleared.
                                Call AutoCheck(gx)
                            End If

                            ' When the cradle reports charging, the device switches to Charge and
                            ' intTmp restarts at 0. Any other charge state leaves its status as
                            ' set above.
                            ret = ChargeStateRead()
                            If ChargeState.State = ChargeState.enumStat.Charge Then
                                gx.Status = BaseDevice.EnumStatus.Charge
                                gx.intTmp = 0
                            End If

                            ' A fully serviced device returns the cradle to normal and zeroes the
                            ' failure count, unless the cradle is in STS_FAILURE.
                            If CradleStatus <> EnumStatus.STS_FAILURE Then
                                CradleStatus = EnumStatus.STS_NORMAL
                            End If

                            CradleErrorCount = 0
                            g_MainForm.RefreshDeviceList()

                        Else
                            ' A known device that is not in Load gets only the battery check and
                            ' the auto power-off handling, with a polling check after each step.
                            If Not EnablePolling Then
                                Exit Sub
                            End If

                            BatteryCheck(gx)
                            If Not EnablePolling Then
                                Exit Sub
                            End If
                            AutoPowerOff(gx)
                            If Not EnablePolling Then
                                Exit Sub
                            End If
                        End If
                    End If


                Else
                    ' The cradle is empty or busy. A previously known device is removed and the
                    ' cradle is reset. Otherwise a level-2 "Not Used" line is logged.
                    If gx_sno <> "" Then
                        Delete_object(gx_sno)
                        CradleStatus = EnumStatus.STS_NORMAL
                        CradleErrorCount = 0
                        g_MainForm.RefreshDeviceList()
                    Else
                        g_MainForm.WriteLogList(2, "Cradle " & m_CommPort & " Not Used")
                    End If
                End If

                ' Reaching this point without an exception clears an earlier STS_ERROR.
                Select Case CradleStatus
                    Case EnumStatus.STS_ERROR
                        CradleStatus = EnumStatus.STS_NORMAL
                        CradleErrorCount = 0
                        g_MainForm.RefreshDeviceList()
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "STS_NORMAL Cradle")
                End Select


            Catch thrE As System.Threading.ThreadAbortException
                ' On thread abort only the probe is removed. The runtime rethrows the abort at the
                ' end of this handler, and the outer empty handler catches it.
                If Not ComObj Is Nothing Then
                    g_Cradles.RemoveDeviceByID(-1)
                    ComObj = Nothing
                End If
            Catch e As Exception
                ' For any other failure the error is logged and the probe removed. The cradle is
                ' then asked again whether a device is still present.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
                If Not ComObj Is Nothing Then
                    g_Cradles.RemoveDeviceByID(-1)
                    ComObj = Nothing

                End If

                If Not EnablePolling Then
                    Exit Sub
                End If

                Dim savedCommand As String
                ' LastCommand is kept around the re-query so it still holds the value it had
                ' before this extra exchange.
                savedCommand = LastCommand
                Dim ret3 As Integer = DeviceConnectionConfirmRead()
                gx_model = DeviceConnectionConfirm.Read
                LastCommand = savedCommand

                ' A failure counts toward the error limit only while a device is still reported.
                ' If the cradle now says NOTUSED or BUSY, the statuses fall back to Standby
                ' without counting.
                If gx_model <> "NOTUSED" And gx_model <> "BUSY" Then

                    CradleErrorCount += 1

                Else
                    If Not gx Is Nothing Then
                        gx.Status = BaseDevice.EnumStatus.Standby
                    End If

                    If Not ComObj Is Nothing Then
                        ComObj.Status = BaseDevice.EnumStatus.Standby
                    End If
                End If
            Finally
                ' Past TimeOutB the count is clamped to TimeOutB+1, so it stops growing while the
                ' message and STS_ERROR are still reissued on each failing pass. Example: TimeOutB
                ' 3 gives error from the fourth counted failure, with the count held at 4.
                If CradleErrorCount > g_Setting.TimeOutB Then
                    CradleErrorCount = g_Setting.TimeOutB + 1
                    Dim s As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_CommPort, "", "")
                    g_MainForm.WriteLogList(1, s)
                    CradleStatus = EnumStatus.STS_ERROR
                    g_MainForm.RefreshDeviceList()
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "STS_ERROR Cradle")
                End If
            End Try

        Catch thrE As System.Threading.ThreadAbortException
        Catch e As Exception
            ' Outer safety net. It logs the generic Message000 instead of letting the exception
            ' leave the polling pass.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            Dim s As String = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, s)
        End Try
    End Sub

    ''' <summary>
    ''' Uses WMI to list USB controller device links. For each dependent entry containing the fixed
    ''' ID text, the instance part is turned into a registry path under LocalMachine, and its
    ''' PortName value is compared with m_CommPort. Once the result is True, later entries cannot
    ''' reset it. Every exception is logged and leaves the result False.
    ''' </summary>
    Friend Function ConfirmCommPort() As Boolean
        ConfirmCommPort = False
        Dim targetstring As String = ""
        Dim S As String
        Dim reg_key As Microsoft.Win32.RegistryKey
        Dim ValueNames() As String
        Dim i As Integer
        Dim value As String
        Try
            Dim moSearch As New Management.ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_USBControllerDevice")
            Dim moReturn As Management.ManagementObjectCollection
            Dim moItem As Management.ManagementObject
            Dim st As Integer

            Try
                moReturn = moSearch.Get

                For Each moItem In moReturn
                    S = CStr(moItem("Dependent")).ToUpper
                    st = InStr(S, "VID_10C4&PID_EA60")
                    If st <> 0 Then
                        ' Mid is 1-based. The ID text is 17 characters long, so the instance part
                        ' starts at st+18, skipping the ID and the one separator after it. The
                        ' next line drops the final character of the entry.
                        targetstring = Mid(S, st + Len("VID_10C4&PID_EA60") + 1)
                        targetstring = Mid(targetstring, 1, Len(targetstring) - 1)
                        targetstring = "SYSTEM\CurrentControlSet\Enum\USB\VID_10C4&PID_EA60\" & targetstring & "\Device Parameters"
                    End If

                    If st <> 0 Then
                        'PortName等を取得するレジストリキー
                        'キーを開く
                        reg_key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(targetstring)
                        If Not reg_key Is Nothing Then

                            'すべての値の名前を取得する
                            ValueNames = reg_key.GetValueNames()
                            'すべての名前と値を取得する
                            For i = 0 To ValueNames.GetUpperBound(0)
                                ' Only the PortName value counts. Other values under Device
                                ' Parameters are read by name and ignored.
                                If ValueNames(i) = "PortName" Then
                                    value = CStr(reg_key.GetValue(ValueNames(i)))
                                    If m_CommPort = value Then
                                        ConfirmCommPort = True
                                    End If
                                End If
                            Next i
                            '閉じる
                            reg_key.Close()
                        End If
                    End If

                Next


            Catch oExcept As System.UnauthorizedAccessException
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Catch UnauthorizedAccessException")
            Catch oExcept As Management.ManagementException
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, oExcept.Message & vbCrLf & oExcept.StackTrace)
                Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
                g_MainForm.WriteLogList(1, msg)
            Catch e As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message & vbCrLf & e.StackTrace)
            End Try

            ' A debug line records that no USB entry matched this cradle's port.
            If ConfirmCommPort = False Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "★Cradle " & m_Address & " Not found ???")
            End If
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Sends "RC", or "R2" when m_IPuse is set, and drops the last four characters of the reply. If
    ''' that does not split into exactly five comma fields, the command is sent once more, and the
    ''' second reply is accepted whatever its shape. The second field sets m_Model, and the third
    ''' becomes DeviceConnectionConfirm.Read.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        Try
            Dim Str() As String
            Dim ret As Integer
            Dim Model As String = ""
            ' Cleared first, so a failed exchange leaves Nothing behind rather than the previous
            ' reply.
            m_DeviceConnectionConfirm.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "RC"
            If m_IPuse = True Then
                Cmd = "R2"
            End If
            Dim subCmd As String = "R"
            Dim DATA As String = ""
            Dim retDATA As String = ""
            Dim Empty As Boolean = False

            Do
                ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
                If ret <> 0 Then
                    Return ret
                End If
                retDATA = Mid(retDATA, 1, Len(retDATA) - 4)
                Str = Split(retDATA, ",")
                If (Str.Length = 5 OrElse Empty = True) Then Exit Do
                Empty = True
            Loop

            'RC<NG>RC,SDM-****,Dev-Ser(NG),Cradle-Ser,Cradle-Rev
            'RC<OK>RC,SDM-*56,SDM2156010,701219010012,001</OK><ETX>


            Str = Split(retDATA.Substring(10), ",")

            ' Known model texts map to themselves and "************" maps to "SDM-BASE". Any other
            ' text leaves m_Model empty.
            Select Case Trim(Str(1))
                Case "SDM-Force"
                    Model = "SDM-Force"
                Case "SDM-GW3"
                    Model = "SDM-GW3"
                Case "SDM-04"
                    Model = "SDM-04"
                Case "SDM-6100"
                    Model = "SDM-6100"
                Case "SDM-9000"
                    Model = "SDM-9000"
                Case "SDM-EAGLE3"
                    Model = "SDM-EAGLE3"
                Case "************"
                    Model = "SDM-BASE"
            End Select
            m_Model = Model

            m_DeviceConnectionConfirm.Read = Trim(Str(2))

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, retDATA)
            Return 0
        Catch e As Exception
            ' Replies too short for Substring(10), or with fewer than three fields, end up here as
            ' -9.
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Takes the five characters at offset 10. Models other than SDM-BASE add a second
    ''' five-character field at offset 16, after one separator character at 15, and the two are
    ''' joined with a tab.
    ''' </summary>
    Public Overrides Function RomNumberRead() As Integer
        Try
            Dim ret As Integer
            m_RomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "VP"
            Dim CmdMod As String = "R"
            Dim DATA As String = ""
            Dim retDATA As String = ""
            ret = MakeCmdStrAndSendCmdStr(Cmd, CmdMod, DATA, Chr(4), retDATA, "01")
            If ret <> 0 Then
                Return ret
            End If
            'VP<NG>VP,Dev-Ser(NG)
            'VP<OK>VP,3161000</OK><ETX>
            If m_Model = "SDM-BASE" Then
                m_RomNumber.Read = retDATA.Substring(10, 5).Trim
            Else
                m_RomNumber.Read = retDATA.Substring(10, 5).Trim & vbTab & retDATA.Substring(16, 5).Trim
            End If

            Return 0
        Catch e As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' If the character at offset 10 is Chr(6), no value is present and "----" is stored. Otherwise
    ''' four characters are taken at 10, plus four at 15 for models other than SDM-BASE, joined with
    ''' a tab.
    ''' </summary>
    Public Overrides Function SUMValueRead() As Integer
        Try
            Dim ret As Integer
            m_SUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "VS"
            Dim CmdMod As String = "R"
            Dim DATA As String = ""
            Dim retDATA As String = ""
            ret = MakeCmdStrAndSendCmdStr(Cmd, CmdMod, DATA, Chr(4), retDATA, "01")
            If ret <> 0 Then
                Return ret
            End If
            'VS<NG>VS,Dev-Ser(NG)
            'VS<OK>VS,A2B7</OK><ETX>
            If retDATA.Substring(10, 1) <> Chr(6) Then
                If m_Model = "SDM-BASE" Then
                    m_SUMValue.Read = retDATA.Substring(10, 4)
                Else
                    m_SUMValue.Read = retDATA.Substring(10, 4) & vbTab & retDATA.Substring(15, 4)
                End If
            Else
                m_SUMValue.Read = "----"
            End If

            Return 0

        Catch e As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "IN" read with index "0". The 20-character field at offset 12 is stored untrimmed. If
    ''' it trims to twenty dashes, the manufacture number already read is written as the serial, and
    ''' SerialNumberWrite sets the stored value. Its return code is not passed on, so this still
    ''' returns 0.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer
        Try
            Dim ret As Integer
            m_SerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "IN"
            Dim subCmd As String = "R"
            Dim DATA As String = "0"
            Dim retDATA As String = ""
            ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
            If ret <> 0 Then
                Return ret
            End If
            'IN<NG>IN,Dev-Ser(NG)
            'IN<OK>IN,0，SDM2156010　　　　　　</OK><ETX>

            If retDATA.Substring(12, 20).Trim = "--------------------" Then
                SerialNumberWrite(ManufactureNumber.Read)
            Else
                m_SerialNumber.Read = retDATA.Substring(12, 20)
            End If

            Return 0


        Catch e As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "0," plus the serial padded to 20 characters, and repeats until the reply echoes DATA
    ''' starting at offset 10. Cnt counts attempts, so MaxRetry 2 allows three sends before -5 is
    ''' returned. The echoed 20-character field becomes the stored serial.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Try
            Dim ret As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "IN"
            Dim subCmd As String = "W"
            Dim DATA As String = "0,"
            DATA &= sno.PadRight(20)
            Dim retDATA As String = ""
            Dim Cnt As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
                If ret <> 0 Then
                    Return ret
                End If
                If DATA = retDATA.Substring(10, DATA.Length) Then Exit Do
                If Cnt > g_Setting.MaxRetry Then
                    'Command Error
                    Return -5
                Else
                    Cnt = Cnt + 1
                End If
            Loop

            'IN<NG>IN,Dev-Ser(NG)
            'IN<OK>IN,0，SDM2156010　　　　　　</OK><ETX>

            m_SerialNumber.Read = retDATA.Substring(12, 20)

            Return 0
        Catch e As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads index "0" and stores the 20-character field at offset 12, trimmed.
    ''' </summary>
    Public Overrides Function ManufactureNumberRead() As Integer
        Try
            Dim ret As Integer
            m_ManufactureNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "HN"
            Dim subCmd As String = "R"
            Dim DATA As String = "0"
            Dim retDATA As String = ""
            ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
            If ret <> 0 Then
                Return ret
            End If
            'HN<NG>HN,Dev-Ser(NG)
            'HN<OK>HN,0,JD5－56Ａ　　　　　　　</OK><ETX>
            m_ManufactureNumber.Read = Trim(retDATA.Substring(12, 20))

            Return 0
        Catch e As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Uses the same echo check and retry count as SerialNumberWrite. The stored manufacture number
    ''' is the echoed field, trimmed.
    ''' </summary>
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        Try
            Dim ret As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "HN"
            Dim subCmd As String = "W"
            Dim DATA As String = "0,"
            DATA &= sno.PadRight(20)
            Dim retDATA As String = ""
            Dim Cnt As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
                If ret <> 0 Then
                    Return ret
                End If
                If DATA = retDATA.Substring(10, DATA.Length) Then Exit Do
                If Cnt > g_Setting.MaxRetry Then
                    'Command Error
                    Return -5
                Else
                    Cnt = Cnt + 1
                End If
            Loop

            m_ManufactureNumber.Read = Trim(retDATA.Substring(12, 20))

            Return 0
        Catch e As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Converts the single character at offset 10 with CInt. A non-numeric character throws, which
    ''' is returned as -9.
    ''' </summary>
    Public Overrides Function BalvePompCradleRead() As Integer
        Try
            Dim ret As Integer
            m_BalvePompCradle.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Cmd As String = "BP"
            Dim subCmd As String = "R"
            Dim DATA As String = ""
            Dim retDATA As String = ""
            ret = MakeCmdStrAndSendCmdStr(Cmd, subCmd, DATA, Chr(4), retDATA, "01")
            If ret <> 0 Then
                Return ret
            End If
            'BP<NG>BP,Dev-Ser(NG)
            'BP<OK>BP,Balve</OK><ETX>
            m_BalvePompCradle.Read = CInt(retDATA.Substring(10, 1).Trim)

            Return 0
        Catch e As Exception
            Return -9
        End Try
    End Function

End Class
