' Reads and writes the device's calibration settings over its command protocol: auto-calibration
' gas concentrations, calibratable ranges, calibration readiness groups, zero suppression and zero
' follower flags, calibration and bump history, serial numbers, maintenance dates, zero
' calibration and span calibration. Each method that talks to the device first sets m_CommTimeOut
' from g_Setting.TimeOutA. It then calls MakeCmdStrAndSendCmdStr with a command name, a function
' code (read, write or check), a comma-joined payload, EOT and the same trailing arguments.
' Responses are cut into fixed-width fields starting at character 10 and cached in member
' structures that the read-only properties expose. A nonzero transport code is returned unchanged,
' -5 means a write echo never matched, and -9 means an exception was caught. LastBumpRead falls
' back to data cached by LastCalibrationRead, so calling that one first gives the fallback real
' values.
Partial Public Class Welretro
    Inherits BaseDevice

#Region "  自動校正ガス濃度書込 SA-W"
    ''' <summary>
    ''' Sends one gas concentration per sensor with the SA write command, then repeats the send
    ''' until the device echoes the payload back. It then stores the echoed values as the device's
    ''' auto-calibration densities, so the cache reflects what the device confirmed rather than what
    ''' the caller passed in.
    ''' </summary>
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
        Dim CmdName As String
        Dim Func As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim cnt As Integer
        Dim Assign As Integer
        Dim writeValue As String
        Dim delimiter As String
        Dim item As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = "SA"
            Func = FUNC_W
            WriteData = ""
            delimiter = ""
            ' Each sensor value is formatted to an 8-character field using that sensor's
            ' decimal-point setting from m_Point, and the fields are joined by COMMA. For three
            ' sensors the payload looks like "v0,v1,v2", 26 characters long. sensorValue needs at
            ' least SensorCmdCount elements.
            For Assign = 0 To SensorCmdCount - 1
                writeValue = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(Assign), m_Point.Read.Point(Assign), 8)
                WriteData = WriteData & delimiter & writeValue
                delimiter = COMMA
            Next Assign
            ReadData = ""
            cnt = 1
            ' cnt starts at 1 and the loop gives up only once cnt exceeds MaxRetry, so the command
            ' is sent up to MaxRetry+1 times. With MaxRetry = 3, sends happen at cnt 1, 2, 3 and
            ' 4, and the fourth mismatch returns -5. A transport error on any attempt returns at
            ' once without retrying.
            Do
                ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                ' The device echoes the written payload starting at offset 10. A response shorter
                ' than 10 + WriteData.Length makes Substring throw, which ends in -9.
                If WriteData = ReadData.Substring(10, WriteData.Length) Then
                    Exit Do
                ElseIf cnt > g_Setting.MaxRetry Then
                    Return -5
                Else
                    cnt = cnt + 1
                End If
            Loop
            ' Each echoed value is 8 characters at a stride of 9 (value plus separator). Sensor 3
            ' is read at 10 + 2*9 = 28.
            For Assign = 1 To SensorCmdCount
                item = ReadData.Substring(10 + ((Assign - 1) * 9), 8).Trim
                ' A field of eight asterisks has no numeric value, so -121 is stored in its place.
                ' Other fields are converted using the sensor's decimal point.
                If item = "********" Then
                    m_AutoCALDensity.Read.SensorValue(Assign - 1) = -121
                Else
                    m_AutoCALDensity.Read.SensorValue(Assign - 1) = g_ClsOther.CheckToGasValuePoint(True, item, m_Point.Read.Point(Assign - 1))
                End If
            Next Assign
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "LimitCalConsRead:校正可能範囲"
    ''' <summary>
    ''' Holds the Under and Upper limits filled in by LimitCalConsRead; it is only as current as the
    ''' last successful read.
    ''' </summary>
    Public ReadOnly Property LimitCalCons() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitCalCons
        End Get
    End Property
    ''' <summary>
    ''' 校正可能範囲の読込(Ｓ４)
    ''' </summary>
    ''' <remarks></remarks>
    Public Function LimitCalConsRead() As Integer
        ' Reads the calibratable range with two S4 read requests: selector "0" fills the lower
        ' limits and selector "1" fills the upper limits. If the second request fails, the Under
        ' values from the first are already stored while Upper keeps its earlier contents.
        Dim CmdName As String
        Dim Func As String
        Dim cnt As Integer
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim Str As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_S4
            Func = FUNC_R
            WriteData = "0"
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            For cnt = 1 To SensorCmdCount
                ' In S4 responses the values begin at offset 12, two characters later than in the
                ' other parsers here, with the same 9-character stride. Sensor 2 is read at 12 + 9
                ' = 21.
                Str = ReadData.Substring(12 + ((cnt - 1) * 9), 8).Trim
                m_LimitCalCons.Under.SensorValue(cnt - 1) = g_ClsOther.CheckToGasValuePoint(True, Str, m_Point.Read.Point(cnt - 1))
            Next

            WriteData = "1"
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            For cnt = 1 To SensorCmdCount
                Str = ReadData.Substring(12 + ((cnt - 1) * 9), 8).Trim
                m_LimitCalCons.Upper.SensorValue(cnt - 1) = g_ClsOther.CheckToGasValuePoint(True, Str, m_Point.Read.Point(cnt - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "ガス校正準備状態"
    ''' <summary>
    ''' ガス校正準備状態
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property CalGroup(ByVal Index As Integer) As Integer
        Get
            ' Because this is the Default property, instance(i) returns the readiness value for
            ' sensor i cached by CalGroupRead or CalGroupWrite. An index outside m_CalGroup
            ' throws.
            Return m_CalGroup(Index)
        End Get
    End Property
    ''' <summary>
    ''' 各センサーのガス校正準備状態の読出
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalGroupRead() As Integer
        ' Reads the per-sensor gas calibration readiness states with the LQ read command into
        ' m_CalGroup.
        Dim cmdName As String
        Dim writeData As String
        Dim dataFormat As String
        Dim readString As String
        Dim response As Integer
        Dim cnt As Integer
        Try
            ' Entries are zeroed before the request, so a failed or throwing read leaves all
            ' readiness states at 0 rather than at stale values.
            For cnt = 0 To SensorCmdCount - 1
                m_CalGroup(cnt) = 0
            Next cnt

            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_LQ
            dataFormat = FUNC_R
            writeData = ""
            readString = ""
            response = MakeCmdStrAndSendCmdStr(cmdName, dataFormat, writeData, _
                                               ControlChar.EOT, readString, 10, "02")
            If response <> 0 Then
                Return response
            Else
                For cnt = 0 To SensorCmdCount - 1
                    ' One digit per sensor at a 2-character stride (digit plus separator). Sensor
                    ' index 2 is read at 10 + 4 = 14. A non-digit character makes CInt throw,
                    ' which returns -9.
                    m_CalGroup(cnt) = CInt(readString.Substring(10 + (cnt * 2), 1))
                Next cnt
                Return 0
            End If
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' 各センサーのガス校正準備状態の書込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalGroupWrite(ByVal dat() As Integer) As Integer
        ' Writes the readiness states in dat with the LQ write command and retries until the
        ' device echoes them. It then refreshes m_CalGroup from that echo.
        Dim cmdName As String
        Dim writeData As String
        Dim cnt As Integer
        Dim ReadString As String
        Dim Response As Integer
        Dim i As Integer
        Dim delimiter As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_LQ
            Dim dataFormat As String = FUNC_W
            writeData = ""
            ReadString = ""
            cnt = 1
            delimiter = ""
            For i = 0 To SensorCmdCount - 1
                ' The read-back below takes one character per sensor at a 2-character stride, so
                ' this layout holds for single-digit values only.
                writeData = writeData & delimiter & CStr(dat(i))
                delimiter = COMMA
            Next i

            ' Same echo-and-retry scheme as AutoCALDensityWrite: up to MaxRetry+1 sends, then -5.
            Do
                Response = MakeCmdStrAndSendCmdStr(cmdName, dataFormat, writeData, _
                                                       ControlChar.EOT, ReadString, 10, "02")
                If Response <> 0 Then Return Response
                If writeData = ReadString.Substring(10, writeData.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    Return -5
                Else
                    cnt = cnt + 1
                End If
            Loop

            For cnt = 0 To SensorCmdCount - 1
                m_CalGroup(cnt) = CInt(ReadString.Substring(10 + cnt * 2, 1))
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "  ゼロサプレス US-R,W"
    ''' <summary>
    ''' Reads the zero-suppress flags with the US read command. The loop runs from 0 through
    ''' SensorCmdCount inclusive, so SensorCmdCount+1 single-digit entries are parsed into
    ''' m_ZeroSuppress.Data. Exceptions are written to the release log before -9 is returned.
    ''' </summary>
    Public Overrides Function ZeroSuppressRead() As Integer
        Dim CmdName As String
        Dim Func As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim I As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_US
            Func = FUNC_R
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            For I = 0 To SensorCmdCount
                ' One digit at a 2-character stride. With SensorCmdCount = 4, entries 0 to 4 are
                ' read at offsets 10, 12, 14, 16 and 18.
                m_ZeroSuppress.Data(I) = CInt(ReadData.Substring(10 + (I * 2), 1))
            Next I
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ゼロサプレス書き込み
    ''' </summary>
    ''' <param name="sensorPlusOne"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
        ' Writes the zero-suppress flags. sensorPlusOne must have at least SensorCmdCount+1
        ' elements, because the loop runs through SensorCmdCount inclusive, and each value is sent
        ' as CStr of the integer.
        Dim CmdName As String
        Dim Func As String
        Dim WriteData As String
        Dim WriteString As String
        Dim ReadData As String
        Dim ret As Integer
        Dim I As Integer
        Dim delimiter As String
        Dim cnt As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_US
            Func = FUNC_W
            WriteData = ""
            WriteString = ""
            delimiter = ""
            For I = 0 To SensorCmdCount
                WriteData = WriteData & delimiter & CStr(sensorPlusOne(I))
                delimiter = COMMA
            Next I
            ReadData = ""
            cnt = 1
            ' Same echo-and-retry scheme as the other writes: up to MaxRetry+1 sends before -5.
            Do
                ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If
                If WriteData = ReadData.Substring(10, WriteData.Length) Then
                    Exit Do
                ElseIf cnt > g_Setting.MaxRetry Then
                    Return -5
                Else
                    cnt = cnt + 1
                End If
            Loop
            ' The cache is refreshed from the confirmed echo, using the same one-digit layout as
            ' ZeroSuppressRead.
            For I = 0 To SensorCmdCount
                m_ZeroSuppress.Data(I) = CInt(ReadData.Substring(10 + (I * 2), 1))
            Next I
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "  ゼロドリフト設定 UZ-R"
    ''' <summary>
    ''' ゼロドリフト設定 UZ-R
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ZeroFollowerRead() As Integer
        ' Reads the zero follower flags with the UZ read command. Exactly three entries (indexes 0
        ' to 2) are parsed, whatever SensorCmdCount is.
        Dim cmdName As String
        Dim dataFormat As String
        Dim writeData As String
        Dim readString As String
        Dim returnCode As Integer
        Dim response As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_UZ
            dataFormat = FUNC_R
            writeData = ""
            readString = ""
            returnCode = MakeCmdStrAndSendCmdStr(cmdName, dataFormat, writeData, _
                                                 ControlChar.EOT, readString, 10, "02")
            If returnCode <> 0 Then
                Return returnCode
            End If
            ' Offsets 10, 12 and 14, one digit each.
            For response = 0 To 2
                m_ZeroFollower.Read.Sensor(response) = CInt(readString.Substring(10 + response * 2, 1))
            Next response
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' ゼロドリフト設定 UZ-W
    ''' </summary>
    ''' <param name="sensorPlusOne"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
        ' Writes SensorCmdCount+1 zero follower flags with the UZ write command. The command is
        ' sent once, with no echo comparison or retry. The cache is then refilled from the
        ' response using the same one-digit layout.
        Dim cmdName As String
        Dim writeString As String
        Dim dataFormat As String
        Dim writeData As String
        Dim readString As String
        Dim returnCode As Integer
        Dim response As Integer
        Dim delimiter As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_UZ
            dataFormat = FUNC_W
            writeData = ""
            readString = ""
            writeString = ""
            delimiter = ""
            For response = 0 To SensorCmdCount
                writeData = writeData & delimiter & CStr(sensorPlusOne(response))
                delimiter = COMMA
            Next response

            returnCode = MakeCmdStrAndSendCmdStr(cmdName, dataFormat, writeData, _
                                                 ControlChar.EOT, readString, 10, "02")
            If returnCode <> 0 Then
                Return returnCode
            End If
            For response = 0 To SensorCmdCount
                m_ZeroFollower.Read.Sensor(response) = CInt(readString.Substring(10 + response * 2, 1))
            Next response
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "　校正履歴読出 SO-R"
    Public Overrides Function LastCalibrationRead() As Integer
        ' Reads the calibration history with the SO read command. Each sensor has a 31-character
        ' record: a 12-character yyMMddHHmmss timestamp, a separator, the 8-character value before
        ' calibration, a separator, the 8-character value after calibration and a separator.
        Dim CmdName As String
        Dim Func As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim SensorAssign As Integer
        Dim item As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_SO
            Func = FUNC_R
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            For SensorAssign = 1 To SensorCmdCount
                ' Sensor 2 (SensorAssign = 2) has its record base at 10 + 31 = 41. Its date is at
                ' 41, its Before value at 54 and its After value at 63.
                item = ReadData.Substring(10 + ((SensorAssign - 1) * 31), 12)
                m_LastCalibration.Read.CalDate(SensorAssign - 1) = yyMMddHHmmss2DateTime(item)
                item = ReadData.Substring(10 + ((SensorAssign - 1) * 31) + 13, 8)
                ' Before and After are converted with the same decimal-point setting as the
                ' sensor's live values.
                m_LastCalibration.Read.Before(SensorAssign - 1) = g_ClsOther.CheckToGasValuePoint(True, item, m_Point.Read.Point(SensorAssign - 1))
                item = ReadData.Substring(10 + ((SensorAssign - 1) * 31) + 13 + 9, 8)
                m_LastCalibration.Read.After(SensorAssign - 1) = g_ClsOther.CheckToGasValuePoint(True, item, m_Point.Read.Point(SensorAssign - 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "ＳＤＭシリアルナンバー(6)"
    Public ReadOnly Property SDMSno(ByVal Index As Integer) As String
        Get
            Return m_SDMSno(Index)
        End Get
    End Property

    Public Function SDMSnoRead() As Integer
        ' Reads two 20-character serial numbers with the H1 read command. Both entries are set to
        ' Nothing first, so after a failed read they are Nothing rather than stale.
        Dim cmdName As String
        Dim writeDataFormat As String
        Dim writeData As String
        Dim readString As String
        Dim response As Integer
        Dim cnt As Integer

        Try
            For cnt = 0 To 1
                m_SDMSno(cnt) = Nothing
            Next cnt
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_H1
            writeDataFormat = FUNC_R
            writeData = ""
            readString = ""
            response = MakeCmdStrAndSendCmdStr(cmdName, writeDataFormat, writeData, _
                                               ControlChar.EOT, readString, 10, "02")

            If response <> 0 Then
                Return response
            End If

            For cnt = 0 To 1
                ' The fields sit at a 21-character stride: entry 0 at offset 10 and entry 1 at
                ' offset 31. The text is kept untrimmed.
                m_SDMSno(cnt) = readString.Substring(10 + (cnt * 21), 20)
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "バンプ履歴読出 BO-R"
    Public Overrides Function LastBumpRead() As Integer
        ' Reads the bump history with the BO read command, using the same 31-character record
        ' layout as LastCalibrationRead.
        Dim CmdName As String
        Dim Func As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim cnt As Integer
        Dim item As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_BO
            Func = FUNC_R
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            ' On a transport error the bump history is copied from the cached calibration history
            ' and 0 is still returned. A caller therefore cannot tell fallback data from a real
            ' bump read by the return code alone.
            If ret <> 0 Then
                For cnt = 1 To SensorCmdCount
                    m_LastBump.Read.CalDate(cnt - 1) = m_LastCalibration.Read.CalDate(cnt - 1)
                    m_LastBump.Read.Before(cnt - 1) = m_LastCalibration.Read.Before(cnt - 1)
                    m_LastBump.Read.After(cnt - 1) = m_LastCalibration.Read.After(cnt - 1)
                Next
            Else
                For cnt = 1 To SensorCmdCount
                    item = ReadData.Substring(10 + ((cnt - 1) * 31), 12)
                    m_LastBump.Read.CalDate(cnt - 1) = yyMMddHHmmss2DateTime(item)
                    item = ReadData.Substring(10 + ((cnt - 1) * 31) + 13, 8)
                    m_LastBump.Read.Before(cnt - 1) = g_ClsOther.CheckToGasValuePoint(True, item, m_Point.Read.Point(cnt - 1))
                    item = ReadData.Substring(10 + ((cnt - 1) * 31) + 13 + 9, 8)
                    m_LastBump.Read.After(cnt - 1) = g_ClsOther.CheckToGasValuePoint(True, item, m_Point.Read.Point(cnt - 1))
                Next
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "ＳＤＭシリアルナンバー(Bump)(6)"
    Public ReadOnly Property SDMSnoBump(ByVal Index As Integer) As String
        Get
            Return m_SDMSnoBump(Index)
        End Get
    End Property

    Public Function SDMSnoBumpRead() As Integer
        ' Reads two 20-character bump serial numbers with the H3 read command, using the same
        ' layout as SDMSnoRead. Here the entries are reset to 20 spaces instead of Nothing, so a
        ' failed read leaves blank strings that can be used without a null check.
        Dim cmdName As String
        Dim writeDataFormat As String
        Dim writeData As String
        Dim readString As String
        Dim response As Integer
        Dim cnt As Integer

        Try
            For cnt = 0 To 1
                m_SDMSnoBump(cnt) = Space(20)
            Next cnt
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_H3
            writeDataFormat = FUNC_R
            writeData = ""
            readString = ""
            response = MakeCmdStrAndSendCmdStr(cmdName, writeDataFormat, writeData, _
                                               ControlChar.EOT, readString, 10, "02")

            If response <> 0 Then
                Return response
            End If

            For cnt = 0 To 1
                m_SDMSnoBump(cnt) = readString.Substring(10 + (cnt * 21), 20)
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "機器メインテナンス日付(6)"
    Public ReadOnly Property MainteDate(ByVal Index As Integer) As String
        Get
            Return m_MainteDate(Index)
        End Get
    End Property

    ''' <summary>
    ''' 機器メインテナンス日付読み出し
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MainteDateRead() As Integer
        ' Reads one 6-character maintenance date per sensor with the PS read command. Entries are
        ' set to Nothing first, so a failed read leaves them empty. The loop bound uses the
        ' m_SensorCmdCount field directly.
        Dim cmdName As String
        Dim writeDataFormat As String
        Dim writeData As String
        Dim readString As String
        Dim response As Integer
        Dim cnt As Integer

        Try
            For cnt = 0 To m_SensorCmdCount - 1
                m_MainteDate(cnt) = Nothing
            Next cnt
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_PS
            writeDataFormat = FUNC_R
            writeData = ""
            readString = ""
            response = MakeCmdStrAndSendCmdStr(cmdName, writeDataFormat, writeData, _
                                               ControlChar.EOT, readString, 10, "02")

            If response <> 0 Then
                Return response
            End If

            For cnt = 0 To m_SensorCmdCount - 1
                ' The fields sit at a 7-character stride. Sensor index 2 is read at 10 + 14 = 24.
                m_MainteDate(cnt) = readString.Substring(10 + (cnt * 7), 6)
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' 機器メインテナンス日付書き込み
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MainteDateWrite(ByVal dat() As String) As Integer
        ' Writes the maintenance dates with the PS write command, sending each dat string as it
        ' stands. The echo read-back takes 6 characters per entry at a 7-character stride, so the
        ' payload lines up with it only when every string is exactly 6 characters.
        Dim cmdName As String
        Dim writeData As String
        Dim cnt As Integer
        Dim ReadString As String
        Dim Response As Integer
        Dim i As Integer
        Dim delimiter As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdName = CMD_PS
            Dim dataFormat As String = FUNC_W
            writeData = ""
            ReadString = ""
            cnt = 1
            delimiter = ""
            For i = 0 To SensorCmdCount - 1
                writeData = writeData & delimiter & dat(i)
                delimiter = COMMA
            Next i

            ' Same echo-and-retry scheme: up to MaxRetry+1 sends, then -5.
            Do
                Response = MakeCmdStrAndSendCmdStr(cmdName, dataFormat, writeData, _
                                                       ControlChar.EOT, ReadString, 10, "02")
                If Response <> 0 Then Return Response
                If writeData = ReadString.Substring(10, writeData.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then
                    Return -5
                Else
                    cnt = cnt + 1
                End If
            Loop

            For cnt = 0 To SensorCmdCount - 1
                m_MainteDate(cnt) = ReadString.Substring(10 + cnt * 7, 6)
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "  ゼロ自動較正状態読出... 較正実行、中止 SZ-R,W"
    Public Overrides Function ZeroCalibrationRead() As Integer
        ' Reads the zero calibration state with the SZ read command. Each sensor has a
        ' 27-character block of three 9-character fields, stored in SensorValue at indexes cnt*3,
        ' cnt*3+1 and cnt*3+2.
        Dim CmdName As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim cnt As Integer
        Dim Assign As Integer
        Dim item As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_SZ
            Dim Func As String = FUNC_R
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            For cnt = 0 To SensorCmdCount - 1
                ' The first two fields are hexadecimal text. The "&H" prefix makes CSngComma read
                ' them as hex.
                For Assign = 1 To 2
                    item = ReadData.Substring(10 + (cnt * 27) + ((Assign - 1) * 9), 8).Trim
                    m_ZeroCalibration.Read.SensorValue(cnt * 3 + Assign - 1) = CSngComma("&H" & item)
                Next Assign
                ' When the inner For loop finishes, Assign holds 3. So this reads the third field
                ' at block offset 18 and stores it at index cnt*3+2. For cnt = 1 the three fields
                ' are at 37, 46 and 55 and go to indexes 3, 4 and 5.
                item = ReadData.Substring(10 + (cnt * 27) + ((Assign - 1) * 9), 8).Trim
                ' The third field is signed decimal text. A leading "+" is removed before
                ' conversion, while a "-" is kept. An empty field makes Substring(0, 1) throw,
                ' which returns -9.
                If item.Substring(0, 1) = "+" Then
                    item = item.Substring(1)
                End If
                m_ZeroCalibration.Read.SensorValue(cnt * 3 + Assign - 1) = CSngComma(item)
            Next cnt
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the SZ write command with an empty payload. Only after the device accepts it are the
    ''' applied zero values reset.
    ''' </summary>
    Public Overrides Function ZeroCalibrationWrite() As Integer
        Dim CmdName As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim SensorAssign As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_SZ
            Dim Func As String = FUNC_W
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' Every sensor's AppliedZero is set to 0, and then sensor index 1 gets 20.9. The order
            ' matters because the loop would otherwise overwrite that value.
            For SensorAssign = 0 To SensorCount - 1
                m_SDMCal(SensorAssign).AppliedZero = 0
            Next SensorAssign
            m_SDMCal(1).AppliedZero = 20.9F
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the SZ check command and records a pass/fail result per sensor in
    ''' m_ZeroCalibration.Write.SensorIsOK.
    ''' </summary>
    Public Overrides Function ZeroCalibrationCheck() As Integer
        Dim CmdName As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim SensorAssign As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_SZ
            Dim Func As String = FUNC_C
            WriteData = ""
            ReadData = ""
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            For SensorAssign = 1 To SensorCmdCount
                ' Results are one character per sensor with no separators, starting at offset 10.
                ' "1" means NotOk and "0" means Ok. Any other character leaves that sensor's
                ' previous result unchanged.
                If ReadData.Substring(10 + (SensorAssign - 1), 1) = "1" Then
                    m_ZeroCalibration.Write.SensorIsOK(SensorAssign - 1) = SdmIsOk.NotOk
                ElseIf ReadData.Substring(10 + (SensorAssign - 1), 1) = "0" Then
                    m_ZeroCalibration.Write.SensorIsOK(SensorAssign - 1) = SdmIsOk.Ok
                End If
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "  ガス校正状態読出... 校正実行、中止 S2-R,W"
    ''' <summary>
    ''' Returns 0 without contacting the device and without using isExec.
    ''' </summary>
    Public Overrides Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Starts span gas calibration with the S2 write command. The payload is the cradle serial
    ''' number padded to 20 characters, followed by one 8-character concentration field per sensor.
    ''' </summary>
    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
        Dim CmdName As String
        Dim WriteData As String
        Dim ReadData As String
        Dim ret As Integer
        Dim Assign As Integer
        Dim writeValue As String
        Dim delimiter As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            CmdName = CMD_S2
            Dim Func As String = FUNC_W
            WriteData = Cradle.SerialNumber.Read.PadRight(20)
            Dim prevStr As String = ""
            delimiter = ""
            For Assign = 0 To SensorCmdCount - 1
                ' A value of -1 excludes the sensor: eight asterisks are sent in its place and
                ' none of its state is touched.
                If sensorValue(Assign) = -1 Then
                    prevStr = prevStr & delimiter & "*".PadRight(8, "*"c)
                Else
                    writeValue = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(Assign), m_Point.Read.Point(Assign), 8)
                    prevStr = prevStr & delimiter & writeValue
                    ' When the formatted value comes back as "*****", the field is still sent but
                    ' the sensor is not marked. Otherwise the sensor is flagged in m_SDMMailCal
                    ' and its requested concentration is recorded as Applied. This marking happens
                    ' before the command is sent, so it stays in place even if the send fails.
                    If writeValue = "*****" Then
                    Else
                        m_SDMMailCal(Assign).Yes = True
                        m_SDMCal(Assign).Applied = sensorValue(Assign)
                    End If
                End If
                delimiter = COMMA
            Next
            ' After the loop, delimiter is COMMA whenever at least one sensor was processed,
            ' giving "serial,f0,f1,...". With no sensors, only the padded serial is sent.
            WriteData = WriteData & delimiter & prevStr
            ReadData = ""
            ' Sent once, with no echo comparison or retry. Only the transport result decides the
            ' return value.
            ret = MakeCmdStrAndSendCmdStr(CmdName, Func, WriteData, ControlChar.EOT, ReadData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

End Class
