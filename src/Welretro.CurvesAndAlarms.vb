' Reads and writes a device's curve points, compensation coefficients, alarm values, limit ranges
' and auto-calibration densities over a text command protocol. Every exchange sets m_CommTimeOut
' from g_Setting.TimeOutA, then passes a two-letter command, an R or W type and a parameter string
' to MakeCmdStrAndSendCmdStr, which fills recvPacket. Data in each reply is read at fixed
' character offsets from position 10 onward. Per-sensor values are converted with the matching
' entry of m_Point.Read.Point and cached in the m_* structures, GLdata or compen; the read-only
' properties expose some of these. Each method returns 0 on success, the send routine's nonzero
' code unchanged, -5 when a write echo never matches, or -9 when an exception is caught.
Partial Public Class Welretro
    Inherits BaseDevice

    ''' <summary>
    ''' Sends one curve point and caches the point the device echoes back in GLdata. The index goes
    ''' out as the character with that code, and the two values as uppercase hex padded to at least
    ''' four digits; for Index 65, concentration 100 and output 4000 the parameter is "A,0064,0FA0".
    ''' Returns 0, the send routine's nonzero code, or -9 after logging any exception.
    ''' </summary>
    Friend Function WriteCurveData(ByVal Index As Integer, ByVal concentration As Integer, ByVal output As Integer) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim idx As String
        Dim resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "GL"
            cmdType = "W"
            cmdParam = Chr(Index) & "," & Hex(concentration).PadLeft(4, "0"c) & "," & Hex(output).PadLeft(4, "0"c)

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            ' The reply carries the point letter at offset 10, four hex digits for concentration
            ' at 12 and four for output at 17, with one separator between fields. The letter picks
            ' the GLdata slot relative to "@", so "@" fills slot 0 and "J" slot 10. A reply
            ' shorter than 21 characters throws and ends in -9.
            idx = recvPacket.Substring(10, 1)
            GLdata(Asc(idx) - Asc("@")).idx = idx
            ' Prefixing "&H" makes CInt parse the digits as hex, so "0FA0" becomes 4000.
            GLdata(Asc(idx) - Asc("@")).concentration = CInt("&H" & recvPacket.Substring(12, 4))
            GLdata(Asc(idx) - Asc("@")).output = CInt("&H" & recvPacket.Substring(17, 4))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads every point from "@" (64) to "J" (74), eleven in all. The first nonzero code ends
    ''' the reads and is returned.
    ''' </summary>
    Friend Function CurveData() As Integer
        Dim ii As Integer
        Dim resultCode As Integer
        ii = Asc("@")

        For ii = Asc("@") To Asc("J")
            ' ReadCurveData receives the character code itself, 64 through 74, not a zero-based
            ' slot number.
            resultCode = ReadCurveData(ii)
            If resultCode <> 0 Then
                Return resultCode
            End If
        Next


        ' Reaching this line means all eleven reads returned 0, so the value returned here is
        ' always 0.
        Return resultCode
    End Function


    ''' <summary>
    ''' Requests the compensation coefficients of one type and stores the five the device returns in
    ''' row ty of compen. Returns 0, the send routine's nonzero code, or -9 after logging any
    ''' exception.
    ''' </summary>
    Friend Function ReadCompensation(ByVal ty As Integer) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim cmdType As String
        Dim resultCode As Integer
        Dim recvPacket As String
        Dim buf() As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "TT"
            cmdType = "R"
            cmdParam = CStr(ty)


            recvPacket = ""


            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If
            ' The 45 characters from offset 10 are split on commas. Field 0 is skipped, and fields
            ' 1 to 5 go to columns 4 down to 0, so the device lists the highest column first. A
            ' reply shorter than 55 characters, or one with fewer than six fields, throws and
            ' returns -9.
            buf = Split(recvPacket.Substring(10, 45), ",")
            compen(ty, 4) = Hex2Single(buf(1))
            compen(ty, 3) = Hex2Single(buf(2))
            compen(ty, 2) = Hex2Single(buf(3))
            compen(ty, 1) = Hex2Single(buf(4))
            compen(ty, 0) = Hex2Single(buf(5))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
    '보정계수
    Friend Function WriteCompensation(ByVal ty As Integer, ByVal sing() As Single) As Integer
        ' Sends five coefficients for type ty and then caches what the device echoes, so compen
        ' ends up holding the device's reply rather than the sing array passed in. sing needs at
        ' least five elements, and each one is encoded by Single2Hex.
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf() As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "TT"
            cmdType = "W"
            ' The coefficients go out from index 4 down to index 0, the same order in which the
            ' reply fields are mapped back. As a result, sing(k) and compen(ty, k) refer to the
            ' same position in the device's list.
            cmdParam = ty & "," & Single2Hex(sing(4)) & "," & Single2Hex(sing(3)) & "," & Single2Hex(sing(2)) & "," & Single2Hex(sing(1)) & "," & Single2Hex(sing(0))

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            ' Same reply layout as ReadCompensation: fields 1 to 5 fill columns 4 down to 0.
            buf = Split(recvPacket.Substring(10, 45), ",")
            compen(ty, 4) = Hex2Single(buf(1))
            compen(ty, 3) = Hex2Single(buf(2))
            compen(ty, 2) = Hex2Single(buf(3))
            compen(ty, 1) = Hex2Single(buf(4))
            compen(ty, 0) = Hex2Single(buf(5))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the first alarm value of every sensor into m_FirstAlarm.Read. Unlike the curve and
    ''' compensation methods, an exception here returns -9 without being logged.
    ''' </summary>
    Public Overrides Function FirstAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim i As Integer
        Dim resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A1"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                ' Each sensor has an 8-character field on a 9-character stride starting at offset
                ' 10: sensor 1 at 10, sensor 2 at 19, sensor 3 at 28. The trimmed text is
                ' converted by CheckToGasValuePoint together with the sensor's entry in
                ' m_Point.Read.Point, so the result depends on what that array holds when this
                ' runs.
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_FirstAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the first alarm value of every sensor and retries until the device echoes the
    ''' parameter back exactly. It then caches the echoed values in m_FirstAlarm.Read. sensorValue
    ''' must have at least SensorCmdCount elements.
    ''' </summary>
    Public Overrides Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim delimiter As String
        Dim i, resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim value As String
        Dim buf1 As String
        Dim buf2 As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A1"
            cmdType = "W"

            cmdParam = ""
            delimiter = ""

            ' Each value is formatted by GasValueAtFormatSendPoint with the sensor's m_Point entry
            ' and the width argument 8, then joined with commas. The delimiter starts empty, so no
            ' leading comma is sent; for three sensors the parameter reads value1,value2,value3.
            For i = 0 To SensorCmdCount - 1
                value = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                cmdParam = cmdParam & delimiter & value
                delimiter = ","
            Next

            recvPacket = ""

            Dim ReTryCount As Integer = 1
            Do
                resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

                If resultCode <> 0 Then
                    Return resultCode
                End If

                ' The echo check compares the reply from offset 10 with the full parameter, and a
                ' match ends the loop. A reply too short for the comparison throws and returns -9.
                If cmdParam = recvPacket.Substring(10, cmdParam.Length) Then Exit Do


                ' ReTryCount starts at 1 and is checked after each mismatch, so the command is
                ' sent at most MaxRetry + 1 times. With MaxRetry 2 the third mismatch returns -5,
                ' and with MaxRetry 0 the first mismatch does. A nonzero send code returns at once
                ' without a retry.
                If ReTryCount > g_Setting.MaxRetry Then
                    Return -5
                End If

                ReTryCount += 1
            Loop

            ' The confirmed echo is parsed with the same 8-character fields on a 9-character
            ' stride used by FirstAlarmRead.
            For i = 1 To SensorCmdCount
                buf2 = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_FirstAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf2, m_Point.Read.Point(i - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as FirstAlarmRead but with command A2, filling m_SecondAlarm.Read.
    ''' </summary>
    Public Overrides Function SecondAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A2"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_SecondAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same write, echo check and retry count as FirstAlarmWrite but with command A2; the echoed
    ''' values land in m_SecondAlarm.Read.
    ''' </summary>
    Public Overrides Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim delimiter As String
        Dim i, resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim value As String
        Dim buf1 As String
        Dim buf2 As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A2"
            cmdType = "W"

            cmdParam = ""
            delimiter = ""

            For i = 0 To SensorCmdCount - 1
                value = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                cmdParam = cmdParam & delimiter & value
                delimiter = ","
            Next
            recvPacket = ""

            Dim ReTryCount As Integer = 1
            Do
                resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

                If resultCode <> 0 Then
                    Return resultCode
                End If

                ' Only an exact text match with the sent parameter ends the loop. A reply that
                ' differs in any character counts as a failed write and is resent.
                If cmdParam = recvPacket.Substring(10, cmdParam.Length) Then Exit Do


                If ReTryCount > g_Setting.MaxRetry Then
                    Return -5
                End If

                ReTryCount += 1
            Loop

            ' Parsing happens only after the echo matched, so m_SecondAlarm.Read is left untouched
            ' when the method returns -5 or a send code.
            For i = 1 To SensorCmdCount
                buf2 = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_SecondAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf2, m_Point.Read.Point(i - 1))

            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Exposes the structure that ThirdAlarmRead and ThirdAlarmWrite fill.
    ''' </summary>
    ReadOnly Property ThirdAlarm() As BaseCommunication.StructureCommandResponse2
        Get
            Return m_ThirdAlarm
        End Get
    End Property
    ''' <summary>
    ''' Reads the third alarm value with command A3 into m_ThirdAlarm.Read, using the same
    ''' offset-10, 9-character-stride layout as the other alarm reads. It is declared without
    ''' Overrides, so a call through a BaseDevice reference does not reach it.
    ''' </summary>
    Public Function ThirdAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A3"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_ThirdAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the third alarm values with command A3, using the same echo check and retry limit as
    ''' the other alarm writes, and caches the echo in m_ThirdAlarm.Read.
    ''' </summary>
    Public Function ThirdAlarmWrite(ByVal sensorValue() As Single) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim delimiter As String
        Dim i, resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim value As String
        Dim buf1 As String
        Dim buf2 As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "A3"
            cmdType = "W"

            cmdParam = ""
            delimiter = ""

            For i = 0 To SensorCmdCount - 1
                value = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                cmdParam = cmdParam & delimiter & value
                delimiter = ","
            Next

            recvPacket = ""

            Dim ReTryCount As Integer = 1
            Do
                resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

                If resultCode <> 0 Then
                    Return resultCode
                End If

                If cmdParam = recvPacket.Substring(10, cmdParam.Length) Then Exit Do


                If ReTryCount > g_Setting.MaxRetry Then
                    Return -5
                End If

                ReTryCount += 1
            Loop

            For i = 1 To SensorCmdCount
                buf2 = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_ThirdAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf2, m_Point.Read.Point(i - 1))

            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads STEL alarm values with command AS into m_STELAlarm.Read.
    ''' </summary>
    Public Overrides Function STELAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "AS"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_STELAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes STEL alarm values with command AS. On success, m_STELAlarm.Read holds the values as
    ''' echoed and converted back, not the sensorValue inputs themselves.
    ''' </summary>
    Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim delimiter As String
        Dim i, resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim value As String
        Dim buf1 As String
        Dim buf2 As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "AS"
            cmdType = "W"

            cmdParam = ""
            delimiter = ""

            For i = 0 To SensorCmdCount - 1
                value = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                cmdParam = cmdParam & delimiter & value
                delimiter = ","
            Next

            recvPacket = ""

            Dim ReTryCount As Integer = 1
            Do

                resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

                If resultCode <> 0 Then
                    Return resultCode
                End If

                If cmdParam = recvPacket.Substring(10, cmdParam.Length) Then Exit Do


                ' -5 is returned only here and in the matching checks of the other alarm writes,
                ' for an echo that never matched.
                If ReTryCount > g_Setting.MaxRetry Then
                    Return -5
                End If

                ReTryCount += 1
            Loop

            For i = 1 To SensorCmdCount
                buf2 = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_STELAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf2, m_Point.Read.Point(i - 1))

            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads TWA alarm values with command AW into m_TWAAlarm.Read.
    ''' </summary>
    Public Overrides Function TWAAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "AW"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_TWAAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes TWA alarm values with command AW under the same retry rule: up to MaxRetry + 1 sends
    ''' before -5.
    ''' </summary>
    Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim delimiter As String
        Dim i, resultCode As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim value As String
        Dim buf1 As String
        Dim buf2 As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "AW"
            cmdType = "W"

            cmdParam = ""
            delimiter = ""

            For i = 0 To SensorCmdCount - 1
                value = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                cmdParam = cmdParam & delimiter & value
                delimiter = ","
            Next

            recvPacket = ""

            Dim ReTryCount As Integer = 1
            Do

                resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

                If resultCode <> 0 Then
                    Return resultCode
                End If

                If cmdParam = recvPacket.Substring(10, cmdParam.Length) Then Exit Do


                If ReTryCount > g_Setting.MaxRetry Then
                    Return -5
                End If

                ReTryCount += 1
            Loop

            For i = 1 To SensorCmdCount
                buf2 = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                m_TWAAlarm.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf2, m_Point.Read.Point(i - 1))

            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Exposes the under and upper values that LimitAlarmRead fills.
    ''' </summary>
    ReadOnly Property LimitAlarm() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitAlarm
        End Get
    End Property
    ''' <summary>
    ''' Reads the alarm limit range with command B9 in two exchanges: parameter 0 fills
    ''' m_LimitAlarm.Under, and parameter 1 fills m_LimitAlarm.Upper.
    ''' </summary>
    Public Function LimitAlarmRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "B9"
            cmdType = "R"
            cmdParam = "0"

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                ' Fields here start at offset 12, two characters later than in the alarm replies,
                ' but are still 8 wide on a 9-character stride: sensor 1 at 12, sensor 2 at 21.
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitAlarm.Under.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            ' The second request reuses recvPacket. If it fails, Under already holds the new
            ' values while Upper keeps its old ones, and the send code is returned.
            cmdParam = "1"

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitAlarm.Upper.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Exposes the under and upper values that LimitSTELRead fills.
    ''' </summary>
    ReadOnly Property LimitSTEL() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitSTEL
        End Get
    End Property
    ''' <summary>
    ''' Same two-step read as LimitAlarmRead but with command B8, filling m_LimitSTEL.Under from
    ''' parameter 0 and m_LimitSTEL.Upper from parameter 1.
    ''' </summary>
    Public Function LimitSTELRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "B8"
            cmdType = "R"
            cmdParam = "0"

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitSTEL.Under.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            ' A failure on this second request leaves m_LimitSTEL half updated, with new Under and
            ' old Upper values.
            cmdParam = "1"

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitSTEL.Upper.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Exposes the under and upper values that LimitTWARead fills.
    ''' </summary>
    ReadOnly Property LimitTWA() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitTWA
        End Get
    End Property
    ''' <summary>
    ''' Same two-step read but with command B7, filling m_LimitTWA.Under and then m_LimitTWA.Upper.
    ''' </summary>
    Public Function LimitTWARead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "B7"
            cmdType = "R"
            cmdParam = "0"

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitTWA.Under.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next

            ' Upper is requested only after Under succeeded, so a failure on the first request
            ' returns before either part changes.
            cmdParam = "1"

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(12 + (i - 1) * 9, 8).Trim
                m_LimitTWA.Upper.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the auto-calibration density of every sensor with command SA into
    ''' m_AutoCALDensity.Read, using the offset-10, 9-character-stride layout.
    ''' </summary>
    Public Overrides Function AutoCALDensityRead() As Integer
        Dim cmdName As String
        Dim cmdParam As String
        Dim resultCode As Integer
        Dim i As Integer
        Dim recvPacket As String
        Dim cmdType As String
        Dim buf As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdName = "SA"
            cmdType = "R"
            cmdParam = ""

            recvPacket = ""

            resultCode = MakeCmdStrAndSendCmdStr(cmdName, cmdType, cmdParam, Chr(&H4), recvPacket, 10, "02")

            If resultCode <> 0 Then
                Return resultCode
            End If

            For i = 1 To SensorCmdCount
                buf = recvPacket.Substring(10 + (i - 1) * 9, 8).Trim
                ' A field of eight asterisks is not passed to CheckToGasValuePoint. The fixed
                ' value -121 is stored for that sensor instead, and the loop moves on to the next
                ' sensor.
                If buf = "********" Then
                    m_AutoCALDensity.Read.SensorValue(i - 1) = -121
                Else
                    m_AutoCALDensity.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, buf, m_Point.Read.Point(i - 1))

                End If
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

End Class
