' Reads and writes alarm thresholds, the alarm function, buzzer silence, the AJ alarm settings,
' serial, manufacture and SPE numbers, and user and station IDs on the device. Each method sets
' the A timeout and sends one two-letter command in read ("R") or write ("W") mode through
' MakeCmdStrAndSendCmdStr. It then parses the reply text into a member field that callers read
' afterwards through properties. Most replies are read at fixed offsets, with the payload starting
' at offset 10, while the alarm replies are split on commas. Every method returns the transport's
' nonzero code unchanged, 0 on success, -5 when a verified write's echo never matches within the
' retry limit, and -9 after logging any exception, such as a reply too short for its Substring.
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Sends dat as uppercase hex with no padding, so 10 goes out as "A" and 255 as "FF". Only the
    ''' single reply character at offset 10 is parsed back as a hex digit into m_AlarmFunction.Read,
    ''' so the stored value lies in 0 to 15. A non-hex character raises an exception and the method
    ''' returns -9.
    ''' </summary>
    Public Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim iRet As Integer
            Dim sCmd As String = "AF"
            Dim sSend As String = Hex(dat)
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_AlarmFunction.Read = CInt("&H" & sRec.Substring(10, 1))
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Alarm value
    ''' </summary>
    ReadOnly Property cmdA7(ByVal Idx As Integer) As ResponseA7
        Get
            ' Returns the slot filled by AlarmRead or AlarmWrite, which pick the slot from the gas
            ' index echoed in the reply rather than from their own argument.
            Return m_A7(Idx)
        End Get
    End Property

    Public Function AlarmRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "A7"
            ' Gas number as decimal text padded to two digits, so 3 becomes "03". PadLeft never
            ' truncates, so 100 or more is sent with three digits.
            Dim sSend As String = gas.ToString.PadLeft(2, "0"c)
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' Drops the last four characters of the reply so they do not stay on the final field
            ' after the comma split. A reply shorter than four characters throws, which returns
            ' -9.
            sRec = Mid(sRec, 1, Len(sRec) - 4)
            Dim s() As String = Split(sRec, ",")
            ' Field 2 is the gas index as hex text, so "0A" selects m_A7(10). Fields 3 to 7 each
            ' hold a one-character range code followed by the value text, so "1  25.0" gives
            ' RangeStr "1" and Data "  25.0". Each Value is converted with the decimal point
            ' stored in m_Point for the caller's gas, so the result depends on m_Point already
            ' holding that gas's setting.
            With m_A7(CByte("&H" & s(2)))
                .R.Warning.RangeStr = Mid(s(3), 1, 1)
                .R.Warning.Data = Mid(s(3), 2)
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))

                .R.Alarm.RangeStr = Mid(s(4), 1, 1)
                .R.Alarm.Data = Mid(s(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))

                .R.AlarmH.RangeStr = Mid(s(5), 1, 1)
                .R.AlarmH.Data = Mid(s(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))

                .R.Stel.RangeStr = Mid(s(6), 1, 1)
                .R.Stel.Data = Mid(s(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))

                .R.Twa.RangeStr = Mid(s(7), 1, 1)
                .R.Twa.Data = Mid(s(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function AlarmWrite(ByVal gas As Integer, ByVal dat As ResponseA7) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "A7"
            ' Builds "gg," followed by five comma-separated fields in the order Warning, Alarm,
            ' AlarmH, Stel, Twa. In each field the range code comes first and Data is
            ' right-aligned to eight characters with spaces. For example, gas 3 with Warning range
            ' "0" and data "50" starts "03,0      50,". Data longer than eight characters is sent
            ' whole.
            Dim sSend As String = gas.ToString.PadLeft(2, "0"c) & ","
            sSend &= dat.R.Warning.RangeStr
            sSend &= dat.R.Warning.Data.PadLeft(8) & ","
            sSend &= dat.R.Alarm.RangeStr
            sSend &= dat.R.Alarm.Data.PadLeft(8) & ","
            sSend &= dat.R.AlarmH.RangeStr
            sSend &= dat.R.AlarmH.Data.PadLeft(8) & ","
            sSend &= dat.R.Stel.RangeStr
            sSend &= dat.R.Stel.Data.PadLeft(8) & ","
            sSend &= dat.R.Twa.RangeStr
            sSend &= dat.R.Twa.Data.PadLeft(8)
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' The reply carries the stored thresholds in the layout AlarmRead parses, so m_A7 ends
            ' up holding what the device kept rather than what dat contained.
            sRec = Mid(sRec, 1, Len(sRec) - 4)
            Dim s() As String = Split(sRec, ",")
            With m_A7(CByte("&H" & s(2)))
                .R.Warning.RangeStr = Mid(s(3), 1, 1)
                .R.Warning.Data = Mid(s(3), 2)
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))

                .R.Alarm.RangeStr = Mid(s(4), 1, 1)
                .R.Alarm.Data = Mid(s(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))

                .R.AlarmH.RangeStr = Mid(s(5), 1, 1)
                .R.AlarmH.Data = Mid(s(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))

                .R.Stel.RangeStr = Mid(s(6), 1, 1)
                .R.Stel.Data = Mid(s(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))

                .R.Twa.RangeStr = Mid(s(7), 1, 1)
                .R.Twa.Data = Mid(s(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function LimitAlarmRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "B9"
            Dim sSend As String = gas.ToString.PadLeft(2, "0"c)
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            sRec = Mid(sRec, 1, Len(sRec) - 4)
            Dim s() As String = Split(sRec, ",")
            ' Uses the AlarmRead reply layout with only two fields, Lower then Upper, stored in
            ' the m_B9 slot named by the hex index in field 2.
            With m_B9(CByte("&H" & s(2)))
                .R.Lower.RangeStr = Mid(s(3), 1, 1)
                .R.Lower.Data = Mid(s(3), 2)
                .R.Lower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Lower.Data, m_Point.Read.Point(gas))

                .R.Upper.RangeStr = Mid(s(4), 1, 1)
                .R.Upper.Data = Mid(s(4), 2)
                .R.Upper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Upper.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    Public ReadOnly Property BuzzerSilence() As Integer
        Get
            Return m_BuzzerSilence
        End Get
    End Property

    Public Function ReadBuzzerSilence() As Integer
        Try
            ' Set to -1 before the exchange, so a failed read leaves -1 in BuzzerSilence instead
            ' of the previous value.
            m_BuzzerSilence = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XA"
            Dim sSend As String = ""
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' The setting is the one character at offset 10, trimmed and converted. A blank or
            ' non-numeric character throws, so the method returns -9 with -1 still stored.
            m_BuzzerSilence = CInt(sRec.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    Public Function WriteBuzzerSilence(ByVal dat As Integer) As Integer
        Try
            ' Cleared to 0 first, so after a failed write BuzzerSilence reads 0, not -1 or the old
            ' value.
            m_BuzzerSilence = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XA"
            ' Sent as decimal text. The stored value comes from the first character of the
            ' device's reply, not from dat.
            Dim sSend As String = CStr(dat)
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_BuzzerSilence = CInt(sRec.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Recovery Alarm Settings (for EAGLE)
    ''' </summary>
    Public Function RecoveryAlarmSettings() As Integer
        Try
            ' Sends AJ in read mode with no payload and ignores the reply content, so 0 means only
            ' that the exchange completed.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "AJ"
            Dim sSend As String = ""
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Save Alarm Settings (for EAGLE)
    ''' </summary>
    Public Function SaveAlarmSettings() As Integer
        Try
            ' Sends the same AJ command as RecoveryAlarmSettings, differing only in the write mode
            ' letter, and the reply is likewise not inspected.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "AJ"
            Dim sSend As String = ""
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function SerialNumberRead() As Integer
        Try
            ' Cleared first so a failed exchange leaves Nothing rather than a stale number.
            m_SerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "IN"
            Dim sSend As String = ""
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' A blank 20-character field is stored as a row of dashes as a placeholder. Otherwise
            ' the field is kept untrimmed, trailing spaces included.
            If sRec.Substring(10, 20).Trim = "" Then
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = sRec.Substring(10, 20)
            End If
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "IN"
            ' Padded to fill the 20-character field. A longer sno is not cut, so the echo
            ' comparison below covers its whole length.
            Dim sSend As String = sno.PadRight(20)
            Dim iRet As Integer
            Dim sRec As String = ""
            Dim i As Integer = 1
            ' Resends until the echo at offset 10 equals what was sent, and a transport error ends
            ' the loop at once. Attempts total MaxRetry plus one: with MaxRetry 2, mismatches at i
            ' = 1, 2 and 3 return -5 after the third send.
            Do
                iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
                If iRet <> 0 Then Return iRet
                If sSend = sRec.Substring(10, sSend.Length) Then
                    Exit Do
                End If
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop
            ' Caches the echoed 20 characters, so m_SerialNumber matches the device without a
            ' separate SerialNumberRead.
            m_SerialNumber.Read = sRec.Substring(10, 20)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ManufactureNumberRead() As Integer
        Try
            m_ManufactureNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "HN"
            Dim sSend As String = ""
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' Unlike SerialNumberRead, a blank field is stored as spaces with no placeholder.
            m_ManufactureNumber.Read = sRec.Substring(10, 20)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "HN"
            ' Uses the same padding, echo check and retry count as SerialNumberWrite, with the HN
            ' command.
            Dim sSend As String = sno.PadRight(20)
            Dim iRet As Integer
            Dim sRec As String = ""
            Dim i As Integer = 1
            Do
                iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
                If iRet <> 0 Then Return iRet
                If sSend = sRec.Substring(10, sSend.Length) Then
                    Exit Do
                End If
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop
            m_ManufactureNumber.Read = sRec.Substring(10, 20)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public ReadOnly Property SPENo() As StructureCommandResponse9
        Get
            Return m_SPENo
        End Get
    End Property

    Public Function SPENoRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "BS"
            Dim sSend As String = ""
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            ' The SPE number is a 10-character field at offset 10 and is stored trimmed, so a
            ' value written with trailing spaces reads back shorter.
            m_SPENo.Read = sRec.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function SPENoWrite(ByVal speno As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "BS"
            ' Padded with spaces to 10 characters. There is no echo check or retry, and the
            ' trimmed reply is cached whether or not it equals speno.
            Dim sSend As String = speno.PadRight(10, " "c)
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_SPENo.Read = sRec.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function UserIDRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XZ"
            Dim sSend As String = ""
            Dim sRec As String = ""
            Dim i As Integer = 0
            Dim iRet As Integer
            ' Reads all 128 slots, 0 to 7F in hex, with one exchange each. A failure partway
            ' returns at once, leaving earlier List entries updated and later ones unchanged.
            For i = 0 To 127
                ' Slot number as two uppercase hex digits, so i = 26 gives "1A".
                sSend = Hex(i).PadLeft(2, "0"c)
                iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
                If iRet <> 0 Then Return iRet
                ' The reply echoes "gg," at offset 10, so the 16-character name starts at offset
                ' 13 and is kept with its padding.
                m_UserID.Read.List(i) = sRec.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XZ"
            ' "**" asks for the current user instead of a numbered slot. The reply has the same
            ' layout, so the name is again at offset 13 and goes to m_User.
            Dim sSend As String = "**"
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_User = sRec.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function UserIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XZ"
            Dim sSend, sRec As String
            Dim iRet As Integer
            sRec = ""
            ' Writes lst in order, one slot per element starting at slot 0, so the array length
            ' sets how many slots are written. An index past 255 would produce three hex digits.
            For i As Integer = 0 To lst.Length - 1
                ' For example, i = 5 with "ALPHA" sends "05,ALPHA" plus eleven spaces, 19
                ' characters in all, and the echo must match all 19.
                sSend = Hex(i).PadLeft(2, "0"c) & "," & lst(i).PadRight(16)
                ' The retry counter restarts for each slot, so each entry gets up to MaxRetry plus
                ' one sends. A -5 abandons the remaining entries, and earlier slots keep their
                ' written values.
                Dim j As Integer = 1
                Do
                    iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
                    If iRet <> 0 Then Return iRet
                    If sSend = sRec.Substring(10, sSend.Length) Then
                        Exit Do
                    End If
                    If j > g_Setting.MaxRetry Then Return -5
                    j += 1
                Loop
                m_UserID.Read.List(i) = sRec.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XZ"
            ' Writes the current user through the "**" slot, with no echo check or retry. m_User
            ' takes the name the device echoes back.
            Dim sSend As String = "**," & user.PadRight(16, " "c)
            Dim iRet As Integer
            Dim sRec As String = ""
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_User = sRec.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function StationIDRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XS"
            Dim sSend As String = ""
            Dim sRec As String = ""
            Dim i As Integer = 0
            Dim iRet As Integer
            For i = 0 To 127
                sSend = Hex(i).PadLeft(2, "0"c)
                ' Cleared before each exchange. The parse still needs the reply to reach offset
                ' 29, or Substring throws and the method returns -9.
                sRec = ""
                iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
                If iRet <> 0 Then Return iRet
                m_StationID.Read.List(i) = sRec.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XS"
            ' "**" selects the current station, and the 16-character name at offset 13 goes to
            ' m_Station.
            Dim sSend As String = "**"
            Dim sRec As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(sCmd, "R", sSend, CHAR_EOT, sRec, 10, "02")
            If iRet <> 0 Then Return iRet
            m_Station = sRec.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function StationIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "XS"
            Dim sSend, sRec As String
            Dim iRet As Integer
            sRec = ""
            ' Uses the same per-slot write, echo verification and per-entry retry counting as
            ' UserIDWrite(lst), with the XS command and the StationID list.
            For i As Integer = 0 To lst.Length - 1
                sSend = Hex(i).PadLeft(2, "0"c) & "," & lst(i).PadRight(16)
                Dim j As Integer = 1
                Do
                    iRet = MakeCmdStrAndSendCmdStr(sCmd, "W", sSend, CHAR_EOT, sRec, 10, "02")
                    If iRet <> 0 Then Return iRet
                    If sSend = sRec.Substring(10, sSend.Length) Then
                        Exit Do
                    End If
                    If j > g_Setting.MaxRetry Then Return -5
                    j += 1
                Loop
                m_StationID.Read.List(i) = sRec.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

End Class
