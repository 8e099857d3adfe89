' Exchanges gas-table commands with the device and caches the parsed replies in the class's
' fields. Each command method sets the command timeout, builds a two-letter command with a
' response letter and a hex or raw data string, and sends it through MakeCmdStrAndSendCmdStr. On
' success it parses the reply from character 10 onward. GasTable fills the per-sensor, per-table
' LIData array, and AllGasIndexWrite then looks up each sensor's selected table number in it to
' get name, scale, digit, point and unit. The other methods read or write single settings or parse
' fixed-length comma lists into LSData, B4data and GLdata, and they turn exceptions into
' INVALID_VALUE.
Imports DockingE2.General

Partial Public Class Welretro
    Inherits BaseDevice

#Region "ガス選定"
    'ガス・表No.切り替え
    'LI ma0*100 R/W SG,T1
    'LI ma0*100 R/W 

#Region "Gas Table (internal)"
    'Gas Table
    ''' <summary>１からはじまる</summary>
    Public Function AllGasIndexWrite(ByVal dat As String) As Integer
        ' Sends the caller's selection string unchanged as a GJ write, then rebuilds every
        ' sensor's display data from the table numbers the device echoes back; LIData must already
        ' be filled by GasTable, because each echoed number is only a lookup key into it.
        Dim ret As Integer
        Try
            ' ReDim without Preserve discards earlier contents before anything is sent, so after a
            ' later failure these arrays keep their new size with only the slots filled so far.
            ReDim m_AllGasData.Read.GasName(Me.SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(Me.SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(Me.SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(Me.SensorCmdCount - 1)

            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim DataNo As Integer
            Dim Response As String

            CmdStr = "GJ"
            ResponseStr = "W"
            dataStr = dat
            retStr = ""

            ' A nonzero send result is returned unchanged, leaving the freshly resized arrays at
            ' their default values.
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            For i As Integer = 1 To Me.SensorCmdCount
                ' Each sensor's table number is two hex characters in a three-character stride
                ' starting at offset 10, so sensor 1 reads offsets 10-11 and sensor 3 reads 16-17;
                ' a reply of "0C" gives DataNo 12, and a reply too short for SensorCmdCount
                ' entries throws.
                Response = retStr.Substring(10 + ((i - 1) * 3), 2)
                DataNo = CInt("&H" & Response)

                ' m_TableNo keeps the raw number even when the slot is blanked below.
                m_TableNo(i - 1) = DataNo

                '検出ガス名設定
                m_AllGasData.Read.GasName3(i - 1) = Me.LIData(i - 1, DataNo).Name3
                ' These values are copied from LIData first and then overwritten in the blank
                ' branch, so for DataNo 0 the lookup still reads LIData(i - 1, 0), a slot GasTable
                ' never fills because it starts at table 1.
                m_AllGasData.Read.GasName(i - 1) = Me.LIData(i - 1, DataNo).Name
                m_AllGasData.Read.FullScale(i - 1) = Me.LIData(i - 1, DataNo).FullScale
                m_AllGasData.Read.Digit(i - 1) = Me.LIData(i - 1, DataNo).Digit
                m_Point.Read.Point(i - 1) = Me.LIData(i - 1, DataNo).Point
                m_AllGasData.Read.Unit(i - 1) = Me.LIData(i - 1, DataNo).Unit

                ' A slot is blanked when the device reports table 0 or the looked-up name is the
                ' ten-asterisk string ReadGasTable copies from the device; both cases get the same
                ' -101 and "---" values in every parallel array.
                If DataNo = 0 Or AllGasData.Read.GasName(i - 1) = "**********" Then
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = -101
                    m_AllGasData.Read.Digit(i - 1) = -101
                    m_GasCombination.Read.Sensor(i - 1) = 0
                    '--- 20141217 キャプション追加
                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = -101
                    m_digit.Read.Data(i - 1) = -101
                    m_unit.Read.Data(i - 1) = 0
                    m_SensorType.Read.Type(i - 1) = -100
                Else
                    ' Active sensors record their one-based position, so sensor 3 stores 3, while
                    ' blanked ones store 0.
                    m_GasCombination.Read.Sensor(i - 1) = i
                    '--- 20141217 キャプション追加 
                    m_name.Read.Data(i - 1) = Me.LIData(i - 1, DataNo).Name
                    m_FullScale.Read.Data(i - 1) = Me.LIData(i - 1, DataNo).FullScale
                    m_digit.Read.Data(i - 1) = Me.LIData(i - 1, DataNo).Digit
                    ' The trimmed unit text becomes a code through StrUnitCode for m_unit, while
                    ' m_AllGasData keeps the text itself.
                    m_unit.Read.Data(i - 1) = g_ClsOther.StrUnitCode(Me.LIData(i - 1, DataNo).Unit.Trim)
                    ' The type depends only on position: slot 0 gets 0, slot 1 gets 1 and every
                    ' later slot gets 6, whatever gas is selected.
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

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            ' Any exception, such as a short reply, a non-hex number or a DataNo outside LIData's
            ' bounds, returns INVALID_VALUE without being logged, unlike the other methods here.
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Reads one table entry with an LI read and stores it in LIData at the gas and index named in
    ''' the reply.
    ''' </summary>
    Friend Function ReadGasTable(ByVal Gas As Integer, ByVal Index As Integer) As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim dsp() As String
            Dim ret As Integer

            CmdStr = "LI"
            ResponseStr = "R"
            ' Both arguments go out as uppercase hex padded to two digits, so Gas 1 and Index 12
            ' become "01,0C".
            dataStr = Hex(Gas).PadLeft(2, "0") & "," & Hex(Index).PadLeft(2, "0")
            retStr = ""

            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            ' After the 10-character header the reply is comma-separated. Fields 0-1 echo gas and
            ' index, 2-3 are the short and full names, and 4-6 are scale, digit and unit. Fields
            ' 7-12 are the warn to auto-cal values, 13-18 the limit pairs and 19-20 the
            ' calibration limits, so the normal path needs at least 21 fields.
            dsp = Split(retStr.Substring(10), ",")

            ' Gas and Index are overwritten with the echoed values, so the reply decides which
            ' LIData slot is written.
            Gas = CInt("&H" & dsp(0))
            Index = CInt("&H" & dsp(1))

            '名前３文字
            Me.LIData(Gas, Index).Name3 = dsp(2)
            Me.LIData(Gas, Index).Name = Trim(dsp(3))

            ' The test uses the untrimmed name field, so only an exact ten-asterisk field takes
            ' this branch, which writes -101 to scale, digit, point, unit and limits and -121 to
            ' the six level fields.
            If dsp(3) = "**********" Then
                Me.LIData(Gas, Index).FullScale = -101
                Me.LIData(Gas, Index).Digit = -101
                Me.LIData(Gas, Index).Point = -101
                Me.LIData(Gas, Index).Unit = -101
                Me.LIData(Gas, Index).Warn = -121
                Me.LIData(Gas, Index).Alarm = -121
                Me.LIData(Gas, Index).AlarmH = -121
                Me.LIData(Gas, Index).Stel = -121
                Me.LIData(Gas, Index).Twa = -121
                Me.LIData(Gas, Index).AutoCal = -121
                Me.LIData(Gas, Index).AlarmLoLimit = -101
                Me.LIData(Gas, Index).AlarmHiLimit = -101
                Me.LIData(Gas, Index).StelLoLimit = -101
                Me.LIData(Gas, Index).StelHiLimit = -101
                Me.LIData(Gas, Index).TWALoLimit = -101
                Me.LIData(Gas, Index).TWAHiLimit = -101
                Me.LIData(Gas, Index).CalLoLimit = -101
                Me.LIData(Gas, Index).CalHiLimit = -101

            Else
                Me.LIData(Gas, Index).FullScale = CSngComma(dsp(4))
                Me.LIData(Gas, Index).Digit = CSngComma(dsp(5))
                ' Point is derived from the same digit text as Digit through CheckPointPos, not
                ' from a separate field.
                Me.LIData(Gas, Index).Point = g_ClsOther.CheckPointPos(dsp(5))

                Me.LIData(Gas, Index).Unit = Trim(dsp(6))

                ' A -101 from CheckToGasValue is remapped to -121 for each level field, matching
                ' the value the asterisk branch writes for levels.
                Me.LIData(Gas, Index).Warn = CheckToGasValue(dsp(7))
                If Me.LIData(Gas, Index).Warn = -101 Then
                    Me.LIData(Gas, Index).Warn = -121
                End If

                Me.LIData(Gas, Index).Alarm = CheckToGasValue(dsp(8))
                If Me.LIData(Gas, Index).Alarm = -101 Then
                    Me.LIData(Gas, Index).Alarm = -121
                End If

                Me.LIData(Gas, Index).AlarmH = CheckToGasValue(dsp(9))
                If Me.LIData(Gas, Index).AlarmH = -101 Then
                    Me.LIData(Gas, Index).AlarmH = -121
                End If

                Me.LIData(Gas, Index).Stel = CheckToGasValue(dsp(10))
                If Me.LIData(Gas, Index).Stel = -101 Then
                    Me.LIData(Gas, Index).Stel = -121
                End If

                Me.LIData(Gas, Index).Twa = CheckToGasValue(dsp(11))
                If Me.LIData(Gas, Index).Twa = -101 Then
                    Me.LIData(Gas, Index).Twa = -121
                End If

                Me.LIData(Gas, Index).AutoCal = CheckToGasValue(dsp(12))
                If Me.LIData(Gas, Index).AutoCal = -101 Then
                    Me.LIData(Gas, Index).AutoCal = -121
                End If

                ' Limit fields use a separate eight-asterisk marker and get -101 instead, so
                ' limits and levels carry different placeholder values.
                If dsp(13) = "********" Then
                    Me.LIData(Gas, Index).AlarmLoLimit = -101
                Else
                    Me.LIData(Gas, Index).AlarmLoLimit = CSngComma(dsp(13))
                End If

                If dsp(14) = "********" Then
                    Me.LIData(Gas, Index).AlarmHiLimit = -101
                Else
                    Me.LIData(Gas, Index).AlarmHiLimit = CSngComma(dsp(14))
                End If

                If dsp(15) = "********" Then
                    Me.LIData(Gas, Index).StelLoLimit = -101
                Else
                    Me.LIData(Gas, Index).StelLoLimit = CSngComma(dsp(15))
                End If

                If dsp(16) = "********" Then
                    Me.LIData(Gas, Index).StelHiLimit = -101
                Else
                    Me.LIData(Gas, Index).StelHiLimit = CSngComma(dsp(16))
                End If

                If dsp(17) = "********" Then
                    Me.LIData(Gas, Index).TWALoLimit = -101
                Else
                    Me.LIData(Gas, Index).TWALoLimit = CSngComma(dsp(17))
                End If

                If dsp(18) = "********" Then
                    Me.LIData(Gas, Index).TWAHiLimit = -101
                Else
                    Me.LIData(Gas, Index).TWAHiLimit = CSngComma(dsp(18))
                End If

                ' The calibration limits are converted with no asterisk check.
                Me.LIData(Gas, Index).CalLoLimit = CSngComma(dsp(19))
                Me.LIData(Gas, Index).CalHiLimit = CSngComma(dsp(20))
            End If

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            ' The message and stack trace are logged before INVALID_VALUE is returned; fields
            ' assigned before the failure keep their new values.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Loads LIData for every sensor, tables 1 to 29 each, and must run before AllGasIndexWrite so
    ''' its lookups find data; it returns 0 only when no read failed.
    ''' </summary>
    Friend Function GasTable() As Integer
        Dim ret As Integer
        Dim firstRet As Integer = 0
        Dim i, j As Integer

        For i = 0 To Me.SensorCount - 1
            For j = 1 To 29
                ret = ReadGasTable(i, j)
                ' Exit For leaves only the inner loop, so the next sensor is still read, and
                ' the code of the first failed read is returned.
                If ret <> 0 Then
                    If firstRet = 0 Then firstRet = ret
                    Exit For
                End If
            Next
        Next

        Return firstRet
    End Function
#End Region

#Region "H/Cテーブル選定"
    'H/Cﾃｰﾌﾞﾙ選定
    'LP I R/W SG,T1
    'LP I R/W SG,T1
    Friend ReadOnly Property HcTableNo() As Integer
        Get
            ' Returns the number cached by the last successful ReadHcTableNo or WriteHcTableNo
            ' without contacting the device.
            Return m_HcTableNo
        End Get
    End Property

    ''' <summary>
    ''' Reads the isobutane number for one table index with an LP command whose response letter is G
    ''' and stores it in LP_IsobutaneNO(Index).
    ''' </summary>
    Friend Function ReadIsobutaneNO(ByVal Index As Integer) As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LP"
            ResponseStr = "G"
            dataStr = Hex(Index).PadLeft(2, "0")
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            ' Only the single hex character at offset 13 is used, so the stored value is 0 to 15;
            ' "B" gives 11.
            LP_IsobutaneNO(Index) = CInt("&H" & retStr.Substring(13, 1))

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    Friend Function IsobutaneTable() As Integer
        Dim ret As Integer

        ' Every index from 1 to 29 is read even after a failure, and only the result for index 29
        ' is returned.
        For i As Integer = 1 To 29
            ret = ReadIsobutaneNO(i)
        Next

        Return ret
    End Function

    Friend Function ReadHcTableNo() As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LP"
            ResponseStr = "R"
            dataStr = ""
            ' An empty data string makes this a plain read; the two hex characters at reply offset
            ' 10 become the cached number, so "1F" caches 31.
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            'データ設定      
            m_HcTableNo = CInt("&H" & retStr.Substring(10, 2))
            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Writes the table number as two-digit hex, then caches the number the device returns at
    ''' offset 10 rather than dat, so HcTableNo shows the device's answer.
    ''' </summary>
    Friend Function WriteHcTableNo(ByVal dat As Integer) As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LP"
            ResponseStr = "W"
            ' Values of 256 or more produce three hex digits, because PadLeft only pads and never
            ' truncates.
            dataStr = Hex(dat).PadLeft(2, "0")
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            'データ設定      
            m_HcTableNo = CInt("&H" & retStr.Substring(10, 2))
            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function
#End Region

    '登録ガス選択
#Region "A-SC Table(登録ガス選択)"
    'A-SC Table
    '登録ガス選定
    'LS SG,T1
    'LS SG,T1
    Friend Function ReadSCGas() As Integer
        ' Reads the registered-gas settings with an LS read and parses the reply through
        ' setLSData.
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LS"
            ResponseStr = "R"
            dataStr = ""
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            setLSData(retStr)

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Sends dat unchanged as an LS write and parses the device's reply into LSData, so LSData
    ''' reflects what the device returned, not dat.
    ''' </summary>
    Friend Function WriteSCGas(ByVal dat As String) As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LS"
            ResponseStr = "W"
            dataStr = dat
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret
            setLSData(retStr)
            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Parses exactly 218 characters after the 10-character header, so a reply shorter than 228
    ''' characters throws; the caller's handler catches the exception, and LSData keeps any fields
    ''' already assigned.
    ''' </summary>
    Private Sub setLSData(ByVal retStr As String)
        Dim LsItems() As String
        LsItems = Split(retStr.Substring(10, 218), ",")

        Me.LSData.Name3 = LsItems(0)
        Me.LSData.Name = CStr(Trim(LsItems(1)))

        Me.LSData.FullScale = CSngComma(LsItems(2))
        Me.LSData.Digit = CSngComma(LsItems(3))
        ' Field 4 packs two characters: the second is the decimal point position and the first is
        ' the unit code mapped below, so "21" gives Point 1 and unit ppm.
        Me.LSData.Point = CInt(Mid(LsItems(4), 2, 1))


        ' A code outside 0 to 4 matches no case, so Unit keeps whatever it held before this call.
        Select Case Mid(LsItems(4), 1, 1)
            Case "0"
                Me.LSData.Unit = "vol%"
            Case "1"
                Me.LSData.Unit = "%LEL"
            Case "2"
                Me.LSData.Unit = "ppm"
            Case "3"
                Me.LSData.Unit = "ppb"
            Case "4"
                Me.LSData.Unit = "%"
        End Select

        ' Unlike ReadGasTable, every level and limit here goes through CheckToGasValue, and -101
        ' is remapped to -121, so none of these fields ends up holding -101.
        Me.LSData.Warn = CheckToGasValue(LsItems(5))
        If Me.LSData.Warn = -101 Then
            Me.LSData.Warn = -121
        End If

        Me.LSData.Alarm = CheckToGasValue(LsItems(6))
        If Me.LSData.Alarm = -101 Then
            Me.LSData.Alarm = -121
        End If

        Me.LSData.AlarmH = CheckToGasValue(LsItems(7))
        If Me.LSData.AlarmH = -101 Then
            Me.LSData.AlarmH = -121
        End If


        Me.LSData.Over = CheckToGasValue(LsItems(8))
        If Me.LSData.Over = -101 Then
            Me.LSData.Over = -121
        End If

        Me.LSData.MinusOver = CheckToGasValue(LsItems(9))
        If Me.LSData.MinusOver = -101 Then
            Me.LSData.MinusOver = -121
        End If

        Me.LSData.Stel = CheckToGasValue(LsItems(10))
        If Me.LSData.Stel = -101 Then
            Me.LSData.Stel = -121
        End If

        Me.LSData.Twa = CheckToGasValue(LsItems(11))
        If Me.LSData.Twa = -101 Then
            Me.LSData.Twa = -121
        End If

        Me.LSData.AlarmLoLimit = CheckToGasValue(LsItems(12))
        If Me.LSData.AlarmLoLimit = -101 Then
            Me.LSData.AlarmLoLimit = -121
        End If

        Me.LSData.AlarmHiLimit = CheckToGasValue(LsItems(13))
        If Me.LSData.AlarmHiLimit = -101 Then
            Me.LSData.AlarmHiLimit = -121
        End If

        Me.LSData.StelLoLimit = CheckToGasValue(LsItems(14))
        If Me.LSData.StelLoLimit = -101 Then
            Me.LSData.StelLoLimit = -121
        End If

        Me.LSData.StelHiLimit = CheckToGasValue(LsItems(15))
        If Me.LSData.StelHiLimit = -101 Then
            Me.LSData.StelHiLimit = -121
        End If

        Me.LSData.TWALoLimit = CheckToGasValue(LsItems(16))
        If Me.LSData.TWALoLimit = -101 Then
            Me.LSData.TWALoLimit = -121
        End If

        Me.LSData.TWAHiLimit = CheckToGasValue(LsItems(17))
        If Me.LSData.TWAHiLimit = -101 Then
            Me.LSData.TWAHiLimit = -121
        End If

        Me.LSData.AutoCal = CheckToGasValue(LsItems(18))
        If Me.LSData.AutoCal = -101 Then
            Me.LSData.AutoCal = -121
        End If

        Me.LSData.CalLoLimit = CheckToGasValue(LsItems(19))
        If Me.LSData.CalLoLimit = -101 Then
            Me.LSData.CalLoLimit = -121
        End If

        Me.LSData.CalHiLimit = CheckToGasValue(LsItems(20))
        If Me.LSData.CalHiLimit = -101 Then
            Me.LSData.CalHiLimit = -121
        End If

        ' Fields 21, 22, 23 and 26 are plain hex integers, so "0A" stores 10 and a non-hex field
        ' throws.
        LSData.AFEADC = CInt("&H" & LsItems(21))
        LSData.AFEOPB = CInt("&H" & LsItems(22))
        LSData.direction = CInt("&H" & LsItems(23))
        LSData.suppressMin = CheckToGasValue(LsItems(24))
        If Me.LSData.suppressMin = -101 Then
            Me.LSData.suppressMin = -121
        End If

        LSData.suppressMax = CheckToGasValue(LsItems(25))
        If Me.LSData.suppressMax = -101 Then
            Me.LSData.suppressMax = -121
        End If

        LSData.follower = CInt("&H" & LsItems(26))
        LSData.ExportConrol = CheckToGasValue(LsItems(27))
        If Me.LSData.ExportConrol = -101 Then
            Me.LSData.ExportConrol = -121
        End If

    End Sub

#End Region
#End Region

#Region "ゼロスパンガステーブル"

#Region "ゼロスパンガステーブル"
    'B4 SG,SG,T6
    'B4 SG,SG,T6
    '読込み
    Friend Function ReadB4Gas() As Integer
        ' Reads the zero/span table with a B4 read and hands the reply to setB4Data.
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "B4"
            ResponseStr = "R"
            dataStr = ""
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            setB4Data(retStr)

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    '書込み
    Friend Function WriteB4Gas(ByVal dat As String) As Integer
        ' Sends dat unchanged as a B4 write and refreshes B4data from the device's reply, not from
        ' dat.
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA
            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "B4"
            ResponseStr = "W"
            dataStr = dat
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret
            setB4Data(retStr)

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    'データセット
    Private Sub setB4Data(ByVal retStr As String)
        ' Takes 134 characters after the header and needs at least 15 comma-separated fields. Each
        ' becomes a Single through Hex2Single in fixed order: zero temperature and factors, span
        ' temperature and factors, zero limits, span limits, then the span fix value.
        Dim data() As String
        data = Split(retStr.Substring(10, 134), ",")

        B4data.ZeroTemparature = Hex2Single(data(0))
        B4data.ZeroFactor1 = Hex2Single(data(1))
        B4data.ZeroFactor2 = Hex2Single(data(2))

        B4data.SpanTemparature = Hex2Single(data(3))
        B4data.SpanFactor1 = Hex2Single(data(4))
        B4data.SpanFactor2 = Hex2Single(data(5))

        B4data.ZeroLower1 = Hex2Single(data(6))
        B4data.ZeroLower2 = Hex2Single(data(7))
        B4data.ZeroUpper1 = Hex2Single(data(8))
        B4data.ZeroUpper2 = Hex2Single(data(9))

        B4data.SpanLower1 = Hex2Single(data(10))
        B4data.SpanLower2 = Hex2Single(data(11))
        B4data.SpanUpper1 = Hex2Single(data(12))
        B4data.SpanUpper2 = Hex2Single(data(13))
        B4data.SpanFix = Hex2Single(data(14))
    End Sub

#End Region

#Region "補正データNo選定"
    'LL SG,S3
    'LL SG,S3
    Friend ReadOnly Property CurveNo() As Integer
        Get
            ' Returns the number cached by the last successful ReadCurveNo or WriteCurveNo;
            ' reading it sends nothing.
            Return m_CurveNo
        End Get
    End Property

    ''' <summary>
    ''' Reads the selected correction-curve number with an LL read and caches the two hex characters
    ''' at offset 10, so "03" stores 3.
    ''' </summary>
    Friend Function ReadCurveNo() As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LL"
            ResponseStr = "R"
            dataStr = ""
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            'データ設定      
            m_CurveNo = CInt("&H" & retStr.Substring(10, 2))
            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ''' <summary>
    ''' Writes No as two-digit hex and caches the number echoed at offset 10, so CurveNo afterwards
    ''' shows the device's value.
    ''' </summary>
    Friend Function WriteCurveNo(ByVal No As Integer) As Integer
        Try
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim ret As Integer

            CmdStr = "LL"
            ResponseStr = "W"
            dataStr = Hex(No).PadLeft(2, "0")
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            'データ設定      
            m_CurveNo = CInt("&H" & retStr.Substring(10, 2))
            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

    ' 補正データ
#Region "Curve Table(補正データ)"
    'Curve Table
    '補正ガスデータ
    'GL WA,SG,S1,WA,N4,SG,N4
    '単発
    'GL WA,SG,S1
    'データ１	現在選択されている各校正ガスの濃度データ（4点）
    'データ２	レスポンス（' '）
    'データ３	データの終了（ETX）
    'GL WA,SG,S1,WA,N4,SG,N4
    Friend Function ReadCurveData(ByVal Index As Integer) As Integer
        ' Requests one curve point, then files the reply into GLdata under the index character the
        ' device returns.
        Try  'GL:WA
            '参照するタイムアウト時間を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdStr, dataStr, ResponseStr, retStr As String
            Dim Idm As String
            Dim ret As Integer

            CmdStr = "GL"
            ResponseStr = "R"
            ' Chr sends a single character rather than hex text, so Index 65 goes out as "A".
            dataStr = Chr(Index)
            retStr = ""

            'コマンドを送信する
            ret = MakeCmdStrAndSendCmdStr(CmdStr, ResponseStr, dataStr, ControlChar.EOT, retStr, 10, "02")
            If ret <> 0 Then Return ret

            Idm = retStr.Substring(10, 1)
            ' The slot is the echoed character's distance from "@", so "A" maps to 1 and "C" to 3.
            GLdata(Asc(Idm) - Asc("@")).idx = Idm
            ' Concentration and output are each four hex characters, at offsets 12 and 17, so
            ' "01F4" stores 500.
            GLdata(Asc(Idm) - Asc("@")).concentration = CInt("&H" & retStr.Substring(12, 4))
            GLdata(Asc(Idm) - Asc("@")).output = CInt("&H" & retStr.Substring(17, 4))

            Return CommErrCode.NORMAL_END

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CommErrCode.INVALID_VALUE
        End Try
    End Function

#End Region
#End Region
#End Region

End Class
