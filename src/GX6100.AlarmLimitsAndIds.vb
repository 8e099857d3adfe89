' Reads and writes a gas detector's alarm thresholds, the settings held in m_A3 and m_A4, per-gas
' limits, sub ROM identity, 128-slot user and station ID tables, the interval trend cycle, a data
' log clear and an on/off flag, each through a two-letter command sent by MakeCmdStrAndSendCmdStr.
' Every function first sets m_CommTimeOut from g_Setting.TimeOutA, so that setting governs each
' exchange. Replies are parsed either by cutting the last four characters and splitting on commas,
' or by fixed offsets: 10 for echoed data and 13 for 16-character IDs. Results land in the class's
' fields (m_A7, m_A3, m_B9, m_A4, m_VQ, m_UserID, m_StationID, m_User, m_Station and others),
' which the properties expose. Functions return 0 on success, the send's nonzero code on a failed
' exchange, -5 when a write echo never matches within the retry limit, and -9 on any exception.
Partial Public Class GX6100
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Sends command "A7" with key "W" for one gas, then reads the device's reply back into m_A7.
    ''' The payload is the two-digit gas number followed by five comma-separated fields in a fixed
    ''' order: Warning, Alarm, AlarmH, Stel, Twa. Each field is its one-character RangeStr followed
    ''' by Data right-aligned to 8 characters.
    ''' </summary>
    Public Function AlarmWrite(ByVal gas As Integer, ByVal dat As ResponseA7) As Integer
        Try
            Dim lst() As String
            Dim cmd As String
            Dim d As String
            Dim ret As Integer
            Dim res As String
            Dim key As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "A7"
            key = "W"
            ' Gas 3 gives "03," and gas 12 gives "12,". PadLeft only adds characters, so a
            ' three-digit number is sent whole.
            d = CStr(gas).PadLeft(2, "0"c) & ","
            d += dat.R.Warning.RangeStr
            ' PadLeft(8) right-aligns with spaces, so "12.5" becomes "    12.5". Data longer than
            ' 8 characters is not trimmed.
            d += dat.R.Warning.Data.PadLeft(8) & ","
            d += dat.R.Alarm.RangeStr
            d += dat.R.Alarm.Data.PadLeft(8) & ","
            d += dat.R.AlarmH.RangeStr
            d += dat.R.AlarmH.Data.PadLeft(8) & ","
            d += dat.R.Stel.RangeStr
            d += dat.R.Stel.Data.PadLeft(8) & ","
            d += dat.R.Twa.RangeStr
            ' Twa is the last field, so no comma follows it.
            d += dat.R.Twa.Data.PadLeft(8)
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            ' A failed exchange returns its code at once and leaves m_A7 untouched.
            If ret <> 0 Then Return ret
            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")

            ' The m_A7 slot comes from reply field 2 read as hex ("0A" gives 10), not from the gas
            ' argument. Fields 3 to 7 each carry a one-character range code followed by the data,
            ' which Mid splits at position 2.
            m_A7(CByte("&H" & lst(2))).R.Warning.RangeStr = Mid(lst(3), 1, 1)
            m_A7(CByte("&H" & lst(2))).R.Warning.Data = Mid(lst(3), 2)
            ' Value is derived by CheckToGasValuePoint from the Data text and
            ' m_Point.Read.Point(gas). It therefore uses whatever point setting m_Point.Read holds
            ' for the requested gas at the time of the call.
            m_A7(CByte("&H" & lst(2))).R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, m_A7(CByte("&H" & lst(2))).R.Warning.Data, Me.m_Point.Read.Point(gas))
            m_A7(CByte("&H" & lst(2))).R.Alarm.RangeStr = Mid(lst(4), 1, 1)
            m_A7(CByte("&H" & lst(2))).R.Alarm.Data = Mid(lst(4), 2)
            m_A7(CByte("&H" & lst(2))).R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, m_A7(CByte("&H" & lst(2))).R.Alarm.Data, Me.m_Point.Read.Point(gas))
            m_A7(CByte("&H" & lst(2))).R.AlarmH.RangeStr = Mid(lst(5), 1, 1)
            m_A7(CByte("&H" & lst(2))).R.AlarmH.Data = Mid(lst(5), 2)
            m_A7(CByte("&H" & lst(2))).R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, m_A7(CByte("&H" & lst(2))).R.AlarmH.Data, Me.m_Point.Read.Point(gas))
            m_A7(CByte("&H" & lst(2))).R.Stel.RangeStr = Mid(lst(6), 1, 1)
            m_A7(CByte("&H" & lst(2))).R.Stel.Data = Mid(lst(6), 2)
            m_A7(CByte("&H" & lst(2))).R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, m_A7(CByte("&H" & lst(2))).R.Stel.Data, Me.m_Point.Read.Point(gas))
            m_A7(CByte("&H" & lst(2))).R.Twa.RangeStr = Mid(lst(7), 1, 1)
            m_A7(CByte("&H" & lst(2))).R.Twa.Data = Mid(lst(7), 2)
            m_A7(CByte("&H" & lst(2))).R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, m_A7(CByte("&H" & lst(2))).R.Twa.Data, Me.m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            ' A reply with fewer than eight fields or a non-hex field 2 throws and lands here. Any
            ' m_A7 fields already assigned before the throw keep their new values.
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Exposes the single record that InertRead and InertWrite fill. It shares the ResponseA7 shape
    ''' used by m_A7 entries, but it is read-only from outside.
    ''' </summary>
    Public ReadOnly Property cmdA3() As ResponseA7
        Get
            Return m_A3
        End Get
    End Property
    ''' <summary>
    ''' Sends "A3" with key "R" and an empty payload, then parses reply fields 3 to 7 into m_A3,
    ''' using the same layout as the A7 reply.
    ''' </summary>
    Public Function InertRead() As Integer
        Try
            Dim lst() As String
            Dim cmd As String
            Dim d As String
            Dim gas As Integer
            Dim ret As Integer
            Dim res As String
            Dim key As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "A3"
            key = "R"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")
            ' The gas is fixed at 1, so all five values are scaled with gas 1's point setting.
            gas = 1
            m_A3.R.Warning.RangeStr = Mid(lst(3), 1, 1)
            m_A3.R.Warning.Data = Mid(lst(3), 2)
            m_A3.R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Warning.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Alarm.RangeStr = Mid(lst(4), 1, 1)
            m_A3.R.Alarm.Data = Mid(lst(4), 2)
            m_A3.R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Alarm.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.AlarmH.RangeStr = Mid(lst(5), 1, 1)
            m_A3.R.AlarmH.Data = Mid(lst(5), 2)
            m_A3.R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.AlarmH.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Stel.RangeStr = Mid(lst(6), 1, 1)
            m_A3.R.Stel.Data = Mid(lst(6), 2)
            m_A3.R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Stel.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Twa.RangeStr = Mid(lst(7), 1, 1)
            m_A3.R.Twa.Data = Mid(lst(7), 2)
            m_A3.R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Twa.Data, Me.m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Builds the same five-field payload as AlarmWrite but without a gas number prefix. It then
    ''' parses the reply into m_A3 exactly as InertRead does, so m_A3 ends up holding what the
    ''' device returned rather than dat.
    ''' </summary>
    Public Function InertWrite(ByVal dat As ResponseA7) As Integer
        Try
            Dim lst() As String
            Dim cmd As String
            Dim d As String
            Dim gas As Integer
            Dim ret As Integer
            Dim res As String
            Dim key As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "A3"
            key = "W"
            d = ""
            d += dat.R.Warning.RangeStr
            d += dat.R.Warning.Data.PadLeft(8) & ","
            d += dat.R.Alarm.RangeStr
            d += dat.R.Alarm.Data.PadLeft(8) & ","
            d += dat.R.AlarmH.RangeStr
            d += dat.R.AlarmH.Data.PadLeft(8) & ","
            d += dat.R.Stel.RangeStr
            d += dat.R.Stel.Data.PadLeft(8) & ","
            d += dat.R.Twa.RangeStr
            d += dat.R.Twa.Data.PadLeft(8)
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")
            ' The gas is again fixed at 1 for scaling, matching InertRead.
            gas = 1
            m_A3.R.Warning.RangeStr = Mid(lst(3), 1, 1)
            m_A3.R.Warning.Data = Mid(lst(3), 2)
            m_A3.R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Warning.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Alarm.RangeStr = Mid(lst(4), 1, 1)
            m_A3.R.Alarm.Data = Mid(lst(4), 2)
            m_A3.R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Alarm.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.AlarmH.RangeStr = Mid(lst(5), 1, 1)
            m_A3.R.AlarmH.Data = Mid(lst(5), 2)
            m_A3.R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.AlarmH.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Stel.RangeStr = Mid(lst(6), 1, 1)
            m_A3.R.Stel.Data = Mid(lst(6), 2)
            m_A3.R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Stel.Data, Me.m_Point.Read.Point(gas))
            m_A3.R.Twa.RangeStr = Mid(lst(7), 1, 1)
            m_A3.R.Twa.Data = Mid(lst(7), 2)
            m_A3.R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, m_A3.R.Twa.Data, Me.m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "B9" with key "R" and the two-digit gas number. Reply field 2, read as hex, picks the
    ''' m_B9 slot, and fields 3 and 4 supply Lower and Upper, each split into range code and data.
    ''' </summary>
    Public Function LimitAlarmRead(ByVal gas As Integer) As Integer
        Try
            Dim lst() As String
            Dim cmd As String
            Dim d As String
            Dim ret As Integer
            Dim res As String
            Dim key As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "B9"
            key = "R"
            d = CStr(gas).PadLeft(2, "0"c)
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret

            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")

            ' As in AlarmWrite, the slot index comes from the reply, while scaling below uses the
            ' gas argument's point setting.
            m_B9(CByte("&H" & lst(2))).R.Lower.RangeStr = Mid(lst(3), 1, 1)
            m_B9(CByte("&H" & lst(2))).R.Lower.Data = Mid(lst(3), 2)
            m_B9(CByte("&H" & lst(2))).R.Lower.Value = g_ClsOther.CheckToGasValuePoint(True, m_B9(CByte("&H" & lst(2))).R.Lower.Data, Me.m_Point.Read.Point(gas))
            m_B9(CByte("&H" & lst(2))).R.Upper.RangeStr = Mid(lst(4), 1, 1)
            m_B9(CByte("&H" & lst(2))).R.Upper.Data = Mid(lst(4), 2)
            m_B9(CByte("&H" & lst(2))).R.Upper.Value = g_ClsOther.CheckToGasValuePoint(True, m_B9(CByte("&H" & lst(2))).R.Upper.Data, Me.m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Unlike cmdA3 this property is writable. LimitInertRead later overwrites the record's fields
    ''' in place.
    ''' </summary>
    Public Property cmdA4() As ResponseA4
        Get
            Return m_A4
        End Get
        Set(ByVal value As ResponseA4)
            m_A4 = value
        End Set
    End Property
    ''' <summary>
    ''' Sends "A4" with key "R" and no payload. Lower and Upper sit in fields 2 and 3, one position
    ''' earlier than in LimitAlarmRead's reply, and both are scaled with gas 1's point setting.
    ''' </summary>
    Public Function LimitInertRead() As Integer
        Try
            Dim lst() As String
            Dim cmd As String
            Dim d As String
            Dim gas As Integer
            Dim ret As Integer
            Dim res As String
            Dim key As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "A4"
            key = "R"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")
            gas = 1
            m_A4.R.Lower.RangeStr = Mid(lst(2), 1, 1)
            m_A4.R.Lower.Data = Mid(lst(2), 2)
            m_A4.R.Lower.Value = g_ClsOther.CheckToGasValuePoint(True, m_A4.R.Lower.Data, Me.m_Point.Read.Point(gas))
            m_A4.R.Upper.RangeStr = Mid(lst(3), 1, 1)
            m_A4.R.Upper.Data = Mid(lst(3), 2)
            m_A4.R.Upper.Value = g_ClsOther.CheckToGasValuePoint(True, m_A4.R.Upper.Data, Me.m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function




    ''' <summary>
    ''' Holds the PNO, SUM and VER strings filled by SUBRomNumberRead.
    ''' </summary>
    Public Property cmdVQ() As ResponsePSV
        Get
            Return m_VQ
        End Get
        Set(ByVal value As ResponsePSV)
            m_VQ = value
        End Set
    End Property
    ''' <summary>
    ''' Sends "VQ" with key "R" and stores reply fields 2, 3 and 4 unconverted as PNO, SUM and VER.
    ''' </summary>
    Public Function SUBRomNumberRead() As Integer
        Dim lst As Array
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try

            ' R is cleared before the exchange, so values from an earlier read do not survive a
            ' failed one.
            m_VQ.R = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "VQ"
            key = "R"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            '受信文字列をSTXからCRCの前(後4文字削る）まで取り出し
            res = Mid(res, 1, Len(res) - 4)

            '受信文字列をカンマ区切り文字列配列に分解
            lst = Split(res, ",")

            m_VQ.R.PNO = lst(2)
            m_VQ.R.SUM = lst(3)
            m_VQ.R.VER = lst(4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads all 128 user ID slots, numbered 0 to 127, one exchange each. The first failing
    ''' exchange returns its code, and slots already read keep their new values.
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        Dim cmd As String
        Dim d As String
        Dim ch As Integer
        Dim ret As Integer
        Dim res As String
        Dim key As String


        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            key = "R"
            d = ""
            res = ""
            For ch = 0 To 127
                ' The slot number goes out as two uppercase hex digits: 5 gives "05", 10 gives
                ' "0A", 127 gives "7F".
                d = Hex(ch).PadLeft(2, "0"c)
                ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
                If ret <> 0 Then Return ret
                ' Takes 16 characters starting at offset 13. A reply shorter than 29 characters
                ' makes Substring throw, which gives -9.
                m_UserID.Read.List(ch) = res.Substring(13, 16)
            Next ch

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "**" in place of a slot number and stores the 16 characters at offset 13 in m_User,
    ''' leaving the m_UserID table alone.
    ''' </summary>
    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            key = "R"
            d = "**"
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret

            m_User = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes one user ID per array element, numbering slots by array position. Each slot is resent
    ''' until the device echoes the payload back.
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal lst() As String) As Integer
        Dim cmd As String
        Dim d As String
        Dim ch As Integer
        Dim ret As Integer
        Dim res As String
        Dim key As String
        Dim i As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            key = "W"
            res = ""
            For ch = 0 To lst.Length - 1
                ' Gives "0A," plus the name padded with spaces to 16 characters. The payload is 19
                ' characters long and the name starts 3 characters in.
                d = Hex(ch).PadLeft(2, "0"c) & "," & lst(ch).PadRight(16)
                i = 1
                ' i starts at 1, and -5 is returned only once i exceeds MaxRetry, so each slot
                ' gets at most MaxRetry+1 sends. With MaxRetry 2, three mismatched echoes make the
                ' third check see i=3 and return -5.
                Do While True
                    ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
                    If ret <> 0 Then Return ret
                    ' The echo is compared at offset 10 over the payload's full length.
                    If d = res.Substring(10, d.Length) Then Exit Do
                    If i > g_Setting.MaxRetry Then Return -5
                    i += 1
                Loop
                ' Offset 13 is 10 plus the three characters of "0A,", so this stores the echoed
                ' 16-character name.
                m_UserID.Read.List(ch) = res.Substring(13, 16)
            Next ch

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Writes the "**" entry with the name padded to 16 spaces and stores the device's 16
    ''' characters at offset 13 in m_User. Unlike the table write, it makes no echo check or retry.
    ''' </summary>
    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            key = "W"
            d = "**," & user.PadRight(16, " "c)
            res = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret

            m_User = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Works like the 128-slot UserIDRead but with "XS" into m_StationID. It resets res before
    ''' every slot.
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        Dim cmd As String
        Dim d As String
        Dim ch As Integer
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XS"
            key = "R"
            d = ""
            res = ""
            For ch = 0 To 127
                d = Hex(ch).PadLeft(2, "0"c)
                res = ""
                ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
                If ret <> 0 Then Return ret
                m_StationID.Read.List(ch) = res.Substring(13, 16)
            Next ch

            Return 0
        Catch ex As Exception
            ' Station ID failures are written to g_AppLog at RELEASE level, with message and stack
            ' trace, before -9 is returned.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the "**" station entry into m_Station, logging exceptions as StationIDRead does.
    ''' </summary>
    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XS"
            key = "R"
            d = "**"
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret

            m_Station = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes station IDs per array position with the same echo check and retry limit as
    ''' UserIDWrite, storing each echoed name in m_StationID.
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal lst() As String) As Integer
        Dim cmd As String
        Dim d As String
        Dim ch As Integer
        Dim ret As Integer
        Dim res As String
        Dim key As String
        Dim i As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XS"
            key = "W"
            res = ""
            For ch = 0 To lst.Length - 1
                d = Hex(ch).PadLeft(2, "0"c) & "," & lst(ch).PadRight(16)
                i = 1
                Do While True
                    ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
                    If ret <> 0 Then Return ret
                    If d = res.Substring(10, d.Length) Then Exit Do
                    If i > g_Setting.MaxRetry Then Return -5
                    i += 1
                Loop
                m_StationID.Read.List(ch) = res.Substring(13, 16)
            Next ch

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the "**" station entry once, with no echo check, and stores the returned 16
    ''' characters in m_Station.
    ''' </summary>
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XS"
            key = "W"
            d = "**," & Station.PadRight(16, " "c)
            res = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret

            m_Station = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "XP" with key "R". Read is zeroed first, so any failure leaves 0 there.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleRead() As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XP"
            key = "R"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            ' Three characters at offset 10 are converted with CInt, so " 10" gives 10. A
            ' non-numeric field throws and yields -9.
            m_IntervalTrendCycle.Read = CInt(res.Substring(10, 3))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the cycle right-aligned to three characters, so 5 is sent as "  5". It resends until
    ''' the echo at offset 10 matches, giving up with -5 under the same retry counting as
    ''' UserIDWrite.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String
        Dim i As Integer

        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XP"
            key = "W"
            d = CStr(intervalTrendCycle).PadLeft(3)
            res = ""
            i = 1
            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
                If ret <> 0 Then Return ret
                If d = res.Substring(10, d.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop

            ' Once the echo matches, Read takes the value the device echoed.
            m_IntervalTrendCycle.Read = CInt(res.Substring(10, 3))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "XC" with key "W" and no payload. Complete is cleared first and set only if the
    ''' character at offset 10 equals CH_ACK.
    ''' </summary>
    Public Overrides Function DataLogClearExec() As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_DataLogClear.Complete = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XC"
            key = "W"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            If res.Substring(10, 1) = CH_ACK Then m_DataLogClear.Complete = True
            ' Returns 0 whenever the exchange succeeds, even without CH_ACK, so callers must check
            ' m_DataLogClear.Complete.
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "XL" with key "R" and converts the single character at offset 10 with CInt. Read is
    ''' zeroed first, and a non-digit there throws, giving -9.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Dim cmd As String
        Dim d As String
        Dim ret As Integer
        Dim res As String
        Dim key As String

        Try
            m_LaunchBreakOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XL"
            key = "R"
            d = ""
            res = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, key, d, EndCodeEOT, res, 10, "02")
            If ret <> 0 Then Return ret
            m_LaunchBreakOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
End Class
