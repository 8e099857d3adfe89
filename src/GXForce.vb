' Talks to a gas-detector device over a text command protocol and keeps local copies of what the
' device reports. GasTable fills the LIData gas-table cache with one LI read per sensor channel
' and table number. AllGasIndexWrite then sends the gas selection (GJ) and looks up each sensor's
' returned table number in that cache, which sets names, units, full scale and the decimal-point
' positions in m_Point. The alarm (A7), limit (B9, B8, B7, S4) and calibration-density (SA)
' methods scale values by m_Point, so AllGasIndexWrite has to run for a gas before them. Each
' exchange first sets the A-series timeout and goes through MakeCmdStrAndSendCmdStr. It returns
' the send's nonzero code on a failed exchange, and the try-wrapped methods return -9 when parsing
' throws.
Option Explicit On
Option Strict On

Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Two-dimensional cache indexed by (gas channel, table number) and filled by ReadGasTable at
    ''' the position the LI reply names. AllGasIndexWrite and the Hc table methods only look entries
    ''' up, so GasTable must run before them.
    ''' </summary>
    Friend LIData(,) As LIType                  '---READ/WRITE: 全ガス種類選択データ---
    ''' <summary>
    ''' Table number each sensor has selected, copied from the GJ reply with one element per sensor
    ''' from 0. Unused slots keep their raw number, including 0.
    ''' </summary>
    Protected m_TableNo() As Integer            '---READ: 全ガス種類選択用テーブル番号---

    ''' <summary>
    ''' Filled by ReadIsobutaneNO at the table index sent, which runs from 1 to 29, so the array
    ''' needs at least 30 elements.
    ''' </summary>
    Friend LP_IsobutaneNO() As Integer

    ''' <summary>
    ''' Rebuilt from LIData(0, m_HcTableNo) on every successful LP read or write, so it describes
    ''' the table number held next to it.
    ''' </summary>
    Protected m_HcTableStr As String            '---READ: イソブタン標準ガス値字列---
    ''' <summary>
    ''' Parsed as two hex digits from the LP reply, not copied from the value sent, so it reflects
    ''' what the device reports.
    ''' </summary>
    Protected m_HcTableNo As Integer            '---READ/WRITE: イソブタン標準ガステーブル番号---

    ''' <summary>
    ''' Alarm levels for each gas as echoed by the device. AlarmWrite stores the echo and not its
    ''' argument, so this holds what the device returned.
    ''' </summary>
    Private m_A7() As ResponseA7                    'WRITE/READ : ガス毎警報設定選択
    ''' <summary>
    ''' Each of the four limit structures keeps a lower and an upper value per gas in
    ''' Under.SensorValue and Upper.SensorValue. Each is filled by its own read method (B9, B8, B7
    ''' or S4), with values already scaled by m_Point.
    ''' </summary>
    Protected m_LimitAlarm As StructureCommandResponse5     'READ : 下警報－高濃度上限警報設定データ
    Protected m_LimitSTEL As StructureCommandResponse5      'READ : 下短時間暴露値－高濃度上限短時間暴露値設定データ    
    Protected m_LimitTWA As StructureCommandResponse5       'READ : 下時間加重平均値－高濃度上限時間加重平均値設定データ
    Protected m_LimitCalCons As StructureCommandResponse5   'READ : 下ガス濃度差チェック機能－高濃度上限ガス濃度差チェック機能設定データ

    '===================================================================
    '　 機能： 全ガス種類選択の設定を一括設定する
    '   入力:   dat     ガス種類選択データ列
    '   戻り：  正常終了の場合は０を、異常の場合は０以外を返す
    '===================================================================
    Public Function AllGasIndexWrite(ByVal dat As String) As Integer

        Dim Cmd As String               'GJｺﾏﾝﾄﾞ

        Dim rtn As Integer
        Dim OneByteStr As String = ""   '1byteの文字列バッファ

        Try

            '-----------------------------------
            'レスポンスデータ格納クラスのサイズを再設定
            ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)

            '-----------------------
            'GJｺﾏﾝﾄﾞ送信
            m_CommTimeOut = g_Setting.TimeOutA        ' DeviceのTimeOutはA系で設定する
            Cmd = "GJ"
            ' dat goes out unchanged as the GJ write payload. The reply lands in OneByteStr, and
            ' its data starts at character 10, the offset every parser in this class uses.
            rtn = MakeCmdStrAndSendCmdStr(Cmd, "W", dat, EOT, OneByteStr, 10, "02")
            If rtn <> 0 Then Return rtn

            '----------------------
            ' スニファ用にレスポンスデータを分解・格納
            Dim intCnt As Integer
            Dim intPos As Integer
            Dim strCode As String
            ' Each sensor's table number is two hex digits, and entries are three characters
            ' apart: sensor 1 reads characters 10-11 and sensor 3 reads 16-17. A code of "1A"
            ' becomes table 26, which then indexes LIData on that sensor's row.
            For intCnt = 1 To SensorCmdCount
                strCode = OneByteStr.Substring(10 + (intCnt - 1) * 3, 2) 'ｶｸｺｰﾄﾞ取得
                intPos = CInt("&H" & strCode)
                m_TableNo(intCnt - 1) = intPos

                'ｶｸ名は薬品略称（4文字）
                m_AllGasData.Read.GasName3(intCnt - 1) = LIData(intCnt - 1, intPos).Name3

                m_AllGasData.Read.GasName(intCnt - 1) = LIData(intCnt - 1, intPos).Name

                '----- スニファフォーカス画面用データセット処理 -----
                'フルスケール値
                m_AllGasData.Read.FullScale(intCnt - 1) = LIData(intCnt - 1, intPos).FullScale

                m_AllGasData.Read.Digit(intCnt - 1) = LIData(intCnt - 1, intPos).Digit
                ' AlarmRead, AlarmWrite, the limit reads and the SA methods later scale this
                ' sensor's values with the decimal-point position stored here.
                m_Point.Read.Point(intCnt - 1) = LIData(intCnt - 1, intPos).Point
                '単位
                m_AllGasData.Read.Unit(intCnt - 1) = LIData(intCnt - 1, intPos).Unit


                ' A slot is unused when its table number is 0 or its looked-up name is the
                ' asterisk marker that ReadGasTable stores for unused entries. Such slots get
                ' "---" names, an empty unit and -101 in numeric fields. Their point position
                ' becomes 0, so later scaling still has a value.
                If ((intPos = 0) Or AllGasData.Read.GasName(intCnt - 1) = "**********") Then                 'ｶｸ未使用の場合
                    m_Point.Read.Point(intCnt - 1) = 0
                    m_AllGasData.Read.GasName(intCnt - 1) = "---"
                    m_AllGasData.Read.GasName3(intCnt - 1) = "---"
                    m_AllGasData.Read.Unit(intCnt - 1) = ""
                    m_AllGasData.Read.FullScale(intCnt - 1) = -101

                    ' フォーカス用データセット処理-----------------------
                    m_AllGasData.Read.Digit(intCnt - 1) = -101
                    'ｶｰｿﾙ移動フラグ ｰ　着色不可にする
                    m_GasCombination.Read.Sensor(intCnt - 1) = 0
                    '------------------------------------------------------

                    ' For DockGas　All Data---------------
                    m_name.Read.Data(intCnt - 1) = "---"
                    m_FullScale.Read.Data(intCnt - 1) = -101
                    m_digit.Read.Data(intCnt - 1) = -101
                    m_unit.Read.Data(intCnt - 1) = CStr(0)
                    ' -100 as sensor type marks an unused slot; it differs from the -101 used for
                    ' the other numeric fields here.
                    m_SensorType.Read.Type(intCnt - 1) = -100

                Else
                    'フォーカスデータセット
                    m_GasCombination.Read.Sensor(intCnt - 1) = intCnt

                    '----------------------------------
                    'For Operation
                    'ガス名
                    m_name.Read.Data(intCnt - 1) = LIData(intCnt - 1, intPos).Name
                    'フルスケール値
                    m_FullScale.Read.Data(intCnt - 1) = LIData(intCnt - 1, intPos).FullScale
                    'digit 
                    m_digit.Read.Data(intCnt - 1) = LIData(intCnt - 1, intPos).Digit
                    'unit
                    m_unit.Read.Data(intCnt - 1) = CStr(g_ClsOther.StrUnitCode(LIData(intCnt - 1, intPos).Unit.Trim))

                    ' Sensor type depends only on slot position: slot 0 is HC, slot 1 is F1 and
                    ' every other slot is SX, whatever gas the table selects.
                    Select Case intCnt - 1
                        Case 0
                            m_SensorType.Read.Type(intCnt - 1) = CInt(ESensorType.HC) 'イソブタン
                        Case 1
                            m_SensorType.Read.Type(intCnt - 1) = CInt(ESensorType.F1) 'FREON11
                        Case Else
                            m_SensorType.Read.Type(intCnt - 1) = CInt(ESensorType.SX)
                    End Select
                    '----------------------------------

                End If

            Next intCnt

            ' Reaching here means every slot was filled. An exception, such as a reply too short
            ' for the last sensor's code or a table number outside LIData, returns -9 without
            ' logging, and earlier slots may already have been updated.
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： ガステーブル内容を読み込みバッファに格納する
    '   入力:   Gas     :ガスインデックス
    '           index   :テーブルインデックス
    '   戻り：  正常終了の場合は０を、異常の場合は０以外を返す
    '   備考: 
    '===================================================================
    Friend Function ReadGasTable(ByVal Gas As Integer, ByVal Index As Integer) As Integer
        Dim rarray() As String          '受信データを分解する場合用
        Dim Cmd As String               'LIｺﾏﾝﾄﾞ
        Dim data As String
        Dim rtn As Integer
        Dim OneByteStr As String = ""   '1byteの文字列バッファ

        Try

            'LIｺﾏﾝﾄﾞ送信
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用
            Cmd = "LI"
            ' Gas and table index are both sent as two upper-case hex digits: Gas 1 and Index 12
            ' give "01,0C".
            data = Hex(Gas).PadLeft(2, "0"c) & "," & Hex(Index).PadLeft(2, "0"c)
            rtn = MakeCmdStrAndSendCmdStr(Cmd, "R", data, EOT, OneByteStr, 10, "02")
            If rtn <> 0 Then Return rtn

            ' 応答文字列をカンマで分解
            rarray = Split(OneByteStr.Substring(10, 169), ",")

            ' The entry is stored at the gas and table numbers the device echoes, not at the ones
            ' requested.
            Gas = CInt("&H" & rarray(0))        'ｶｸ番号取得              
            Index = CInt("&H" & rarray(1))      'ﾃｰﾌﾞﾙ番号取得     
            LIData(Gas, Index).Name3 = rarray(2)
            LIData(Gas, Index).Name = Trim(rarray(3))

            ' A name field of ten asterisks marks an unused entry. Name3 and the trimmed name are
            ' still stored, the numeric fields get sentinels (-101 for scale and limits, -121 for
            ' alarm levels), and the remaining fields are ignored.
            If rarray(3) = "**********" Then     '未使用データを消す
                LIData(Gas, Index).FullScale = -101
                LIData(Gas, Index).Digit = -101
                LIData(Gas, Index).Point = -101
                LIData(Gas, Index).Unit = CStr(-101)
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
                LIData(Gas, Index).FullScale = CSngComma(rarray(4))
                LIData(Gas, Index).Digit = CSngComma(rarray(5))
                ' The decimal-point position comes from the same field as Digit.
                LIData(Gas, Index).Point = g_ClsOther.CheckPointPos(rarray(5))
                LIData(Gas, Index).Unit = Trim(rarray(6))
                ' An alarm level that CheckToGasValue returns as -101 becomes -121. Alarm fields
                ' therefore carry one invalid code whether the entry is unused or the value could
                ' not be read.
                LIData(Gas, Index).Warn = CheckToGasValue(rarray(7))
                If LIData(Gas, Index).Warn = -101 Then LIData(Gas, Index).Warn = -121
                LIData(Gas, Index).Alarm = CheckToGasValue(rarray(8))
                If LIData(Gas, Index).Alarm = -101 Then LIData(Gas, Index).Alarm = -121
                LIData(Gas, Index).AlarmH = CheckToGasValue(rarray(9))
                If LIData(Gas, Index).AlarmH = -101 Then LIData(Gas, Index).AlarmH = -121
                LIData(Gas, Index).Stel = CheckToGasValue(rarray(10))
                If LIData(Gas, Index).Stel = -101 Then LIData(Gas, Index).Stel = -121
                LIData(Gas, Index).Twa = CheckToGasValue(rarray(11))
                If LIData(Gas, Index).Twa = -101 Then LIData(Gas, Index).Twa = -121
                LIData(Gas, Index).AutoCal = CheckToGasValue(rarray(12))
                If LIData(Gas, Index).AutoCal = -101 Then LIData(Gas, Index).AutoCal = -121

                ' Limit fields use an eight-asterisk marker for "not set" and become -101. The
                ' calibration limits in fields 19 and 20 have no such check and are always
                ' converted.
                If rarray(13) = "********" Then LIData(Gas, Index).AlarmLoLimit = -101 Else LIData(Gas, Index).AlarmLoLimit = CSngComma(rarray(13))
                If rarray(14) = "********" Then LIData(Gas, Index).AlarmHiLimit = -101 Else LIData(Gas, Index).AlarmHiLimit = CSngComma(rarray(14))
                If rarray(15) = "********" Then LIData(Gas, Index).StelLoLimit = -101 Else LIData(Gas, Index).StelLoLimit = CSngComma(rarray(15))
                If rarray(16) = "********" Then LIData(Gas, Index).StelHiLimit = -101 Else LIData(Gas, Index).StelHiLimit = CSngComma(rarray(16))
                If rarray(17) = "********" Then LIData(Gas, Index).TWALoLimit = -101 Else LIData(Gas, Index).TWALoLimit = CSngComma(rarray(17))
                If rarray(18) = "********" Then LIData(Gas, Index).TWAHiLimit = -101 Else LIData(Gas, Index).TWAHiLimit = CSngComma(rarray(18))
                LIData(Gas, Index).CalLoLimit = CSngComma(rarray(19))
                LIData(Gas, Index).CalHiLimit = CSngComma(rarray(20))
            End If

            Return 0
        Catch ex As Exception
            ' This method logs the exception before returning -9; the A7, limit and SA methods
            ' return -9 without logging.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try

    End Function
    '=========================================================================
    '機能：全ガステーブルを読む
    '戻り：正常終了の場合は０を返す
    '備考：なし
    '=========================================================================
    Friend Function GasTable() As Integer
        Dim ch As Integer
        Dim rtn As Integer
        Dim i As Integer

        '---センサ情報要求（レスポンス受信まで）
        For ch = 0 To SensorCount - 1
            For i = 1 To 29
                rtn = ReadGasTable(ch, i)

                ' A failed read makes the LI error the provisional result and triggers a cradle
                ' connection check. If the check fails or reports "NOTUSED", the method stops and
                ' returns the LI error. Otherwise the loop continues and the entry keeps its
                ' earlier contents without a retry.
                If rtn <> 0 Then
                    GasTable = rtn
                    'エラーリトライ
                    rtn = Cradle.DeviceConnectionConfirmRead
                    If rtn <> 0 _
                        OrElse Cradle.DeviceConnectionConfirm.Read = "NOTUSED" Then Exit Function
                End If
            Next i

        Next ch

        ' The result is whatever rtn last held. That is the final ReadGasTable result, or the
        ' connection-check result when that last read failed and the check passed, in which case 0
        ' comes back.
        GasTable = rtn
    End Function

    '===================================================================
    '　 機能： イソブタン標準ガス値字列
    '===================================================================
    Friend ReadOnly Property HcTableStr() As String
        Get
            Return m_HcTableStr
        End Get
    End Property

    '===================================================================
    '　 機能： イソブタン標準ガステーブル番号
    '===================================================================
    Friend ReadOnly Property HcTableNo() As Integer
        Get
            ' Holds a value only after ReadHcTableNo or WriteHcTableNo has parsed a reply.
            Return m_HcTableNo
        End Get
    End Property

    '=========================================================================
    '機能：イソブタン番号を読む
    '戻り：正常終了の場合は０を返す
    '備考：なし
    '=========================================================================
    Friend Function ReadIsobutaneNO(ByVal Index As Integer) As Integer
        Dim Cmd As String = ""
        Dim Data As String = ""
        Dim ret As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用
            ' Uses LP in mode "G" with the table index as two hex digits. The same LP command
            ' serves ReadHcTableNo with "R" and WriteHcTableNo with "W".
            ret = MakeCmdStrAndSendCmdStr("LP", "G", Hex(Index).PadLeft(2, "0"c), EOT, Cmd, 10, "02")
            If ret <> 0 Then Return ret

            ' A single hex digit at character 13 is taken, so stored values range from 0 to 15;
            ' "B" gives 11.
            LP_IsobutaneNO(Index) = CInt("&H" & Cmd.Substring(13, 1))

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try

    End Function
    '=========================================================================
    '機能：全イソブタン番号を読む
    '戻り：正常終了の場合は０を返す
    '備考：なし
    '=========================================================================
    Friend Function IsobutaneTable() As Integer
        Dim i As Integer
        Dim rtn As Integer

        ' Calls ReadIsobutaneNO for 1 to 29 without stopping on errors and returns only the last
        ' call's result. An earlier failure is therefore not reported when index 29 succeeds.
        For i = 1 To 29
            rtn = ReadIsobutaneNO(i)
        Next i
        Return rtn
    End Function

    '===================================================================
    '　 機能： イソブタン標準ガステーブル番号を読み込む
    '   入力:  
    '   戻り：  正常終了の場合は０を、異常の場合は０以外を返す
    '   備考: 
    '===================================================================
    Friend Function ReadHcTableNo() As Integer
        Dim Cmd As String = ""
        Dim Data As String = ""
        Dim ret As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用
            ' The LP read sends no data. The two hex digits at character 10 of the reply are the
            ' selected table number.
            ret = MakeCmdStrAndSendCmdStr("LP", "R", "", EOT, Cmd, 10, "02")
            If ret <> 0 Then Return ret

            m_HcTableNo = CInt("&H" & Cmd.Substring(10, 2))
            ' The display string comes from channel 0's cached LI entry, so GasTable must have
            ' loaded it. A number outside LIData's bounds throws and returns -9 after m_HcTableNo
            ' has already changed.
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： イソブタン標準ガステーブル番号を送る
    '　 入力： dat  テーブル番号<1>～<3>
    '   戻り：  正常終了の場合は０を、異常の場合は０以外を返す
    '   備考: 
    '===================================================================
    Friend Function WriteHcTableNo(ByVal dat As Integer) As Integer
        Dim Cmd As String = ""
        Dim Data As String = ""
        Dim ret As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用
            ' dat is sent as two hex digits, so 3 gives "03". The stored number and string come
            ' from the reply, so whatever table the device reports back is what ends up cached.
            ret = MakeCmdStrAndSendCmdStr("LP", "W", Hex(dat).PadLeft(2, "0"c), EOT, Cmd, 10, "02")
            If ret <> 0 Then Return ret

            m_HcTableNo = CInt("&H" & Cmd.Substring(10, 2))
            m_HcTableStr = g_ClsOther.GasNameAndUnitStr(LIData(0, m_HcTableNo).Name, LIData(0, m_HcTableNo).Unit, LIData(0, m_HcTableNo).FullScale, LIData(0, m_HcTableNo).Point)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： A7ｺﾏﾝﾄﾞ
    '===================================================================
    Default Public ReadOnly Property cmdA7(ByVal Idx As Integer) As ResponseA7
        Get
            ' Default property, so indexing the object itself, as in device(2), returns the record
            ' for gas 2 from m_A7 as last read or written.
            Return m_A7(Idx)
        End Get
    End Property

    '=========================================================================
    '機能：ガス毎警報設定を読む
    '引数：gas    : ガスインデックス
    '戻り：正常終了の場合は０を返す
    '備考：
    '   == ガス毎警報設定 ==
    '   C->S   A7<CR-2b>
    '   S->C   A7,r,gas,warning,alarm,alarmh,stel,twa
    '   C->S   A7,w,gas,warning,alarm,alarmh,stel,twa
    '   S->C   A7,w,gas,warning,alarm,alarmh,stel,twa
    '=========================================================================
    Public Function AlarmRead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            ' The gas index is sent as two decimal digits, unlike the hex used by LI and LP: gas
            ' 12 gives "12", where LI would send "0C".
            Data = CStr(gas).PadLeft(2, "0"c)
            Rtn = MakeCmdStrAndSendCmdStr("A7", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            ' The last four characters of the reply are dropped before splitting so they do not
            ' end up in the final field. Levels start at field 3, after the command, mode and gas
            ' fields shown in the header.
            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            ' Each text value is converted with this gas's decimal-point position from m_Point, so
            ' AllGasIndexWrite must have set it for this gas.
            m_A7(gas).R.Warning = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_A7(gas).R.Alarm = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            m_A7(gas).R.AlarmH = g_ClsOther.CheckToGasValuePoint(True, rdata(5), m_Point.Read.Point(gas))
            m_A7(gas).R.Stel = g_ClsOther.CheckToGasValuePoint(True, rdata(6), m_Point.Read.Point(gas))
            m_A7(gas).R.Twa = g_ClsOther.CheckToGasValuePoint(True, rdata(7), m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function


    ''' <summary>
    ''' Sends all five alarm levels for one gas in one A7 write, then reloads m_A7 for that gas from
    ''' the device's echoed reply.
    ''' </summary>
    Public Function AlarmWrite(ByVal gas As Integer, ByVal dat As ResponseA7) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)
            ' Each level is formatted into an 8-character field using this gas's decimal-point
            ' position, and the fields are joined by commas after the gas index.
            Data &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat.R.Warning, m_Point.Read.Point(gas), 8)
            Data &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat.R.Alarm, m_Point.Read.Point(gas), 8)
            Data &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat.R.AlarmH, m_Point.Read.Point(gas), 8)
            Data &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat.R.Stel, m_Point.Read.Point(gas), 8)
            Data &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat.R.Twa, m_Point.Read.Point(gas), 8)

            Rtn = MakeCmdStrAndSendCmdStr("A7", "W", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            ' The stored values come from the reply and not from dat, so m_A7 shows what the
            ' device returned.
            m_A7(gas).R.Warning = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_A7(gas).R.Alarm = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            m_A7(gas).R.AlarmH = g_ClsOther.CheckToGasValuePoint(True, rdata(5), m_Point.Read.Point(gas))
            m_A7(gas).R.Stel = g_ClsOther.CheckToGasValuePoint(True, rdata(6), m_Point.Read.Point(gas))
            m_A7(gas).R.Twa = g_ClsOther.CheckToGasValuePoint(True, rdata(7), m_Point.Read.Point(gas))

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： SetslimAL-
    '===================================================================
    Public ReadOnly Property LimitAlarm() As StructureCommandResponse5
        Get
            Return m_LimitAlarm
        End Get
    End Property

    '=========================================================================
    '機能：Slim AL-の設定を読む
    '引数：gas        : ガスインデックス
    '戻り：正常終了の場合は０を返す， 0以外は通信エラーコード
    '備考：
    '   C->S:   B9<CR-2bh>
    '   S->C:   B9,r,ss,al,ah<CR+LF>
    '   C->S:   B9,w,ss,al,ah<CR+LF>
    '   S->C:   B9,w,ss,al,ah<CR+LF>
    '=========================================================================
    Public Function LimitAlarmRead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)
            Rtn = MakeCmdStrAndSendCmdStr("B9", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            ' Field 3 is the lower value and field 4 the upper one, both scaled by this gas's
            ' decimal-point position. LimitSTELRead, LimitTWARead and LimitCalConsRead follow the
            ' same layout with their own command.
            m_LimitAlarm.Under.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_LimitAlarm.Upper.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： SetslimSTEL-
    '===================================================================
    Public ReadOnly Property LimitSTEL() As StructureCommandResponse5
        Get
            Return m_LimitSTEL
        End Get
    End Property

    '=========================================================================
    '機能：Slim STEL-の設定を読む
    '引数：gas        : ガスインデックス
    '戻り：正常終了の場合は０を返す， 0以外は通信エラーコード
    '備考：
    '   C->S:   B8<CR-2b>
    '   S->C:   B8,r,ss,al,ah<CR+LF>
    '   C->S:   B8,w,ss,al,ah<CR+LF>
    '   S->C:   B8,w,ss,al,ah<CR+LF>
    '=========================================================================
    Public Function LimitSTELRead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)
            Rtn = MakeCmdStrAndSendCmdStr("B8", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            m_LimitSTEL.Under.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_LimitSTEL.Upper.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： SetslimTWA-
    '===================================================================
    Public ReadOnly Property LimitTWA() As StructureCommandResponse5
        Get
            Return m_LimitTWA
        End Get
    End Property

    '=========================================================================
    '機能：Slim TWA-の設定を読む
    '引数：gas        : ガスインデックス
    '戻り：正常終了の場合は０を返す， 0以外は通信エラーコード
    '備考：
    '   C->S:   B7<CR-2b>
    '   S->C:   B7,r,ss,al,ah<CR+LF>
    '   C->S:   B7,w,ss,al,ah<CR+LF>
    '   S->C:   B7,w,ss,al,ah<CR+LF>
    '=========================================================================
    Public Function LimitTWARead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)
            Rtn = MakeCmdStrAndSendCmdStr("B7", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            m_LimitTWA.Under.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_LimitTWA.Upper.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： 校正時のガス濃度値ＳＡ－
    '===================================================================
    Public Overrides Function AutoCALDensityRead() As Integer
        ' This parameterless override does no device exchange, and Nothing converts to 0 for
        ' Integer, so it reports success. The per-gas overload below does the work.
        Return Nothing
    End Function

    Public Overloads Function AutoCALDensityRead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim rdata() As String
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)
            Rtn = MakeCmdStrAndSendCmdStr("SA", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            rdata = Split(txt, ",")

            ' The SA reply carries one value at field 3, stored for this gas after scaling by its
            ' decimal-point position.
            m_AutoCALDensity.Read.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： 校正時のガス濃度値ＳＡ－
    '===================================================================
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
        ' This array override does nothing and returns 0; the per-gas overload below sends the
        ' value.
        Return Nothing
    End Function

    '*******************************************************************************
    '関数名 : int AutoCalDensity_Fs32Write(int Gas, float dat)
    '　 機能： 校正時のガス濃度値ＳＡ－変更
    '引数: int Gas : ガスインデックス
    '      float dat    : ゼロのガス濃度値
    '機能説明 : Fsフォーカス時のゼロのガス濃度値を送る
    '戻り値 : 0以外はエラー
    '
    '備考 :
    '*******************************************************************************
    Public Overloads Function AutoCALDensityWrite(ByVal gas As Integer, ByVal dat As Single) As Integer
        Dim rarray() As String              '受信データを分解する場合用
        Dim Cmd As String                   'SAｺﾏﾝﾄﾞ
        Dim data As String
        Dim rtn As Integer
        Dim OneByteStr As String            '1byteの文字列バッファ
        Dim sndbuf As String                '送信コマンド文字列
        Dim LoopCnt As Integer              'ループカウンタ

        Try

            '-----------------------
            'SA,wコマンド送信
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用
            Cmd = "SA"
            ' The payload is the gas as two decimal digits, a comma, and the value in an
            ' 8-character field formatted with this gas's decimal-point position.
            data = CStr(gas).PadLeft(2, "0"c) & "," & g_ClsOther.GasValueAtFormatSendPoint(True, dat, m_Point.Read.Point(gas), 8)
            sndbuf = ""
            OneByteStr = ""

            LoopCnt = 1
            ' Resends until the echo from character 10 matches the payload exactly. LoopCnt is
            ' tested after each mismatch, so at most MaxRetry + 1 sends happen: with MaxRetry 3
            ' the fourth mismatch returns -5. A failed exchange returns at once without retrying.
            Do
                rtn = MakeCmdStrAndSendCmdStr(Cmd, "W", data, EOT, OneByteStr, 10, "02")
                If rtn <> 0 Then Return rtn

                '返送されたコマンドと比較
                If data = OneByteStr.Substring(10, data.Length) Then Exit Do

                If LoopCnt > g_Setting.MaxRetry Then
                    Return -5      '規定リトライ数以上失敗のときリターン
                End If
                LoopCnt += 1
            Loop
            ' ----------------------
            ' スニファ用にレスポンスデータを分解・格納
            OneByteStr = Mid(OneByteStr, 1, Len(OneByteStr) - 4)
            'ｶｰｿﾙ位置のｶｸのデータに変換
            rarray = Split(OneByteStr, ",")
            m_AutoCALDensity.Read.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rarray(3), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '===================================================================
    '　 機能： ガス濃度差チェック機能設定データ
    '===================================================================
    Public ReadOnly Property LimitCalCons() As StructureCommandResponse5
        Get
            Return m_LimitCalCons
        End Get
    End Property

    '=========================================================================
    '機能：ガス濃度差チェック機能の設定を読む
    '引数：gas        : ガスインデックス
    '戻り：正常終了の場合は０を返す， 0以外は通信エラーコード
    '備考：
    '   C->S:   S4<CR-2bh>
    '   S->C:   S4,r,ss,al,ah<CR+LF>
    '   C->S:   S4,w,ss,al,ah<CR+LF>
    '   S->C:   S4,w,ss,al,ah<CR+LF>
    '=========================================================================
    Public Function LimitCalConsRead(ByVal gas As Integer) As Integer
        Dim Data As String = ""
        Dim Rtn As Integer
        Dim txt As String = ""

        Try
            m_CommTimeOut = g_Setting.TimeOutA        ' Deviceのcommand timerのタイムアウトはA系を使用

            Data = CStr(gas).PadLeft(2, "0"c)   ' S4読込み
            ' S4 takes the gas as two decimal digits like A7, B9, B8 and B7. Its two reply values
            ' are parsed the same way as LimitAlarmRead's.
            Rtn = MakeCmdStrAndSendCmdStr("S4", "R", Data, EOT, txt, 10, "02")
            If Rtn <> 0 Then Return Rtn

            txt = Mid(txt, 1, Len(txt) - 4)
            Dim rdata() As String = Split(txt, ",")

            m_LimitCalCons.Under.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(3), m_Point.Read.Point(gas))
            m_LimitCalCons.Upper.SensorValue(gas) = g_ClsOther.CheckToGasValuePoint(True, rdata(4), m_Point.Read.Point(gas))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

End Class
