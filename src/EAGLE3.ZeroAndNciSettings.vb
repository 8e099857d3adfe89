' Reads and writes device settings by sending two-letter commands through MakeCmdStrAndSendCmdStr.
' The settings covered are the maintenance password, port channels, automatic and on-demand zero
' correction, confirmation beep, NCI clear, type and status, language, zero suppression, zero
' follower and LEL type. A Read and a Write for the same setting share the command code, differ
' only in the operator code "R" or "W", and store what they parse from the reply into the same
' member field, so after a successful write the cached field holds what the device sent back
' rather than the argument. A nonzero send status is returned unchanged, an exception is logged
' and returned as -9, and the writes with a retry loop resend until the echo matches, returning -5
' once g_Setting.MaxRetry is exceeded. Values are cut from the reply at fixed character positions
' that start at index 10.
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Sends "MP" with operator "R" and an empty argument. It takes the on/off flag from the single
    ''' character at reply index 10 and the password from the four characters starting at index 12.
    ''' A reply shorter than 16 characters, or a non-digit at index 10, throws and ends in -9.
    ''' </summary>
    Public Function MaintePasswordSetRead() As Integer
        Try
            ' m_CommTimeOut is assigned before the send in every method here, so each exchange
            ' uses TimeOutA no matter what an earlier call left in the field.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MP", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                MaintePasswordSetRead = status
                ' No cached field is cleared in this method, so after a failed send the password
                ' fields keep whatever the last successful read or write stored.
                GoTo RET
            End If
            m_MaintePasswordOnOff.Read = CInt(dat.Substring(10, 1))
            m_MaintePassword.Read = dat.Substring(12, 4)

            MaintePasswordSetRead = 0
        Catch ex As Exception
            ' Any exception, including Substring running past the end of a short reply or CInt
            ' meeting a non-digit, is logged with its stack trace and becomes the return value -9.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            MaintePasswordSetRead = -9
        End Try
' The label sits after End Try, so GoTo RET returns the status already assigned to the function
' name and skips the parsing steps.
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Written Maintenance Password Set confirmation 
    '/////////////////////////////////////////////////////////////////
    Public Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        'COMMENT:I FOLLOW THE SPECIFICATION
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MP", arg As String, status As Integer, ret As String
            Dim operatorCode As String = "W"
            ' The flag and password are joined by a comma without checks or padding; for example,
            ' isOn = 1 and dat = "1234" give "1,1234".
            arg = isOn & "," & dat
            ret = ""
            ' This write sends once and does not compare the reply with the argument, unlike
            ' AutoZeroWrite or DemandZeroWrite; only the reply is parsed into the cached fields.
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
            If status <> 0 Then
                PasswordSetWrite = status
                GoTo RET
            End If
            m_MaintePasswordOnOff.Read = CInt(ret.Substring(10, 1))
            m_MaintePassword.Read = ret.Substring(12, 4)

            PasswordSetWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            PasswordSetWrite = -9
        End Try
RET:
    End Function
    ''' <summary>
    ''' Gives access to the structure whose R.Ch array PortChannelRead and PortChannelWrite fill;
    ''' assigning a new value changes the array those methods write into, and its length decides how
    ''' many reply fields they parse.
    ''' </summary>
    Public Property cmdUG() As BaseCommunication.ResponseByteChCmd
        Get
            Return m_UG
        End Get
        Set(ByVal Value As BaseCommunication.ResponseByteChCmd)
            m_UG = Value
        End Set
    End Property
    ''' <summary>
    ''' The function for Reading ch.... values. R can obtain the current value from the connected DR.
    ''' </summary>
    ''' <remarks>ch.... value reading.</remarks>
    Public Function PortChannelRead() As Integer
        Try
            Dim retArray As String()
            Dim cmd As String, arg As String, status As Integer, dat As String
            Dim operatorCode As String
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG"
            operatorCode = "R"
            arg = ""
            dat = ""
            ' Sends "UG" with operator "R". The reply is then trimmed and split, and its fields
            ' are mapped onto m_UG.R.Ch.
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                PortChannelRead = status
                GoTo RET
            End If
            ' Drops the last four characters of the reply before splitting, so they never become
            ' part of a field; Mid starts at position 1 here, not 0.
            dat = Mid(dat, 1, Len(dat) - 4)
            ' After the split, the first two comma-separated fields are skipped; for example, with
            ' fields "a","b","3","0" and a two-element Ch array, Ch becomes {3, 0}.
            retArray = Split(dat, ",")
            ' The loop count comes from Ch.Length, not from the reply: fewer than Ch.Length + 2
            ' fields raises an index error, and a field outside 0 to 255 fails CByte, both ending
            ' in -9.
            For i As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(i) = CByte(retArray(i + 2))
            Next i
            PortChannelRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            PortChannelRead = -9
        End Try
RET:
    End Function


    ''' <summary>
    ''' Sends the channel list under "UG" with operator "W" and parses the reply the same way as
    ''' PortChannelRead, so after success m_UG.R.Ch holds the device's values, not lst; an empty lst
    ''' sends an empty argument.
    ''' </summary>
    Public Function PortChannelWrite(ByVal lst() As Integer) As Integer
        Try
            Dim retArray As String()
            Dim cmd As String, arg As String, status As Integer, dat As String
            Dim operatorCode As String
            Dim op As String
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG"
            operatorCode = "W"
            arg = ""
            op = ""
            ' Comma-joins the channel values passed in lst. op is empty on the first
            ' pass, so there is no leading comma: {1,0,2} becomes "1,0,2".
            For i As Integer = 0 To lst.Length - 1
                arg &= op
                op = ","
                arg &= lst(i)
            Next
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                PortChannelWrite = status
                GoTo RET
            End If
            dat = Mid(dat, 1, Len(dat) - 4)
            retArray = Split(dat, ",")
            For i As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(i) = CByte(retArray(i + 2))
            Next i

            PortChannelWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            PortChannelWrite = -9
        End Try
RET:
    End Function

    Public Overrides Function AutoZeroRead() As Integer
        'This Subroutine In Order To Read  ZERO : 0 = OFF  or  1 = ON
        'COMMENT:I FOLLOW THE SPECIFICATION
        Try
            ' Cleared to 0 before the exchange, so a failed send or a non-numeric reply leaves 0
            ' instead of the previous reading.
            m_AutoZero.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SJ", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                AutoZeroRead = status
                GoTo RET
            End If
            ' The digit at index 10 is stored only when IsNumericComma accepts it; otherwise the
            ' cached value stays 0 and the method still returns 0.
            If IsNumericComma(dat.Substring(10, 1)) = True Then
                m_AutoZero.Read = CInt(dat.Substring(10, 1))
            End If

            AutoZeroRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            AutoZeroRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Written Automatic Zero correction confirmation 
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        'Summary  : This subroutine In order to Written  ZERO : 0 = OFF  or  1 = ON
        'COMMENT:I FOLLOW THE SPECIFICATION
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SJ", arg As String, status As Integer, ret As String, cnt As Integer
            Dim operatorCode As String = "W"
            ' Assigning the Integer to a String gives its decimal text, for example 1 becomes "1";
            ' the echo check below compares the reply against this text.
            arg = AutoZero
            ret = ""
            cnt = 1
            ' Resends until the reply echoes arg. cnt starts at 1 and -5 is returned once cnt
            ' exceeds MaxRetry, so there are MaxRetry + 1 sends in total; with MaxRetry = 2, the
            ' sends happen at cnt 1, 2 and 3, and the third mismatch returns -5.
            Do
                status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
                If status <> 0 Then
                    AutoZeroWrite = status
                    GoTo RET
                End If
                ' The echo is compared from index 10 over arg.Length characters; a reply shorter
                ' than 10 + arg.Length makes Substring throw, which leaves the loop through the
                ' Catch with -9 rather than retrying.
                If arg = ret.Substring(10, arg.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    AutoZeroWrite = -5
                    GoTo RET
                End If
                cnt += 1
            Loop
            ' Reached only after a matching echo, so the cached value comes from the first reply
            ' character at index 10.
            m_AutoZero.Read = CInt(ret.Substring(10, 1))

            AutoZeroWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            AutoZeroWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Read Depth of Demand Zero correction
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function DemandZeroRead() As Integer
        Try
            ' Reset to 0 first, so a failure leaves 0 instead of the last depth read.
            m_DemandZero = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SG", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                DemandZeroRead = status
                GoTo RET
            End If
            ' The "&H" prefix makes CInt read the character at index 10 as one hexadecimal digit,
            ' so "A" gives 10 and "F" gives 15; a character outside 0-9 and A-F throws and returns
            ' -9.
            m_DemandZero = CInt("&H" & dat.Substring(10, 1))
            DemandZeroRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            DemandZeroRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Set Depth of Demand Zero correction
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SG", arg As String, status As Integer, ret As String, cnt As Integer
            Dim operatorCode As String = "W"
            ' Hex yields upper-case digits without padding, for example 10 becomes "A"; the echo
            ' check compares as many characters as Hex produced.
            arg = Hex(DemandZero)
            ret = ""
            cnt = 1
            Do
                status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
                If status <> 0 Then
                    DemandZeroWrite = status
                    GoTo RET
                End If
                If arg = ret.Substring(10, arg.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    DemandZeroWrite = -5
                    GoTo RET
                End If
                cnt += 1
            Loop
            ' After the echo matches, only the single character at index 10 is decoded as
            ' hexadecimal into m_DemandZero.
            m_DemandZero = CInt("&H" & ret.Substring(10, 1))
            DemandZeroWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            DemandZeroWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Time / Level of Confirmation
    '/////////////////////////////////////////////////////////////////
    Public ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        Get
            ' Filled by SetConfirmationBeepRead and SetConfirmationBeepWrite: index 0 holds the
            ' decimal digit at reply index 10 and index 1 the two hexadecimal digits at index 12.
            ' Any other Index depends on the array's size.
            Return m_SetConfirmationBeep(Index)
        End Get
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Read Time / Level of Confirmation
    '/////////////////////////////////////////////////////////////////
    Public Function SetConfirmationBeepRead() As Integer
        Try
            m_ConfirmationBeep.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XB", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                SetConfirmationBeepRead = status
                GoTo RET
            End If
            ' Reply layout is one decimal digit at index 10, one skipped character at 11, then two
            ' hexadecimal digits at 12 and 13; a reply "1,1E" starting at index 10 gives 1 and 30.
            m_SetConfirmationBeep(0) = CInt(dat.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & dat.Substring(12, 2))

            SetConfirmationBeepRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            SetConfirmationBeepRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : This subroutine In order to Written Time / Level of Confirmation
    '/////////////////////////////////////////////////////////////////
    Public Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XB", arg As String, status As Integer, ret As String, cnt As Integer
            Dim operatorCode As String = "W"
            ' sec is sent as upper-case hexadecimal padded to two digits; for example, typ = 1 and
            ' sec = 5 give "1,05", and typ = 1 and sec = 30 give "1,1E".
            arg = typ & "," & Hex(sec).PadLeft(2, "0"c)
            ret = ""
            cnt = 1
            Do
                status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
                If status <> 0 Then
                    SetConfirmationBeepWrite = status
                    GoTo RET
                End If
                ' Same echo-and-retry rule as AutoZeroWrite: the reply must repeat arg from index
                ' 10, with at most MaxRetry resends before -5.
                If arg = ret.Substring(10, arg.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    SetConfirmationBeepWrite = -5
                    GoTo RET
                End If
                cnt += 1
            Loop
            m_SetConfirmationBeep(0) = CInt(ret.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & ret.Substring(12, 2))

            SetConfirmationBeepWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            SetConfirmationBeepWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : status byte for clear NCI
    '/////////////////////////////////////////////////////////////////
    Public ReadOnly Property ClearNCI() As String
        Get
            Return m_ClearNCI
        End Get
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read staus of NCI
    '/////////////////////////////////////////////////////////////////
    Public Function ClearNCIRead() As Integer
        Try
            ' Cleared to Nothing before the exchange. Afterwards the field is Nothing after any
            ' failure except -3, an empty string after -3, and the reply character at index 10 on
            ' success.
            m_ClearNCI = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MX", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                ' A -3 status leaves an empty string instead of Nothing, so a caller reading
                ' ClearNCI can tell that status apart from other failures; the status itself is
                ' still returned.
                If status = -3 Then m_ClearNCI = ""
                ClearNCIRead = status
                GoTo RET
            End If
            m_ClearNCI = dat.Substring(10, 1)

            ClearNCIRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ClearNCIRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : status byte of result Auto test NCI
    '/////////////////////////////////////////////////////////////////
    Public ReadOnly Property NCItype() As Integer
        Get
            Return m_NCItype
        End Get
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read result of Auto test NCI (only EAGLE3)
    '/////////////////////////////////////////////////////////////////
    Public Function NCItypeRead() As Integer
        Try
            ' Starts at 0; on a -3 status it becomes -1 and other failures leave 0, so NCItype
            ' alone separates the two cases.
            m_NCItype = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MY", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                If status = -3 Then m_NCItype = -1
                NCItypeRead = status
                GoTo RET
            End If
            m_NCItype = CInt(dat.Substring(10, 1))
            NCItypeRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            NCItypeRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Start Auto test NCI (only EAGLE3)
    '/////////////////////////////////////////////////////////////////
    Public Function NCItypeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MY", arg As String, status As Integer, ret As String
            Dim operatorCode As String = "W"
            ' The Integer is sent as its decimal text once, with no echo check; the reply digit at
            ' index 10 then overwrites m_NCItype, the same field NCItypeRead fills.
            arg = dat
            ret = ""

            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
            If status <> 0 Then
                NCItypeWrite = status
                GoTo RET
            End If
            m_NCItype = CInt(ret.Substring(10, 1))
            NCItypeWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            NCItypeWrite = -9
        End Try
RET:
    End Function

    '/////////////////////////////////////////////////////////////////
    'Summary  : The status of NCI
    '/////////////////////////////////////////////////////////////////
    Public ReadOnly Property NCIstatus() As String
        Get
            Return m_NCIstatus
        End Get
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read result of NCI (ALL94a00-U4 or higher)
    '/////////////////////////////////////////////////////////////////
    Public Function NCIstatusRead() As Integer
        Try
            ' Nothing after a failure other than -3; the status -3 gives five dashes, the same
            ' width as the five characters taken from a successful reply.
            m_NCIstatus = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MZ", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                If status = -3 Then m_NCIstatus = "-----"
                NCIstatusRead = status
                GoTo RET
            End If
            ' The reply must hold at least 15 characters, or Substring throws and the method
            ' returns -9 with the field still Nothing.
            m_NCIstatus = dat.Substring(10, 5)
            NCIstatusRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            NCIstatusRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Start NCI (ALL94a00-U4 or higher)
    '/////////////////////////////////////////////////////////////////
    Public Function NCIstatusWrite(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MZ", arg As String, status As Integer, ret As String
            Dim operatorCode As String = "W"
            ' The string is sent as given, with no echo check; the five reply characters from
            ' index 10 then replace m_NCIstatus just as in NCIstatusRead.
            arg = dat
            ret = ""

            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
            If status <> 0 Then
                NCIstatusWrite = status
                GoTo RET
            End If
            m_NCIstatus = ret.Substring(10, 5)
            NCIstatusWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            NCIstatusWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : The language setting value
    '/////////////////////////////////////////////////////////////////
    Public Property Language() As Integer
        Get
            Return m_Language
        End Get
        Set(ByVal Value As Integer)
            ' Only the cached value changes; nothing is sent to the device until LanguageWrite is
            ' called.
            m_Language = Value
        End Set
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : System reads the present lanuage setting.
    '/////////////////////////////////////////////////////////////////
    Friend Function LanguageRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "EJ", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                LanguageRead = status
                GoTo RET
            End If
            ' Two characters from index 10 are read as a decimal number, so "03" gives 3; failures
            ' leave the previous m_Language in place because this method does not reset it.
            m_Language = CInt(dat.Substring(10, 2))
            LanguageRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            LanguageRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Language Setting: System writes Lang into the DR.
    '/////////////////////////////////////////////////////////////////
    Friend Function LanguageWrite(ByVal Lang As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "EJ", arg As String, status As Integer, ret As String
            Dim operatorCode As String = "W"
            ' Padded to two digits to match the two-character field that LanguageRead parses, so 3
            ' becomes "03"; values of 100 or more are sent longer and are not cut.
            arg = CStr(Lang).PadLeft(2, "0"c)
            ret = ""

            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
            If status <> 0 Then
                LanguageWrite = status
                GoTo RET
            End If
            m_Language = CInt(ret.Substring(10, 2))
            LanguageWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            LanguageWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read From Lower limit data
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function ZeroSuppressRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "US", arg As String, status As Integer, dat As String, index As Integer
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                ZeroSuppressRead = status
                GoTo RET
            End If
            ' The reply holds one digit per sensor in consecutive characters from index 10 with no
            ' separators, and SensorCmd7Count decides how many are read; a non-digit throws and
            ' ends in -9.
            For index = 0 To SensorCmd7Count - 1
                m_ZeroSuppress.Data(index) = CInt(dat.Substring(10 + index, 1))
            Next

            ZeroSuppressRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ZeroSuppressRead = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Write down lower limit
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "US", arg As String, status As Integer, ret As String, index As Integer, cnt As Integer
            Dim operatorCode As String = "W"
            arg = ""
            ret = ""
            Dim op As String = ""
            ' Joins the first SensorCmdCount entries of sensorPlusOne with commas, for example
            ' {1,0,2} gives "1,0,2"; an array shorter than SensorCmdCount raises an index error
            ' that returns -9.
            For index = 0 To SensorCmdCount - 1
                arg &= op & sensorPlusOne(index)
                op = ","
            Next
            ret = ""
            cnt = 1
            Do
                status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
                If status <> 0 Then
                    ZeroSuppressWrite = status
                    GoTo RET
                End If
                ' The reply must echo the whole comma-separated list from index 10; a mismatch
                ' resends up to MaxRetry more times before -5.
                If arg = ret.Substring(10, arg.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    ZeroSuppressWrite = -5
                    GoTo RET
                End If
                cnt += 1
            Loop
            ' The echoed list is split on commas and the first SensorCmd7Count fields are stored,
            ' so the argument built from SensorCmdCount entries must yield at least that many
            ' fields.
            For index = 0 To SensorCmd7Count - 1
                m_ZeroSuppress.Data(index) = CInt(Split(ret.Substring(10, arg.Length), ",")(index))
            Next
            ZeroSuppressWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ZeroSuppressWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read Follower value (On, Off)
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function ZeroFollowerRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UZ", arg As String, status As Integer, dat As String, index As Integer
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                ZeroFollowerRead = status
                GoTo RET
            End If
            For index = 0 To SensorCmd7Count - 1
                ' Reads one digit per sensor from consecutive characters starting at index 10, the
                ' same layout ZeroSuppressRead uses.
                m_ZeroFollower.Read.Sensor(index) = CInt(dat.Substring(10 + index, 1))
            Next

            ZeroFollowerRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ZeroFollowerRead = -9
        End Try
RET:
    End Function

    '/////////////////////////////////////////////////////////////////
    'Summary  : Set Follower value (On, Off)
    '/////////////////////////////////////////////////////////////////
    Public Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UZ", arg As String, status As Integer, ret As String, index As Integer
            Dim operatorCode As String = "W"
            arg = ""
            ret = ""
            Dim op As String = ""
            Dim op1 As String = ""
            ' Builds a comma list from the first SensorCmd7Count entries; it is sent once with no
            ' echo check, and the reply span of arg.Length characters from index 10 is split and
            ' stored per sensor.
            For index = 0 To SensorCmd7Count - 1
                arg = arg & op1 & sensorPlusOne(index)
                op1 = ","
            Next
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, ret, 10, "02")
            If status <> 0 Then
                ZeroFollowerWrite = status
                GoTo RET
            End If
            For index = 0 To SensorCmd7Count - 1
                m_ZeroFollower.Read.Sensor(index) = CInt(Split(ret.Substring(10, arg.Length), ",")(index))
            Next
            ZeroFollowerWrite = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ZeroFollowerWrite = -9
        End Try
RET:
    End Function
    '/////////////////////////////////////////////////////////////////
    'Summary  : LEL Type status
    '/////////////////////////////////////////////////////////////////
    Public ReadOnly Property LELType() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_LELType
        End Get
    End Property
    '/////////////////////////////////////////////////////////////////
    'Summary  : Read LEL Type
    '/////////////////////////////////////////////////////////////////
    Public Function LELTypeRead() As Integer
        Try
            ' Reset to 0 before the exchange, so a failed send or parse leaves 0 while the status
            ' or -9 is returned.
            m_LELType.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LJ", arg As String, status As Integer, dat As String
            Dim operatorCode As String = "R"
            arg = ""
            dat = ""
            status = MakeCmdStrAndSendCmdStr(cmd, operatorCode, arg, CHAR_EOT, dat, 10, "02")
            If status <> 0 Then
                LELTypeRead = status
                GoTo RET
            End If
            m_LELType.Read = CInt(dat.Substring(10, 1))

            LELTypeRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            LELTypeRead = -9
        End Try
RET:
    End Function
End Class
