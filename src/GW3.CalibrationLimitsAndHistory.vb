' Reads, and for some items writes, per-sensor calibration limits, auto-calibration density,
' calibration groups, zero suppress and zero follower flags, calibration and bump history, two
' pairs of 20-character fields and maintenance dates on the GW3 over a text command protocol. Each
' Read or Write method sets m_CommTimeOut to g_Setting.TimeOutA and sends a two-letter command
' through MakeCmdStrAndSendCmdStr. It then slices the reply returned in Recv at fixed character
' offsets into a member field, which a matching read-only property exposes, so a property reflects
' the device only after its Read or Write has returned 0. Write methods join values with commas,
' and all except ZeroFollowerWrite resend until the reply echoes the data item. Every method
' returns 0 on success and -9 on any exception. Writes that compare the echo return -5 once
' retries run out, and a failed exchange returns its own nonzero result, except in LastBumpRead,
' which falls back to the calibration history.
Partial Public Class GW3
    Inherits BaseDevice

#Region "Calibration related"

#End Region

#Region "Setting-or-check related"
    ' Define Additional Setting-or-Check related like Auto Cal Density, Time Servo, Inhibit Alarm etc.

#End Region

#Region "Properties for Setting-Check related"
    ''' <summary>
    ''' Exposes the values last parsed by LimitSTELRead. Under comes from data item 0 and Upper from
    ''' data item 1, each converted with that sensor's entry in m_Point.Read.Point.
    ''' </summary>
    ReadOnly Property LimitSTEL() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitSTEL
        End Get
    End Property
    ''' <summary>
    ''' Sends the B8 read twice: first with data item 0 to fill Under, then with item 1 to fill
    ''' Upper. If the second exchange fails, its error is returned after Under has already been
    ''' overwritten, so the two halves can come from different reads.
    ''' </summary>
    Function LimitSTELRead() As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "B8"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim recv As String
            Dim intResult As Integer
            Dim sensorTemp As String
            ' Sensor Value
            dataItem = "0"
            recv = ""
            ' Reply fields start at character 12, two characters further than for commands sent
            ' with an empty data item. Each sensor value is 8 characters wide with a 9-character
            ' stride, so sensor 1 is characters 12-19 and sensor 3 is characters 30-37.
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitSTEL.Under.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            ' Setpoint Value
            dataItem = "1"
            ' recv is not cleared before this second exchange, so the parse below depends on the
            ' send call replacing it with the item-1 reply.
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitSTEL.Upper.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            Return 0

        Catch ex As Exception
            ' Any exception, including a reply too short for the fixed offsets, ends as -9 and may
            ' leave Under or Upper partly updated.
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Exposes the values last parsed by LimitTWARead, with Under from data item 0 and Upper from
    ''' data item 1.
    ''' </summary>
    ReadOnly Property LimitTWA() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitTWA
        End Get
    End Property
    ''' <summary>
    ''' Uses the same two-pass layout as LimitSTELRead but with command B7. Item 0 fills
    ''' m_LimitTWA.Under and item 1 fills Upper, with sensor n's field at 12 + (n-1)*9.
    ''' </summary>
    Function LimitTWARead() As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "B7"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim recv As String
            Dim intResult As Integer
            Dim sensorTemp As String
            ' Sensor Value
            dataItem = "0"
            recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitTWA.Under.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            ' Setpoint Value
            dataItem = "1"
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitTWA.Upper.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Reads a single reply sent with an empty data item, so per-sensor fields begin at offset 10
    ''' rather than 12. Sensor n's 8-character field starts at 10 + (n-1)*9, for example at 28 for
    ''' sensor 3.
    ''' </summary>
    Public Overrides Function AutoCALDensityRead() As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "SA"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            Dim sensorValueAtTemp As String
            '
            '
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 1 To SensorCmdCount
                sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 9, 8).Trim
                ' A field of all asterisks is stored as -121 without conversion, so
                ' m_AutoCALDensity.Read can hold that marker next to converted values.
                If sensorValueAtTemp = "********" Then
                    m_AutoCALDensity.Read.SensorValue(intI - 1) = -121 ' No Capacity
                Else
                    m_AutoCALDensity.Read.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
                End If
            Next
            Return 0
            '
        Catch ex As Exception
            Return -9
            '
        End Try
        '
    End Function

    ''' <summary>
    ''' Expects sensorValue to hold at least SensorCmdCount entries. Each entry is formatted by
    ''' GasValueAtFormatSendPoint with that sensor's point and 8 as the last argument, and the
    ''' results are joined with commas into one data item.
    ''' </summary>
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "SA"
            Dim dataRW As String = "W"
            Dim dataItem As String
            Dim itemValue As String
            Dim strTemp As String
            Dim Recv As String
            Dim intResult As Integer

            Dim intRetry As Integer
            Dim intI As Integer
            Dim sensorValueAtTemp As String
            ' Handle DataItem
            dataItem = ""
            strTemp = ""
            For intJ As Integer = 0 To SensorCmdCount - 1
                itemValue = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(intJ), m_Point.Read.Point(intJ), 8)
                dataItem = dataItem & strTemp & itemValue
                strTemp = ","
            Next
            ' Send Command
            Recv = ""
            ' intRetry starts at 1 and is only checked after a mismatched echo, so the command
            ' goes out at most MaxRetry + 1 times. With MaxRetry 2, attempts 1, 2 and 3 are sent
            ' and the third mismatch returns -5. A failed exchange returns at once without
            ' retrying.
            intRetry = 1
            Do
                intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
                If intResult <> 0 Then
                    Return intResult            ' return error
                End If
                ' The write counts as accepted only when the reply, from offset 10, repeats the
                ' data item exactly. A reply too short for this Substring throws, and the method
                ' returns -9.
                If dataItem = Recv.Substring(10, dataItem.Length) Then '
                    Exit Do
                End If
                If intRetry > g_Setting.MaxRetry Then
                    Return -5
                End If
                intRetry += 1
            Loop
            ' After a verified write, the echo is parsed with the same layout as
            ' AutoCALDensityRead, so m_AutoCALDensity.Read mirrors what the device sent back,
            ' including any -121 marker.
            For intI = 1 To SensorCmdCount
                sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 9, 8).Trim
                If sensorValueAtTemp = "********" Then
                    m_AutoCALDensity.Read.SensorValue(intI - 1) = -121  ' No Capacity
                Else
                    m_AutoCALDensity.Read.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
                End If
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Exposes the values last parsed by LimitCalConsRead, with Under from data item 0 and Upper
    ''' from data item 1.
    ''' </summary>
    ReadOnly Property LimitCalCons() As BaseCommunication.StructureCommandResponse5
        Get
            Return m_LimitCalCons
        End Get
    End Property
    ''' <summary>
    ''' Uses the same two-pass layout as LimitSTELRead but with command S4. If the second exchange
    ''' fails, m_LimitCalCons.Under is already updated while Upper keeps its earlier values.
    ''' </summary>
    Function LimitCalConsRead() As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "S4"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim recv As String
            Dim intResult As Integer
            Dim sensorTemp As String
            ' Sensor Value
            dataItem = "0"
            recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitCalCons.Under.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            ' Setpoint Value
            dataItem = "1"
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, recv, 10, "02")
            If intResult <> 0 Then Return intResult
            For intI As Integer = 1 To SensorCmdCount
                sensorTemp = recv.Substring(12 + (intI - 1) * 9, 8).Trim
                m_LimitCalCons.Upper.SensorValue(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorTemp, m_Point.Read.Point(intI - 1))
            Next
            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Default indexed property, so an instance can be indexed directly. The read and write methods
    ''' fill indexes 0 to SensorCmdCount - 1.
    ''' </summary>
    Default ReadOnly Property CalGroup(ByVal Index As Integer) As Integer
        Get
            Return m_CalGroup(Index)
        End Get
    End Property
    Function CalGroupRead() As Integer
        Try
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            '
            For intI As Integer = 0 To SensorCmdCount - 1
                ' Groups are zeroed before the exchange, so a failed read, or one that throws
                ' partway through the parse, leaves zero for every sensor not yet parsed instead
                ' of stale values.
                m_CalGroup(intI) = 0
            Next
            ' 
            m_CommTimeOut = g_Setting.TimeOutA
            '
            cmdHead = "LQ"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To SensorCmdCount - 1
                ' Each group is a single character on a 2-character stride from offset 10, so
                ' sensor 1 is character 10 and sensor 4 is character 16. A non-numeric character
                ' makes CInt throw, and the method returns -9.
                m_CalGroup(intI) = CInt(Recv.Substring(10 + intI * 2, 1))
            Next
            '
            Return 0
            '
        Catch ex As Exception
            Return -9
            '
        End Try
        '
    End Function
    ''' <summary>
    ''' Joins the first SensorCmdCount entries of dat with commas and sends LQ with the same
    ''' echo-and-retry scheme as AutoCALDensityWrite. It then reloads m_CalGroup from the echo.
    ''' </summary>
    Function CalGroupWrite(ByVal dat() As Integer) As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "LQ"
            Dim dataRW As String = "W"
            Dim dataItem As String
            Dim strTemp As String
            Dim Recv As String
            Dim intResult As Integer
            '
            '
            dataItem = ""
            strTemp = ""
            For intI As Integer = 0 To SensorCmdCount - 1
                dataItem = dataItem & strTemp & dat(intI)
                strTemp = ","
            Next
            '
            Dim intRetry As Integer = 1
            Recv = ""
            Do
                intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
                If intResult <> 0 Then Return intResult
                If dataItem = Recv.Substring(10, dataItem.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then Return -5
                intRetry += 1
            Loop
            '
            For intI As Integer = 0 To SensorCmdCount - 1
                ' The parse takes one character per group two characters apart, which lines up
                ' with the comma-joined echo only when every value is a single digit.
                m_CalGroup(intI) = CInt(Recv.Substring(10 + intI * 2, 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try
        '
    End Function

    ''' <summary>
    ''' Unlike the per-sensor reads, this loop runs from 0 through SensorCmdCount inclusive. That
    ''' parses SensorCmdCount + 1 single-digit flags at offsets 10, 12, 14 and onward, so
    ''' m_ZeroSuppress.Data needs that many slots.
    ''' </summary>
    Public Overrides Function ZeroSuppressRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            ' SM
            cmdHead = "US"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To SensorCmdCount
                m_ZeroSuppress.Data(intI) = CInt(Recv.Substring(10 + intI * 2, 1))
            Next
            ' 
            Return 0
        Catch ex As Exception
            ' Only the two zero suppress methods log the exception message and stack trace to
            ' g_AppLog before returning -9.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try
    End Function

    ''' <summary>Set ZeroSuppress </summary>
    ''' <param name="sensorPlusOne">Set Array from Sensor1...</param>
    ''' <returns>Return 0 if successfully, other error code</returns>
    Public Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            'Set ZeroSuppress 
            Dim cmdHead As String = "US"
            Dim dataRW As String = "W"
            Dim dataItem As String
            Dim strTemp As String
            Dim Recv As String
            Dim resultString As String 'Recived Frame
            Dim intResult As Integer
            ' Item
            dataItem = ""
            resultString = ""
            strTemp = ""
            ' Takes SensorCmdCount + 1 entries from sensorPlusOne, so a shorter array throws and
            ' the method returns -9 before anything is sent.
            For intJ As Integer = 0 To SensorCmdCount
                dataItem = dataItem & strTemp & sensorPlusOne(intJ)
                strTemp = ","
            Next
            ' Send Cmd and Recv
            Recv = ""
            ' Follows the same verification as the other writes: at most MaxRetry + 1 sends, with
            ' -5 if the echo from offset 10 never matches the data item.
            Dim intRetry As Integer = 1
            Do
                intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
                If intResult <> 0 Then Return intResult
                If dataItem = Recv.Substring(10, dataItem.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then Return -5
                intRetry += 1
            Loop
            ' Receive
            For intJ As Integer = 0 To SensorCmdCount
                ' Reloads all SensorCmdCount + 1 flags from the verified echo, one digit every two
                ' characters.
                m_ZeroSuppress.Data(intJ) = CInt(Recv.Substring(10 + intJ * 2, 1))
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try
    End Function

    ''' <summary>
    ''' Reads the UZ reply into m_ZeroFollower.Read.Sensor using the inclusive 0-to-SensorCmdCount
    ''' bounds of the zero suppress methods, so the array needs SensorCmdCount + 1 slots.
    ''' </summary>
    Public Overrides Function ZeroFollowerRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            ' 
            cmdHead = "UZ"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To SensorCmdCount
                m_ZeroFollower.Read.Sensor(intI) = CInt(Recv.Substring(10 + intI * 2, 1))
            Next
            Return 0

        Catch ex As Exception
            ' Unlike the zero suppress methods, the exception is not logged here.
            Return -9

        End Try

    End Function
    ''' <summary>Set ZeroFollower </summary>
    ''' <param name="sensorPlusOne">Set Array from Sensor1...</param>
    ''' <returns>Return 0 if successfully, other error code</returns>
    Public Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            'Set ZeroFollower
            Dim cmdHead As String = "UZ"
            Dim dataRW As String = "W"
            Dim dataItem As String = ""
            Dim Recv As String = ""
            Dim frameReceive As String = ""
            Dim strTemp As String = ""
            Dim intResult As Integer
            ' Item
            For intJ As Integer = 0 To SensorCmdCount
                ' Builds a comma-joined item from SensorCmdCount + 1 entries of sensorPlusOne, in
                ' the same way as ZeroSuppressWrite.
                dataItem = dataItem & strTemp & sensorPlusOne(intJ)
                strTemp = ","
            Next
            ' Sent once, with no echo comparison and no retry, so any exchange that returns 0 is
            ' accepted and its reply is parsed as it stands.
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            ' Receive
            For intJ As Integer = 0 To SensorCmdCount
                m_ZeroFollower.Read.Sensor(intJ) = CInt(Recv.Substring(10 + intJ * 2, 1))
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try
    End Function

    ''' <summary>
    ''' Each sensor has a 31-character record starting at offset 10. It holds a 12-character
    ''' timestamp, a separator, an 8-character before value, a separator, an 8-character after value
    ''' and a trailing separator. For sensor 2 the date is characters 41-52, before is 54-61 and
    ''' after is 63-70.
    ''' </summary>
    Public Overrides Function LastCalibrationRead() As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "SO"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            Dim sensorValueAtTemp As String
            '
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 1 To SensorCmdCount '
                'ZeroSenSor  Befor  Afer
                'YYMMDDhhmmss 12345678 12345678
                sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31, 12)
                ' The 12-character slice is turned into a date by yyMMddHHmmss2DateTime. Any
                ' exception there ends the read as -9, with earlier sensors already updated.
                m_LastCalibration.Read.CalDate(intI - 1) = yyMMddHHmmss2DateTime(sensorValueAtTemp)
                sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31 + 13, 8)
                ' Before and after values are converted with the sensor's point. The results in
                ' m_LastCalibration.Read are also the fallback source for LastBumpRead.
                m_LastCalibration.Read.Before(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
                sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31 + 13 + 9, 8)
                m_LastCalibration.Read.After(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
            Next
            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

#Region "SDMSNO"
    ''' <summary>
    ''' Exposes one of the two 20-character fields filled by SDMSnoRead. Only indexes 0 and 1 are
    ''' set.
    ''' </summary>
    ReadOnly Property SDMSno(ByVal Index As Integer) As String
        Get
            Return m_SDMSno(Index)
        End Get
    End Property

    Function SDMSnoRead() As Integer
        Try
            '
            For intI As Integer = 0 To 1
                ' Both entries are reset to Nothing first, so after a failed read the property
                ' returns Nothing rather than stale text.
                m_SDMSno(intI) = Nothing
            Next
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            '
            cmdHead = "H1"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To 1
                ' The reply holds two 20-character fields separated by one character, at offsets
                ' 10-29 and 31-50. The text is kept untrimmed.
                m_SDMSno(intI) = Recv.Substring(10 + intI * 21, 20)          '20 Bytes 
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region

#Region "Bump: Last Bump Start Time and PPM"
    ''' <summary>
    ''' Any nonzero send result is treated as having no bump record. The method copies each sensor's
    ''' date, before and after from m_LastCalibration.Read and still returns 0, so
    ''' LastCalibrationRead must have run earlier for the copied values to be current.
    ''' </summary>
    Public Overrides Function LastBumpRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "BO"
            Dim dataRW As String = "R"
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            Dim sensorValueAtTemp As String
            '
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then
                ' No bump record, so copy from calibration
                ' ZeroSenSor  Befor  Afer
                ' YYMMDDhhmmss 12345678 12345678
                For intI As Integer = 1 To SensorCmdCount '
                    m_LastBump.Read.CalDate(intI - 1) = m_LastCalibration.Read.CalDate(intI - 1)
                    m_LastBump.Read.Before(intI - 1) = m_LastCalibration.Read.Before(intI - 1)
                    m_LastBump.Read.After(intI - 1) = m_LastCalibration.Read.After(intI - 1)
                Next
            Else
                ' ZeroSenSor  Befor  Afer
                ' YYMMDDhhmmss 12345678 12345678
                For intI As Integer = 1 To SensorCmdCount '
                    ' When the exchange succeeds, the reply uses the same 31-character-per-sensor
                    ' record as LastCalibrationRead: date at 10 + (n-1)*31, before 13 characters
                    ' later and after 9 characters after that.
                    sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31, 12)
                    m_LastBump.Read.CalDate(intI - 1) = yyMMddHHmmss2DateTime(sensorValueAtTemp)
                    sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31 + 13, 8)
                    m_LastBump.Read.Before(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
                    sensorValueAtTemp = Recv.Substring(10 + (intI - 1) * 31 + 13 + 9, 8)
                    m_LastBump.Read.After(intI - 1) = g_ClsOther.CheckToGasValuePoint(True, sensorValueAtTemp, m_Point.Read.Point(intI - 1))
                Next
            End If
            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region

#Region "SDMSNO Bump "
    ''' <summary>
    ''' Exposes one of the two 20-character fields filled by SDMSnoBumpRead, at index 0 or 1.
    ''' </summary>
    ReadOnly Property SDMSnoBump(ByVal Index As Integer) As String
        Get
            Return m_SDMSnoBump(Index)
        End Get
    End Property

    Function SDMSnoBumpRead() As Integer
        Try
            '
            For intI As Integer = 0 To 1
                ' Unlike SDMSnoRead, the entries are pre-filled with 20 spaces instead of Nothing,
                ' so after a failed read the property returns blank text of the usual width.
                m_SDMSnoBump(intI) = Space(20)
            Next
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            '
            cmdHead = "H3"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To 1
                ' Uses the same two-field layout as SDMSnoRead, but the fields come from the H3
                ' reply at offsets 10 and 31.
                m_SDMSnoBump(intI) = Recv.Substring(10 + intI * 21, 20)          '20 Bytes 
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region

    ''' <summary>
    ''' Exposes a 6-character maintenance date string for one sensor, as last loaded by
    ''' MainteDateRead or MainteDateWrite.
    ''' </summary>
    ReadOnly Property MainteDate(ByVal Index As Integer) As String
        Get
            Return m_MainteDate(Index)
        End Get
    End Property

    Function MainteDateRead() As Integer
        Try
            '
            For intI As Integer = 0 To m_SensorCmdCount - 1
                m_MainteDate(intI) = Nothing
            Next
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String
            Dim dataRW As String
            Dim dataItem As String
            Dim Recv As String
            Dim intResult As Integer
            '
            cmdHead = "PS"
            dataRW = "R"
            dataItem = ""
            Recv = ""
            intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
            If intResult <> 0 Then Return intResult
            '
            For intI As Integer = 0 To m_SensorCmdCount - 1
                ' Each entry is a 6-character field on a 7-character stride from offset 10, so
                ' sensor 3 is characters 24-29.
                m_MainteDate(intI) = Recv.Substring(10 + intI * 7, 6)          '6 Bytes 
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Joins the first m_SensorCmdCount entries of dat with commas, verifies the PS echo under the
    ''' same retry limit as the other writes, and then reloads m_MainteDate from the echo.
    ''' </summary>
    Function MainteDateWrite(ByVal dat() As String) As Integer
        Try
            '
            m_CommTimeOut = g_Setting.TimeOutA
            '
            Dim cmdHead As String = "PS"
            Dim dataRW As String = "W"
            Dim dataItem As String
            Dim strTemp As String
            Dim Recv As String
            Dim intResult As Integer
            '
            '
            dataItem = ""
            strTemp = ""
            For intI As Integer = 0 To m_SensorCmdCount - 1
                dataItem = dataItem & strTemp & dat(intI)
                strTemp = ","
            Next
            '
            Dim intRetry As Integer = 1
            Recv = ""
            Do
                intResult = MakeCmdStrAndSendCmdStr(cmdHead, dataRW, dataItem, EOT, Recv, 10, "02")
                If intResult <> 0 Then Return intResult
                If dataItem = Recv.Substring(10, dataItem.Length) Then Exit Do
                If intRetry > g_Setting.MaxRetry Then Return -5
                intRetry += 1
            Loop
            '
            For intI As Integer = 0 To m_SensorCmdCount - 1
                ' This parse assumes every written entry is exactly 6 characters, so that the
                ' echoed fields stay 7 characters apart.
                m_MainteDate(intI) = Recv.Substring(10 + intI * 7, 6)          '6 Bytes 
            Next
            Return 0
        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region
End Class
