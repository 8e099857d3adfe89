' Reads and writes device settings over a command protocol in which each setting has a two-letter
' command code, sent with an "R" or "W" flag. Every method first sets m_CommTimeOut from
' g_Setting.TimeOutA and then calls MakeCmdStrAndSendCmdStr. A nonzero result from that call is
' returned unchanged, and any exception is returned as -9. The reply payload is parsed at fixed
' character offsets starting at index 10, and the parsed value is cached in a member field that a
' matching read-only property exposes. Most write methods resend until the device echoes the sent
' data, and return -5 once the retry limit is passed.
Imports DockingE2.BaseCommunication

Partial Public Class Welretro
    Inherits BaseDevice

    ''' <summary>
    ''' Fetches the calibration-period check method with command "SM". The cached value is zeroed
    ''' first, so it stays 0 when the call fails or the device answers with ACK instead of a digit.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        Try
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "SM"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            ' The arguments after the response buffer are the same in every method of this class.
            ' They are the EOT terminator, the count 10 and the string "02". The payload offset of
            ' 10 used below also applies to every reply.
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            ' A reply whose first payload character is ACK carries no value, so the zero set above
            ' is kept.
            If strResponse.Substring(10, 1) <> ControlChar.ACK Then
                m_CalibrationPeriodCheckMethod.Read = CInt(strResponse.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the check method and treats the device's echo of the same text as confirmation. The
    ''' cache is updated from that echo, not from the argument.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "SM"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(checkMethod)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            ' Retry rule used by every echo-checked write: iCount is tested after each send. With
            ' MaxRetry = 2, sends 1 and 2 fail the test 1 > 2 and 2 > 2, and send 3 returns -5
            ' because 3 > 2. That gives MaxRetry + 1 attempts, and a single attempt when MaxRetry
            ' is 0 or less.
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                ' Only the first strdata.Length characters of the payload are compared, so
                ' trailing reply characters do not matter. A reply shorter than 10 +
                ' strdata.Length throws, and the method returns -9.
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_CalibrationPeriodCheckMethod.Read = CInt(strResponse.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the bump interval ("BK") as four hex digits. For example, payload "001E" is parsed
    ''' through "&amp;H001E" to 30.
    ''' </summary>
    Public Overrides Function BumpIntervalRead() As Integer
        Try
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BK"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            If strResponse.Substring(10, 1) <> ControlChar.ACK Then
                m_BumpInterval.Read = CInt("&H" & strResponse.Substring(10, 4))
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BK"
            Dim strRWFlag As String = "W"
            ' Encodes the value as at least four uppercase hex digits, for example 30 becomes
            ' "001E". The echo check and the 4-character parse below both expect values from 0 to
            ' &HFFFF.
            Dim strdata As String = Hex(calibrationPeriod).PadLeft(4, "0"c)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            ' The cache is filled from the device echo, so it reflects what the device accepted.
            m_BumpInterval.Read = CInt("&H" & strResponse.Substring(10, 4))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property BumpReminder() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpReminder
        End Get
    End Property

    ''' <summary>
    ''' Reads the bump reminder ("BJ") as one digit. The value stays 0 on an ACK-only reply.
    ''' </summary>
    Public Function BumpReminderRead() As Integer
        Try
            m_BumpReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BJ"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            If strResponse.Substring(10, 1) <> ControlChar.ACK Then
                m_BumpReminder.Read = CInt(strResponse.Substring(10, 1))
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the bump reminder switch. The echo must match CStr(isOn), so the one-character parse
    ''' below assumes a single-digit value.
    ''' </summary>
    Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BJ"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(isOn)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_BumpReminder.Read = CInt(strResponse.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property BumpPeriodCheckMethod() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpPeriodCheckMethod
        End Get
    End Property

    ''' <summary>
    ''' Reads the bump period check method ("BL") with the same ACK handling as the
    ''' calibration-period read.
    ''' </summary>
    Public Function BumpPeriodCheckMethodRead() As Integer
        Try
            m_BumpPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BL"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            If strResponse.Substring(10, 1) <> ControlChar.ACK Then
                m_BumpPeriodCheckMethod.Read = CInt(strResponse.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the bump check method using the echo-and-retry pattern, then caches the echoed digit.
    ''' </summary>
    Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BL"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(checkMethod)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_BumpPeriodCheckMethod.Read = CInt(strResponse.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' NoticeRead and NoticeWrite fill indices 0 to 2 of m_Notice. Any other index outside the
    ''' array throws here.
    ''' </summary>
    Public ReadOnly Property Notice(ByVal Index As Integer) As Integer
        Get
            Return m_Notice(Index)
        End Get
    End Property

    ''' <summary>
    ''' Reads the three "MR" values from a payload laid out as "HHHH,d,d". These are a four-digit
    ''' hex number at offsets 10-13 and single digits at 15 and 17, with commas at 14 and 16.
    ''' </summary>
    Public Function NoticeRead() As Integer
        Try
            ' Every element is cleared before the exchange, so a failed read leaves all notice
            ' values at 0.
            For i As Integer = 0 To m_Notice.Length - 1
                m_Notice(i) = 0
            Next
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "MR"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            ' Payload "012C,1,0" gives 300, 1 and 0.
            m_Notice(0) = CInt("&H" & strResponse.Substring(10, 4))
            m_Notice(1) = CInt(strResponse.Substring(15, 1))
            m_Notice(2) = CInt(strResponse.Substring(17, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' dat must hold at least three elements. A shorter array throws and returns -9 before anything
    ''' is sent.
    ''' </summary>
    Public Function NoticeWrite(ByVal dat() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "MR"
            Dim strRWFlag As String = "W"
            Dim strdata As String = ""
            ' Produces the same layout the read parses. For example, {300, 1, 0} becomes
            ' "012C,1,0". The fixed offsets assume dat(0) is at most &HFFFF and dat(1) and dat(2)
            ' are single digits.
            strdata = Hex(dat(0)).PadLeft(4, "0"c) & "," & CStr(dat(1)) & "," & CStr(dat(2))
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            ' The notice array is only overwritten after a confirmed echo. A failed write leaves
            ' the previous values in place.
            m_Notice(0) = CInt("&H" & strResponse.Substring(10, 4))
            m_Notice(1) = CInt(strResponse.Substring(15, 1))
            m_Notice(2) = CInt(strResponse.Substring(17, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the bump conditions ("BU") from a payload laid out as "HH,HH,HH,d". Three two-digit
    ''' hex fields sit at offsets 10, 13 and 16, followed by a digit at 19. Unlike most methods
    ''' here, a failure is also logged to g_AppLog.
    ''' </summary>
    Public Function BumpCondRead() As Integer
        Try
            ' A fresh structure replaces the old one, so a failed read leaves default field values
            ' rather than stale ones.
            m_BumpCond = New BaseCommunication.StructureCommandResponse40
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BU"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            ' Payload "0A,32,05,1" gives BumpTime 10, threshold 50, BumpFailCalTime 5 and
            ' BumpFailCal 1.
            m_BumpCond.BumpTime = CInt("&H" & strResponse.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & strResponse.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & strResponse.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(strResponse.Substring(19, 1).Trim)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends all four bump conditions in a single command. There is no echo comparison and no
    ''' retry. Whatever the device returns is parsed back into m_BumpCond.
    ''' </summary>
    Public Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
        Try
            m_BumpCond = New BaseCommunication.StructureCommandResponse40
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "BU"
            Dim strRWFlag As String = "W"
            ' The first three values are padded to two hex digits, so they must be 0 to 255 to fit
            ' the offsets parsed below. For example, (10, 50, 5, 1) becomes "0A,32,05,1".
            Dim strdata As String = Hex(BumpTime).PadLeft(2, "0"c) & "," & Hex(threshold).PadLeft(2, "0"c) & "," & Hex(BumpFailCalTime).PadLeft(2, "0"c) & "," & CStr(BumpFailCal)
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BumpCond.BumpTime = CInt("&H" & strResponse.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & strResponse.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & strResponse.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(strResponse.Substring(19, 1).Trim)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public ReadOnly Property BLE() As Int16
        Get
            Return m_BLE
        End Get
    End Property

    ''' <summary>
    ''' Reads the BLE switch ("U0") as one digit converted to Int16. The value is zeroed first, so
    ''' it stays 0 on failure.
    ''' </summary>
    Public Function BLERead() As Integer
        Try
            m_BLE = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "U0"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BLE = CShort(strResponse.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the BLE switch and caches the echoed digit once it matches the sent text.
    ''' </summary>
    Public Function BLEWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "U0"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(isOn)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_BLE = CShort(CInt(strResponse.Substring(10, 1)))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property AnyTimeIrDA() As Int16
        Get
            Return m_AnyTimeIrDA
        End Get
    End Property

    ''' <summary>
    ''' Reads the any-time IrDA switch ("U7") in the same single-digit form as BLERead.
    ''' </summary>
    Public Function AnyTimeIrDARead() As Integer
        Try
            m_AnyTimeIrDA = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "U7"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_AnyTimeIrDA = CShort(strResponse.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the IrDA switch using the echo-and-retry pattern, caching the echoed digit.
    ''' </summary>
    Public Function AnyTimeIrDAWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "U7"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(isOn)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_AnyTimeIrDA = CShort(CInt(strResponse.Substring(10, 1)))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property BLEadvertise() As Integer
        Get
            Return m_BLEadvertise
        End Get
    End Property
    ''' <summary>
    ''' Reads the advertise setting ("O7") as a single digit.
    ''' </summary>
    Public Function ReadBLEadvertise() As Integer
        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "O7"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BLEadvertise = CInt(strResponse.Substring(10, 1).Trim)
            ' Any digit above 1 is stored as 1, so the cached value is always 0 or 1 after a
            ' successful parse.
            If m_BLEadvertise > 1 Then
                m_BLEadvertise = 1
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the advertise value once, with no echo check or retry. The cache is cleared first and
    ''' only set to dat when the payload starts with ACK. Any other reply returns 0 but leaves the
    ''' cache at 0.
    ''' </summary>
    Public Function WriteBLEadvertise(ByVal dat As Integer) As Integer
        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "O7"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(dat)
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            If strResponse.Substring(10, 1) = ControlChar.ACK Then
                m_BLEadvertise = dat
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property BLEsuspendON() As Integer
        Get
            Return m_BLEsuspendON
        End Get
    End Property
    ''' <summary>
    ''' Reads the suspend setting ("O4") as one digit.
    ''' </summary>
    Public Function ReadBLEsuspendON() As Integer
        Try
            ' Presetting -1 lets a caller tell a failed or unparsed read apart from a device value
            ' of 0.
            m_BLEsuspendON = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "O4"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BLEsuspendON = CInt(strResponse.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the suspend value once without retry and caches the first payload character of the
    ''' reply as a digit. If that character is not numeric, CInt throws and the method returns -9.
    ''' </summary>
    Public Function WriteBLEsuspendON(ByVal dat As Integer) As Integer
        Try
            m_BLEsuspendON = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "O4"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(dat)
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BLEsuspendON = CInt(strResponse.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property DevicePriority() As Integer
        Get
            Return m_DevicePriority
        End Get
    End Property
    Public ReadOnly Property DevicePriorityData() As Integer
        Get
            Return m_DevicePriorityData
        End Get
    End Property
    ''' <summary>
    ''' Reads the priority switch and its data ("OP") from a payload laid out as "d,HHHH". The
    ''' fields are not cleared first, so a failed read keeps earlier values.
    ''' </summary>
    Public Function DevicePriorityRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "OP"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_DevicePriority = CInt(strResponse.Substring(10, 1))
            ' Payload "1,00FF" gives DevicePriority 1 and DevicePriorityData 255.
            m_DevicePriorityData = CInt("&H" & strResponse.Substring(12, 4))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the switch and a four-hex-digit value in one attempt, with no echo check. The reply is
    ''' parsed with the same offsets as DevicePriorityRead.
    ''' </summary>
    Public Function DevicePriorityWrite(ByVal isOn As Integer, ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "OP"
            Dim strRWFlag As String = "W"
            ' For example, isOn = 1 and dat = 255 give "1,00FF". The layout assumes a single-digit
            ' isOn and dat no greater than &HFFFF.
            Dim strdata As String = CStr(isOn) & "," & Hex(dat).PadLeft(4, "0"c)
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_DevicePriority = CInt(strResponse.Substring(10, 1))
            m_DevicePriorityData = CInt("&H" & strResponse.Substring(12, 4))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the ID visibility switch ("XI"). There is no ACK check here, so an ACK-only reply
    ''' fails CInt and returns -9.
    ''' </summary>
    Public Overrides Function IDVisibleOnOffRead() As Integer
        Try
            m_IDVisibleOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "XI"
            Dim strRWFlag As String = "R"
            Dim strdata As String = ""
            Dim strResponse As String = ""
            Dim iRet As Integer = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
            If iRet <> 0 Then Return iRet
            m_IDVisibleOnOff.Read = CInt(strResponse.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the ID visibility switch using the echo-and-retry pattern, then caches the echoed
    ''' digit.
    ''' </summary>
    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "XI"
            Dim strRWFlag As String = "W"
            Dim strdata As String = CStr(isOn)
            Dim strResponse As String = ""
            Dim iCount As Integer = 1
            Dim iRet As Integer
            Do
                iRet = MakeCmdStrAndSendCmdStr(strCommand, strRWFlag, strdata, ControlChar.EOT, strResponse, 10, "02")
                If iRet <> 0 Then Return iRet
                If strdata = strResponse.Substring(10, strdata.Length) Then Exit Do
                If iCount > g_Setting.MaxRetry Then Return -5
                iCount += 1
            Loop
            m_IDVisibleOnOff.Read = CInt(strResponse.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

End Class
