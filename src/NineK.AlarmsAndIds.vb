Option Strict Off
Option Explicit On

Imports System.IO.Ports
Imports DockingE2.General

Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' コマンド[A7]
    ''' </summary>
    Public Function AlarmWrite(ByVal gas As Integer, ByVal dat As ResponseA7) As Integer
        Try
            ' Every command in this class sets the timeout before sending, so a value left by an
            ' earlier command with a different timeout is not reused.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A7"
            Dim r As Integer
            Dim tkn() As String
            Dim y As String
            Dim w As String = "W"
            ' The channel is sent as two zero-padded digits; for example, gas 3 becomes "03".
            y = gas.ToString.PadLeft(2, "0")
            ' Each threshold is sent as its one-character range code followed by its data
            ' right-aligned in eight columns. The fields are separated by commas, with no comma
            ' after the last one.
            y += "," & dat.R.Warning.RangeStr & dat.R.Warning.Data.PadLeft(8) & ","
            y += dat.R.Alarm.RangeStr & dat.R.Alarm.Data.PadLeft(8) & ","
            y += dat.R.AlarmH.RangeStr & dat.R.AlarmH.Data.PadLeft(8) & ","
            y += dat.R.Stel.RangeStr & dat.R.Stel.Data.PadLeft(8) & ","
            y += dat.R.Twa.RangeStr & dat.R.Twa.Data.PadLeft(8)
            Dim res As String = ""
            ' A nonzero result means the exchange did not complete; res is only parsed after a
            ' zero result.
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            ' The last four characters of the reply are dropped before splitting, so they never
            ' reach the parsed fields.
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            ' The slot updated is chosen by the channel number echoed in the reply, read as
            ' hexadecimal, not by the gas argument. For example, "0A" selects index 10. The gas
            ' argument is still what picks the decimal-point position below.
            With m_A7(CByte("&H" & tkn(2)))
                ' Each reply field is split the same way: the first character is the range code
                ' and the remainder is the raw data. Value is then derived from the data using the
                ' decimal-point setting of that gas channel.
                .R.Warning.RangeStr = Strings.Mid(tkn(3), 1, 1)
                .R.Warning.Data = Strings.Mid(tkn(3), 2)
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))
                .R.Alarm.RangeStr = Strings.Mid(tkn(4), 1, 1)
                .R.Alarm.Data = Strings.Mid(tkn(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))
                .R.AlarmH.RangeStr = Strings.Mid(tkn(5), 1, 1)
                .R.AlarmH.Data = Strings.Mid(tkn(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))
                .R.Stel.RangeStr = Strings.Mid(tkn(6), 1, 1)
                .R.Stel.Data = Strings.Mid(tkn(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))
                .R.Twa.RangeStr = Strings.Mid(tkn(7), 1, 1)
                .R.Twa.Data = Strings.Mid(tkn(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Exposes the cached inert-parameter reply filled by InertRead and InertWrite. It shares the
    ''' five-threshold layout used by the A7 command.
    ''' </summary>
    Public ReadOnly Property cmdA3() As ResponseA7
        Get
            Return m_A3
        End Get
    End Property

    ''' <summary>
    ''' コマンド[A3]不活性パラメータ
    ''' </summary>
    Public Function InertRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A3"
            Dim tkn() As String
            Dim r As Integer
            Dim w As String = "R"
            Dim y As String = ""
            Dim gas As Integer
            Dim res As String = ""
            ' The read request carries an empty operand, so the reply is not tied to a channel.
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            ' Channel 1's decimal-point setting is used to scale every inert threshold.
            gas = 1
            With m_A3
                ' The thresholds sit in reply tokens 3 to 7, the same positions the A7 reply uses.
                ' Tokens 0 to 2 are not read here.
                .R.Warning.RangeStr = Strings.Mid(tkn(3), 1, 1)
                .R.Warning.Data = Strings.Mid(tkn(3), 2)
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))

                .R.Alarm.RangeStr = Strings.Mid(tkn(4), 1, 1)
                .R.Alarm.Data = Strings.Mid(tkn(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))

                .R.AlarmH.RangeStr = Strings.Mid(tkn(5), 1, 1)
                .R.AlarmH.Data = Strings.Mid(tkn(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))

                .R.Stel.RangeStr = Strings.Mid(tkn(6), 1, 1)
                .R.Stel.Data = Strings.Mid(tkn(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))

                .R.Twa.RangeStr = Strings.Mid(tkn(7), 1, 1)
                .R.Twa.Data = Strings.Mid(tkn(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[A3]不活性パラメータ
    ''' </summary>
    Public Function InertWrite(ByVal dat As ResponseA7) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A3"
            Dim tkn() As String
            Dim r As Integer
            Dim w As String = "W"
            Dim y As String = ""
            Dim gas As Integer
            ' The payload has the same five-field layout as AlarmWrite but no leading channel
            ' number.
            y += dat.R.Warning.RangeStr & dat.R.Warning.Data.PadLeft(8) & ","
            y += dat.R.Alarm.RangeStr & dat.R.Alarm.Data.PadLeft(8) & ","
            y += dat.R.AlarmH.RangeStr & dat.R.AlarmH.Data.PadLeft(8) & ","
            y += dat.R.Stel.RangeStr & dat.R.Stel.Data.PadLeft(8) & ","
            y += dat.R.Twa.RangeStr & dat.R.Twa.Data.PadLeft(8)
            Dim res As String = ""
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            gas = 1
            ' The reply to the write is parsed back into m_A3, so the cache reflects what the
            ' device reports rather than what was sent.
            With m_A3
                .R.Warning.RangeStr = Strings.Mid(tkn(3), 1, 1)
                .R.Warning.Data = Strings.Mid(tkn(3), 2)
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))

                .R.Alarm.RangeStr = Strings.Mid(tkn(4), 1, 1)
                .R.Alarm.Data = Strings.Mid(tkn(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))

                .R.AlarmH.RangeStr = Strings.Mid(tkn(5), 1, 1)
                .R.AlarmH.Data = Strings.Mid(tkn(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))

                .R.Stel.RangeStr = Strings.Mid(tkn(6), 1, 1)
                .R.Stel.Data = Strings.Mid(tkn(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))

                .R.Twa.RangeStr = Strings.Mid(tkn(7), 1, 1)
                .R.Twa.Data = Strings.Mid(tkn(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[B9]上下限警報
    ''' </summary>
    Public Function LimitAlarmRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "B9"
            Dim r As Integer
            Dim tkn() As String
            Dim y As String
            Dim w As String = "R"
            ' The channel is sent as two zero-padded digits, as in AlarmWrite.
            y = gas.ToString.PadLeft(2, "0")
            Dim res As String = ""
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            ' As in AlarmWrite, the echoed hexadecimal channel in token 2 picks the m_B9 slot. The
            ' lower limit is in token 3 and the upper limit in token 4.
            With m_B9(CByte("&H" & tkn(2)))
                .R.Lower.RangeStr = Strings.Mid(tkn(3), 1, 1)
                .R.Lower.Data = Strings.Mid(tkn(3), 2)
                .R.Lower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Lower.Data, m_Point.Read.Point(gas))
                .R.Upper.RangeStr = Strings.Mid(tkn(4), 1, 1)
                .R.Upper.Data = Strings.Mid(tkn(4), 2)
                .R.Upper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Upper.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Gives access to the cached inert upper and lower limits that LimitInertRead fills; the
    ''' setter replaces the whole structure.
    ''' </summary>
    Public Property cmdA4() As ResponseA4
        Get
            Return m_A4
        End Get
        Set(ByVal Value As ResponseA4)
            m_A4 = Value
        End Set
    End Property

    ''' <summary>
    ''' コマンド[A4]不活性ガス上下限レンジ
    ''' </summary>
    Public Function LimitInertRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A4"
            Dim tkn() As String
            Dim r As Integer
            Dim w As String = "R"
            Dim y As String = ""
            Dim gas As Integer
            Dim res As String = ""
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            gas = 1
            With m_A4
                ' This reply carries no channel token, so the limits start at token 2, one
                ' position earlier than in the B9 reply.
                .R.Lower.RangeStr = Strings.Mid(tkn(2), 1, 1)
                .R.Lower.Data = Strings.Mid(tkn(2), 2)
                .R.Lower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Lower.Data, m_Point.Read.Point(gas))

                .R.Upper.RangeStr = Strings.Mid(tkn(3), 1, 1)
                .R.Upper.Data = Strings.Mid(tkn(3), 2)
                .R.Upper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Upper.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Property cmdVQ() As ResponsePSV
        Get
            Return m_VQ
        End Get
        Set(ByVal Value As ResponsePSV)
            m_VQ = Value
        End Set
    End Property

    ''' <summary>
    ''' コマンド[VQ]SUB CPU System Program ROM Number
    ''' </summary>
    Public Function SUBRomNumberRead() As Integer
        Try
            ' The previous reply is cleared first, so a failed read leaves no stale part number,
            ' sum or version behind.
            m_VQ.R = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "VQ"    'コマンド VQ
            Dim r As Integer
            Dim tkn As Array
            Dim y As String
            Dim w As String = "R"       'Read
            y = ""
            Dim res As String = ""
            r = MakeCmdStrAndSendCmdStr(cmd, w, y, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Dim tmp As String = Strings.Mid(res, 1, Len(res) - 4)
            tkn = Strings.Split(tmp, ",")
            ' Tokens 2, 3 and 4 are copied as text without conversion.
            m_VQ.R.PNO = tkn(2)
            m_VQ.R.SUM = tkn(3)
            m_VQ.R.VER = tkn(4)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XZ]ユーザーID リード
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        ' Reads all 128 stored user IDs one request at a time and stops at the first failed
        ' exchange. Slots read before the failure keep their new values.
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XZ"

            Dim opr As String = ""
            Dim res As String = ""
            Dim r As Integer = 0
            For i As Integer = 0 To 127
                ' The slot index is sent as two hexadecimal digits; for example, i = 10 becomes
                ' "0A" and i = 127 becomes "7F".
                opr = Hex(i).PadLeft(2, "0")
                r = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
                If r <> 0 Then Return r
                ' The ID is the 16 characters starting at offset 13 of the reply, copied with any
                ' padding spaces.
                Me.m_UserID.Read.List(i) = res.Substring(13, 16)
            Next i
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XZ]ユーザーID リード
    ''' </summary>
    ''' <param name="current">True:現在のユーザーID</param>
    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XZ"

            ' The "**" operand in place of a slot index asks for the single current user ID, which
            ' is stored in m_User rather than in the list.
            Dim opr As String = "**"
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            m_User = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XZ]ユーザーID ライト
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XZ"

            Dim opr As String = ""
            Dim res As String = ""
            For i As Integer = 0 To lst.Length - 1
                ' Names are padded to 16 characters with spaces. PadRight only pads, so a longer
                ' name is sent at full length.
                opr = Hex(i).PadLeft(2, "0") & "," & lst(i).PadRight(16)
                Dim rtr As Integer = 1
                Dim r As Integer
                ' The write is repeated until the reply echoes the operand exactly. With MaxRetry
                ' = 3, sends happen with rtr equal to 1 to 4, and a fourth mismatch returns -5, so
                ' the most sends per entry is MaxRetry + 1. A failed exchange ends the whole
                ' method immediately.
                Do While (True)
                    r = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
                    If r <> 0 Then Return r
                    ' The echo starts at offset 10, which is why the ID is read at offset 13: that
                    ' skips the two index digits and the comma, for example "0A,".
                    If opr = res.Substring(10, opr.Length) Then Exit Do
                    If rtr > g_Setting.MaxRetry Then Return -5
                    rtr += 1
                Loop
                ' The cache is filled from the echoed reply, not from lst, so it holds the
                ' device's padded form.
                Me.m_UserID.Read.List(i) = res.Substring(13, 16)
            Next i
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XZ]ユーザーID ライト
    ''' </summary>
    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XZ"

            ' Writes the current ID using the "**" selector, with no echo check or retry, unlike
            ' the list write.
            Dim opr As String = "**," & user.PadRight(16, " ")
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Me.m_User = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XS]ステーションID リード
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        ' Mirrors the user ID list read for the 128 station IDs. Exceptions here are also written
        ' to the application log before -9 is returned.
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XS"

            Dim opr As String = ""
            Dim res As String = ""
            Dim r As Integer = 0
            For i As Integer = 0 To 127
                opr = Hex(i).PadLeft(2, "0")
                ' The response buffer is cleared before each slot, so the buffer does not start
                ' with the previous slot's reply.
                res = ""
                r = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
                If r <> 0 Then Return r
                Me.m_StationID.Read.List(i) = res.Substring(13, 16)
            Next i
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XS]ステーションID リード
    ''' </summary>
    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XS"

            Dim opr As String = "**"
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            ' The current station ID is taken from the same 16-character field at offset 13 as the
            ' list entries.
            m_Station = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XS]ステーションID ライト
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XS"

            Dim opr As String = ""
            Dim res As String = ""
            ' Uses the same index-plus-padded-name format and echo-compare retry loop as
            ' UserIDWrite, with -5 returned once the retries are used up.
            For i As Integer = 0 To lst.Length - 1
                opr = Hex(i).PadLeft(2, "0") & "," & lst(i).PadRight(16)
                Dim rtr As Integer = 1
                Dim r As Integer
                Do While (True)
                    r = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
                    If r <> 0 Then Return r
                    If opr = res.Substring(10, opr.Length) Then Exit Do
                    If rtr > g_Setting.MaxRetry Then Return -5
                    rtr += 1
                Loop
                Me.m_StationID.Read.List(i) = res.Substring(13, 16)
            Next i
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XS]ステーションID ライト
    ''' </summary>
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XS"

            ' The "**" selector addresses the current station; the reply is stored without
            ' checking it against what was sent.
            Dim opr As String = "**," & Station.PadRight(16, " ")
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            Me.m_Station = res.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XP]インターバルトレンドサイクル時間　リード
    ''' </summary>
    Public Overrides Function IntervalTrendCycleRead() As Integer
        Try
            ' The cached cycle is reset to 0 first, so 0 remains whenever the read fails or
            ' throws.
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XP"

            Dim opr As String = ""
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            ' The cycle is the three characters at offset 10 of the reply, converted to an
            ' integer.
            m_IntervalTrendCycle.Read = CInt(res.Substring(10, 3))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XP]インターバルトレンドサイクル時間　ライト
    ''' </summary>
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
        ' Writes the trend cycle and returns -5 if the device never echoes it. On any failure the
        ' cached value stays 0.
        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XP"

            ' The value is right-aligned in three columns; for example, 5 becomes "  5". The echo
            ' comparison below needs this exact form to match.
            Dim opr As String = intervalTrendCycle.ToString.PadLeft(3)
            Dim res As String = ""
            Dim rtr As Integer = 1
            Dim r As Integer
            ' This is the same retry rule as the ID writes: at most MaxRetry + 1 sends before -5
            ' is returned.
            Do While (True)
                r = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
                If r <> 0 Then Return r
                If opr = res.Substring(10, opr.Length) Then Exit Do
                If rtr > g_Setting.MaxRetry Then Return -5
                rtr += 1
            Loop
            ' The cache is set from the echoed reply rather than from the argument.
            Me.m_IntervalTrendCycle.Read = CInt(res.Substring(10, 3))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XC]データログクリア
    ''' </summary>
    Public Overrides Function DataLogClearExec() As Integer
        Try
            ' Complete starts as False and becomes True only when the reply confirms the clear. A
            ' return of 0 with Complete still False means the exchange worked but the clear was
            ' not confirmed, so callers must check both.
            m_DataLogClear.Complete = False
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XC"

            Dim opr As String = ""
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "W", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            ' The character at offset 10 must be Chr(6), the ASCII acknowledge code; any other
            ' character leaves Complete False.
            If res.Substring(10, 1) = Chr(6) Then m_DataLogClear.Complete = True
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' コマンド[XL]　Launch Break ON/OFFステータス　リード
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Try
            ' The status is reset to 0 before sending, so a failure is indistinguishable from a 0
            ' status unless the return code is checked.
            m_LaunchBreakOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const CmdTag As String = "XL"

            Dim opr As String = ""
            Dim res As String = ""
            Dim r As Integer = MakeCmdStrAndSendCmdStr(CmdTag, "R", opr, EOT, res, 10, "02")
            If r <> 0 Then Return r
            ' The status is the single character at offset 10 of the reply; a non-numeric
            ' character makes CInt throw, and the method then returns -9.
            m_LaunchBreakOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

End Class
