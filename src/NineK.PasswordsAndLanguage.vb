' Implements one device's settings commands, each sent by MakeCmdStrAndSendCmdStr as a two-letter
' command code, an "R" (read) or "W" (write) letter and a parameter string. Every command method
' first sets m_CommTimeOut to g_Setting.TimeOutA, then reads fixed character positions of the
' reply, starting at offset 10, into a cached member field that a property exposes. Write methods
' parse the device's reply into the same field as the matching read, so a property shows the
' device's answer after either call. Several writes resend until the reply echoes the parameter. A
' nonzero send code is returned unchanged, and any exception, including a reply too short to
' parse, returns -9.
Option Explicit On
Partial Public Class NineK
    Inherits BaseDevice

    'SA Auto Cal Density Write
    ''' <summary>
    ''' Writes the auto-cal density for one gas and reads the device's echo back into m_SA. Returns
    ''' 0 on success, the send routine's code on a transport error, -5 when the echo never matches,
    ''' and -9 on any exception.
    ''' </summary>
    Public Overloads Function AutoCALDensityWrite(ByVal gas As Integer, ByVal dat As ResponseSA) As Integer
        Try
            Dim receiveData() As String
            Dim cmd As String
            Dim param As String
            Dim ch As String
            Dim outStr As String
            Dim pntret As Integer
            Dim Result As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SA"
            ch = "W"
            outStr = ""
            param = ""
            ' String.Concat called through the instance with one argument just yields the gas
            ' number as two uppercase hex digits, so gas 10 becomes "0A" and gas 3 becomes "03".
            param = param.Concat(gas.ToString("X2"))
            ' The range string follows a comma, and the data is left-padded with spaces to eight
            ' characters. For gas 3, RangeStr "1" and Data "12.5", param becomes "03,1    12.5".
            param = param + "," + dat.R.RangeStr
            param = param + dat.R.Data.PadLeft(8)

            Dim x As Integer

            outStr = ""

            ' x counts sends. A mismatch with x already above MaxRetry returns -5, so the loop
            ' sends at most MaxRetry + 1 times. With MaxRetry = 3, the fourth mismatching reply
            ' ends the call with -5.
            x = 1
            Do
                Result = MakeCmdStrAndSendCmdStr(cmd, ch, param, EOT, outStr, 10, "02")
                If Result <> 0 Then Return Result

                ' The reply must echo param starting at offset 10. A reply shorter than 10 +
                ' param.Length makes Substring throw, which the Catch turns into -9 rather than a
                ' retry.
                If param <> outStr.Substring(10, param.Length) Then
                    If x > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    x += 1
                Else
                    Exit Do
                End If
            Loop


            ' Removing the last four characters leaves the final comma field holding only data.
            outStr = Mid(outStr, 1, Len(outStr) - 4) '取出計算部份
            ' After the split, field 2 is the gas index in hex and field 3 is the range character
            ' followed by the data.
            receiveData = Split(outStr, ",")

            ' The m_SA slot comes from the reply's hex index field, not from the gas argument.
            ' "&H0A" parses to 10, and a non-hex field throws, which gives -9.
            With m_SA(CByte("&H" & receiveData(2)))
                ' The first character of field 3 is the range and the rest is the data. The
                ' numeric value is built from that data and the point setting currently cached in
                ' m_Point.Read for this gas.
                .R.RangeStr = Mid(receiveData(3), 1, 1)
                .R.Data = Mid(receiveData(3), 2)
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))
            End With

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    'S4 LCG limit concentration read
    ''' <summary>
    ''' Idx indexes m_S4 directly, and an index outside the array throws here without being caught.
    ''' </summary>
    Public Property cmdS4(ByVal Idx As Integer) As ResponseS4
        Get
            ' The getter returns whatever LimitCalConsRead last stored in that slot.
            Return m_S4(Idx)
        End Get
        Set(ByVal Value As ResponseS4)
            m_S4(Idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the lower and upper limit concentrations for one gas into m_S4, returning 0, the send
    ''' code, or -9.
    ''' </summary>
    Public Function LimitCalConsRead(ByVal gas As Integer) As Integer
        Try
            Dim receiveData() As String
            Dim cmd As String
            Dim param As String
            Dim ch As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "S4"
            ch = "R"
            ' The gas number is sent as two zero-padded decimal digits (gas 7 becomes "07", gas 12
            ' becomes "12"), while the slot index below is parsed from the reply as hex.
            param = CStr(gas).PadLeft(2, "0"c)
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, ch, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            outStr = Mid(outStr, 1, Len(outStr) - 4) '取出計算部份
            receiveData = Split(outStr, ",")

            ' Field 3 holds the lower limit and field 4 the upper limit. Each is one range
            ' character followed by data, and each is converted with the same per-gas point
            ' setting.
            With m_S4(CByte("&H" & receiveData(2)))
                .R.LimitLower.RangeStr = Mid(receiveData(3), 1, 1)
                .R.LimitLower.Data = Mid(receiveData(3), 2)
                .R.LimitLower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitLower.Data, m_Point.Read.Point(gas))

                .R.LimitUpper.RangeStr = Mid(receiveData(4), 1, 1)
                .R.LimitUpper.Data = Mid(receiveData(4), 2)
                .R.LimitUpper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitUpper.Data, m_Point.Read.Point(gas))
            End With

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#Region "User Password"
    'MO user password
    ReadOnly Property UserPasswordOnOff As StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    ReadOnly Property UserPassword As StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property
    ''' <summary>
    ''' Reads the user password state. The reply holds the on/off flag at offset 10 and a
    ''' four-character password at offsets 12 to 15.
    ''' </summary>
    Function UserPasswordSetRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "MO"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' CInt of the single flag character throws on a non-digit, and the call then returns
            ' -9 with the cached values partly updated.
            m_UserPasswordOnOff.Read = CInt(outStr.Substring(10, 1))
            m_UserPassword.Read = outStr.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "isOn,dat" (for example 1 and "1234" give "1,1234") once, with no echo comparison. The
    ''' reply, parsed like a read, replaces the cached flag and password.
    ''' </summary>
    Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "MO"
            cmd1 = "W"
            param = CStr(isOn) + "," + dat
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_UserPasswordOnOff.Read = CInt(outStr.Substring(10, 1))
            m_UserPassword.Read = outStr.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "Maintenance Password"
    'MP maintenance password

    ReadOnly Property MaintePasswordOnOff As StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    ReadOnly Property MaintePassword As StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property
    ''' <summary>
    ''' Same reply layout as the user password read: a flag at offset 10 and four password
    ''' characters at offsets 12 to 15.
    ''' </summary>
    Function MaintePasswordSetRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "MP"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_MaintePasswordOnOff.Read = CInt(outStr.Substring(10, 1))
            m_MaintePassword.Read = outStr.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the MP command, so this writes the maintenance password settings that
    ''' MaintePasswordSetRead reads back. It makes one attempt, with no echo check.
    ''' </summary>
    Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "MP"
            cmd1 = "W"
            param = CStr(isOn) + "," + dat
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_MaintePasswordOnOff.Read = CInt(outStr.Substring(10, 1))
            m_MaintePassword.Read = outStr.Substring(12, 4)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "Current Outputs"
    'PG current output protect
    ReadOnly Property PasswordProtectOnOff As StructureCommandResponse4
        Get
            Return m_PasswordProtectOnOff
        End Get
    End Property
    ''' <summary>
    ''' Reads the single PG protect flag at reply offset 10 into m_PasswordProtectOnOff.
    ''' </summary>
    Function PasswordProtectRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "PG"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_PasswordProtectOnOff.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the flag as its decimal text once and caches the flag the reply returns at offset 10.
    ''' </summary>
    Function PasswordProtectWrite(ByVal isOn As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "PG"
            cmd1 = "W"
            param = CStr(isOn)
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_PasswordProtectOnOff.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "Language"
    'EJ language
    Property Language As Integer
        Get
            ' The setter only changes the cached value. Nothing is sent to the device unless
            ' LanguageWrite is called.
            Return m_Language
        End Get
        Set(value As Integer)
            m_Language = value
        End Set
    End Property
    Friend Function LanguageRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "EJ"
            cmd1 = "R"
            param = ""
            outStr = ""
            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' The language is two digits at offsets 10 and 11, so "05" becomes 5.
            m_Language = CInt(outStr.Substring(10, 2))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Friend Function LanguageWrite(ByVal Lang As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "EJ"
            cmd1 = "W"
            ' The language is zero-padded to two digits (3 becomes "03") to match the
            ' two-character field that the read parses.
            param = CStr(Lang).PadLeft(2, "0"c)
            outStr = ""
            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_Language = CInt(outStr.Substring(10, 2))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'CE enable chinese
    Property EnableChinese As Boolean
        Get
            Return m_EnableChinese
        End Get
        Set(value As Boolean)
            ' As with Language, setting this property changes only the cached flag;
            ' EnableChineseWrite sends it.
            m_EnableChinese = value
        End Set
    End Property
    Friend Function EnableChineseRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "CE"
            cmd1 = "R"
            param = ""
            outStr = ""
            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' Only a reply digit equal to 1 gives True, and any other digit gives False. A
            ' non-numeric character makes CDbl throw, and the call returns -9.
            m_EnableChinese = IIf(CDbl(outStr.Substring(10, 1)) = 1, True, False)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Friend Function EnableChineseWrite(ByVal enable As Boolean) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "CE"
            cmd1 = "W"
            ' IIf returns an Object, so CStr turns the chosen 1 or 0 into the one-character
            ' parameter "1" or "0".
            param = CStr(IIf(enable, 1, 0))
            outStr = ""
            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_EnableChinese = IIf(CDbl(outStr.Substring(10, 1)) = 1, True, False)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region


    'U8 display setting
    ReadOnly Property DispSetting As StructureCommandResponse4
        Get
            Return m_DispSetting
        End Get
    End Property
    Function DispSettingRead() As Integer
        Try
            ' The cached value is cleared before sending, so a failed or unparsable reply leaves 0
            ' instead of an older setting.
            m_DispSetting.Read = 0

            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "U8"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_DispSetting.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function DispSettingWrite(ByVal OnOff As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer
            Dim x As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "U8"
            cmd1 = "W"
            param = CStr(OnOff)
            outStr = ""

            ' This uses the same echo-and-retry scheme as AutoCALDensityWrite: up to MaxRetry + 1
            ' sends, then -5 if the reply never repeats param at offset 10.
            x = 1
            Do
                reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
                If reInt <> 0 Then Return reInt

                If param <> outStr.Substring(10, param.Length) Then
                    If x > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    x += 1
                Else
                    Exit Do
                End If
            Loop

            m_DispSetting.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'OI initial go
    ''' <summary>
    ''' typ 0 is the first flag in the reply, and typ 1 the second.
    ''' </summary>
    ReadOnly Property InitialGo(ByVal typ As Integer) As Short
        Get
            ' Each slot is -1 after a read or write that did not reach parsing, and otherwise
            ' holds the digit from the last reply.
            Return m_OI(typ)
        End Get
    End Property
    Function InitialGoRead() As Integer
        Try
            ' Both flags are preset to -1 so that an early return or exception leaves a
            ' recognisable "not read" state.
            m_OI(0) = -1
            m_OI(1) = -1

            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "OI"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' The two flags are single digits at offsets 10 and 12 of the reply.
            m_OI(0) = CShort(outStr.Substring(10, 1))
            m_OI(1) = CShort(outStr.Substring(12, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Try
            m_OI(0) = -1
            m_OI(1) = -1

            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer
            Dim x As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "OI"
            cmd1 = "W"
            ' The parameter is "bump,cal", for example 1 and 0 give "1,0".
            param = CStr(bump) + "," + CStr(cal)
            outStr = ""

            x = 1
            ' One send is made here, and the reply is parsed without comparing it to param, unlike
            ' DispSettingWrite.
            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_OI(0) = CShort(outStr.Substring(10, 1))
            m_OI(1) = CShort(outStr.Substring(12, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'WB leak
    ReadOnly Property Leak As WBStructure
        Get
            Return m_WB
        End Get
    End Property
    Function LeakRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "WB"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' The three leak settings are single digits at offsets 10, 12 and 14, in the order
            ' on/off, FS, buzzer.
            m_WB.LeakOnOff = CInt(outStr.Substring(10, 1))
            m_WB.LeakFS = CInt(outStr.Substring(12, 1))
            m_WB.LeakBuzzer = CInt(outStr.Substring(14, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function LeakWrite(ByVal isOn As Integer, ByVal fs As Integer, ByVal buzzer As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "WB"
            cmd1 = "W"
            ' The parameter order matches the reply layout: isOn, fs, buzzer, for example "1,0,1".
            param = CStr(isOn) + "," + CStr(fs) + "," + CStr(buzzer)
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            m_WB.LeakOnOff = CInt(outStr.Substring(10, 1))
            m_WB.LeakFS = CInt(outStr.Substring(12, 1))
            m_WB.LeakBuzzer = CInt(outStr.Substring(14, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

#Region "Calibration Period"
    'SC calibration interval
    Public Overrides Function CalibrationIntervalRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            ' The interval is reset to 0 first, so a failed send or an ACK-only reply leaves 0.
            m_CalibrationInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SC"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' Chr(6) is the ASCII ACK character. When it sits at offset 10 the reply carries no
            ' value and the interval stays 0. Otherwise four hex characters are parsed, so "00B4"
            ' gives 180.
            If outStr.Substring(10, 1) <> Chr(6) Then m_CalibrationInterval.Read = CInt("&H" + outStr.Substring(10, 4))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer
            Dim x As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SC"
            cmd1 = "W"
            ' The period is sent as uppercase hex padded to four characters, so 180 becomes
            ' "00B4", the same four-character field that the read parses.
            param = Hex(calibrationPeriod).PadLeft(4, "0"c)
            outStr = ""

            x = 1
            Do
                reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
                If reInt <> 0 Then Return reInt

                ' The echo must repeat the hex string exactly; after MaxRetry + 1 mismatching
                ' sends the call returns -5.
                If param <> outStr.Substring(10, param.Length) Then
                    If x > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    x += 1
                Else
                    Exit Do
                End If
            Loop

            ' Unlike the read, this parse has no ACK check, because the loop only exits once
            ' offset 10 holds the echoed hex digits.
            m_CalibrationInterval.Read = CInt("&H" + outStr.Substring(10, 4))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'SD calibration reminder
    Public Overrides Function CalibrationReminderRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            ' The reminder is cleared before sending, so failure or an ACK-only reply leaves 0.
            m_CalibrationReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SD"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' When offset 10 is not ACK, the single digit there becomes the reminder flag.
            If outStr.Substring(10, 1) <> Chr(6) Then m_CalibrationReminder.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer
            Dim x As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SD"
            cmd1 = "W"
            ' The flag is sent as its decimal text and must come back unchanged at offset 10 for
            ' the loop to exit.
            param = CStr(isOn)
            outStr = ""

            x = 1
            Do
                reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
                If reInt <> 0 Then Return reInt

                If param <> outStr.Substring(10, param.Length) Then
                    If x > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    x += 1
                Else
                    Exit Do
                End If
            Loop

            m_CalibrationReminder.Read = CInt(outStr.Substring(10, 1))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'SM calibration period check method
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer

            ' The method is cleared to 0 before sending, in the same way as the interval and
            ' reminder reads.
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SM"
            cmd1 = "R"
            param = ""
            outStr = ""

            reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
            If reInt <> 0 Then Return reInt

            ' The one character at offset 10 is trimmed before CInt, and an ACK there leaves the
            ' value at 0.
            If outStr.Substring(10, 1) <> Chr(6) Then m_CalibrationPeriodCheckMethod.Read = CInt(outStr.Substring(10, 1).Trim())

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            Dim cmd As String
            Dim cmd1 As String
            Dim param As String
            Dim outStr As String
            Dim reInt As Integer
            Dim x As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SM"
            cmd1 = "W"
            ' For the single echoed character read back below to hold the whole setting,
            ' checkMethod must be a single digit. A longer parameter is compared in full at offset
            ' 10, but only its first digit is cached.
            param = CStr(checkMethod)
            outStr = ""

            x = 1
            Do
                reInt = MakeCmdStrAndSendCmdStr(cmd, cmd1, param, EOT, outStr, 10, "02")
                If reInt <> 0 Then Return reInt

                If param <> outStr.Substring(10, param.Length) Then
                    If x > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    x += 1
                Else
                    Exit Do
                End If
            Loop

            m_CalibrationPeriodCheckMethod.Read = CInt(outStr.Substring(10, 1).Trim())

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "SW switch"
    ''' <summary>
    ''' A plain cached value with no device command behind it; setting it sends nothing.
    ''' </summary>
    Property cmdSW As ResponseByteChCmd
        Get
            Return m_SW
        End Get
        Set(value As ResponseByteChCmd)
            m_SW = value
        End Set
    End Property
#End Region

End Class
