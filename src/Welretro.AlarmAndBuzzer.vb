' Reads and writes device settings (display period, units, alarm behaviour, buzzer, stealth,
' confirmation beep, calibration interval and reminder) by sending two-letter commands through
' MakeCmdStrAndSendCmdStr. Each read sends type "R" with empty data, and each write sends type "W"
' with the value encoded as decimal or hex text. Both parse the reply payload, which starts at
' character 10 of datRead, into a member field that a read-only property then returns. Every
' exchange first loads the shared m_CommTimeOut from g_Setting.TimeOutA. Methods return 0 on
' success and pass a nonzero sender result through unchanged. Some writes return -5 when the
' device never echoes the value, and every method returns -9 if anything throws.
Partial Public Class Welretro
    Inherits BaseDevice

#Region "Field"

    'Welretro Field Begins Here

#End Region

#Region "Properties"

    ''' <summary>
    ''' 設定 HC 裡程顯示週期 (GT)
    ''' </summary>
    ''' <remarks>
    ''' 參數:
    ''' 0:永久顯示 
    ''' 1:顯示 24 hr 
    ''' 2:顯示 24000 hr
    ''' </remarks>
    Public Function HCLongLifeWrite(ByVal dat As Integer) As Integer
        ' Sends GT with the integer as decimal text, so 2 becomes "2". It caches the single digit
        ' at payload position 10 in m_HCLongLife.Read, which is therefore the device's reply
        ' rather than the argument.
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "GT"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            ' datRead is filled by reference with the whole reply. The arguments ControlChar.EOT,
            ' 10 and "02" are passed identically by every command in this class.
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' Only one character is parsed. A reply shorter than 11 characters makes Substring
            ' throw, and a non-digit makes CInt throw; both end in -9.
            m_HCLongLife.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' HC 裡程顯示 (GY)
    ''' </summary>
    Public ReadOnly Property HCLongLifeDisp() As StructureCommandResponse4
        Get
            ' Holds whatever the last HCLongLifeDispRead or HCLongLifeDispWrite stored. It is not
            ' refreshed on access.
            Return m_HCLongLifeDisp
        End Get
    End Property
    Public Function HCLongLifeDispRead() As Integer
        Try
            ' Clearing before sending means a failed exchange leaves 0 here rather than an older
            ' value.
            m_HCLongLifeDisp.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "GY"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then
                ' Only a -3 result is marked with -1 in the cache, so callers can tell it apart
                ' from every other failure, which leaves 0.
                If iRet = -3 Then
                    m_HCLongLifeDisp.Read = -1
                End If
                Return iRet
            End If

            m_HCLongLifeDisp.Read = CInt(datRead.Substring(10, 1))

        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Single-shot GY write with no echo check. Whatever digit the device sends back is cached,
    ''' even if it differs from dat.
    ''' </summary>
    Public Function HCLongLifeDispWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "GY"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_HCLongLifeDisp.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' LEL type (LJ)
    ''' </summary>
    ''' <remarks>
    ''' 參數:
    ''' 0:可燃氣
    ''' 1:甲烷
    ''' </remarks>
    Public ReadOnly Property LELType() As StructureCommandResponse4
        Get
            ' Cached LJ value, set by LELTypeRead or LELTypeWrite.
            Return m_LELType
        End Get
    End Property
    Public Function LELTypeRead() As Integer
        Try
            ' Reset to 0 so a failed or throwing exchange does not leave a previous LEL type in
            ' place.
            m_LELType.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "LJ"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_LELType.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Writes LJ once and caches the returned digit. A mismatch with dat is not detected or
    ''' retried.
    ''' </summary>
    Public Function LELTypeWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "LJ"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_LELType.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' HC Unit(LK)
    ''' </summary>
    ''' <remarks>
    ''' 0:HC %vol
    ''' 1:ppmC
    ''' </remarks>
    Public ReadOnly Property HCmode() As StructureCommandResponse4
        Get
            ' Cached LK value. Only HCmodeRead sets it here.
            Return m_HCmode
        End Get
    End Property

    Public Function HCmodeRead() As Integer
        Dim CMD As String
        Dim Typ As String
        Dim datWrite As String
        Dim datRead As String
        Dim iRet As Integer
        Try
            ' Unlike the other reads, this resets the whole m_HCmode member, not just its Read
            ' field.
            m_HCmode = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            CMD = "LK"
            Typ = "R"

            datWrite = ""
            datRead = ""

            ' send
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' The value is parsed only when IsNumericComma accepts the character. Otherwise the
            ' method still returns 0 with the cache left in its reset state.
            If IsNumericComma(datRead.Substring(10, 1)) Then
                m_HCmode.Read = CInt(datRead.Substring(10, 1))
            End If
        Catch ex As Exception

            Return -9
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Span mode 顯示設定 (PN), 可選擇MAX或標準數值
    ''' </summary>
    ''' <remarks>
    ''' 0:MAX 顯示
    ''' 1:標準數值顯示
    ''' </remarks>
    Public Function SpanDispWrite(ByVal dat As Integer) As Integer
        ' Writes PN once and stores the echoed digit in m_SpanDisp, the same field SpanDispRead
        ' fills.
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "PN"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_SpanDisp.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    Public ReadOnly Property SpanDisp() As StructureCommandResponse4
        Get
            ' Reflects the last successful PN read or write.
            Return m_SpanDisp
        End Get
    End Property

    Public Function SpanDispRead() As Integer
        Try
            ' Zeroed first, so 0 after a failure is indistinguishable from a device reply of 0.
            m_SpanDisp.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "PN"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_SpanDisp.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' IR 單位設定 (GU)
    ''' </summary>
    ''' <remarks>
    ''' 0:vol%
    ''' 1:LEL
    ''' </remarks>
    Public ReadOnly Property IRUnit() As StructureCommandResponse4
        Get
            ' Cached GU value, set by IRUnitRead and IRUnitWrite.
            Return m_IRUnit
        End Get
    End Property
    Public Function IRUnitRead() As Integer
        Try
            ' Reset before sending so the cache never outlives a failed read.
            m_IRUnit.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "GU"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_IRUnit.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Writes GU once and caches the returned digit.
    ''' </summary>
    Public Function IRUnitWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "GU"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_IRUnit.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' IR 空氣(S7)
    ''' </summary>
    Public ReadOnly Property IRAir() As Integer
        Get
            ' Unlike most settings here, this is a plain integer rather than a
            ' StructureCommandResponse4.
            Return m_IRAir
        End Get
    End Property
    Public Function IRAirRead() As Integer
        Try
            ' Cleared to 0 first, so 0 is also the value seen after any failure.
            m_IRAir = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "S7"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_IRAir = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Writes S7 once and stores the reply digit in m_IRAir.
    ''' </summary>
    Public Function IRAirWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "S7"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(dat, String)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_IRAir = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' 警報間隔設定 (AP)
    ''' </summary>
    ''' <remarks>
    ''' 0:無效
    ''' 1:有效
    ''' </remarks>
    Public Overrides Function AlarmPatternRead() As Integer
        ' Overrides the BaseDevice member with the AP command.
        Try
            m_AlarmPattern.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AP"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' When the first payload character is the ACK control character, nothing is parsed.
            ' Read stays 0 and the method still returns 0.
            If datRead.Substring(10, 1) <> ControlChar.ACK Then
                m_AlarmPattern.Read = CInt(datRead.Substring(10, 1))
            End If
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Unlike the single-shot writes, this resends AP until the device echoes the value back.
    ''' </summary>
    Public Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AP"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(isOn, String)
            Dim datRead As String = ""
            Dim iRet As Integer
            ' i counts attempts. With MaxRetry = 3, attempts 1 to 4 are sent; after the fourth
            ' mismatch, i = 4 > 3 and -5 is returned, so at most MaxRetry + 1 sends occur.
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
                ' A transport failure ends the loop at once without retrying.
                If iRet <> 0 Then Return iRet

                ' The echo is compared over the exact length sent, so isOn = 1 compares "1" with
                ' one character at position 10.
                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop
            ' Reached only after a matching echo, so the cache equals the written value.
            m_AlarmPattern.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' TWA 設定 (AM)
    ''' </summary>
    Public ReadOnly Property TWA_A1H() As StructureCommandResponse4
        Get
            ' Cached AM value, set by TWA_A1HRead or TWA_A1HWrite.
            Return m_TWA_A1H
        End Get
    End Property

    Public Function TWA_A1HRead() As Integer
        Try
            m_TWA_A1H.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AM"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' The character is parsed as one hex digit, so "A" gives 10 and the readable range is
            ' 0 to 15.
            m_TWA_A1H.Read = CInt("&H" & datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    Public Function TWA_A1HWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AM"
            Dim Typ As String = "W"
            ' Hex has no padding, so 10 is sent as "A". The reply parse at 460 reads one hex digit
            ' only.
            Dim datWrite As String = Hex(dat)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_TWA_A1H.Read = CInt("&H" & datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' Alarm Function (AF)
    ''' </summary>
    ''' <remarks>
    ''' Bit 0,1,2,3 Off Screen
    ''' Bit 4, 5, 6, 7 Lamp Flick
    ''' </remarks>
    Public ReadOnly Property AlarmFunction() As StructureCommandResponse4
        Get
            ' Cached AF value; bit meanings are in the remarks above.
            Return m_AlarmFunction
        End Get
    End Property

    Public Function AlarmFunctionRead() As Integer
        Try
            m_AlarmFunction.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AF"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' One hex character carries four bits, so "C" (1100) yields 12 with bits 2 and 3 set.
            m_AlarmFunction.Read = CInt("&H" & datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    Public Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Dim iRet As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AF"
            Dim Typ As String = "W"
            ' Encoded with Hex and no padding, matching the one-digit hex parse below.
            Dim datWrite As String = Hex(dat)
            Dim datRead As String = ""

            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet
            m_AlarmFunction.Read = CInt("&H" & datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' 暗記設定 (B0)
    ''' </summary>
    ''' <remarks>
    ''' 0:無效
    ''' 1:低 
    ''' 2:中
    ''' 3:高
    ''' </remarks>
    Public ReadOnly Property Stealth(ByVal Index As Integer) As Integer
        Get
            ' Index 0 holds the first B0 field and index 1 the second. Other indexes are not
            ' filled by StealthRead or StealthWrite.
            Return m_Stealth(Index)
        End Get

    End Property
    Public Function StealthRead() As Integer
        Try

            ' Both slots are cleared before sending, so a failure leaves 0 in each.
            m_Stealth(0) = 0
            m_Stealth(1) = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "B0"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' Position 11 is skipped as the separator between the two values. A payload "2,1"
            ' gives 2 and 1.
            m_Stealth(0) = CInt(datRead.Substring(10, 1))
            m_Stealth(1) = CInt(datRead.Substring(12, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0

    End Function

    ''' <summary>
    ''' Sends typ and moter as "typ,moter" and retries until the device echoes the full string.
    ''' </summary>
    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "B0"
            Dim cmdType As String = "W"
            ' Each value is one decimal digit for the fixed-position parse below to hold. For
            ' example, typ = 2 and moter = 1 send "2,1".
            Dim datWrite As String = CType(typ, String) & "," & CType(moter, String)
            Dim datRead As String = ""

            Dim iRet As Integer
            Dim i As Integer = 1

            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, cmdType, datWrite, ControlChar.EOT, datRead, 10, "02")
                If iRet <> 0 Then Return iRet

                ' Compared over the full length of datWrite, including the comma, so both values
                ' must match.
                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop

            ' Same layout as StealthRead: first value at 10, second at 12.
            m_Stealth(0) = CInt(datRead.Substring(10, 1))
            m_Stealth(1) = CInt(datRead.Substring(12, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    Public ReadOnly Property Buzzer() As Integer
        Get
            ' Cached AB value, set by BuzzerRead or BuzzerWrite.
            Return m_buzzer
        End Get
    End Property
    Public Function BuzzerRead() As Integer
        Try
            ' Reset so failures leave 0.
            m_buzzer = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AB"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_buzzer = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0

    End Function
    ''' <summary>
    ''' Writes AB and repeats up to MaxRetry + 1 times until the one-digit echo matches typ.
    ''' Otherwise it returns -5.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "AB"
            Dim cmdType As String = "W"
            Dim datWrite As String = CType(typ, String)
            Dim datRead As String = ""
            Dim iRet As Integer
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, cmdType, datWrite, ControlChar.EOT, datRead, 10, "02")
                If iRet <> 0 Then Return iRet

                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop
            m_buzzer = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0

    End Function

    ''' <summary>
    ''' 設定 重新確認通知音 (XB)
    ''' </summary>
    ''' <remarks>
    ''' 設定校正時要求重新確認是時候發出的通知音。
    ''' </remarks>
    Public ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        Get
            ' Index 0 holds the decimal type digit and index 1 the hex-decoded value from XB.
            Return m_SetConfirmationBeep(Index)
        End Get
    End Property
    Public Function SetConfirmationBeepRead() As Integer
        Try
            ' Both slots are cleared first, so after a failure both read 0.
            m_SetConfirmationBeep(0) = 0
            m_SetConfirmationBeep(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "XB"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            m_SetConfirmationBeep(0) = CInt(datRead.Substring(10, 1))
            ' Two hex characters at 12 and 13 follow the comma at 11, so "1E" yields 30.
            m_SetConfirmationBeep(1) = CInt("&H" & datRead.Substring(12, 2))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Sends "typ,sec" with sec as two hex digits and retries until the device echoes it back.
    ''' </summary>
    Public Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "XB"
            Dim cmdType As String = "W"
            ' PadLeft keeps sec at two characters, so 5 is sent as "05" and typ = 1, sec = 30 as
            ' "1,1E". This matches the two-character parse at position 12.
            Dim datWrite As String = CType(typ, String) & "," & Hex(sec).PadLeft(2, "0"c)
            Dim datRead As String = ""
            Dim iRet As Integer
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, cmdType, datWrite, ControlChar.EOT, datRead, 10, "02")
                If iRet <> 0 Then Return iRet

                ' The full "typ,sec" string must come back unchanged before the values are cached.
                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop
            ' The cache is filled from the echoed reply, which by now equals what was written.
            m_SetConfirmationBeep(0) = CInt(datRead.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & datRead.Substring(12, 2))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

#End Region
#Region "Method"

    ''' <summary>
    ''' Calibration interval setting(SC)
    ''' </summary>
    ''' <remarks>校準週期：
    ''' 0000:無效.
    ''' 0001-9999（單位：天）
    ''' </remarks>
    Public Overrides Function CalibrationIntervalRead() As Integer
        ' Overrides the BaseDevice member with the SC command; the value is four hex digits.
        Try
            m_CalibrationInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "SC"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""


            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            ' Returns before the cache is touched, leaving it at the 0 set above.
            If iRet <> 0 Then Return iRet


            ' An ACK as the first payload character means no value is present; the result stays 0
            ' and the method returns 0.
            If datRead.Substring(10, 1) <> ControlChar.ACK Then
                ' Four hex characters are parsed, so "016D" gives 365 days.
                m_CalibrationInterval.Read = CInt("&H" & datRead.Substring(10, 4))

            End If
        Catch ex As Exception
            Return -9
        End Try
        Return 0

    End Function

    ''' <summary>
    ''' Calibration interval setting(SC)
    ''' </summary>
    ''' <param name="calibrationPeriod">校準週期，註:整數小於10000轉成十六進位</param>
    ''' <remarks> 範圍為"16 進制數, 0000 - FFFF，單位:天, 0000:無效"</remarks>
    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        ' Writes SC as four hex digits and retries until the device echoes them. After MaxRetry +
        ' 1 mismatches it returns -5.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "SC"
            Dim Typ As String = "W"
            ' 365 becomes "016D". Padding to four characters makes the echo comparison and the
            ' four-character parse below line up.
            Dim datWrite As String = Hex(calibrationPeriod).PadLeft(4, "0"c)
            Dim datRead As String = ""
            Dim iRet As Integer
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
                If iRet <> 0 Then Return iRet

                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop
            ' Parses the echoed four hex digits back into days; "016D" yields 365.
            m_CalibrationInterval.Read = CInt("&H" & datRead.Substring(10, 4))
        Catch ex As Exception
            Return -9
        End Try
        Return 0

    End Function


    ''' <summary>
    ''' 校準通知設定
    ''' </summary>
    ''' <remarks>(SD)
    ''' 0:無效，1:有效
    ''' </remarks>
    Public Overrides Function CalibrationReminderRead() As Integer
        ' Overrides the BaseDevice member with the SD command, reading one digit.
        Try
            m_CalibrationReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "SD"
            Dim Typ As String = "R"
            Dim datWrite As String = ""
            Dim datRead As String = ""

            ' send
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
            If iRet <> 0 Then Return iRet

            ' An ACK in place of the digit leaves Read at 0 while still returning 0.
            If datRead.Substring(10, 1) <> ControlChar.ACK Then
                m_CalibrationReminder.Read = CInt(datRead.Substring(10, 1))
            End If
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Writes SD, resending while the echoed digit differs from isOn, up to MaxRetry + 1 attempts.
    ''' </summary>
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "SD"
            Dim Typ As String = "W"
            Dim datWrite As String = CType(isOn, String)
            Dim datRead As String = ""
            Dim iRet As Integer
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(CMD, Typ, datWrite, ControlChar.EOT, datRead, 10, "02")
                If iRet <> 0 Then Return iRet

                If datWrite = datRead.Substring(10, datWrite.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i = i + 1
            Loop
            ' Set only after a matching echo, so the cache equals isOn.
            m_CalibrationReminder.Read = CInt(datRead.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try
        Return 0
    End Function


#End Region


End Class
