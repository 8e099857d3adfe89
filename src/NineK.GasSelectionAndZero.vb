' Sends two-letter read ("R") and write ("W") commands to the device through
' MakeCmdStrAndSendCmdStr and parses the reply text, from character 10 on, into cached response
' structures that the read-only properties expose. Each method first sets m_CommTimeOut to
' g_Setting.TimeOutA. It returns a nonzero send result unchanged, 0 on success, and -9 if an
' exception is thrown, such as a reply too short for Substring or text that is not numeric. A
' write method caches the value the device echoes back, not its own argument. AllGasIndexWrite
' fills the per-sensor gas tables, including m_Point.Read.Point, which AlarmRead later uses to
' scale its threshold values.
Imports System.IO.Ports
Partial Public Class NineK
    Inherits BaseDevice

    '＜データ処理＞


#Region "全ガス(10回命令)"
    ''' <summary>
    ''' Writes the gas selection with command GJ, then decodes one table number per sensor from the
    ''' reply. Each number picks an entry in LIData(sensor, table) that supplies that sensor's name,
    ''' unit, full scale, digit and decimal point. Sensors whose table is 0, or whose looked-up name
    ''' is the asterisk placeholder, get "---" names and -101/-100 sentinel values so that callers
    ''' can tell them apart from real gases.
    ''' </summary>
    Public Function AllGasIndexWrite(ByVal dat As String) As Integer
        Try
            ' ReDim without Preserve discards previous contents and sizes each array to
            ' SensorCmdCount, so an exception partway through the loop leaves the later entries
            ' empty rather than stale.
            ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "GJ"
            Dim w As String = "W"
            Dim send As String = dat
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, w, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret

            Dim temp As String
            Dim TempInt As Integer
            For i As Integer = 1 To SensorCmdCount
                ' Each sensor's table number is two hex characters, and fields start every 3
                ' characters from position 10. Sensor 1 reads characters 10-11, sensor 2 reads
                ' 13-14 and sensor 3 reads 16-17.
                temp = rcv.Substring(10 + ((i - 1) * 3), 2)
                ' The "&H" prefix makes CInt parse the text as hexadecimal, so "1A" becomes 26.
                ' Non-hex text throws, and the method then returns -9.
                TempInt = CInt("&H" + temp)
                m_TableNo(i - 1) = TempInt
                m_AllGasData.Read.GasName3(i - 1) = LIData(i - 1, TempInt).Name3
                m_AllGasData.Read.GasName(i - 1) = LIData(i - 1, TempInt).Name
                m_AllGasData.Read.FullScale(i - 1) = LIData(i - 1, TempInt).FullScale
                m_AllGasData.Read.Digit(i - 1) = LIData(i - 1, TempInt).Digit
                m_Point.Read.Point(i - 1) = LIData(i - 1, TempInt).Point
                m_AllGasData.Read.Unit(i - 1) = LIData(i - 1, TempInt).Unit

                ' VB's Or evaluates both sides. The name test sees the value just copied from
                ' LIData, so a table entry with the placeholder name is treated the same as table
                ' 0.
                If TempInt = 0 Or AllGasData.Read.GasName(i - 1) = "**********" Then
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    ' -101 in FullScale and Digit, and -100 in SensorType below, act as "no gas"
                    ' markers. Code that reads these arrays must check for them before doing
                    ' arithmetic.
                    m_AllGasData.Read.FullScale(i - 1) = -101
                    m_AllGasData.Read.Digit(i - 1) = -101
                    m_GasCombination.Read.Sensor(i - 1) = 0
                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = -101
                    m_digit.Read.Data(i - 1) = -101
                    m_unit.Read.Data(i - 1) = 0
                    m_SensorType.Read.Type(i - 1) = -100
                Else
                    ' For a used slot, GasCombination holds the 1-based sensor number, for example
                    ' 3 for index 2. An unused slot holds 0.
                    m_GasCombination.Read.Sensor(i - 1) = i
                    m_name.Read.Data(i - 1) = LIData(i - 1, TempInt).Name
                    m_FullScale.Read.Data(i - 1) = LIData(i - 1, TempInt).FullScale
                    m_digit.Read.Data(i - 1) = LIData(i - 1, TempInt).Digit
                    ' The unit is stored as a code from StrUnitCode, taken from the trimmed unit
                    ' text, while m_AllGasData keeps the untrimmed text.
                    m_unit.Read.Data(i - 1) = g_ClsOther.StrUnitCode(LIData(i - 1, TempInt).Unit.Trim)
                    ' The sensor type depends only on slot position, not on the selected gas: slot
                    ' 0 gets 0, slot 1 gets 1, and every later slot gets 6.
                    Select Case i - 1
                        Case 0
                            m_SensorType.Read.Type(i - 1) = 0    '水素Hは0になっている。
                        Case 1
                            m_SensorType.Read.Type(i - 1) = 1
                        Case Else
                            m_SensorType.Read.Type(i - 1) = 6
                    End Select
                End If
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


#End Region

    '水素Hモード
    Public ReadOnly Property [HCmode]() As StructureCommandResponse4
        Get
            Return m_HCmode
        End Get
    End Property

    Public Function HCmodeRead() As Integer
        Try
            ' Clearing Read before sending means a failed or throwing read leaves 0 cached instead
            ' of the previous value.
            m_HCmode.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LK"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' The mode is a single decimal digit at character 10, so only values 0-9 can be
            ' represented.
            m_HCmode.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function HCmodeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LK"
            Dim r As String = "W"
            ' The Integer is converted implicitly to decimal text, for example 1 to "1". Only the
            ' first echoed character is parsed back.
            Dim send As String = dat
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            m_HCmode.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    '水素Hテーブル番号
    Friend ReadOnly Property HcTableStr() As String
        Get
            Return m_HcTableStr
        End Get
    End Property
    Friend ReadOnly Property HcTableNo() As Integer
        Get
            Return m_HcTableNo
        End Get
    End Property

    ''' <summary>
    ''' Reads the table number used for the first sensor slot and builds a display string from
    ''' LIData row 0 for that table.
    ''' </summary>
    Friend Function ReadHcTableNo() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LP"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' The table number is two hex characters. It is used directly as the LIData column, so
            ' an out-of-range number throws, gets logged and returns -9.
            m_HcTableNo = CInt("&H" + rcv.Substring(10, 2))
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Friend Function WriteHcTableNo(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LP"
            Dim r As String = "W"
            ' Hex then PadLeft gives two characters, for example 10 becomes "A" and then "0A".
            ' Values above 255 produce three hex characters.
            Dim send As String = Hex(dat).PadLeft(2, "0")
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' The cached number and string come from the device's echo, so they reflect what the
            ' device accepted.
            m_HcTableNo = CInt("&H" + rcv.Substring(10, 2))
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    '爆発下限ガスタイプ
    Public ReadOnly Property [LELType]() As StructureCommandResponse4
        Get
            Return m_LELType
        End Get
    End Property

    Public Function LELTypeRead() As Integer
        Try
            ' Reset before sending so that a failed read leaves 0 cached.
            m_LELType.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LJ"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' The gas type is one decimal digit at character 10.
            m_LELType.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function LELTypeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LJ"
            Dim r As String = "W"
            ' The Integer becomes decimal text implicitly. The echoed first character is then
            ' cached.
            Dim send As String = dat
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            m_LELType.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property [LifeTimeCheck]() As StructureCommandResponse4
        Get
            Return m_LifeTimeCheck
        End Get
    End Property

    Public Function LifeTimeCheckRead() As Integer
        Try
            ' Reset before sending so that a failed read leaves 0 cached.
            m_LifeTimeCheck.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "PJ"

            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' Parsed as one hex digit, so the cached value ranges from 0 to 15.
            m_LifeTimeCheck.Read = CInt("&H" + rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function LifeTimeCheckWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "PJ"
            Dim r As String = "W"
            ' Hex(dat) is not padded, so 12 is sent as "C". The reply is parsed back as a single
            ' hex digit at character 10.
            Dim send As String = Hex(dat)
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            m_LifeTimeCheck.Read = CInt("&H" + rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property [LifeTimeFlag]() As StructureCommandResponse9
        Get
            Return m_LifeTimeFlag
        End Get
    End Property

    Public Function LifeTimeFlagRead() As Integer
        Try
            ' The flags are text, so they are reset to Nothing rather than 0 before the request.
            m_LifeTimeFlag.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "PK"

            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret

            ' The seven flag characters are kept as raw text, with no numeric parsing.
            m_LifeTimeFlag.Read = rcv.Substring(10, 7)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' This String overload shares its name with the Integer LifeTimeCheckWrite. Overload
    ''' resolution chooses it for String arguments, and it sends PK and updates m_LifeTimeFlag, not
    ''' m_LifeTimeCheck.
    ''' </summary>
    Public Function LifeTimeCheckWrite(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "PK"
            Dim r As String = "W"
            Dim send As String = dat
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            m_LifeTimeFlag.Read = rcv.Substring(10, 7)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#Region "複数ガス(7回命令)　ゼロ追従"
    ''' <summary>
    ''' The read reply holds one decimal digit per sensor, packed without separators from character
    ''' 10. With SensorCmd7Count of 7, characters 10-16 are parsed.
    ''' </summary>
    Public Overrides Function ZeroFollowerRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UZ"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            For i As Integer = 0 To SensorCmd7Count - 1
                m_ZeroFollower.Read.Sensor(i) = CInt(rcv.Substring(10 + i, 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' sensorPlusOne must have at least SensorCmd7Count entries. A shorter array throws and returns
    ''' -9.
    ''' </summary>
    Public Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UZ"
            Dim w As String = "W"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim hantei As String = ""
            Dim comma As String = ""
            For i As Integer = 0 To SensorCmd7Count - 1
                ' The values go out comma-separated, for example "1,0,1". The reply echoes the
                ' same comma-separated text, starting at character 10.
                send &= comma & sensorPlusOne(i)
                comma = ","
            Next
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, w, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            For i As Integer = 0 To SensorCmd7Count - 1
                ' For each sensor, the echo is cut to the length of the sent text and split on
                ' commas, and field i is taken. A reply that has fewer fields throws and returns
                ' -9.
                m_ZeroFollower.Read.Sensor(i) = CInt(rcv.Substring(10, send.Length).Split(","c)(i))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "複数ガス(7回命令)"
    ''' <summary>
    ''' Same packed one-digit-per-sensor layout as ZeroFollowerRead, but results go to
    ''' m_ZeroSuppress.Data, and exceptions are logged before returning -9.
    ''' </summary>
    Public Overrides Function ZeroSuppressRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "US"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            For i As Integer = 0 To SensorCmd7Count - 1
                m_ZeroSuppress.Data(i) = CInt(rcv.Substring(10 + i, 1))
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "US"
            Dim w As String = "W"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim hantei As String = ""
            Dim comma As String = ""
            ' Builds comma-separated text such as "1,0,1" from the first SensorCmd7Count entries.
            For i As Integer = 0 To SensorCmd7Count - 1
                send &= comma & sensorPlusOne(i)
                comma = ","
            Next
            Dim cnt As Integer
            hantei = ""
            cnt = 1
            ' The write is resent until the device echoes exactly the text that was sent. cnt
            ' starts at 1 and is tested after each mismatch, so there are up to MaxRetry+1 sends.
            ' With MaxRetry 2, the third mismatch gives -5. A send error ends the loop at once
            ' with its own code.
            Do     'メモリに書換え終わるまで次へはいかない
                Dim ret1 As Integer = MakeCmdStrAndSendCmdStr(cmd, w, send, EOT, rcv, 10, "02")
                If ret1 <> 0 Then Return ret1
                If send = rcv.Substring(10, send.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            For i As Integer = 0 To SensorCmd7Count - 1
                ' Parsed only after the echo matched, so the cached values equal what was
                ' requested.
                m_ZeroSuppress.Data(i) = CInt(rcv.Substring(10, send.Length).Split(","c)(i))
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "複数ガス(7回命令)"
    Public Overrides Function AlarmPatternRead() As Integer
        Try
            ' Reset so that a failed read, or a reply that has no digit, leaves 0 cached.
            m_AlarmPattern.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AP"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' Chr(6) is the ASCII ACK control character. When it appears at character 10 instead
            ' of a digit, the cached pattern stays 0.
            If rcv.Substring(10, 1) <> Chr(6) Then m_AlarmPattern.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AP"
            Dim w As String = "W"
            ' Integer to decimal text, for example 1 becomes "1". The echo check below compares
            ' against this text.
            Dim send As String = isOn
            Dim rcv As String = ""
            Dim cnt As Integer = 1
            ' Same resend rule as ZeroSuppressWrite: up to MaxRetry+1 sends, then -5 if the echo
            ' never matches.
            Do     'メモリに書換え終わるまで次へはいかない
                Dim ret1 As Integer = MakeCmdStrAndSendCmdStr(cmd, w, send, EOT, rcv, 10, "02")
                If ret1 <> 0 Then Return ret1
                If send = rcv.Substring(10, send.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            ' Only one digit is parsed, so only single-digit patterns round-trip.
            m_AlarmPattern.Read = CInt(rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region
#Region "電圧のまま"
    Public Overloads ReadOnly Property [AlarmFunction]() As StructureCommandResponse4
        Get
            Return m_AlarmFunction
        End Get
    End Property

    Public Overloads Function AlarmFunctionRead() As Integer
        Try
            m_AlarmFunction.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AF"
            Dim r As String = "R"
            Dim send As String = ""
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' One hex digit, so the cached function value ranges from 0 to 15.
            m_AlarmFunction.Read = CInt("&H" + rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overloads Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AF"
            Dim r As String = "W"
            ' Unpadded hex text, for example 10 becomes "A". The echo is parsed back as one hex
            ' digit.
            Dim send As String = Hex(dat)
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            m_AlarmFunction.Read = CInt("&H" + rcv.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

    ''' <summary>
    ''' As the class's Default property, it lets callers index the instance directly: obj(2) returns
    ''' m_A7(2). The index is only range-checked by the array itself.
    ''' </summary>
    Default Public ReadOnly Property cmdA7(ByVal Idx As Integer) As ResponseA7
        Get
            Return m_A7(Idx)
        End Get
    End Property

    ''' <summary>
    ''' Requests the alarm thresholds for one gas, then stores them in the m_A7 entry whose index
    ''' the reply's third field names, not directly at index gas.
    ''' </summary>
    Public Function AlarmRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A7"
            Dim r As String = "R"
            ' The gas number is sent as two decimal digits, for example 3 becomes "03".
            Dim send As String = CStr(gas).PadLeft(2, "0")
            Dim rcv As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, r, send, EOT, rcv, 10, "02")
            If ret <> 0 Then Return ret
            ' Drops the last four characters of the reply before splitting, so that the final
            ' field holds only its value.
            rcv = Mid(rcv, 1, Len(rcv) - 4)
            Dim s() As String = Split(rcv, ",", , CompareMethod.Binary)

            ' Field 2 is a hex index read with CByte, for example "0A" gives 10. A value above FF,
            ' or one past the m_A7 bounds, throws and returns -9.
            With m_A7(CByte("&H" + s(2)))
                ' Fields 3-7 each start with one range character followed by the value text, so
                ' "X123" gives RangeStr "X" and Data "123".
                .R.Warning.RangeStr = Mid(s(3), 1, 1)
                .R.Warning.Data = Mid(s(3), 2)
                ' Value is computed from Data with the decimal point cached for this gas slot, so
                ' it depends on m_Point having been filled earlier, for example by
                ' AllGasIndexWrite.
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
            Return -9
        End Try
    End Function
End Class
