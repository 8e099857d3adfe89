' Reads and writes the connected device's identity and configuration values through a
' command/response exchange, and caches each result in class fields that the read-only properties
' expose. Every method follows the same path: it sets m_CommTimeOut, builds a command code, a mode
' ("R", "W" or "C") and a parameter, and calls MakeCmdStrAndSendCmdStr. It then slices fixed-width
' fields from the reply, starting at index 10. Verified writes compare the device's echo of the
' parameter and resend until MaxRetry is exceeded. Results are 0, the send's own nonzero code, -5
' when the echo never matches, or -9 on any exception, so a Read or Write must succeed before a
' property holds a value.
Partial Public Class Welretro
    Inherits BaseDevice

#Region "Part1"

    ''' <summary>
    ''' 校正チェック
    ''' </summary>
    Public Overrides Function GasCalibrationCheck() As Integer
        ' Sends the check request in mode "C" and turns one status character per sensor into
        ' m_GasCalibration.Write.SensorIsOK and m_SDMMailCal PassFail; a reply too short for the
        ' per-sensor characters throws and returns -9.
        Dim ret As Integer

        Try
            ' Every method here assigns TimeOutA to the shared m_CommTimeOut before sending, so
            ' each exchange starts from that value whatever ran before.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "S2" ' 被毒チェック
            Dim communicationMode As String = "C"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ' The reply comes back in result, with its data beginning at index 10, the offset
            ' every parser in this class uses; each call here passes 10 and "02" identically.
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            ' A nonzero code from the exchange is returned unchanged, so callers can tell it apart
            ' from the -5 and -9 produced here.
            If ret <> 0 Then
                Return ret
            End If

            ' Sensor i is read from the character at index 9 + i, e.g. sensor 1 at 10 and sensor 2
            ' at 11; any character other than "1" or "0" leaves both fields for that sensor
            ' untouched.
            For i = 1 To SensorCmdCount
                ' 被毒判定
                If result.Substring(10 + (i - 1), 1) = "1" Then
                    ' A "1" marks the sensor as not OK (SensorIsOK 0) and sets PassFail to 1, the
                    ' reverse of the "0" branch.
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 0
                    m_SDMMailCal(i - 1).PassFail = 1
                ElseIf result.Substring(10 + (i - 1), 1) = "0" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 1
                    ' PassFail is cleared only when Yes is set, so a sensor without Yes keeps
                    ' whatever PassFail it had before.
                    If m_SDMMailCal(i - 1).Yes Then
                        m_SDMMailCal(i - 1).PassFail = 0
                    End If
                End If
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    '''  校正値読込み
    ''' </summary>
    Public Overrides Function GasCalibrationRead() As Integer
        ' Reads two serial strings and six sensor values from one "R" reply into m_GasCalibration;
        ' any exception, such as a short reply or an unparsable number, is logged and returns -9.
        Dim ret As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "S2"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' SDMS No.1
            m_GasCalibration.SDMsno(0) = result.Substring(10, 20).Trim()
            ' After the first serial (raw indexes 10 to 29) is taken, result is cut to start at
            ' the data, so offsets below are relative to raw index 10. Values are 8 characters
            ' with one separator: 21 and 30, second serial at 39 (20 chars), then 60, 69, 78 and
            ' 87, each 9 apart.
            result = result.Substring(10)

            Dim decStr = ""
            decStr = result.Substring(21, 8).Trim()
            ' The 8 hex digits get the "&H" prefix so they reach CSngComma as a Visual Basic hex
            ' literal rather than a decimal string.
            m_GasCalibration.Read.SensorValue(0) = CSngComma("&H" & decStr)
            decStr = result.Substring(30, 8).Trim()
            m_GasCalibration.Read.SensorValue(1) = CSngComma("&H" & decStr)

            ' SDMS No.2
            m_GasCalibration.SDMsno(1) = result.Substring(39, 20).Trim()
            decStr = result.Substring(60, 8).Trim()
            m_GasCalibration.Read.SensorValue(2) = CSngComma("&H" & decStr)
            decStr = result.Substring(69, 8).Trim()
            m_GasCalibration.Read.SensorValue(3) = CSngComma("&H" & decStr)

            ' 可燃性 No.1
            decStr = result.Substring(78, 8).Trim()
            ' A leading "+" is stripped before conversion while "-" stays; if the trimmed field is
            ' empty, Substring(0, 1) throws and the method returns -9.
            If decStr.Substring(0, 1) = "+" Then decStr = decStr.Substring(1)
            m_GasCalibration.Read.SensorValue(4) = CSngComma(decStr)
            ' 可燃性 No.2
            decStr = result.Substring(87, 8).Trim()
            ' Same sign handling as the first combustible value.
            If decStr.Substring(0, 1) = "+" Then decStr = decStr.Substring(1)
            m_GasCalibration.Read.SensorValue(5) = CSngComma(decStr)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 部品交換日
    ''' </summary>
    ''' <param name="Index">添え字</param>
    Public ReadOnly Property PartsDate(ByVal Index As Integer) As String
        Get
            ' Index goes straight to the m_PartsDate array, so a value outside its bounds throws;
            ' slots hold Nothing until PartsDateRead or PartsDateWrite fills them.
            Return m_PartsDate(Index)
        End Get
    End Property

    ''' <summary>
    ''' 部品交換日　読込み
    ''' </summary>
    Public Function PartsDateRead() As Integer
        ' Clears the three cached dates first, so after a failed exchange the property returns
        ' Nothing rather than stale dates.
        Dim ret As Integer

        Try
            ' クリア
            For i As Integer = 0 To 2
                m_PartsDate(i) = Nothing
            Next

            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "W9" ' 部品交換日発行
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            For i As Integer = 0 To 2
                ' Each date is 6 characters plus a one-character separator, a stride of 7: slot 0
                ' at index 10, slot 1 at 17, slot 2 at 24.
                m_PartsDate(i) = result.Substring(10 + i * 7, 6)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 部品交換日　書込み
    ''' </summary>
    ''' <param name="dat">書込み値</param>
    Public Function PartsDateWrite(ByVal dat() As String) As Integer
        ' Sends dat(0) through dat(SensorCmdCount) as one comma-joined parameter, resends until
        ' the device echoes it, then caches the dates from that echo.
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "W9" ' 部品交換日発行
            Dim communicationMode As String = "W"
            Dim paramCmd As String = ""
            Dim result As String = ""
            Dim retryCount As Integer = 1
            Dim sendParamCmd As String = ""
            ' sendParamCmd is empty on the first pass and "," afterwards, so commas go only
            ' between entries: "AAAAAA" and "BBBBBB" become "AAAAAA,BBBBBB". With 6-character
            ' entries this matches the stride of 7 used when reading back.
            For i As Integer = 0 To SensorCmdCount
                paramCmd = paramCmd + sendParamCmd + dat(i)
                sendParamCmd = ","
            Next

            ' コマンド発行
            Do
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                ' The echo of the parameter starts at index 10, and a mismatch resends the same
                ' command. retryCount starts at 1 and is tested before it grows, so with MaxRetry
                ' = 2 the command goes out three times and the third mismatch returns -5.
                If paramCmd = result.Substring(10, paramCmd.Length) Then
                    Exit Do
                Else
                    If retryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retryCount = retryCount + 1
                End If
            Loop

            ' 部品交換日設定
            For i As Integer = 0 To SensorCmdCount
                ' Dates are parsed from the echo rather than copied from dat, so the cache
                ' reflects what the device returned.
                m_PartsDate(i) = result.Substring(10 + i * 7, 6)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 本体シリアル　読込み
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer
        ' Reads the 20-character body serial into m_SerialNumber.Read, clearing it first so that a
        ' failure leaves Nothing.
        Dim ret As Integer

        Try
            m_SerialNumber.Read = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "IN" ' SDM-A造番発行
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            ' An all-blank field is stored as 20 dashes, a display value of the same width; a
            ' non-blank field is kept untrimmed, padding included.
            If result.Substring(10, 20).Trim = "" Then
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = result.Substring(10, 20)
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 本体シリアル　書込み
    ''' </summary>
    ''' <param name="sno">書込み値</param>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "IN"
            Dim communicationMode As String = "W"
            ' The serial is padded to 20 characters so the echo at index 10 is compared over the
            ' full field width; input longer than 20 is sent as given.
            Dim paramCmd As String = sno.PadRight(20)
            Dim result As String = ""
            Dim retryCount As Integer = 1

            ' コマンド発行
            Do
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                ' Same echo check as the other writes: at most MaxRetry + 1 sends before -5.
                If paramCmd = result.Substring(10, paramCmd.Length) Then
                    Exit Do
                Else
                    If retryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retryCount = retryCount + 1
                End If
            Loop

            ' The cache is refreshed from the device's echo, not from sno.
            m_SerialNumber.Read = result.Substring(10, 20)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 製造番号(IRM)　読込み
    ''' </summary>
    Public Overrides Function ManufactureNumberRead() As Integer
        ' Same pattern as SerialNumberRead with command "HN", except that a blank field is cached
        ' as returned, without the dash substitution.
        Dim ret As Integer

        Try
            m_ManufactureNumber.Read = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HN" ' SDM-A造番発行
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_ManufactureNumber.Read = result.Substring(10, 20)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 製造番号(IRM)　書込み
    ''' </summary>
    ''' <param name="sno">書込み値</param>
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HN"
            Dim communicationMode As String = "W"
            Dim paramCmd As String = sno.PadRight(20)
            Dim result As String = ""
            Dim retryCount As Integer = 1

            ' コマンド発行
            Do
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                If paramCmd = result.Substring(10, paramCmd.Length) Then
                    Exit Do
                Else
                    If retryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retryCount = retryCount + 1
                End If
            Loop

            ' As with the serial write, the cached value is the echoed field, padding included.
            m_ManufactureNumber.Read = result.Substring(10, 20)


            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 製造番号(IRM)
    ''' </summary>
    Public ReadOnly Property IRMno() As String
        Get
            ' Holds Nothing until IRMnoRead succeeds; IRMnoRead clears it first, so a failed read
            ' also leaves Nothing.
            Return m_IRMno
        End Get
    End Property

    ''' <summary>
    ''' 製造番号(IRM)　読込み
    ''' </summary>
    Public Function IRMnoRead() As Integer
        ' Reads the 20-character field of command "WG" into m_IRMno, which the IRMno property
        ' returns.
        Dim ret As Integer

        Try
            m_IRMno = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "WG"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_IRMno = result.Substring(10, 20)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ユーザーＩＤ　読込み
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        ' Reads all 128 user-ID slots into m_UserID.Read.List, one exchange per slot; the first
        ' failing exchange returns its code and leaves later slots with their previous contents.
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""

            ' コマンド発行
            For i As Integer = 0 To 127
                ' The slot index goes out as two uppercase hex digits: 0 as "00", 10 as "0A", 127
                ' as "7F".
                paramCmd = Hex(i).PadLeft(2, "0"c)
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                ' The reply echoes the two-digit index and a comma at indexes 10 to 12, so the
                ' 16-character ID starts at 13.
                m_UserID.Read.List(i) = result.Substring(13, 16)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the single entry selected by the "**" parameter into m_User instead of a numbered
    ''' slot, with the same reply layout as the slot read.
    ''' </summary>
    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = "**"
            Dim result As String = ""

            ' コマンド発行
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            m_User = result.Substring(13, 16)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ユーザーＩＤ　書込み
    ''' </summary>
    ''' <param name="lst">書込み値</param>
    Public Overrides Function UserIDWrite(ByVal lst() As String) As Integer
        ' Writes lst(0) onward to slots 0, 1, and so on, verifying each echo; a failure stops the
        ' loop, so earlier slots are already written and cached while later ones are untouched.
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim communicationMode As String = "W"
            Dim paramCmd As String = ""
            Dim result As String = ""
            Dim retryCount As Integer

            ' コマンド発行
            For i As Integer = 0 To lst.Length - 1
                ' The parameter is "NN,ID" with the ID padded to 16; slot 5 with "AB" gives
                ' "05,AB" and 14 spaces, which is exactly the echoed span compared at index 10.
                paramCmd = Hex(i).PadLeft(2, "0"c) + "," + lst(i).PadRight(16)
                ' retryCount is reset per slot, so each slot gets its own MaxRetry + 1 attempts.
                retryCount = 1
                Do
                    ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                    If ret <> 0 Then
                        Return ret
                    End If
                    If paramCmd = result.Substring(10, paramCmd.Length) Then
                        Exit Do
                    Else
                        If retryCount > g_Setting.MaxRetry Then
                            Return -5
                        End If
                        retryCount = retryCount + 1
                    End If
                Loop
                m_UserID.Read.List(i) = result.Substring(13, 16)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes one ID to the "**" entry in a single exchange without the echo comparison, and caches
    ''' the ID returned at index 13 in m_User.
    ''' </summary>
    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim communicationMode As String = "W"
            Dim paramCmd As String
            Dim result As String = ""

            ' コマンド発行
            paramCmd = "**" + "," + user.PadRight(16, " "c)
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            m_User = result.Substring(13, 16)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 設置位置ＩＤ　読込み
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        ' Same 128-slot scan as UserIDRead with command "XS", filling m_StationID.Read.List; here
        ' exceptions are logged before -9 is returned.
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""

            ' コマンド発行
            For i As Integer = 0 To 127
                paramCmd = Hex(i).PadLeft(2, "0"c)
                ' result is emptied before each slot, so nothing from the previous slot's reply is
                ' reused.
                result = ""
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                m_StationID.Read.List(i) = result.Substring(13, 16)
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the "**" entry into m_Station using the user-ID layout: 16 characters from index 13.
    ''' </summary>
    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = "**"
            Dim result As String = ""

            ' コマンド発行
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            m_Station = result.Substring(13, 16)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 設置位置ＩＤ　書込み
    ''' </summary>
    ''' <param name="lst">書込み値</param>
    Public Overrides Function StationIDWrite(ByVal lst() As String) As Integer
        ' Slot-by-slot write with per-slot echo retries, as in UserIDWrite; each cached entry
        ' comes from that slot's echo.
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim communicationMode As String = "W"
            Dim paramCmd As String = ""
            Dim result As String = ""
            Dim retryCount As Integer

            ' コマンド発行
            For i As Integer = 0 To lst.Length - 1
                paramCmd = Hex(i).PadLeft(2, "0"c) + "," + lst(i).PadRight(16)
                retryCount = 1
                Do
                    ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                    If ret <> 0 Then
                        Return ret
                    End If
                    If paramCmd = result.Substring(10, paramCmd.Length) Then
                        Exit Do
                    Else
                        If retryCount > g_Setting.MaxRetry Then
                            Return -5
                        End If
                        retryCount = retryCount + 1
                    End If
                Loop
                m_StationID.Read.List(i) = result.Substring(13, 16)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' A single unverified write to the "**" entry; m_Station is taken from the reply at index 13.
    ''' </summary>
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim communicationMode As String = "W"
            Dim paramCmd As String = ""
            Dim result As String = ""

            paramCmd = "**" + "," + Station.PadRight(16, " "c)
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            m_Station = result.Substring(13, 16)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property SPENo() As StructureCommandResponse9
        Get
            ' Cached result of SPENoRead or SPENoWrite; neither clears it first, so after a
            ' failure the previous value remains.
            Return m_SPENo
        End Get
    End Property

    ''' <summary>
    ''' Reads the 10-character field of command "BS" and caches it trimmed.
    ''' </summary>
    Public Function SPENoRead() As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BS" ' SPE発行
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_SPENo.Read = result.Substring(10, 10).Trim()

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function SPENoWrite(ByVal speno As String) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BS" ' SPE発行
            Dim communicationMode As String = "W"
            Dim paramCmd As String
            Dim result As String = ""

            ' Padded to the 10-character field width; sent once, and the trimmed reply field is
            ' cached without being compared to speno.
            paramCmd = speno.PadRight(10, " "c)
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            m_SPENo.Read = result.Substring(10, 10).Trim()

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 仕向け　読込み
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer
        ' Caches a single digit from index 10; the field is cleared first, and a non-numeric
        ' character leaves it cleared while still returning 0.
        Dim ret As Integer

        Try
            m_Destination.Read = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UJ"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            If IsNumericComma(result.Substring(10, 1)) Then
                m_Destination.Read = CInt(result.Substring(10, 1))
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 仕向け　書込み
    ''' </summary>
    ''' <param name="language">書込み値</param>
    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UJ"
            Dim communicationMode As String = "W"
            Dim paramCmd As String = ""
            Dim result As String = ""
            Dim retryCount As Integer = 1

            ' コマンド発行
            paramCmd = CStr(language)
            Do
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                If paramCmd = result.Substring(10, paramCmd.Length) Then
                    Exit Do
                Else
                    If retryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retryCount = retryCount + 1
                End If
            Loop

            ' Only the first echoed character is converted and cached.
            m_Destination.Read = CInt(result.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' タイプ
    ''' </summary>
    Public ReadOnly Property Type() As Integer
        Get
            ' Holds the code from the last TypeRead, which resets it to 0 before the exchange.
            Return m_Type
        End Get
    End Property

    ''' <summary>
    ''' タイプ　読込み
    ''' </summary>
    Public Function TypeRead() As Integer
        ' Reads a two-digit type code from index 10, then sets both entries of
        ' m_SensorType.Read.Type to the pair listed for that code.
        Dim ret As Integer

        Try
            ' クリア
            m_Type = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "U2" ' タイプ
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            ' A non-numeric field leaves m_Type at 0, which matches no case below.
            If IsNumericComma(result.Substring(10, 2)) Then
                m_Type = CInt(result.Substring(10, 2))
            End If

            ' タイプに応じたセンサタイプ設定
            Select Case m_Type
                ' Codes 1 to 9 each set both entries, e.g. code 3 gives 1 and 16 and code 6 gives
                ' 2 and 0; any other code, including 0, leaves both entries as they were before
                ' the call.
                Case 1   ' V12U-SDL
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 2   ' V12U-SDH
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 3   ' V13U-SDL
                    m_SensorType.Read.Type(0) = 1
                    m_SensorType.Read.Type(1) = 16
                Case 4   ' V13U-SDH
                    m_SensorType.Read.Type(0) = 1
                    m_SensorType.Read.Type(1) = 16
                Case 5   ' V12C24-CHL
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 1
                Case 6   ' V13C24-CHL
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 0
                Case 7   ' V14U-SDL
                    m_SensorType.Read.Type(0) = 2
                    m_SensorType.Read.Type(1) = 16
                Case 8   ' V10UH24-CH
                    m_SensorType.Read.Type(0) = 0
                    m_SensorType.Read.Type(1) = 16
                Case 9   ' V10UH-SH
                    m_SensorType.Read.Type(0) = 4
                    m_SensorType.Read.Type(1) = 16
            End Select

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ＬＣＤバックライト時間　読込み
    ''' </summary>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        ' Reads the backlight time as two hex digits from index 10, e.g. "1E" gives 30; the field
        ' is cleared first so a failure leaves it empty.
        Dim ret As Integer

        Try
            ' クリア
            m_LCDBacklightTime.Read = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XT"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_LCDBacklightTime.Read = CInt("&H" + result.Substring(10, 2))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ＬＣＤバックライト時間　書込み
    ''' </summary>
    ''' <param name="time">書込み値</param>
    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        Dim ret As Integer

        Try
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XT"
            Dim communicationMode As String = "W"
            ' The value goes out as at least two uppercase hex digits, e.g. 30 as "1E" and 5 as
            ' "05"; a value above 255 yields three or more digits.
            Dim paramCmd = Hex(time).PadLeft(2, "0"c)
            Dim result As String = ""
            Dim retryCount As Integer = 1

            ' コマンド発行
            Do
                ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                If paramCmd = result.Substring(10, paramCmd.Length) Then
                    Exit Do
                Else
                    If retryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retryCount = retryCount + 1
                End If
            Loop
            ' The cached value is parsed from the echo as two hex digits, not taken from time.
            m_LCDBacklightTime.Read = CInt("&H" + result.Substring(10, 2).Trim)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "Part2"
    ''' <summary>
    ''' 長寿命ヒートコントロール
    ''' </summary>
    Public ReadOnly Property HCLongLife() As StructureCommandResponse4
        Get
            ' Cached result of HCLongLifeRead, which clears it at the start of each read.
            Return m_HCLongLife
        End Get
    End Property

    ''' <summary>
    ''' 長寿命ヒートコントロール　読込み
    ''' </summary>
    Public Function HCLongLifeRead() As Integer
        ' Reads one digit at index 10 into m_HCLongLife.Read; a non-digit makes CInt throw, and
        ' the method returns -9.
        Dim ret As Integer

        Try
            m_HCLongLife.Read = Nothing
            ' コマンドパラメータの設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "GT"
            Dim communicationMode As String = "R"
            Dim paramCmd As String = ""
            Dim result As String = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, communicationMode, paramCmd, ControlChar.EOT, result, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_HCLongLife.Read = CInt(result.Substring(10, 1))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

End Class
