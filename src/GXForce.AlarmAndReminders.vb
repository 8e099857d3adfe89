' Reads and writes a device's alarm, buzzer, confirmation-beep, NCI, calibration and bump-test
' settings through two-letter commands with an R or W sub-command, caching each decoded answer in
' a field that a property exposes. Every method sets the shared m_CommTimeOut from
' g_Setting.TimeOutA, builds Cmd, CmdSub and CmdPara, calls MakeCmdStrAndSendCmdStr, then decodes
' RespDataStr from offset 10. Results are 0 on success, the helper's own nonzero code passed
' through unchanged, -5 when an echoed parameter still differs after the retry limit, and -9 for
' any exception, including a short or unparsable reply. Read methods clear their cache before
' sending, so a failed read leaves 0 or Nothing, while write methods only touch the cache after a
' good reply. Properties just return cached values, so a Read or Write must run before they hold
' device data.
Option Strict Off
Option Explicit On


Partial Public Class GXForce
    Inherits BaseDevice

#Region "Daily Software Configuration"
    ''' <summary>
    ''' Read holds the one hex digit from the AM reply, 0 to 15; TWA_A1HRead clears it first and
    ''' both AM methods refill it from offset 10.
    ''' </summary>
    Protected m_TWA_A1H As BaseCommunication.StructureCommandResponse4
    ''' <summary>
    ''' Read holds the one hex digit from the AF reply, 0 to 15; AlarmFunctionRead clears it first
    ''' and both AF methods refill it from offset 10.
    ''' </summary>
    Protected m_AlarmFunction As BaseCommunication.StructureCommandResponse4
#End Region

#Region "Alarm Pattern"
    'Alarm Pattern Read
    Public Overrides Function AlarmPatternRead() As Integer
        ' Sends AP R and caches the one decimal digit found at offset 10 of the reply in
        ' m_AlarmPattern.Read.
        Dim ret As Integer
        'For TW-A1H, Read Only
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_AlarmPattern.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AP"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            ' When the character at offset 10 has code 6 the reply carries no digit, so Read stays
            ' at the 0 set above and the call still returns 0; any other non-digit makes CInt
            ' throw and the method returns -9.
            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_AlarmPattern.Read = CInt(RespDataStr.Substring(10, 1))
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    'Alarm Pattern Write
    'True : With Alarm
    'False : No Alarm
    Public Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
        'For TW-A1H, True/False (Except Destination,not including 1H models)
        Dim ret As Integer
        ' isOn goes out as its decimal text, so 1 becomes "1", and the cache later takes the
        ' device's echoed digit rather than the argument.
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AP"
            CmdSub = "W"
            CmdPara = CType(isOn, String)
            RespDataStr = ""

            ' TryTime counts sends, and a mismatch is only fatal once TryTime exceeds
            ' g_Setting.MaxRetry, so up to MaxRetry + 1 sends happen; with MaxRetry = 2 the sends
            ' are tries 1, 2 and 3, and a third mismatch returns -5. A nonzero helper result
            ' leaves the loop at once without retrying.
            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                ' Compares exactly as many characters as were sent, starting at offset 10; a reply
                ' too short for that makes Substring throw, ending as -9 instead of a retry.
                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            ' Reached only after the echo matched, so this caches the device's own copy of the
            ' first parameter character.
            m_AlarmPattern.Read = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
#End Region

    Public ReadOnly Property TWA_A1H() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_TWA_A1H
        End Get
    End Property
    ''' <summary>
    ''' Sends AM R and parses the one character at offset 10 as hexadecimal, so "A" gives 10 and "F"
    ''' gives 15; there is no code-6 check here, so a reply without a hex digit throws and returns
    ''' -9.
    ''' </summary>
    Public Function TWA_A1HRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_TWA_A1H.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AM"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_TWA_A1H.Read = CInt("&H" + RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Sends dat as unpadded hex, 12 becoming "C", in a single send with no echo check; whatever
    ''' hex digit the reply holds at offset 10 replaces the cache. Only 0 to 15 round-trip, because
    ''' Hex(16) is "10" and just its first digit is read back.
    ''' </summary>
    Public Function TWA_A1HWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AM"
            CmdSub = "W"
            CmdPara = Hex(dat)
            RespDataStr = ""
            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_TWA_A1H.Read = CInt("&H" + RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    Public ReadOnly Property AlarmFunction() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_AlarmFunction
        End Get
    End Property
    ''' <summary>
    ''' Same decoding as TWA_A1HRead but with AF: one hex digit at offset 10, giving 0 to 15.
    ''' </summary>
    Public Function AlarmFunctionRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_AlarmFunction.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AF"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_AlarmFunction.Read = CInt("&H" + RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Single send with no echo check; dat goes out as unpadded hex and the cache takes the reply's
    ''' digit, so after success AlarmFunction shows what the device answered, not dat.
    ''' </summary>
    Public Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AF"
            CmdSub = "W"
            CmdPara = Hex(dat)
            RespDataStr = ""
            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_AlarmFunction.Read = CInt("&H" + RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Two slots filled from a reply shaped like "t,m": index 0 from offset 10 and index 1 from
    ''' offset 12, with offset 11 skipped. Stealth(Index) indexes the array directly, so it must
    ''' already hold at least two elements.
    ''' </summary>
    Protected m_Stealth() As Integer
    Public ReadOnly Property Stealth(ByVal Index As Integer) As Integer
        Get
            Return m_Stealth(Index)
        End Get
    End Property
    Public Function StealthRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            ' Zeroed before sending, so any failed read leaves 0 in both slots rather than an
            ' earlier reading.
            m_Stealth(0) = 0
            m_Stealth(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "B0"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_Stealth(0) = CInt(RespDataStr.Substring(10, 1))
            m_Stealth(1) = CInt(RespDataStr.Substring(12, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Builds "typ,moter", so (1, 0) gives "1,0", and requires the reply to echo those three
    ''' characters from offset 10. Both values must be single digits for the fixed offsets 10 and 12
    ''' to land on them.
    ''' </summary>
    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "B0"
            CmdSub = "W"
            CmdPara = CType(typ, String) + "," + CType(moter, String)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_Stealth(0) = CInt(RespDataStr.Substring(10, 1))
            m_Stealth(1) = CInt(RespDataStr.Substring(12, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Holds the digit from the AB reply; BuzzerRead clears it to 0 first and BuzzerWrite sets it
    ''' only after a matching echo.
    ''' </summary>
    Protected m_buzzer As Integer
    Public ReadOnly Property Buzzer() As Integer
        Get
            Return m_buzzer
        End Get
    End Property
    Public Function BuzzerRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_buzzer = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AB"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            ' No code-6 check here: any non-digit at offset 10 ends as -9 with the cache left at
            ' 0.
            m_buzzer = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' typ goes out as decimal text and is echo-checked with the same retry rule as
    ''' AlarmPatternWrite. Only one character is cached, so the cache equals typ just for 0 to 9; 12
    ''' echoes as "12" but caches 1.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Dim ret As Integer
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "AB"
            CmdSub = "W"
            CmdPara = CType(typ, String)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_buzzer = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Index 0 holds a decimal digit from offset 10 and index 1 a two-digit hex number from offsets
    ''' 12 and 13, so index 1 ranges 0 to 255.
    ''' </summary>
    Protected m_SetConfirmationBeep() As Integer
    Public ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        Get
            Return m_SetConfirmationBeep(Index)
        End Get
    End Property
    Public Function SetConfirmationBeepRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_SetConfirmationBeep(0) = 0
            m_SetConfirmationBeep(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "XB"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            ' The array needs at least two elements; a shorter one throws and ends as -9 before the
            ' command is sent.
            m_SetConfirmationBeep(0) = CInt(RespDataStr.Substring(10, 1))
            ' Two hex characters are parsed, so "1E" gives 30; a reply shorter than 14 characters
            ' throws and returns -9.
            m_SetConfirmationBeep(1) = CInt("&H" + RespDataStr.Substring(12, 2))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' sec is sent as two zero-padded hex digits, so (1, 30) sends "1,1E" and (1, 5) sends "1,05";
    ''' after the echo matches, the cache reads back 1 and 30. sec must be 0 to 255 to fit the two
    ''' digits read back, and typ must be one digit for the fixed offsets.
    ''' </summary>
    Public Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "XB"
            CmdSub = "W"
            CmdPara = CType(typ, String) + "," + Hex(sec).PadLeft(2, "0"c)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_SetConfirmationBeep(0) = CInt(RespDataStr.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" + RespDataStr.Substring(12, 2))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Three states: Nothing after a failed read with any code but -3, an empty string after -3,
    ''' otherwise the one character from offset 10.
    ''' </summary>
    Protected m_ClearNCI As String
    Public ReadOnly Property ClearNCI() As String
        Get
            Return m_ClearNCI
        End Get
    End Property
    Public Function ClearNCIRead() As Integer
        Dim ret As Integer
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_ClearNCI = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "MX"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then
                ' -3 is the only helper result given its own marker, so callers can test for the
                ' empty string to tell this case from other failures, which leave Nothing.
                If retry = -3 Then
                    ' NAK response from detector. 
                    m_ClearNCI = ""
                End If
                Return retry
            End If

            ' Kept as raw text with no conversion, so any character the device returns is accepted
            ' and this step cannot fail on content.
            m_ClearNCI = RespDataStr.Substring(10, 1)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' 0 after a read that failed with any code but -3, -1 after -3, otherwise the digit at offset
    ''' 10; -1 never comes from a device reply, so it marks the -3 case unambiguously.
    ''' </summary>
    Protected m_NCItype As Integer
    Public ReadOnly Property NCItype() As Integer
        Get
            Return m_NCItype
        End Get
    End Property
    Public Function NCItypeRead() As Integer
        Dim ret As Integer
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_NCItype = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "MY"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then
                If retry = -3 Then
                    ' NAK response from detector. 
                    m_NCItype = -1
                End If
                Return retry
            End If

            m_NCItype = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Single send with no echo check; dat goes out as decimal text and the reply's digit at offset
    ''' 10 becomes the cache. Unlike NCItypeRead, a -3 result here returns at once and leaves the
    ''' cache unchanged.
    ''' </summary>
    Public Function NCItypeWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "MY"
            CmdSub = "W"
            CmdPara = CStr(dat)
            RespDataStr = ""
            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_NCItype = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Five characters from offset 10; Nothing after a failure other than -3 and five dashes after
    ''' -3, so the text keeps its five-character length in the -3 case.
    ''' </summary>
    Protected m_NCIstatus As String
    Public ReadOnly Property NCIstatus() As String
        Get
            Return m_NCIstatus
        End Get
    End Property
    Public Function NCIstatusRead() As Integer
        Dim ret As Integer
        '5 bytes, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_NCIstatus = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "MZ"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then
                If retry = -3 Then
                    ' "-" represents NAK response from detector. 
                    m_NCIstatus = "-----"
                End If
                Return retry
            End If

            ' The reply must reach offset 15, otherwise Substring throws and the method returns -9
            ' with the cache still Nothing.
            m_NCIstatus = RespDataStr.Substring(10, 5)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' dat is sent unchanged, so the caller formats it; there is no echo check, and the cache takes
    ''' the five characters from the reply whatever length dat had.
    ''' </summary>
    Public Function NCIstatusWrite(ByVal dat As String) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "MZ"
            CmdSub = "W"
            CmdPara = dat
            RespDataStr = ""
            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            m_NCIstatus = RespDataStr.Substring(10, 5)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    '********* A. Calibration *************
    '********* 1. Inspection Interval *************
    Public Overrides Function CalibrationIntervalRead() As Integer
        ' Sends SC R and decodes four hex digits from offset 10, so "00B4" gives 180; a code-6
        ' character at offset 10 leaves 0 with a 0 return, and a reply under 14 characters throws
        ' and returns -9.
        Dim ret As Integer
        'For TW-A1H, Read Only,only for non-A1H model
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CalibrationInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SC"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_CalibrationInterval.Read = CInt("&H" + RespDataStr.Substring(10, 4))
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' calibrationPeriod goes out as four zero-padded hex digits, 180 becoming "00B4"; after a
    ''' matching echo the same four digits are parsed back, so values from 0 to 65535 round-trip
    ''' exactly.
    ''' </summary>
    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write,only for non-A1H model
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SC"
            CmdSub = "W"
            CmdPara = Hex(calibrationPeriod).PadLeft(4, "0"c)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_CalibrationInterval.Read = CInt("&H" + RespDataStr.Substring(10, 4))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    '********* Calibration Reminder *********
    Public Overrides Function CalibrationReminderRead() As Integer
        ' Same pattern as AlarmPatternRead but with SD: one decimal digit at offset 10, with a
        ' code-6 character leaving 0.
        Dim ret As Integer
        'For TW-A1H, Read Only,Except Calibration destination and with calibration module,generally the same function as SU
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CalibrationReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SD"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_CalibrationReminder.Read = CInt(RespDataStr.Substring(10, 1))
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' isOn goes out as decimal text and is echo-checked with the usual retry limit; the cache
    ''' takes the first echoed digit.
    ''' </summary>
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write,Except Calibration destination and with calibration module,generally the same function as SU
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SD"
            CmdSub = "W"
            CmdPara = CType(isOn, String)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_CalibrationReminder.Read = CInt(RespDataStr.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    '********* Calibration Period Check Method *************
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        ' Trim is applied to the single character, so a space at offset 10 becomes an empty
        ' string, which CInt rejects, giving -9 rather than 0.
        Dim ret As Integer
        'For TW-A1H, Read Only,Except Calibration destination
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SM"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_CalibrationPeriodCheckMethod.Read = CInt(RespDataStr.Substring(10, 1).Trim)
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' checkMethod goes out via CStr; after the echo matches, the first reply character is trimmed
    ''' and parsed, so the cache equals checkMethod only for 0 to 9.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write,Except Calibration destination
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "SM"
            CmdSub = "W"
            CmdPara = CStr(checkMethod)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_CalibrationPeriodCheckMethod.Read = CInt(RespDataStr.Substring(10, 1).Trim)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    '********* B. Bump Test *************
    '********* 1. Bump/Flow Test Interval *************
    Public Overrides Function BumpIntervalRead() As Integer
        ' Same four-hex-digit decoding and code-6 handling as CalibrationIntervalRead, but with BK
        ' and m_BumpInterval.
        Dim ret As Integer
        'For TW-A1H, Read Only, except some detectors
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "BK"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_BumpInterval.Read = CInt("&H" + RespDataStr.Substring(10, 4))
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The value is sent with BK and cached in m_BumpInterval; encoding, echo check and range match
    ''' CalibrationIntervalWrite, so 30 goes out as "001E" and reads back as 30.
    ''' </summary>
    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write, except some detectors
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim TryTime As Integer
        Dim errCode As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "BK"
            CmdSub = "W"
            CmdPara = Hex(calibrationPeriod).PadLeft(4, "0"c)
            RespDataStr = ""

            TryTime = 1
            Do While True
                errCode = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
                If errCode <> 0 Then Return errCode

                If Not CmdPara = RespDataStr.Substring(10, CmdPara.Length) Then
                    If TryTime > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    TryTime = TryTime + 1
                Else
                    Exit Do
                End If
            Loop

            m_BumpInterval.Read = CInt("&H" + RespDataStr.Substring(10, 4))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    '********* 2. Bump/Flow Test Reminder *************
    Protected m_BumpReminder As BaseCommunication.StructureCommandResponse4
    ''' <summary>
    ''' Returns what BumpReminderRead below cached, which is 0 after a failed read or a code-6
    ''' reply.
    ''' </summary>
    Public ReadOnly Property BumpReminder() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpReminder
        End Get
    End Property
    ''' <summary>
    ''' Sends BJ R with the same one-digit decoding and code-6 handling as AlarmPatternRead,
    ''' clearing m_BumpReminder.Read first.
    ''' </summary>
    Public Function BumpReminderRead() As Integer
        Dim ret As Integer
        'For TW-A1H, Read/Write, except some detectors
        Dim Cmd, CmdSub, CmdPara, RespDataStr As String
        Dim retry As Integer

        Try
            m_BumpReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Cmd = "BJ"
            CmdSub = "R"
            CmdPara = ""
            RespDataStr = ""

            retry = MakeCmdStrAndSendCmdStr(Cmd, CmdSub, CmdPara, EOT, RespDataStr, 10, "02")
            If retry <> 0 Then Return retry

            If (RespDataStr.Substring(10, 1) <> Chr(6)) Then
                m_BumpReminder.Read = CInt(RespDataStr.Substring(10, 1))
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

End Class
