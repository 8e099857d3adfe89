' Reads and writes individual device settings through MakeCmdStrAndSendCmdStr, where each setting
' is keyed by a two-letter command code and an "R" or "W" mode. Every method first sets the shared
' m_CommTimeOut from g_Setting.TimeOutA and sends the command. On a zero return, it parses the
' reply payload starting at character index 10 into a cached field, which a matching read-only
' property or base-class member exposes. Most writes resend until the echoed payload matches what
' was sent, and return -5 once retries run out. A nonzero send result is passed back unchanged,
' and any exception, including a reply too short for a Substring call, becomes -9. Option Strict
' Off lets Integer arguments be assigned straight into String payloads.
Option Strict Off
Option Explicit On

Partial Public Class Welretro
	Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Queries command XL and caches the one-character payload as an integer. Returns 0 on success,
    ''' the sender's nonzero code on a send failure, or -9 on any exception.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Try
            ' The cache is cleared before sending, so a failed send or parse leaves 0 here rather
            ' than the previous value.
            m_LaunchBreakOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XL"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ' Dat is empty because a read carries no payload. Chr(&H4S), 10 and "02" are passed
            ' identically by every call in this file. The reply text comes back in Response.
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' Only the single character at index 10 is parsed. A reply of at least 11 characters
            ' with "1" there caches 1, while a non-digit or a shorter reply throws and ends in -9.
            m_LaunchBreakOnOff.Read = CInt(Response.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes isOn with command XL and confirms it by comparing the device's echo with the sent
    ''' text before updating the cache.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XL"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer
            ' With Option Strict Off the Integer becomes its decimal text, so 1 becomes "1" and -1
            ' becomes "-1". That length decides how many echo characters are compared below.
            wDat = isOn

            rDat = ""
            retry = 1
            ' The retry counter starts at 1 and -5 is returned only when it exceeds MaxRetry, so
            ' the command is sent at most MaxRetry + 1 times. For example, MaxRetry = 2 allows
            ' three sends, and MaxRetry = 0 allows one.
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                ' The echo must repeat the sent text at index 10 exactly. A reply shorter than 10
                ' + wDat.Length throws instead of counting as a mismatch.
                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            ' The cache is filled from the confirmed echo, not from isOn, and only its first
            ' character is kept.
            m_LaunchBreakOnOff.Read = CInt(rDat.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    Public ReadOnly Property KeySound() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_KeySound
        End Get
    End Property
    ''' <summary>
    ''' Same read pattern as LaunchBreakOnOffRead, but with command JZ and m_KeySound as the cache.
    ''' </summary>
    Public Function KeySoundRead() As Integer 'OK
        Try
            m_KeySound.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "JZ"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_KeySound.Read = CInt(Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same verify-and-retry write as LaunchBreakOnOffWrite, using command JZ. The cache is left
    ''' untouched until the echo matches.
    ''' </summary>
    Public Function KeySoundWrite(ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "JZ"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = OnOff
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_KeySound.Read = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property DispSetting() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_DispSetting
        End Get
    End Property
    ''' <summary>
    ''' Reads command U8 into m_DispSetting, clearing it to 0 first so that any failure leaves 0.
    ''' </summary>
    Public Function DispSettingRead() As Integer
        Try
            m_DispSetting.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CMD As String = "U8"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_DispSetting.Read = CInt(Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes command U8 with the echo-compare retry loop and caches the first echoed character.
    ''' </summary>
    Public Function DispSettingWrite(ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "U8"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = OnOff
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_DispSetting.Read = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Reads command SJ. Unlike the other single-digit reads, it parses only when the character
    ''' passes IsNumericComma.
    ''' </summary>
    Public Overrides Function AutoZeroRead() As Integer 'OK
        Try
            m_AutoZero.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "SJ"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' A payload character that fails IsNumericComma leaves the cache at the 0 set above
            ' and still returns 0, so success does not guarantee a value came from the device.
            If IsNumericComma(Response.Substring(10, 1)) = True Then
                m_AutoZero.Read = CInt(Response.Substring(10, 1))
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes command SJ with the same echo-compare retry loop as the other on/off writes.
    ''' </summary>
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "SJ"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = AutoZero
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_AutoZero.Read = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads command SG, whose payload is one hexadecimal digit, into m_DemandZero.
    ''' </summary>
    Public Overrides Function DemandZeroRead() As Integer
        Try
            m_DemandZero = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "SG"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' Prefixing "&H" makes CInt parse hexadecimal, so "A" gives 10 and "F" gives 15. Only
            ' one character is read, so the cache covers 0 to 15.
            m_DemandZero = CInt("&H" & Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes DemandZero as hexadecimal text and confirms it through the echo before caching.
    ''' </summary>
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "SG"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            ' Hex gives uppercase digits without leading zeros, so 10 is sent as "A". The echo
            ' therefore has to match that exact uppercase form.
            wDat = Hex(DemandZero)
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_DemandZero = CInt("&H" & rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' typ indexes m_OI directly: 0 is the first flag and 1 is the second. Any other index throws
    ''' rather than returning a default.
    ''' </summary>
    Public ReadOnly Property InitialGo(ByVal typ As Integer) As Short
        Get
            Return m_OI(typ)
        End Get
    End Property
    ''' <summary>
    ''' Reads command OI, whose payload holds two single-digit flags at indexes 10 and 12.
    ''' </summary>
    Public Function InitialGoRead() As Integer
        Try

            ' Both flags are preset to -1, so a failed read can be told apart from a real 0.
            m_OI(0) = -1
            m_OI(1) = -1

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "OI"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String

            Dat = ""
            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' The character at index 11 is skipped as the separator between the two digits. For
            ' example, payload "1,0" gives m_OI(0) = 1 and m_OI(1) = 0.
            m_OI(0) = CShort(Response.Substring(10, 1))
            m_OI(1) = CShort(Response.Substring(12, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends both flags in one OI write and caches them from the reply. The command is sent once,
    ''' with no echo comparison.
    ''' </summary>
    Public Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Try
            m_OI(0) = -1
            m_OI(1) = -1

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "OI"
            Dim wDat, rDat As String
            Dim ret As Integer
            Dim retry As Integer = 1

            ' bump = 1 and cal = 0 produce "1,0", the same layout the read parses at indexes 10
            ' and 12.
            wDat = CStr(bump) & "," & CStr(cal)
            rDat = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            ' The flags come from the reply, so m_OI holds what the device reports, not the
            ' requested values.
            m_OI(0) = CShort(rDat.Substring(10, 1))
            m_OI(1) = CShort(rDat.Substring(12, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property AutoWakeupOnOff() As Integer
        Get
            Return m_AutoWakeupOnOff
        End Get
    End Property
    ''' <summary>
    ''' Reads command JW into m_AutoWakeupOnOff, which is cleared to 0 first.
    ''' </summary>
    Public Function AutoWakeupRead() As Integer
        Try
            m_AutoWakeupOnOff = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "JW"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_AutoWakeupOnOff = CInt(Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes command JW once without comparing the echo, then caches whatever digit the reply
    ''' carries at index 10.
    ''' </summary>
    Public Function AutoWakeupWrite(ByVal aw As Integer) As Integer
        Try
            m_AutoWakeupOnOff = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "JW"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = CStr(aw)
            rDat = ""
            retry = 1

            ' There is no retry here: a zero return from the sender is treated as success even if
            ' the device stored a different value.
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            m_AutoWakeupOnOff = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property CalGroupOnOff() As Integer
        Get
            Return m_CalGroupOnOff
        End Get
    End Property
    ''' <summary>
    ''' Reads command LW into m_CalGroupOnOff, clearing it to 0 before the exchange.
    ''' </summary>
    Public Function CalGroupOnOffRead() As Integer
        Try
            m_CalGroupOnOff = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "LW"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_CalGroupOnOff = CInt(Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Single-send write for command LW. Like AutoWakeupWrite, it trusts the reply instead of
    ''' looping on a mismatch.
    ''' </summary>
    Public Function CalGroupOnOffWrite(ByVal aw As Integer) As Integer
        Try
            m_CalGroupOnOff = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "LW"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = CStr(aw)
            rDat = ""
            retry = 1
            ' The cache is cleared at the top, so a send failure here leaves m_CalGroupOnOff at 0.
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            m_CalGroupOnOff = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property UserPasswordOnOff() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    Public ReadOnly Property UserPassword() As DockingE2.BaseCommunication.StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property
    ''' <summary>
    ''' Reads command MO, whose payload is an on/off digit followed by a four-character password.
    ''' Neither cache is cleared first, so a failure keeps the previous values.
    ''' </summary>
    Public Function UserPasswordSetRead() As Integer 'ZERO COMMAND
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "MO"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String

            Dat = ""
            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' The flag sits at index 10, and index 11 is skipped as the separator.
            m_UserPasswordOnOff.Read = CInt(Response.Substring(10, 1))
            ' Exactly four characters are taken from index 12 as text, so leading zeros survive. A
            ' shorter reply throws and returns -9.
            m_UserPassword.Read = Response.Substring(12, 4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the flag and password together with command MO and refreshes both caches from the
    ''' reply, sending once with no echo comparison.
    ''' </summary>
    Public Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "MO"
            Dim wDat, rDat As String
            Dim ret As Integer

            ' For example, isOn = 1 and dat = "1234" produce "1,1234". dat is sent as given, while
            ' the reply is read back as four characters from index 12.
            wDat = CStr(isOn) & "," & dat
            rDat = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            m_UserPasswordOnOff.Read = CInt(rDat.Substring(10, 1))
            m_UserPassword.Read = rDat.Substring(12, 4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property MaintePasswordOnOff() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    Public ReadOnly Property MaintePassword() As DockingE2.BaseCommunication.StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property
    ''' <summary>
    ''' Reads command MP with the same flag-plus-four-character layout as UserPasswordSetRead,
    ''' filling the maintenance caches.
    ''' </summary>
    Public Function MaintePasswordSetRead() As Integer 'ZERO COMMAND
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "MP"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String

            Dat = ""
            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_MaintePasswordOnOff.Read = CInt(Response.Substring(10, 1))
            m_MaintePassword.Read = Response.Substring(12, 4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes command MP as the counterpart of MaintePasswordSetRead, updating
    ''' m_MaintePasswordOnOff and m_MaintePassword from the reply.
    ''' </summary>
    Public Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "MP"
            Dim wDat, rDat As String
            Dim ret As Integer

            ' The layout matches the MO write, so isOn = 0 and dat = "0000" send "0,0000".
            wDat = CStr(isOn) & "," & dat
            rDat = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            m_MaintePasswordOnOff.Read = CInt(rDat.Substring(10, 1))
            m_MaintePassword.Read = rDat.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property PasswordProtectOnOff() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_PasswordProtectOnOff
        End Get
    End Property
    ''' <summary>
    ''' Reads command PG into m_PasswordProtectOnOff without clearing it first, so a failure leaves
    ''' the old value in place.
    ''' </summary>
    Public Function PasswordProtectRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "PG"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String

            Dat = ""
            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            m_PasswordProtectOnOff.Read = CInt(Response.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes command PG once and caches the digit from the reply, without comparing the echo.
    ''' </summary>
    Public Function PasswordProtectWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "PG"
            Dim wDat, rDat As String
            Dim ret As Integer

            wDat = CStr(isOn)
            rDat = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
            If ret <> 0 Then Return ret

            m_PasswordProtectOnOff.Read = CInt(rDat.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads command XP, whose payload is a three-character numeric field at indexes 10 to 12.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleRead() As Integer 'Read
        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XP"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' CInt accepts the space-padded form the write sends, so "  5" gives 5 and " 60" gives
            ' 60.
            m_IntervalTrendCycle.Read = CInt(Response.Substring(10, 3))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the trend interval as a right-aligned three-character field, using the echo-compare
    ''' retry loop.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer 'Write
        Try
            m_IntervalTrendCycle.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XP"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            ' PadLeft(3) pads with spaces, so 5 becomes "  5". Every character, including the
            ' spaces, must then match in the echo.
            wDat = CStr(intervalTrendCycle).PadLeft(3)
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                ' For three-digit-or-shorter values, three echo characters are compared, which is
                ' exactly the width parsed afterwards.
                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_IntervalTrendCycle.Read = CInt(rDat.Substring(10, 3))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads command XW. The flag is parsed only when the payload character is not Chr(&amp;H6S).
    ''' </summary>
    Public Overrides Function DataLogOverwriteOnOffRead() As Integer
        Try
            m_DataLogOverwriteOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XW"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String = ""

            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            ' If Chr(&H6S) appears instead of a digit, the cache stays at the 0 set above and the
            ' method still returns 0.
            If Response.Substring(10, 1) <> Chr(&H6S) Then
                m_DataLogOverwriteOnOff.Read = CInt(Response.Substring(10, 1))
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes command XW with the echo-compare retry loop, then caches the first confirmed
    ''' character.
    ''' </summary>
    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "XW"
            Dim wDat, rDat As String
            Dim retry As Integer
            Dim ret As Integer

            wDat = CStr(isOn)
            rDat = ""
            retry = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(CMD, "W", wDat, Chr(&H4S), rDat, 10, "02")
                If ret <> 0 Then Return ret

                If wDat = rDat.Substring(10, wDat.Length) Then
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    Else
                        retry = retry + 1
                    End If
                End If
            Loop

            m_DataLogOverwriteOnOff.Read = CInt(rDat.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the device clock with command HC and converts the payload into m_DateTime.Read.
    ''' </summary>
    Public Overrides Function DateTimeRead() As Integer 'OK
        Try
            ' The cache is reset to a fixed date literal, so a failed read leaves that sentinel
            ' rather than a stale clock value.
            m_DateTime.Read = #4/1/2000#

            m_CommTimeOut = g_Setting.TimeOutA
            Dim CMD As String = "HC"
            Dim Response As String
            Dim ret As Integer
            Dim Dat As String

            Dat = ""
            Response = ""
            ret = MakeCmdStrAndSendCmdStr(CMD, "R", Dat, Chr(&H4S), Response, 10, "02")
            If ret <> 0 Then Return ret

            Dim s_DateTime As String
            ' The clock field is exactly twelve characters starting at index 10. A shorter reply
            ' throws here and returns -9.
            s_DateTime = Response.Substring(10, 12)

            ' Conversion is left entirely to yyMMddHHmmss2DateTime. Any exception it raises is
            ' also caught below and reported as -9.
            m_DateTime.Read = yyMMddHHmmss2DateTime(s_DateTime)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

End Class
