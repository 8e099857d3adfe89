' Reads and writes the GW3 device's type, display, alarm, buzzer, calibration and bump settings
' through a request/reply exchange. Each function picks a two-letter command header and marks it R
' for a read or W for a write. It passes any payload text to MakeCmdStrAndSendCmdStr and parses
' the reply, in strRxData, starting at character offset 10. Results are cached in m_ fields, which
' the read-only properties return without contacting the device, so a property reflects the last
' read or write that reached its parse. Each function returns 0 on success, passes through any
' nonzero result of the send call, and returns -9 when an exception is raised while sending or
' parsing. The writes that loop on an echo check return -5 when the device keeps replying with
' different data.
Option Strict Off
Option Explicit On

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Asks the device for its type code with header U2 and maps it to a model name and two sensor
    ''' type slots. The code is taken as two decimal characters at offset 10. If those characters
    ''' fail IsNumericComma, m_Type stays 0 and the device is treated as type 0, so a garbled code
    ''' is reported as the first model and the function still returns 0.
    ''' </summary>
    Public Function TypeRead() As Integer
        Try
            ' Reset before the exchange, so a failed send leaves type 0 rather than a code from an
            ' earlier call.
            m_Type = 0
            ' Each function in this file sets the shared timeout field to TimeOutA before its
            ' exchange, so none relies on a value left by an earlier call.
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strHeader As String = "U2"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            ' The reply text is read from strRxData after this call. A nonzero result is returned
            ' unchanged and nothing below runs, so m_Model and the sensor slots keep their
            ' previous contents.
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                TypeRead = intRet
                Exit Function
            End If

            ' A reply shorter than 12 characters makes Substring throw, which the Catch turns into
            ' -9. For example, a reply with 05 at offset 10 gives type 5, model GW-3(CX) and
            ' sensor slots 2 and 1.
            If IsNumericComma(strRxData.Substring(10, 2)) Then
                m_Type = CInt(strRxData.Substring(10, 2))
            End If

            ' A code outside 0 to 6 matches no case, so m_Model and both sensor slots keep what
            ' they held before this call while the function still returns 0.
            Select Case m_Type
                Case 0
                    m_Model = "CMS-4"
                Case 1
                    m_Model = "GW-3(CO)"
                Case 2
                    m_Model = "GW-3(HS)"
                Case 3
                    m_Model = "GW-3(OX)"
                Case 4
                    m_Model = "GW-3(O2)"
                Case 5
                    m_Model = "GW-3(CX)"
                Case 6
                    m_Model = "GW-3(C-)"
            End Select

            ' Slot 0 and slot 1 of the read sensor types depend only on the device type. Types 0
            ' to 2 give 2 and 16, types 3 and 4 give 1 and 16, type 5 gives 2 and 1, and type 6
            ' gives 2 and 0.
            Select Case m_Type

                Case 0
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 1
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 2
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 3
                    m_SensorType.Read.Type(0) = 1
                    m_SensorType.Read.Type(1) = 16
                Case 4
                    m_SensorType.Read.Type(0) = 1
                    m_SensorType.Read.Type(1) = 16
                Case 5
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 1
                Case 6
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 0
            End Select
            TypeRead = 0
        Catch ex As Exception
            TypeRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the backlight time with header XT as two hexadecimal characters at offset 10, so a
    ''' reply of 1E yields 30. The cache is cleared first, so a failed exchange leaves 0.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        Try
            m_LCDBacklightTime.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "XT"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                LCDBacklightTimeRead = intRet
                Exit Function
            End If


            ' The &H prefix makes CInt parse hexadecimal. A short reply or non-hex characters here
            ' throw, and the Catch returns -9 with the cache still 0.
            m_LCDBacklightTime.Read = CInt("&H" & strRxData.Substring(10, 2))
            LCDBacklightTimeRead = 0
        Catch ex As Exception
            LCDBacklightTimeRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the backlight time and confirms it by echo. The value is sent in hex padded to two
    ''' characters, so 30 becomes 1E and 5 becomes 05, and the write only counts once the reply
    ''' repeats that exact text at offset 10.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "XT"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = Hex(time).PadLeft(2, "0"c)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            ' Resends while the echo differs. intRetry starts at 1 and is tested before it is
            ' raised, so the total number of sends is MaxRetry plus one. With MaxRetry 2, the
            ' third mismatch returns -5; with MaxRetry 0, the first mismatch does.
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    LCDBacklightTimeWrite = intRet
                    Exit Function
                End If

                ' Compares exactly as many reply characters as were sent, with case-sensitive
                ' string equality. A reply too short for the slice throws and ends as -9.
                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then LCDBacklightTimeWrite = -5 : Exit Function
                intRetry += 1
            Loop
            ' The cache is refreshed from the echoed reply rather than from the argument, so it
            ' holds what the device confirmed.
            m_LCDBacklightTime.Read = CInt("&H" & strRxData.Substring(10, 2).Trim)
            LCDBacklightTimeWrite = 0
        Catch ex As Exception
            LCDBacklightTimeWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns the value cached by the last SpanDispRead or SpanDispWrite; no exchange takes place
    ''' here.
    ''' </summary>
    Public ReadOnly Property SpanDisp() As StructureCommandResponse4
        Get
            SpanDisp = m_SpanDisp
        End Get
    End Property

    ''' <summary>
    ''' Reads one decimal digit at offset 10 under header PN. A non-digit there makes CInt throw,
    ''' and the call returns -9 with the cache left at 0.
    ''' </summary>
    Public Function SpanDispRead() As Integer
        Try
            m_SpanDisp.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "PN"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                SpanDispRead = intRet
                Exit Function
            End If
            m_SpanDisp.Read = CInt(strRxData.Substring(10, 1))
            SpanDispRead = 0
        Catch ex As Exception
            SpanDispRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends dat as decimal text with no echo check or retry. Any reply that gets past the send
    ''' call is accepted, and its digit at offset 10 becomes the cache, whether or not it matches
    ''' dat.
    ''' </summary>
    Public Function SpanDispWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "PN"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(dat)
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                SpanDispWrite = intRet
                Exit Function
            End If
            m_SpanDisp.Read = CInt(strRxData.Substring(10, 1))
            SpanDispWrite = 0
        Catch ex As Exception
            SpanDispWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the alarm pattern under header AP as one decimal digit at offset 10, after clearing
    ''' the cache.
    ''' </summary>
    Public Overrides Function AlarmPatternRead() As Integer
        Try
            m_AlarmPattern.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AP"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                AlarmPatternRead = intRet
                Exit Function
            End If

            ' An ACK in the payload position ends the function with its default result of 0 and
            ' the cache still 0. Callers therefore cannot tell this case apart from a device that
            ' reported 0.
            If strRxData.Substring(10, 1) = g_ACK Then Exit Function '&H6
            m_AlarmPattern.Read = CInt(strRxData.Substring(10, 1))
            AlarmPatternRead = 0
        Catch ex As Exception
            AlarmPatternRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the pattern as decimal text with the same echo-and-retry loop as
    ''' LCDBacklightTimeWrite, then caches the confirmed digit.
    ''' </summary>
    Public Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AP"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(isOn)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    AlarmPatternWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then AlarmPatternWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_AlarmPattern.Read = CInt(strRxData.Substring(10, 1))
            AlarmPatternWrite = 0
        Catch ex As Exception
            AlarmPatternWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns the value cached by the last TWA_A1HRead or TWA_A1HWrite.
    ''' </summary>
    Public ReadOnly Property TWA_A1H() As StructureCommandResponse4
        Get
            TWA_A1H = m_TWA_A1H
        End Get
    End Property

    ''' <summary>
    ''' Reads a single hexadecimal character under header AM, so a reply character A yields 10. Only
    ''' values 0 to 15 fit this one-character field.
    ''' </summary>
    Public Function TWA_A1HRead() As Integer
        Try
            m_TWA_A1H.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AM"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                TWA_A1HRead = intRet
                Exit Function
            End If

            m_TWA_A1H.Read = CInt("&H" & strRxData.Substring(10, 1))
            TWA_A1HRead = 0
        Catch ex As Exception
            TWA_A1HRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends dat in hex without padding or an echo check, so 10 is sent as A. The cache is taken
    ''' from the first hex character of whatever reply comes back.
    ''' </summary>
    Public Function TWA_A1HWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AM"
            Dim strLen As String
            Dim strRxData As String
            Dim strTxData As String

            strLen = "W"
            strTxData = CStr(Hex(dat))
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                TWA_A1HWrite = intRet
                Exit Function
            End If
            m_TWA_A1H.Read = CInt("&H" & strRxData.Substring(10, 1))
            TWA_A1HWrite = 0
        Catch ex As Exception
            TWA_A1HWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns the value cached by the last AlarmFunctionRead or AlarmFunctionWrite.
    ''' </summary>
    Public ReadOnly Property AlarmFunction() As StructureCommandResponse4
        Get
            AlarmFunction = m_AlarmFunction
        End Get
    End Property

    ''' <summary>
    ''' Same one-hex-character read as TWA_A1HRead, under header AF.
    ''' </summary>
    Public Function AlarmFunctionRead() As Integer
        Try
            m_AlarmFunction.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AF"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                AlarmFunctionRead = intRet
                Exit Function
            End If

            m_AlarmFunction.Read = CInt("&H" & strRxData.Substring(10, 1))
            AlarmFunctionRead = 0
        Catch ex As Exception
            AlarmFunctionRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Same unpadded hex write without retry as TWA_A1HWrite, under header AF. The cache takes the
    ''' reply's first hex character.
    ''' </summary>
    Public Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AF"
            Dim strLen As String
            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(Hex(dat))
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                AlarmFunctionWrite = intRet
                Exit Function
            End If
            m_AlarmFunction.Read = CInt("&H" & strRxData.Substring(10, 1))
            AlarmFunctionWrite = 0
        Catch ex As Exception
            AlarmFunctionWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns one of the two cached values filled by StealthRead and StealthWrite, index 0 or 1.
    ''' </summary>
    Public ReadOnly Property Stealth(ByVal Index As Integer) As Integer
        Get
            Stealth = m_Stealth(Index)
        End Get
    End Property

    ''' <summary>
    ''' Reads two decimal digits under header B0 from offsets 10 and 12, skipping offset 11, where
    ''' the write echo carries the comma.
    ''' </summary>
    Public Function StealthRead() As Integer
        Try
            ' Both entries are cleared first, so a failed read leaves 0 in each.
            m_Stealth(0) = 0
            m_Stealth(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "B0"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                StealthRead = intRet
                Exit Function
            End If

            m_Stealth(0) = CInt(strRxData.Substring(10, 1))
            m_Stealth(1) = CInt(strRxData.Substring(12, 1))
            StealthRead = 0
        Catch ex As Exception
            StealthRead = -9
        End Try
    End Function

    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "B0"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            ' The payload is the two values joined by a comma, so typ 1 and moter 0 give 1,0. The
            ' echo check then compares those three characters, and the digits at offsets 10 and 12
            ' are cached afterwards.
            strTxData = CStr(typ) & "," & CStr(moter)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    StealthWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then StealthWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_Stealth(0) = CInt(strRxData.Substring(10, 1))
            m_Stealth(1) = CInt(strRxData.Substring(12, 1))
            StealthWrite = 0
        Catch ex As Exception
            StealthWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns the value cached by the last BuzzerRead or BuzzerWrite.
    ''' </summary>
    Public ReadOnly Property Buzzer() As Integer
        Get
            Buzzer = m_buzzer
        End Get
    End Property

    ''' <summary>
    ''' Reads the buzzer setting under header AB as one decimal digit at offset 10, clearing the
    ''' cache first.
    ''' </summary>
    Public Function BuzzerRead() As Integer
        Try
            m_buzzer = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AB"
            Dim strLen As String
            Dim strRxData As String
            Dim strTxData As String

            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                BuzzerRead = intRet
                Exit Function
            End If
            m_buzzer = CInt(strRxData.Substring(10, 1))
            BuzzerRead = 0
        Catch ex As Exception
            BuzzerRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes typ as decimal text with the echo-and-retry loop, then caches the confirmed digit at
    ''' offset 10.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "AB"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(typ)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    BuzzerWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then BuzzerWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_buzzer = CInt(strRxData.Substring(10, 1))
            BuzzerWrite = 0
        Catch ex As Exception
            BuzzerWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Returns entry 0, the type digit, or entry 1, the seconds value, as cached by the last
    ''' confirmation-beep read or write.
    ''' </summary>
    Public ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        Get
            SetConfirmationBeep = m_SetConfirmationBeep(Index)
        End Get
    End Property
    ''' <summary>
    ''' Reads header XB as a decimal digit at offset 10 and two hexadecimal characters at offsets 12
    ''' and 13, so a payload of 1,14 gives 1 and 20.
    ''' </summary>
    Public Function SetConfirmationBeepRead() As Integer
        Try
            m_SetConfirmationBeep(0) = 0
            m_SetConfirmationBeep(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "XB"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                SetConfirmationBeepRead = intRet
                Exit Function
            End If

            m_SetConfirmationBeep(0) = CInt(strRxData.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & strRxData.Substring(12, 2))
            SetConfirmationBeepRead = 0
        Catch ex As Exception
            SetConfirmationBeepRead = -9
        End Try
    End Function
    Public Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "XB"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            ' The payload is typ in decimal, a comma, then sec in hex padded to two characters. So
            ' typ 1 and sec 20 give 1,14, and sec 5 gives 05, which keeps the seconds at offsets
            ' 12 and 13 for the parse after the loop.
            strTxData = CStr(typ) & "," & Hex(sec).PadLeft(2, "0"c)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    SetConfirmationBeepWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then SetConfirmationBeepWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_SetConfirmationBeep(0) = CInt(strRxData.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & strRxData.Substring(12, 2))
            SetConfirmationBeepWrite = 0
        Catch ex As Exception
            SetConfirmationBeepWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the calibration interval under header SC as four hexadecimal characters at offset 10,
    ''' so 00B4 gives 180.
    ''' </summary>
    Public Overrides Function CalibrationIntervalRead() As Integer
        Try
            m_CalibrationInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SC"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                CalibrationIntervalRead = intRet
                Exit Function
            End If

            ' Same ACK shortcut as AlarmPatternRead, checked on the first character only, before
            ' the four-character parse. It returns 0 with the interval left at 0.
            If strRxData.Substring(10, 1) = g_ACK Then Exit Function '&H6
            m_CalibrationInterval.Read = CInt("&H" & strRxData.Substring(10, 4))
            CalibrationIntervalRead = 0
        Catch ex As Exception
            CalibrationIntervalRead = -9
        End Try
    End Function

    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SC"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            ' Padded to four hex characters so the echo and the four-character read-back line up,
            ' so 180 is sent as 00B4.
            strTxData = Hex(calibrationPeriod).PadLeft(4, "0"c)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    CalibrationIntervalWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then CalibrationIntervalWrite = -5 : Exit Function
                intRetry += 1
            Loop
            ' Decodes the same four echoed characters that the loop just matched, so the cache
            ' equals the sent value once the loop exits.
            m_CalibrationInterval.Read = CInt("&H" & strRxData.Substring(10, 4))
            CalibrationIntervalWrite = 0
        Catch ex As Exception
            CalibrationIntervalWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads header SD as one decimal digit at offset 10, with the same ACK shortcut, which leaves
    ''' 0 and returns 0.
    ''' </summary>
    Public Overrides Function CalibrationReminderRead() As Integer
        Try
            m_CalibrationReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SD"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String

            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                CalibrationReminderRead = intRet
                Exit Function
            End If
            If strRxData.Substring(10, 1) = g_ACK Then Exit Function '&H6
            m_CalibrationReminder.Read = CInt(strRxData.Substring(10, 1))
            CalibrationReminderRead = 0
        Catch ex As Exception
            CalibrationReminderRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes isOn as decimal text with the echo-and-retry loop, then caches the confirmed digit.
    ''' </summary>
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SD"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(isOn)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    CalibrationReminderWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then CalibrationReminderWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_CalibrationReminder.Read = CInt(strRxData.Substring(10, 1))
            CalibrationReminderWrite = 0
        Catch ex As Exception
            CalibrationReminderWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads header SM as one character at offset 10, with the ACK shortcut returning 0 and leaving
    ''' the cache at 0.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        Try
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SM"

            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String

            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                CalibrationPeriodCheckMethodRead = intRet
                Exit Function
            End If
            If strRxData.Substring(10, 1) = g_ACK Then Exit Function '&H6
            ' Trim turns a space into an empty string, on which CInt throws, so such a reply ends
            ' as -9 with the cache at 0.
            m_CalibrationPeriodCheckMethod.Read = CInt(strRxData.Substring(10, 1).Trim)
            CalibrationPeriodCheckMethodRead = 0
        Catch ex As Exception
            CalibrationPeriodCheckMethodRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes checkMethod as decimal text with the echo-and-retry loop, then caches the trimmed
    ''' digit at offset 10.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "SM"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = CStr(checkMethod)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    CalibrationPeriodCheckMethodWrite = intRet
                    Exit Function
                End If

                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then CalibrationPeriodCheckMethodWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_CalibrationPeriodCheckMethod.Read = CInt(strRxData.Substring(10, 1).Trim)
            CalibrationPeriodCheckMethodWrite = 0
        Catch ex As Exception
            CalibrationPeriodCheckMethodWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Reads header BK as four hexadecimal characters at offset 10, with the ACK shortcut, so 001E
    ''' gives 30.
    ''' </summary>
    Public Overrides Function BumpIntervalRead() As Integer
        Try
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "BK"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "R"
            strTxData = ""
            strRxData = ""
            Dim intRet As Integer
            intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
            If intRet <> 0 Then
                BumpIntervalRead = intRet
                Exit Function
            End If
            If strRxData.Substring(10, 1) = g_ACK Then Exit Function '&H6
            m_BumpInterval.Read = CInt("&H" & strRxData.Substring(10, 4))
            BumpIntervalRead = 0
        Catch ex As Exception
            BumpIntervalRead = -9
        End Try
    End Function
    ''' <summary>
    ''' The argument named calibrationPeriod is sent under BK as four padded hex characters, so 30
    ''' becomes 001E. The echoed value is cached in m_BumpInterval, the same field BumpIntervalRead
    ''' fills.
    ''' </summary>
    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strHeader As String = "BK"
            Dim strLen As String

            Dim strRxData As String
            Dim strTxData As String
            strLen = "W"
            strTxData = Hex(calibrationPeriod).PadLeft(4, "0"c)
            strRxData = ""
            Dim intRet As Integer
            Dim intRetry As Integer = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strHeader, strLen, strTxData, g_EOT, strRxData, 10, "02")
                If intRet <> 0 Then
                    BumpIntervalWrite = intRet
                    Exit Function
                End If

                ' The loop exits only when all four sent characters reappear at offset 10.
                ' Otherwise it resends until the MaxRetry limit returns -5.
                If strTxData = strRxData.Substring(10, strTxData.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then BumpIntervalWrite = -5 : Exit Function
                intRetry += 1
            Loop
            m_BumpInterval.Read = CInt("&H" & strRxData.Substring(10, 4))
            BumpIntervalWrite = 0
        Catch ex As Exception
            BumpIntervalWrite = -9
        End Try
    End Function


End Class
