' Sends GX6100 sensor and alarm settings and reads them back over a command/reply exchange. Each
' method builds a two-letter command with mode "R" or "W" and an optional data string, and sends
' it through MakeCmdStrAndSendCmdStr. It then parses the reply payload from character offset 10
' into member fields, which read-only properties expose. Writes parse the device's echoed reply
' into the same fields as reads, so a property reflects what the device reported, not what was
' requested. AllGasIndexWrite fills m_Point, and AlarmRead uses m_Point to scale thresholds, so
' gas indexes must be loaded before alarms are read. A nonzero send result is passed back
' unchanged, and any parsing exception becomes ERR_RTN_EQUIPMENT_PARAMETER_ERROR.
Option Strict On
Imports DockingE2.General

Partial Public Class GX6100
    Inherits BaseDevice

#Region "Property And Variable"

    ' 一般計測情報

#Region "AllGas"

#End Region
#Region "HCmode"

#End Region
#Region "LelType"

#End Region
#Region "LifeTime Check"

#End Region
#Region "LifeTime Display"

#End Region
#Region "AlarmFunction"

#End Region
#Region "Alarm"

#End Region

#End Region

#Region "AllGas"

    ''' <summary>
    ''' ガス名設定
    ''' </summary>
    ''' <param name="dat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function AllGasIndexWrite(ByVal dat As String) As Integer
        ' Sends the gas table selection for every channel, then rebuilds the channel tables from
        ' the device's echoed reply. For each channel it looks up the echoed index in LIData and
        ' copies name, unit, full scale, digit and point into several parallel Read arrays that
        ' other code reads separately.
        Dim funcRtn As Integer
        Try
            ' Reallocating these arrays discards earlier contents, so an early return from the
            ' send leaves them empty-sized but cleared. GasName3 is written below without being
            ' reallocated here, so it must already hold at least SensorCmdCount elements.
            ReDim m_AllGasData.Read.GasName(0 To SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(0 To SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(0 To SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(0 To SensorCmdCount - 1)

            ' Every method in this file sets the shared timeout to TimeOutA before sending, so a
            ' value left by an earlier command never carries over.
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "GJ"
            Dim tmp As String = "W"
            Dim dat2 As String = dat

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            ' A nonzero result from the exchange is returned unchanged, and no channel data is
            ' parsed in that case.
            If err <> DEFAULT_RTN Then
                Return err
            End If

            Dim tmpIndex As Integer
            Dim tmp2 As String

            For i As Integer = 1 To SensorCmdCount
                ' Each channel occupies three characters of the reply starting at offset 10, and
                ' only the first two are read as a hex index. For channel 1 that is Substring(10,
                ' 2), and for channel 2 it is Substring(13, 2).
                tmp2 = reply.Substring(10 + ((i - 1) * 3), 2)

                ' The two characters are parsed as hexadecimal, so "0A" gives index 10. A non-hex
                ' pair throws and ends in the parameter-error return.
                tmpIndex = CInt("&H" & tmp2)
                ' m_TableNo keeps the raw index per channel, even for channels that are then
                ' marked unregistered below.
                m_TableNo(i - 1) = tmpIndex
                m_AllGasData.Read.GasName3(i - 1) = LIData(i - 1, tmpIndex).Name3
                m_AllGasData.Read.GasName(i - 1) = LIData(i - 1, tmpIndex).Name
                m_AllGasData.Read.FullScale(i - 1) = LIData(i - 1, tmpIndex).FullScale
                m_AllGasData.Read.Digit(i - 1) = LIData(i - 1, tmpIndex).Digit
                m_Point.Read.Point(i - 1) = LIData(i - 1, tmpIndex).Point
                m_AllGasData.Read.Unit(i - 1) = LIData(i - 1, tmpIndex).Unit

                ' Index 0 or a table name of ten asterisks marks the channel as unregistered. All
                ' per-channel values are then overwritten with "---", empty or default
                ' placeholders, and the combination entry is set to 0.
                If tmpIndex = 0 Or AllGasData.Read.GasName(i - 1) = "**********" Then
                    '未登録
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = DEFAULT_DATA_FLOAT
                    m_AllGasData.Read.Digit(i - 1) = DEFAULT_DATA_FLOAT
                    m_GasCombination.Read.Sensor(i - 1) = 0
                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = DEFAULT_DATA_FLOAT
                    m_digit.Read.Data(i - 1) = DEFAULT_DATA_FLOAT
                    ' The unregistered unit is the string "0". Registered channels instead store
                    ' the unit code that StrUnitCode returns for the trimmed unit text.
                    m_unit.Read.Data(i - 1) = CStr(0)
                    m_SensorType.Read.Type(i - 1) = DEFAULT_DATA
                Else
                    ' Registered channels store their 1-based channel number in the combination
                    ' array, so channel index 2 gets 3.
                    m_GasCombination.Read.Sensor(i - 1) = i
                    m_name.Read.Data(i - 1) = LIData(i - 1, tmpIndex).Name
                    m_FullScale.Read.Data(i - 1) = LIData(i - 1, tmpIndex).FullScale
                    m_digit.Read.Data(i - 1) = LIData(i - 1, tmpIndex).Digit
                    m_unit.Read.Data(i - 1) = CStr(g_ClsOther.StrUnitCode(LIData(i - 1, tmpIndex).Unit.Trim))

                    ' The sensor type depends only on channel position: the first channel gets
                    ' type 0, the second gets 1, and every later channel gets 6.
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

            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "HCmode"

    ''' <summary>
    ''' Holds the last HC mode value parsed from an LK reply by either HCmodeRead or HCmodeWrite.
    ''' </summary>
    Public ReadOnly Property HCmode() As StructureCommandResponse4
        Get
            Return m_HCmode
        End Get
    End Property

    ''' <summary>
    ''' HC Mode
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HCmodeRead() As Integer
        Try
            ' Reset to 0 first, so a failed exchange leaves 0 rather than a value from an earlier
            ' read.
            m_HCmode.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LK"
            Dim tmp As String = "R"
            Dim dat As String = ""

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' Only the single decimal digit at offset 10 is taken. A non-digit throws and ends in
            ' the parameter-error return.
            m_HCmode.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' HC Mode
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HCmodeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LK"
            Dim tmp As String = "W"
            ' The mode is sent as plain decimal text, and the echoed digit is stored back as the
            ' current value. The field is not reset first, so on failure it keeps its previous
            ' value.
            Dim dat2 As String = CStr(dat)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            m_HCmode.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "HcTable"

    ''' <summary>
    ''' HC Table選択定数確認 2011/12/02 Add
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property HcTableStr() As String
        Get
            ' Description text built from the LIData row 0 entry for the selected table number. It
            ' is refreshed by both ReadHcTableNo and WriteHcTableNo.
            Return m_HcTableStr
        End Get
    End Property

    Friend ReadOnly Property HcTableNo() As Integer
        Get
            Return m_HcTableNo
        End Get
    End Property

    ''' <summary>
    ''' HC Table選択定数読込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadHcTableNo() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LP"
            Dim tmp As String = "R"
            Dim dat As String = ""

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If
            ' The table number is two hex characters at offset 10, so "1A" gives 26, which is then
            ' used as the column into LIData row 0.
            m_HcTableNo = CInt("&H" & reply.Substring(10, 2))
            ' The name, unit, full scale and point of that table entry are combined into
            ' HcTableStr. An index outside LIData throws and ends in the logged parameter-error
            ' return.
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)

            Return DEFAULT_RTN
        Catch ex As Exception
            ' Unlike most methods in this file, the HC table methods log the exception message and
            ' stack trace before returning the error code.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' HC Table選択定数書込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function WriteHcTableNo(ByVal dat As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LP"
            Dim tmp As String = "W"
            ' The number is sent as two hex digits padded with a leading zero, so 5 becomes "05"
            ' and 26 becomes "1A". Only values up to 255 fit the two characters that are parsed
            ' back from the reply.
            Dim dat2 As String = Hex(dat).PadLeft(2, "0"c)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' Number and description are taken from the device's echo, not from the argument, so
            ' they reflect what the device accepted.
            m_HcTableNo = CInt("&H" & reply.Substring(10, 2))
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)

            Return DEFAULT_RTN
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "LelType"

    ''' <summary>
    ''' Holds the last LEL type digit parsed from an LJ reply.
    ''' </summary>
    Public ReadOnly Property LELType() As StructureCommandResponse4
        Get
            Return m_LELType
        End Get
    End Property

    ''' <summary>
    ''' LEL Type
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LELTypeRead() As Integer
        Try
            ' Cleared to 0 before the exchange, so any failure leaves 0 in the property.
            m_LELType.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LJ"
            Dim tmp As String = "R"
            Dim dat As String = ""

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' A single decimal digit at offset 10 is parsed into the property.
            m_LELType.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' LEL Type
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LELTypeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "LJ"
            Dim tmp As String = "W"
            ' The type is sent as decimal text, and the echoed digit replaces the stored value
            ' only when the exchange succeeds.
            Dim dat2 As String = CStr(dat)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            m_LELType.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "LifeTime Check"

    ''' <summary>
    ''' Holds the last value parsed from a PJ reply as one hexadecimal character, 0 to 15.
    ''' </summary>
    Public ReadOnly Property LifeTimeCheck() As StructureCommandResponse4
        Get
            Return m_LifeTimeCheck
        End Get
    End Property

    ''' <summary>
    ''' LifeTime Check
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LifeTimeCheckRead() As Integer
        Try
            m_LifeTimeCheck.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "PJ"
            Dim tmp As String = "R"
            Dim dat As String = ""

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' Read as one hex character, so "C" gives 12.
            m_LifeTimeCheck.Read = CInt("&H" & reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' LifeTime Check
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LifeTimeCheckWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "PJ"
            Dim tmp As String = "W"
            ' The value is sent in hex without padding, so 12 becomes "C". Only values 0 to 15
            ' round-trip, because a single reply character is parsed back.
            Dim dat2 As String = Hex(dat)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            m_LifeTimeCheck.Read = CInt("&H" & reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "LifeTime Display"

    ''' <summary>
    ''' Holds the seven-character string from the last PK reply, stored as text without conversion.
    ''' </summary>
    Public ReadOnly Property LifeTimeFlag() As StructureCommandResponse9
        Get
            Return m_LifeTimeFlag
        End Get
    End Property

    ''' <summary>
    ''' LifeTime Display
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LifeTimeFlagRead() As Integer
        Try
            ' Cleared to Nothing before the exchange, so a failed read leaves no string in the
            ' property.
            m_LifeTimeFlag.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "PK"
            Dim tmp As String = "R"
            Dim dat As String = ""

            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' Exactly seven characters from offset 10 are taken, so a shorter reply throws and
            ' returns the parameter error.
            m_LifeTimeFlag.Read = reply.Substring(10, 7)
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' LifeTime Display
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LifeTimeCheckWrite(ByVal dat As String) As Integer  '<===差異あり
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "PK"
            Dim tmp As String = "W"
            ' The string is passed through unchanged, so the caller must supply it already in the
            ' device's format.
            Dim dat2 As String = dat
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            m_LifeTimeFlag.Read = reply.Substring(10, 7)
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "ZeroFollower"

    ''' <summary>
    ''' 不感帯確認( UZ)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function ZeroFollowerRead() As Integer
        ' Reads one decimal digit per channel for SensorCmd7Count channels, starting at offset 10,
        ' into the zero follower array.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "UZ"
            Dim tmp As String = "R"
            Dim dat As String = ""
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            For i As Integer = 0 To SensorCmd7Count - 1
                ' Channel i is the single character at offset 10 + i, so channel 2 is
                ' Substring(12, 1).
                m_ZeroFollower.Read.Sensor(i) = CInt(reply.Substring(10 + i, 1))
            Next

            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' 不感帯設定・確認( UZ)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
        ' Sends one value per channel for the first SensorCmd7Count entries of the array. The
        ' array must hold at least that many elements, or indexing throws and the parameter error
        ' is returned.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'コマンド作成
            Dim cmd As String = "UZ"
            Dim tmp As String = "W"
            Dim dat As String = ""
            Dim reply As String = ""
            Dim errRtn As String = ""
            Dim s As String = ""
            For i As Integer = 0 To SensorCmd7Count - 1
                ' Values are joined with commas and no trailing separator, so {1, 0, 1} becomes
                ' "1,0,1".
                dat &= s & CStr(sensorPlusOne(i))
                s = ","
            Next

            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' The reply echoes the comma-separated values from offset 10 and is split on the commas.
            For i As Integer = 0 To SensorCmd7Count - 1
                ' The echoed segment has the same length as the sent text. Splitting it again
                ' yields one entry per channel, which is stored as the device's confirmed setting.
                m_ZeroFollower.Read.Sensor(i) = CInt(Split(reply.Substring(10, dat.Length), ",")(i))
            Next

            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR

        End Try

    End Function

#End Region
#Region "ZeroSuppress"

    ''' <summary>
    ''' 不検出機能確認( US)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function ZeroSuppressRead() As Integer
        ' Fills m_ZeroSuppress.Data with one decimal digit per channel. Parse failures are logged
        ' before the error code is returned.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "US"
            Dim tmp As String = "R"
            Dim dat As String = ""
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' One digit per channel from offset 10.
            For i As Integer = 0 To SensorCmd7Count - 1       '2or3
                m_ZeroSuppress.Data(i) = CInt(reply.Substring(10 + i, 1))
            Next

            Return DEFAULT_RTN
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' 不検出機能設定( US)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
        ' Sends the zero suppress settings and repeats the send until the device echoes the exact
        ' text. It then stores the first SensorCmd7Count echoed values.
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "US"
            Dim tmp As String = "W"
            Dim dat As String = ""
            Dim s As String = ""
            Dim reply As String = ""
            ' The bound is inclusive, so the array must hold at least SensorCmdCount + 1 elements.
            ' For example, SensorCmdCount 3 reads indexes 0 through 3.
            For i As Integer = 0 To SensorCmdCount
                dat &= s & CStr(sensorPlusOne(i))
                s = ","
            Next

            Dim err As Integer
            Dim retryCount As Integer

            reply = ""
            retryCount = 1
            ' The echo is compared with the sent text, and a match ends the loop. A mismatch
            ' retries until retryCount exceeds MaxRetry, so MaxRetry 2 allows three sends before
            ' returning -5.
            Do
                err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
                If err <> DEFAULT_RTN Then
                    ' A send error ends the retries at once and returns that error instead of -5.
                    Return err
                End If

                If dat = reply.Substring(10, dat.Length) Then Exit Do
                If retryCount > g_Setting.MaxRetry Then Return -5
                retryCount += 1
            Loop

            ' Reaching this point means the echo matched, so the values split here are the ones
            ' that were sent. Only the first SensorCmd7Count of them are stored.
            Dim echo() As String = Split(reply.Substring(10, dat.Length), ",")
            For i As Integer = 0 To SensorCmd7Count - 1       '2or3
                m_ZeroSuppress.Data(i) = CInt(echo(i))
            Next

            Return DEFAULT_RTN
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try

    End Function

#End Region
#Region "AlarmPattern"

    ''' <summary>
    ''' Alarm状態確認( AP)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function AlarmPatternRead() As Integer
        ' Reads the alarm pattern state, leaving 0 when the reply carries the ACK marker instead
        ' of a digit.
        Try
            m_AlarmPattern.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "AP"
            Dim tmp As String = "R"
            Dim dat As String = ""
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' When the first payload character equals AckNAckACK, the reset value 0 is kept. Any
            ' other character must be a decimal digit, or the parse throws.
            If reply.Substring(10, 1) <> AckNAckACK Then m_AlarmPattern.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' Alarm状態設定( AP)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer   'ON or OFF
        ' Sends the on/off value and repeats until it is echoed back, with the same retry rule and
        ' -5 result as the zero suppress write.
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "AP"
            Dim tmp As String = "W"
            ' The value is sent as decimal text. A multi-digit value would still be compared in
            ' full, but only its first echoed character is stored below.
            Dim dat As String = CStr(isOn)            'DEF
            Dim reply As String = ""
            Dim err As Integer
            Dim retryCount As Integer

            retryCount = 1
            Do
                err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
                If err <> DEFAULT_RTN Then
                    Return err
                End If

                If dat = reply.Substring(10, dat.Length) Then Exit Do
                If retryCount > g_Setting.MaxRetry Then Return -5
                retryCount += 1
            Loop

            m_AlarmPattern.Read = CInt(reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try

    End Function

#End Region
#Region "AlarmFunction"

    ''' <summary>
    ''' Holds the last value parsed from an AF reply as one hexadecimal character.
    ''' </summary>
    Public ReadOnly Property AlarmFunction() As StructureCommandResponse4
        Get
            Return m_AlarmFunction
        End Get
    End Property

    ''' <summary>
    ''' 動作確認
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AlarmFunctionRead() As Integer
        Try
            ' Cleared to 0 before the exchange, so a failed read shows 0.
            m_AlarmFunction.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "AF"
            Dim tmp As String = "R"
            Dim dat As String = ""
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' One hex character at offset 10 gives 0 to 15, so "F" gives 15.
            m_AlarmFunction.Read = CInt("&H" & reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

    ''' <summary>
    ''' Mode選択・定数書込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AlarmFunctionWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "AF"
            Dim tmp As String = "W"
            ' Sent in hex without padding, so only 0 to 15 match the single character read back.
            ' The stored value is the device's echo.
            Dim dat2 As String = Hex(dat)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat2, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            m_AlarmFunction.Read = CInt("&H" & reply.Substring(10, 1))
            Return DEFAULT_RTN
        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR
        End Try
    End Function

#End Region
#Region "Alarm"

    ''' <summary>
    ''' Indexer into the per-gas alarm records filled by AlarmRead. An index outside m_A7 throws.
    ''' </summary>
    Default Public ReadOnly Property cmdA7(ByVal Idx As Integer) As ResponseA7
        Get
            Return m_A7(Idx)
        End Get
    End Property

    ''' <summary>
    ''' Alarm確認(コマンド:A7)
    ''' 受領データに関してはStructure参照
    ''' </summary>
    ''' <param name="gas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AlarmRead(ByVal gas As Integer) As Integer

        ' Reads one gas channel's alarm thresholds from a comma-separated reply into the m_A7
        ' entry that the reply itself names. Values are scaled with that channel's decimal point,
        ' which AllGasIndexWrite sets.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'Send
            Dim cmd As String = "A7"
            Dim tmp As String = "R"
            ' The channel number is sent as two decimal digits, so channel 3 is sent as "03".
            Dim dat As String = CStr(gas).PadLeft(2, "0"c)
            Dim reply As String = ""
            'Receive
            Dim err = MakeCmdStrAndSendCmdStr(cmd, tmp, dat, EndCodeEOT, reply, 10, "02")
            If err <> DEFAULT_RTN Then
                Return err
            End If

            ' The last four characters are dropped before splitting, so trailing protocol
            ' characters do not end up inside the final field.
            reply = Mid(reply, 1, Len(reply) - 4)
            ' Field 2 selects the record, and fields 3 to 7 carry warning, alarm, high alarm, STEL
            ' and TWA in that order. Fewer fields throw and return the parameter error.
            Dim Temp = Split(reply, ",")

            ' The target record comes from the hex number in field 2, not from the gas argument.
            ' The point used for scaling still comes from m_Point at the gas argument.
            With m_A7(CByte("&H" & Temp(2)))

                ' Each threshold field starts with a one-character range marker followed by the
                ' numeric text, so "0123" gives RangeStr "0" and Data "123".
                .R.Warning.RangeStr = Mid(Temp(3), 1, 1)
                .R.Warning.Data = Mid(Temp(3), 2)
                ' The text is converted to a value by CheckToGasValuePoint using the channel's
                ' point setting. After an unregistered channel has been loaded, that point is 0.
                .R.Warning.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Warning.Data, m_Point.Read.Point(gas))

                .R.Alarm.RangeStr = Mid(Temp(4), 1, 1)
                .R.Alarm.Data = Mid(Temp(4), 2)
                .R.Alarm.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Alarm.Data, m_Point.Read.Point(gas))

                .R.AlarmH.RangeStr = Mid(Temp(5), 1, 1)
                .R.AlarmH.Data = Mid(Temp(5), 2)
                .R.AlarmH.Value = g_ClsOther.CheckToGasValuePoint(True, .R.AlarmH.Data, m_Point.Read.Point(gas))

                .R.Stel.RangeStr = Mid(Temp(6), 1, 1)
                .R.Stel.Data = Mid(Temp(6), 2)
                .R.Stel.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Stel.Data, m_Point.Read.Point(gas))

                .R.Twa.RangeStr = Mid(Temp(7), 1, 1)
                .R.Twa.Data = Mid(Temp(7), 2)
                .R.Twa.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Twa.Data, m_Point.Read.Point(gas))
            End With
            ' Success is reported only after all five thresholds are stored. An exception partway
            ' through can leave the record partly updated.
            Return DEFAULT_RTN


        Catch ex As Exception
            Return ERR_RTN_EQUIPMENT_PARAMETER_ERROR

        End Try

    End Function

#End Region

End Class
