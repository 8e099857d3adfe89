' Reads a device's gas table and alarm setpoints and writes selections back, using two-letter
' commands sent through MakeCmdStrAndSendCmdStr. Each method parses fixed-offset or
' comma-separated fields from the reply, starting at character 10, into the class's Read caches.
' GasTable fills LIData through ReadGasTable. AllGasIndexWrite then picks one LIData entry per
' sensor and copies its name, scale, digits, unit and decimal point into the shared caches. The
' alarm methods format and parse values with the point positions that AllGasIndexWrite stores in
' m_Point.Read.Point. Codes are 0 for success, a nonzero send result passed through unchanged, -5
' for a write echo that never matched, and -9 for a caught exception.
Imports System.IO.Ports

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Used only as the reply field index 15 in ReadGasTable, which holds the STEL lower limit.
    ''' </summary>
    Private Const LOGA_POINTER_SIZE As Integer = 15

    ''' <summary>
    ''' Sends the per-sensor gas index list in dat with command GJ. It reads back the index the
    ''' device applied for each sensor and fills the name, scale, digit, unit, point, combination
    ''' and type caches from LIData. LIData must already be loaded by GasTable, or the lookups
    ''' return whatever the table held before.
    ''' </summary>
    Public Function AllGasIndexWrite(ByVal dat As String) As Integer
        Try

            ' ReDim without Preserve clears these arrays and sizes them to SensorCmdCount entries,
            ' indexes 0 to SensorCmdCount - 1.
            ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)


            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "GJ"
            Dim ComType As String = "W"
            Dim strData As String
            ' The payload goes out unchanged, so the caller must build the index list in the
            ' device's format.
            strData = dat

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            ' A nonzero result returns before any cache is touched.
            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If
            Dim strIndex As String

            For i As Integer = 1 To SensorCmdCount

                ' Each index is two hex characters followed by one separator, so sensor i starts
                ' at 10 + (i - 1) * 3. For example, sensor 3 reads characters 16 and 17.
                strIndex = strResponse.Substring(10 + (i - 1) * 3, 2)
                Dim iIndex As Integer
                ' The "&H" prefix makes CInt parse hex, so "1A" gives 26. A non-hex pair throws
                ' and ends in the -9 path.
                iIndex = CInt("&H" & strIndex)
                m_TableNo(i - 1) = iIndex
                ' LIData is indexed by sensor (i - 1), then by table index, which is the same
                ' layout ReadGasTable writes.
                m_AllGasData.Read.GasName3(i - 1) = LIData(i - 1, iIndex).Name3
                m_AllGasData.Read.GasName(i - 1) = LIData(i - 1, iIndex).Name
                m_AllGasData.Read.FullScale(i - 1) = LIData(i - 1, iIndex).FullScale
                m_AllGasData.Read.Digit(i - 1) = LIData(i - 1, iIndex).Digit
                m_Point.Read.Point(i - 1) = LIData(i - 1, iIndex).Point
                m_AllGasData.Read.Unit(i - 1) = LIData(i - 1, iIndex).Unit

                ' Index 0, or a table name of ten asterisks, marks an unused slot. It gets "---"
                ' names and -101 or -100 markers instead of table values.
                If iIndex = 0 Or AllGasData.Read.GasName(i - 1) = "**********" Then
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = -101
                    m_AllGasData.Read.Digit(i - 1) = -101
                    ' The combination entry is 0 for an unused slot and the 1-based sensor number
                    ' otherwise.
                    m_GasCombination.Read.Sensor(i - 1) = 0
                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = -101
                    m_digit.Read.Data(i - 1) = -101
                    m_unit.Read.Data(i - 1) = 0
                    m_SensorType.Read.Type(i - 1) = -100
                Else
                    m_GasCombination.Read.Sensor(i - 1) = i
                    m_name.Read.Data(i - 1) = LIData(i - 1, iIndex).Name
                    m_FullScale.Read.Data(i - 1) = LIData(i - 1, iIndex).FullScale
                    m_digit.Read.Data(i - 1) = LIData(i - 1, iIndex).Digit
                    ' The unit cache holds a numeric code derived from the trimmed unit text, not
                    ' the text itself.
                    m_unit.Read.Data(i - 1) = g_ClsOther.StrUnitCode(LIData(i - 1, iIndex).Unit.Trim)

                    ' The type depends only on position: the first sensor gets 0, the second gets
                    ' 1, and every later sensor gets 6.
                    Select Case i - 1
                        Case 0
                            m_SensorType.Read.Type(i - 1) = 0
                        Case 1
                            m_SensorType.Read.Type(i - 1) = 1
                        Case Else
                            m_SensorType.Read.Type(i - 1) = 6
                    End Select

                End If
            Next

            Return 0
        Catch ex As Exception
            ' Sensors handled before the exception keep their new values, so the caches can be
            ' partly updated.
            Return -9

        End Try


    End Function

    ''' <summary>
    ''' Reads one gas table entry with command LI and stores every field in LIData. Alarm values
    ''' that come back as "no value" are kept as -121, and absent limits as -101.
    ''' </summary>
    Friend Function ReadGasTable(ByVal Gas As Integer, ByVal Index As Integer) As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "LI"
            Dim ComType As String = "R"
            Dim strData As String
            ' Both numbers are sent as two-digit uppercase hex. For example, Gas 1 and Index 26
            ' give "01,1A".
            strData = Hex(Gas).PadLeft(2, "0"c) + "," + Hex(Index).PadLeft(2, "0"c)

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If

            ' From character 10 the reply is comma-separated. Fields 0 and 1 are gas and index, 2
            ' and 3 are names, 4 to 6 are scale, digit and unit, 7 to 12 are alarm values, and 13
            ' to 20 are limit pairs.
            Dim vdat() As String = Split(strResponse.Substring(10), ",")
            ' Gas and Index are overwritten from the reply, so the entry written is the one the
            ' device reports, not the one requested.
            Gas = CInt("&H" & vdat(0))
            Index = CInt("&H" & vdat(1))

            LIData(Gas, Index).Name3 = vdat(2)
            LIData(Gas, Index).Name = Trim(vdat(3))

            ' A name of ten asterisks means an empty entry, so every numeric field gets a marker
            ' instead of being parsed.
            If vdat(3) = "**********" Then
                LIData(Gas, Index).FullScale = -101
                LIData(Gas, Index).Digit = -101
                LIData(Gas, Index).Point = -101
                LIData(Gas, Index).Unit = -101
                LIData(Gas, Index).Warn = -121
                LIData(Gas, Index).Alarm = -121
                LIData(Gas, Index).AlarmH = -121
                LIData(Gas, Index).Stel = -121
                LIData(Gas, Index).Twa = -121
                LIData(Gas, Index).AutoCal = -121
                LIData(Gas, Index).AlarmLoLimit = -101
                LIData(Gas, Index).AlarmHiLimit = -101
                LIData(Gas, Index).StelLoLimit = -101
                LIData(Gas, Index).StelHiLimit = -101
                LIData(Gas, Index).TWALoLimit = -101
                LIData(Gas, Index).TWAHiLimit = -101
                LIData(Gas, Index).CalLoLimit = -101
                LIData(Gas, Index).CalHiLimit = -101
            Else

                LIData(Gas, Index).FullScale = CSngComma(vdat(4))
                LIData(Gas, Index).Digit = CSngComma(vdat(5))
                ' Field 5 supplies both the digit value and the decimal point position derived
                ' from it.
                LIData(Gas, Index).Point = g_ClsOther.CheckPointPos(vdat(5))
                LIData(Gas, Index).Unit = Trim(vdat(6))
                ' CheckToGasValue's -101 is remapped to -121, which keeps alarm "no value" markers
                ' distinct from the -101 used for limits.
                LIData(Gas, Index).Warn = CheckToGasValue(vdat(7))
                If LIData(Gas, Index).Warn = -101 Then LIData(Gas, Index).Warn = -121
                LIData(Gas, Index).Alarm = CheckToGasValue(vdat(8))
                If LIData(Gas, Index).Alarm = -101 Then LIData(Gas, Index).Alarm = -121
                LIData(Gas, Index).AlarmH = CheckToGasValue(vdat(9))
                If LIData(Gas, Index).AlarmH = -101 Then LIData(Gas, Index).AlarmH = -121
                LIData(Gas, Index).Stel = CheckToGasValue(vdat(10))
                If LIData(Gas, Index).Stel = -101 Then LIData(Gas, Index).Stel = -121
                LIData(Gas, Index).Twa = CheckToGasValue(vdat(11))
                If LIData(Gas, Index).Twa = -101 Then LIData(Gas, Index).Twa = -121
                LIData(Gas, Index).AutoCal = CheckToGasValue(vdat(12))
                If LIData(Gas, Index).AutoCal = -101 Then LIData(Gas, Index).AutoCal = -121

                ' Eight asterisks in a limit field means no limit, stored as -101.
                If vdat(13) = "********" Then
                    LIData(Gas, Index).AlarmLoLimit = -101
                Else
                    LIData(Gas, Index).AlarmLoLimit = CSngComma(vdat(13))
                End If
                If vdat(14) = "********" Then
                    LIData(Gas, Index).AlarmHiLimit = -101
                Else
                    LIData(Gas, Index).AlarmHiLimit = CSngComma(vdat(14))
                End If
                ' The constant 15 is simply the field position here.
                If vdat(LOGA_POINTER_SIZE) = "********" Then
                    LIData(Gas, Index).StelLoLimit = -101
                Else
                    LIData(Gas, Index).StelLoLimit = CSngComma(vdat(LOGA_POINTER_SIZE))
                End If
                If vdat(16) = "********" Then
                    LIData(Gas, Index).StelHiLimit = -101
                Else
                    LIData(Gas, Index).StelHiLimit = CSngComma(vdat(16))
                End If
                If vdat(17) = "********" Then
                    LIData(Gas, Index).TWALoLimit = -101
                Else
                    LIData(Gas, Index).TWALoLimit = CSngComma(vdat(17))
                End If
                If vdat(18) = "********" Then
                    LIData(Gas, Index).TWAHiLimit = -101
                Else
                    LIData(Gas, Index).TWAHiLimit = CSngComma(vdat(18))
                End If
                ' The calibration limits have no asterisk check and are always parsed as numbers.
                LIData(Gas, Index).CalLoLimit = CSngComma(vdat(19))
                LIData(Gas, Index).CalHiLimit = CSngComma(vdat(20))

            End If


            Return 0

        Catch ex As Exception
            ' Unlike the other methods, this one logs the message and stack trace before returning
            ' -9.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.NewLine + ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Loads the whole gas table for every sensor by calling ReadGasTable for indexes 1 to 29.
    ''' </summary>
    Friend Function GasTable() As Integer

        Dim i As Integer = 0
        Dim j As Integer
        Dim res As Integer
        Dim firstRes As Integer = 0

        For i = 0 To SensorCount - 1
            ' Index 0 is never read, which matches AllGasIndexWrite treating index 0 as an empty
            ' slot.
            For j = 1 To 29

                res = ReadGasTable(i, j)

                If (res <> 0) Then
                    ' -6 can be replaced by a later error, but any other error is kept. For
                    ' example, -6 then -3 gives -3, and -3 then -6 also gives -3.
                    If firstRes = 0 Or firstRes = -6 Then firstRes = res
                    ' This leaves only the inner loop, so the next sensor's table is still read.
                    Exit For
                End If

            Next
        Next
        ' This is the result of the first failed read other than -6 (a table ended by NAK), else
        ' -6 when a table ended that way, or 0 when every read succeeds.
        Return firstRes

    End Function

    ''' <summary>
    ''' Reads the first alarm level for each sensor with command A1 into m_FirstAlarm.Read.
    ''' </summary>
    Public Overrides Function FirstAlarmRead() As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A1"
            Dim ComType As String = "R"
            Dim strData As String = ""

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                ' Each value is eight characters plus one separator, so sensor i starts at 10 + (i
                ' - 1) * 9. For example, sensor 2 covers characters 19 to 26.
                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                ' The text is scaled with this sensor's stored decimal point, so it depends on
                ' AllGasIndexWrite having set the points.
                m_FirstAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Writes the first alarm level with A1 and refreshes m_FirstAlarm.Read from the echo.
    ''' sensorValue needs at least SensorCmdCount entries, or indexing throws and the method returns
    ''' -9.
    ''' </summary>
    Public Overrides Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer

        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A1"
            Dim ComType As String = "W"
            Dim strData As String = ""

            Dim strSensorData As String = ""
            Dim split As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                ' Each value is formatted to eight characters using the sensor's decimal point,
                ' which matches the nine-character stride used when parsing.
                Dim tmp As String = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                ' The values are joined with commas and no trailing comma. Three sensors give 3 *
                ' 8 + 2 = 26 characters.
                strSensorData &= split & tmp
                split = ","
            Next

            strData = strSensorData

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            Dim retry As Integer = 1
            Do

                res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

                If res <> 0 Then
                    Return res
                End If

                ' The device echoes the written data after character 10, and a match means it
                ' accepted the values. A reply too short for the comparison throws and returns -9.
                If strData = strResponse.Substring(10, strData.Length) Then Exit Do

                ' The command is sent MaxRetry + 1 times at most. With MaxRetry 2, sends happen at
                ' retry 1, 2 and 3, and a third mismatch returns -5.
                If (retry > g_Setting.MaxRetry) Then Return -5

                retry += 1
            Loop

            '3. parsing data

            Dim strFA As String

            ' The cache is filled from the echo, not from sensorValue, so it holds the values the
            ' device returned.
            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_FirstAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' This is the same exchange and layout as FirstAlarmRead, but with command A2 into
    ''' m_SecondAlarm.Read.
    ''' </summary>
    Public Overrides Function SecondAlarmRead() As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A2"
            Dim ComType As String = "R"
            Dim strData As String = ""

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_SecondAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' This is the same format, echo check and retry limit as FirstAlarmWrite, but with command A2
    ''' and m_SecondAlarm.Read.
    ''' </summary>
    Public Overrides Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A2"
            Dim ComType As String = "W"
            Dim strData As String = ""
            Dim strSensorData As String = ""
            Dim split As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                Dim tmp As String = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                strSensorData &= split & tmp
                split = ","
            Next

            strData = strSensorData

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            Dim retry As Integer = 1
            Do

                res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

                If res <> 0 Then
                    Return res
                End If

                ' A reply that differs from the sent data triggers a resend of the same strData.
                If strData = strResponse.Substring(10, strData.Length) Then Exit Do

                If (retry > g_Setting.MaxRetry) Then Return -5

                retry += 1
            Loop

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_SecondAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function

    ''' <summary>
    ''' Exposes the third-alarm cache that ThirdAlarmRead and ThirdAlarmWrite fill.
    ''' </summary>
    Public ReadOnly Property ThirdAlarm() As BaseCommunication.StructureCommandResponse2
        Get
            Return m_ThirdAlarm
        End Get
    End Property

    ''' <summary>
    ''' Reads the third alarm level with command A3, using the same nine-character value layout as
    ''' the other alarm reads.
    ''' </summary>
    Public Function ThirdAlarmRead() As Integer
        Try
            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A3"
            Dim ComType As String = "R"
            Dim strData As String = ""

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then Return res

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                ' Values are scaled with the same stored decimal points as the other alarm levels.
                m_ThirdAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Writes the third alarm level with A3, then verifies the echo and caches it as the other
    ''' alarm writes do.
    ''' </summary>
    Public Function ThirdAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "A3"
            Dim ComType As String = "W"
            Dim strData As String = ""
            Dim strSensorData As String = ""
            Dim split As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                Dim tmp As String = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                strSensorData &= split & tmp
                split = ","
            Next

            strData = strSensorData

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            Dim retry As Integer = 1
            Do

                res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

                If res <> 0 Then
                    Return res
                End If

                If strData = strResponse.Substring(10, strData.Length) Then Exit Do

                ' A mismatch after the last allowed retry returns -5 and leaves m_ThirdAlarm
                ' unchanged.
                If (retry > g_Setting.MaxRetry) Then Return -5

                retry += 1
            Loop

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_ThirdAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Reads the STEL alarm level with command AS into m_STELAlarm.Read, using the nine-character
    ''' layout.
    ''' </summary>
    Public Overrides Function STELAlarmRead() As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "AS"
            Dim ComType As String = "R"
            Dim strData As String = ""

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_STELAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try


    End Function

    ''' <summary>
    ''' Writes the STEL alarm level with AS, with the same echo check and retry limit as the other
    ''' alarm writes.
    ''' </summary>
    Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer

        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "AS"
            Dim ComType As String = "W"
            Dim strData As String = ""
            Dim strSensorData As String = ""
            Dim split As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                Dim tmp As String = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                strSensorData &= split & tmp
                split = ","
            Next

            strData = strSensorData

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            Dim retry As Integer = 1
            Do

                res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

                If res <> 0 Then
                    Return res
                End If

                ' The echo comparison covers only the length of the sent data, so any characters
                ' after it are ignored.
                If strData = strResponse.Substring(10, strData.Length) Then Exit Do

                If (retry > g_Setting.MaxRetry) Then Return -5

                retry += 1
            Loop

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_STELAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Reads the TWA alarm level with command AW into m_TWAAlarm.Read, using the nine-character
    ''' layout.
    ''' </summary>
    Public Overrides Function TWAAlarmRead() As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "AW"
            Dim ComType As String = "R"
            Dim strData As String = ""

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If res <> 0 Then
                Return res
            End If

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_TWAAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try


    End Function

    ''' <summary>
    ''' Writes the TWA alarm level with AW, then caches the echoed values.
    ''' </summary>
    Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer

        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "AW"
            Dim ComType As String = "W"
            Dim strData As String = ""
            Dim strSensorData As String = ""
            Dim split As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                Dim tmp As String = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                strSensorData &= split & tmp
                split = ","
            Next

            strData = strSensorData

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            Dim retry As Integer = 1
            Do

                res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

                If res <> 0 Then
                    Return res
                End If

                If strData = strResponse.Substring(10, strData.Length) Then Exit Do

                ' The -5 result means every permitted send came back with a mismatched echo.
                If (retry > g_Setting.MaxRetry) Then Return -5

                retry += 1
            Loop

            '3. parsing data

            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(10 + (i - 1) * 9, 8).Trim

                m_TWAAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Exposes the lower and upper limit-alarm values that LimitAlarmRead fills.
    ''' </summary>
    Public ReadOnly Property LimitAlarm() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitAlarm
        End Get
    End Property

    ''' <summary>
    ''' Reads limit alarms with two B9 requests: data "0" fills Under and data "1" fills Upper.
    ''' </summary>
    Public Function LimitAlarmRead() As Integer
        Try

            Dim res As Integer

            '1. Command generation
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCmd As String = "B9"
            Dim ComType As String = "R"
            Dim strData As String = "0"

            '2. Transfer Command & Receive data
            Dim strResponse As String = ""

            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If (res <> 0) Then
                Return res
            End If

            '3. parsing data
            Dim strFA As String

            For i As Integer = 1 To SensorCmdCount

                ' Values here start at character 12 instead of 10, with the same nine-character
                ' stride. Sensor 2 covers characters 21 to 28.
                strFA = strResponse.Substring(12 + (i - 1) * 9, 8).Trim

                m_LimitAlarm.Under.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            ' The second request reuses strResponse. If it fails, Under is already updated while
            ' Upper keeps its old values.
            strData = "1"
            res = MakeCmdStrAndSendCmdStr(strCmd, ComType, strData, EOT, strResponse, 10, "02")

            If (res <> 0) Then
                Return res
            End If

            '3. parsing data

            For i As Integer = 1 To SensorCmdCount

                strFA = strResponse.Substring(12 + (i - 1) * 9, 8).Trim

                ' Upper values are scaled with the same decimal points as Under.
                m_LimitAlarm.Upper.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strFA, m_Point.Read.Point(i - 1))

            Next

            Return 0

        Catch ex As Exception
            ' A short reply on either request throws here, leaving whatever was parsed before it
            ' in place.
            Return -9

        End Try
    End Function
End Class
