' Clears and fills the in-memory buffers for one log record of a gas detector, then writes that
' record to the log database. setHeaderBuffer fills GasBase and the per-channel GasLists from
' device reads, and setHistBuffer fills column 0 of GasDataHist. In both, ch2port maps a channel
' to a port and -1 means the channel has no sensor. AddEvents gathers events into GasEvents,
' merging them by timestamp, and InsertInterval writes one Log_Head row plus one Interval_Event
' row per event. The value -101 and the date 1/1/1900 mark unset fields throughout, and
' mEventCount and mUnitEventCount are shared by these methods.
Option Strict Off
Option Explicit On

Imports DockingE2.General

Partial Public Class Welretro
    Inherits BaseDevice

#Region "履歴情報バッファの再設定メソッド"
    ''' <summary>
    ''' Empties the setting history by zeroing mSettingCnt and resetting every SettingDatas element,
    ''' since the loop runs through UBound inclusive, to zero numbers, an empty string and the
    ''' 1/1/1900 placeholder date.
    ''' </summary>
    Private Sub ClearSettingBuffer()
        Dim ch As Integer

        mSettingCnt = 0

        For ch = 0 To UBound(SettingDatas)
            SettingDatas(ch).SeqNo = 0
            SettingDatas(ch).ChangeDate = #1/1/1900#
            SettingDatas(ch).Pno = 0
            SettingDatas(ch).SettingData = ""
        Next ch

    End Sub

    ''' <summary>
    ''' Resets GasDataHist to the unset marker, except SeqNo, which becomes -1, and BumpJudge and
    ''' Enabled, which become 0 and False. The first index runs 0 to 5, and the second runs from 0
    ''' to one less than UBound of dimension 2. setHistBuffer calls this before writing column 0.
    ''' </summary>
    Private Sub ClearHistBuffer()
        Dim gNo, ps As Integer


        ' No measurement points remain after the clear; setHistBuffer sets this back to 1 once it
        ' has refilled column 0.
        mCount = 0
        For gNo = 0 To UBound(GasDataHist, 2) - 1
            For ps = 0 To 5
                GasDataHist(ps, gNo).SeqNo = -1
                GasDataHist(ps, gNo).After = -101
                GasDataHist(ps, gNo).Before = -101
                GasDataHist(ps, gNo).BumpJudge = 0
                GasDataHist(ps, gNo).Enabled = False
                GasDataHist(ps, gNo).Warn = -101
                GasDataHist(ps, gNo).Alarm = -101
                GasDataHist(ps, gNo).AlarmH = -101
                GasDataHist(ps, gNo).Applied = -101
                GasDataHist(ps, gNo).AppliedZero = -101
                GasDataHist(ps, gNo).JudgeZero = -101
                GasDataHist(ps, gNo).BeforeZero = -101
                GasDataHist(ps, gNo).AfterZero = -101
                GasDataHist(ps, gNo).point = -101
                GasDataHist(ps, gNo).Digit = -101
                GasDataHist(ps, gNo).FullScale = -101
                GasDataHist(ps, gNo).GasName = ""
                GasDataHist(ps, gNo).unit = ""
                GasDataHist(ps, gNo).Ratio = -101
                GasDataHist(ps, gNo).LunchBreak = -101
                GasDataHist(ps, gNo).IR_Hi_Chg = -101
                GasDataHist(ps, gNo).IR_Hi_FullScale = -101
                GasDataHist(ps, gNo).IR_Hi_Point = -101
                GasDataHist(ps, gNo).IR_Hi_Unit = -101
            Next ps
        Next gNo

    End Sub
#End Region

#Region "ヘッダー情報バッファの再設定メソッド"
    ''' <summary>
    ''' Puts the header and the per-channel gas list back to the unset state without reading the
    ''' device, and also zeroes the event counters and the TimeCount entry for each channel. Because
    ''' TimeCount is indexed by the same channel number, it must be at least as long as GasLists.
    ''' </summary>
    Private Sub ClearHeaderBuffer()
        Dim ch As Integer

        'ヘッダー情報
        GasBase.LogNo = 0
        GasBase.Names = ""
        GasBase.Dates = #1/1/1900#
        GasBase.Last = #1/1/1900#
        ' The padding widths of 20 and 16 match the widths InsertInterval uses when it writes
        ' SerialNo, StationID and UserID to Log_Head.
        GasBase.SerialNo = g_ClsOther.ChkNulls(" ", 20)
        GasBase.StationID = g_ClsOther.ChkNulls(" ", 16)
        GasBase.UserID = g_ClsOther.ChkNulls(" ", 16)
        GasBase.FolderID = ""
        GasBase.Interval = 0
        GasBase.Sampling = 0
        GasBase.BarHole = False
        GasBase.Dcount = 0
        GasBase.LunchBreak = 0
        GasBase.LEL_lo = 0
        GasBase.LEL_hi = 0
        GasBase.ppm_lo = 0
        GasBase.ppm_hi = 0
        GasBase.vol_lo = 0
        GasBase.vol_hi = 0

        'ヘッダー(ガス情報)
        For ch = 0 To GasLists.Length - 1

            With GasLists(ch)

                .Names = ""
                .FullScale = -101
                .Upper_Limit = -101
                .Digit = -101
                .Points = -101
                .Units = ""
                .Avr = -101
                .Max = -101
                .Min = -101
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#
                .Enabled = False
                .Warning = -101
                .Alarm = -101
                .Stel = -101
                .Twa = -101
                .Ratio = -101
                .IR_Hi_Chg = -101
                .IR_Hi_FullScale = -101
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""

            End With

            'インターバル
            TimeCount(ch) = 0
        Next ch

        ' 報知情報の件数
        cntEvent = 0

        curDate = #1/1/1900#      ' 現在の時刻の比較用

        mUnitEventCount = 0 '情報発生件数
        mEventCount = 0     'イベント発生件数

    End Sub
#End Region

#Region "ヘッダー情報バッファの設定メソッド"
    '@(s)-----------------------------------------------------------------------------------
    ' 関数名    : setHeaderBuffer
    ' 機能説明  : ヘッダー情報をバッファに設定する
    ' 返り値    : なし
    '
    ' 機能説明  : ヘッダー情報バッファのクリアとバッファへの設定を行なう
    '@(e)-----------------------------------------------------------------------------------
    Friend Overrides Sub setHeaderBuffer()
        ' Rebuilds the header from live device reads: the dates become Now and the serial number,
        ' station, user and trend interval are filled in. Each channel is then either filled from
        ' its port or set to unset values when ch2port returns -1. Statistics and IR fields always
        ' start unset here. Event counters and curDate are reset, so header and events start
        ' together for a new record.
        Dim ch As Integer
        Dim port As Integer

        'ヘッダー情報
        GasBase.LogNo = -1
        GasBase.Names = ""
        ' Start and last time begin equal; both take the same moment of building the header.
        GasBase.Dates = Now
        GasBase.Last = Now
        GasBase.SerialNo = SerialNumber.Read
        GasBase.StationID = Station
        GasBase.UserID = User
        GasBase.FolderID = ""
        GasBase.Interval = IntervalTrendCycle.Read
        GasBase.Sampling = 0
        GasBase.BarHole = False
        GasBase.Dcount = 0
        GasBase.LunchBreak = 0
        GasBase.LEL_lo = 0
        GasBase.LEL_hi = 0
        GasBase.ppm_lo = 0
        GasBase.ppm_hi = 0
        GasBase.vol_lo = 0
        GasBase.vol_hi = 0

        'ヘッダー(ガス情報)
        For ch = 0 To GasLists.Length - 1

            With GasLists(ch)

                ' ポート番号を求める
                port = ch2port(CShort(ch))

                ' ch2port returns -1 for a channel with no port, so that channel is written as
                ' disabled with unset values instead of reading the device.
                If port <> -1 Then

                    ' ヘッダー情報
                    .Names = Name.Read.Data(port)
                    .FullScale = FullScale.Read.Data(port)
                    .Digit = Digit.Read.Data(port)
                    .Points = Point.Read.Point(port)
                    ' The device reports the unit as a code, which CodeUnitStr turns into the text
                    ' stored in the header.
                    .Units = g_ClsOther.CodeUnitStr(CType(Unit.Read.Data(port), Integer))
                    .Warning = FirstAlarm.Read.SensorValue(port)
                    .Alarm = SecondAlarm.Read.SensorValue(port)
                    .Stel = STELAlarm.Read.SensorValue(port)
                    .Twa = TWAAlarm.Read.SensorValue(port)
                    .Enabled = True

                Else
                    .Names = ""
                    .FullScale = -101
                    .Digit = -101
                    .Points = -101
                    .Units = ""
                    .Warning = -101
                    .Alarm = -101
                    .Stel = -101
                    .Twa = -101
                    .Enabled = False
                End If

                ' NULL設定
                .Avr = -101           ' 平均値
                .Max = -101           ' 最大値
                .Min = -101           ' 最小値
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#
                .IR_Hi_Chg = -101
                .IR_Hi_FullScale = -101
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""
            End With

            'インターバル
            TimeCount(ch) = 0
        Next ch

        ' 報知情報の件数
        cntEvent = 0

        curDate = #1/1/1900#      ' 現在の時刻の比較用

        mUnitEventCount = 0 '情報発生件数
        mEventCount = 0     'イベント発生件数
    End Sub
#End Region

#Region "バンプテストの設定メソッド"
    '@(s)-----------------------------------------------------------------------------------
    ' 関数名    : setBumpBuffer
    ' 機能説明  : バンプテスト情報をバッファに設定する
    ' 返り値    : なし
    '
    ' 機能説明  : バンプテスト情報をバッファに設定する
    '@(e)-----------------------------------------------------------------------------------
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
        ' Writes bump-test results into column 0 for gasNo, but only when that channel has a port.
        ' Call it after setHistBuffer, because ClearHistBuffer resets After, Before and BumpJudge.
        ' judge is turned to an integer with CInt, which rounds half to even: 1.0 gives 1, 0.5
        ' gives 0 and 1.5 gives 2.
        Dim port As Integer

        ' ポート番号を取得
        port = ch2port(gasNo)

        If port <> -1 Then
            ' 校正後の値を設定する
            GasDataHist(gasNo, 0).After = after_result

            ' 校正前の濃度を設定する
            GasDataHist(gasNo, 0).Before = before_concentration

            ' 判定
            GasDataHist(gasNo, 0).BumpJudge = CInt(judge)
        End If
    End Sub

    '@(s)-----------------------------------------------------------------------------------
    ' 関数名    : setHistBuffer
    ' 機能説明  : 履歴情報をバッファに設定する
    ' 返り値    : なし
    '
    ' 機能説明  : 履歴情報バッファのクリアとバッファへの設定を行なう
    '@(e)-----------------------------------------------------------------------------------
    Friend Overrides Sub setHistBuffer(ByVal dates As Date)
        ' Refills the history buffer as one snapshot dated dates: it clears everything, stores the
        ' date in mDates(0), sets mCount to 1 and fills column 0 for each gas from 0 to
        ' m_SensorDataCount - 1. Any exception is logged and not rethrown, so the buffer can be
        ' left partly filled.
        Dim gNo As Short
        Dim port As Integer

        ' Errors from device reads stop the loop at the failing gas; gases already written keep
        ' their values.
        Try
            ' バッファの初期化
            ClearHistBuffer()

            ' 日付
            mDates(0) = dates

            ' 測定点数
            mCount = 1

            ' ガスの数の分だけループする
            For gNo = 0 To m_SensorDataCount - 1

                ' ポート番号を取得
                port = ch2port(gNo)

                ' ポート番号が存在する場合、
                If port <> -1 Then

                    ' ガス最小名称
                    GasDataHist(gNo, 0).GasName = Name.Read.Data(port)

                    ' フルスケール
                    GasDataHist(gNo, 0).FullScale = FullScale.Read.Data(port)

                    ' 希釈倍率
                    GasDataHist(gNo, 0).Ratio = -101

                    ' 小数点以下桁数
                    GasDataHist(gNo, 0).Digit = Digit.Read.Data(port)

                    ' 小数点の位置
                    GasDataHist(gNo, 0).point = Point.Read.Point(port)

                    ' 単位
                    GasDataHist(gNo, 0).unit = g_ClsOther.CodeUnitStr(CType(Unit.Read.Data(port), Integer))

                    ' 警報値
                    GasDataHist(gNo, 0).Warn = FirstAlarm.Read.SensorValue(port)
                    ' AlarmH holds the third alarm level, and Applied holds the auto-calibration
                    ' concentration read for the port.
                    GasDataHist(gNo, 0).Alarm = SecondAlarm.Read.SensorValue(port)
                    GasDataHist(gNo, 0).AlarmH = ThirdAlarm.Read.SensorValue(port)
                    GasDataHist(gNo, 0).Applied = AutoCALDensity.Read.SensorValue(port)

                Else

                    GasDataHist(gNo, 0).GasName = ""
                    GasDataHist(gNo, 0).FullScale = -101
                    GasDataHist(gNo, 0).Ratio = -101
                    GasDataHist(gNo, 0).Digit = -101
                    GasDataHist(gNo, 0).point = -101
                    GasDataHist(gNo, 0).unit = ""
                    GasDataHist(gNo, 0).Warn = -101
                    GasDataHist(gNo, 0).Alarm = -101
                    GasDataHist(gNo, 0).AlarmH = -101
                    GasDataHist(gNo, 0).Applied = -101

                End If

                ' These are written for every gas, with or without a port; LunchBreak becomes 0
                ' rather than the unset marker.
                GasDataHist(gNo, 0).LunchBreak = 0
                GasDataHist(gNo, 0).IR_Hi_Chg = -101
                GasDataHist(gNo, 0).IR_Hi_FullScale = -101
                GasDataHist(gNo, 0).IR_Hi_Point = -101
                GasDataHist(gNo, 0).IR_Hi_Unit = ""

            Next gNo

        Catch ex As Exception
            ' 例外が発生した時の処理

            ' ログ出力
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

    ' 報知
    '   GasNo           : ガス番号（0:Gas1,1:Gas2)
    '   Dates           : 日付
    '   EventNo         : イベント番号
    '   BaseDate        : データ上の日付
    '   CommonDat()  : 可変情報部
    Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As Date, ByVal EventNo As Long, _
                               ByVal BaseDate As Date, ByVal CommonDat As String) As Integer

        ' Records an event and returns its GasEvents index. For gas 0 it searches for a row with
        ' the same Dates whose Gas1Event is still -101; for gas 1 it checks Gas2Event instead. If
        ' no such row exists, it appends one with both slots at -101 and increments mEventCount.
        ' Example: a gas 0 event at 10:00 creates row 0, a gas 1 event at 10:00 fills row 0's
        ' Gas2Event, and a second gas 0 event at 10:00 appends row 1. Any other GasNo always
        ' appends a row with both slots left at -101.
        Dim i As Integer
        Dim ev As Integer = -1

        Select Case GasNo
            Case 0
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas1Event = -101 Then
                            ev = i
                            Exit For
                        End If
                    End If
                Next

            Case 1
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas2Event = -101 Then
                            ev = i
                            Exit For
                        End If
                    End If
                Next
        End Select

        If ev < 0 Then
            ' The new row is at index mEventCount, so the rows stay packed from 0 and
            ' InsertInterval can loop 0 to mEventCount - 1.
            ev = CType(mEventCount, Integer)
            GasEvents(ev).Gas1Event = -101
            GasEvents(ev).Gas2Event = -101
            mEventCount += 1
        End If

        Select Case GasNo
            Case 0
                ' EventNo is a Long; CInt throws an OverflowException if it is outside the Integer
                ' range.
                GasEvents(ev).Gas1Event = CInt(EventNo)
            Case 1
                GasEvents(ev).Gas2Event = CInt(EventNo)
        End Select

        ' On a merge the row's Dates is unchanged, but BaseDate and CommonData are replaced with
        ' this call's values.
        GasEvents(ev).Dates = Dates
        GasEvents(ev).BaseDate = BaseDate
        GasEvents(ev).CommonData = CommonDat

        Return ev
    End Function

#Region " インターバル情報を追加する "

    ''' <summary>
    ''' インターバル情報を追加する
    ''' </summary>
    ''' <param name="logOleDB">OleDb接続</param>
    ''' <remarks></remarks>
    Private Sub InsertInterval(ByVal logOleDB As OleDbCon)
        ' Writes the buffered record to the database. It skips everything when Sampling is 1
        ' without BarHole, and inserts only when CheckDuplicate returns a negative value and
        ' mError is False. It takes the next Log_Head SeqNo as MAX+1, inserts the header, and then
        ' inserts each event into Interval_Event with RelNo set to that header SeqNo. Last, it
        ' copies the user, station and serial into m_lastinterval when mError is False.
        Dim fsmt As Integer
        Dim fName As String
        Dim seqno, nextSeqNo As Long
        Dim sSQL As String
        Dim flag1 As Boolean
        Dim flag2 As Boolean
        Dim oBuf As Object
        Dim tSQL As String
        Dim i As Integer

        ' Exit Sub here also skips the m_lastinterval update at the end.
        If GasBase.Sampling = 1 And GasBase.BarHole = False Then
            Exit Sub
        End If

        If Not (CheckDuplicate(logOleDB, mdlCalibrationStation.HeaderTypeEnums.enumHeadInterval) >= 0 Or mError = True) Then

            '単位情報で記録されるイベントは除く
            mUnitEventCount = 0
            ' Counts events that are kept out of Dcount. A row counts when Gas1Event is -173,
            ' -174, -175 or -137, or Gas2Event is -137, and Gas2Event is not some other value
            ' below -101. Examples: Gas1Event -173 with Gas2Event -101 counts; Gas1Event -173 with
            ' Gas2Event -150 does not; Gas1Event -101 with Gas2Event -137 counts.
            For i = 0 To mEventCount - 1
                flag1 = False
                flag2 = False
                Select Case GasEvents(i).Gas1Event
                    Case -173, -174, -175, -137
                        flag1 = True
                End Select
                Select Case GasEvents(i).Gas2Event
                    Case -137
                        flag1 = True
                    Case Is < -101
                        flag2 = True
                End Select
                If flag1 = True And flag2 = False Then
                    mUnitEventCount += 1
                End If
            Next i

            'データ件数（仮）
            If GasBase.Names <> "" Then
                ' The trend file path is the main name of the data location plus "_Trend", then
                ' the trimmed serial, the folder ID after SwitchRL, and the record name followed
                ' by m_TrendSuffix.
                fName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) + "_Trend\" + ValideName(Trim(GasBase.SerialNo)) + "\" + g_ClsOther.SwitchRL(GasBase.FolderID) + "\" + ValideName(GasBase.Names) + m_TrendSuffix
                fsmt = FreeFile()
                FileOpen(fsmt, fName, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
                ' Treats the trend file as 32-byte records. Example: 3200 bytes with 5 events and
                ' 2 unit events gives 100 + 5 - 2 = 103. The division is floating-point, so 3216
                ' bytes gives 103.5, and CLng rounds that to 104.
                GasBase.Dcount = CLng(LOF(fsmt) / 32 + mEventCount - mUnitEventCount)
                FileClose(fsmt)
            Else
                GasBase.Dcount = mEventCount - mUnitEventCount
            End If

            '最大ＳＥＱＮＯ取得
            sSQL = "SELECT MAX(SEQNO)+1"
            ' MAX(SEQNO)+1 is DBNull on an empty table, so numbering starts at 1; otherwise it
            ' follows the highest existing number.
            sSQL = sSQL & " FROM Log_Head"
            oBuf = logOleDB.SelectSqlScalar(sSQL)
            If oBuf Is DBNull.Value Then
                nextSeqNo = 1
            Else
                nextSeqNo = CLng(oBuf)
            End If
            ' The column order must match the values appended below: 22 header columns, then 22
            ' columns for each gas. The list names three gas groups and the values loop emits
            ' SensorCount + 1 groups, so the two line up when SensorCount is 2.
            tSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            tSQL = tSQL + "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            tSQL = tSQL + "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"   ' 3段目警報追加
            tSQL = tSQL + "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit," & _
                          "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            tSQL = tSQL + "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"   ' 3段目警報追加
            tSQL = tSQL + "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            tSQL = tSQL + "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            tSQL = tSQL + "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"   ' 3段目警報追加
            tSQL = tSQL + "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit "

            tSQL = tSQL + ") Values ("
            tSQL = tSQL + CStr(nextSeqNo) & ","
            ' An empty name is stored as a single space, and single quotes are doubled so the text
            ' stays inside its SQL string literal.
            tSQL = tSQL + "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            ' Dates are written as #...# literals formatted with LocaleDateFormat.
            tSQL = tSQL + "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            tSQL = tSQL + "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            tSQL = tSQL + "'" + g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) + "',"
            tSQL = tSQL + "'" + g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) + "',"
            tSQL = tSQL + "'" + g_ClsOther.ChkNulls(GasBase.SerialNo, 20) + "',"
            ' Types is 1 when Sampling is 0 and 9 for any other sampling value.
            If GasBase.Sampling = 0 Then
                tSQL = tSQL + CStr(1) + ","
            Else
                tSQL = tSQL + CStr(9) + ","
            End If
            tSQL = tSQL + "'" + Replace(Model, "'", "''") + "',"
            tSQL = tSQL + "'" + Replace(RomNumber.Read, "'", "''") + "',"
            tSQL = tSQL + CStr(GasBase.Interval) + ","    'INTERVAL
            tSQL = tSQL + CStr(GasBase.Sampling) + ","    'SAMPLING
            tSQL = tSQL + "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"    'FOLDERID 
            tSQL = tSQL + CStr(GasBase.Dcount) + ","      'DCOUNT 
            tSQL = tSQL + CStr(GasBase.LunchBreak) + ","      'LUNCHBREAK 
            tSQL = tSQL + CStr(GasBase.LEL_lo) + ","
            tSQL = tSQL + CStr(GasBase.LEL_hi) + ","
            tSQL = tSQL + CStr(GasBase.ppm_lo) + ","
            tSQL = tSQL + CStr(GasBase.ppm_hi) + ","
            tSQL = tSQL + CStr(GasBase.vol_lo) + ","
            tSQL = tSQL + CStr(GasBase.vol_hi) + ","
            tSQL = tSQL + CStr(GasBase.A1H) + ","

            ' The upper bound SensorCount - 1 + 1 makes the loop produce SensorCount + 1 gas
            ' groups, from index 0 through SensorCount.
            For i = 0 To SensorCount - 1 + 1

                ' Names and units are quoted with doubled single quotes and an empty value becomes
                ' a space. FullScale, Digit and the alarm values are also wrapped in quotes, and
                ' Enabled is written as an unquoted True or False.
                tSQL = tSQL & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                tSQL = tSQL & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','" & GasLists(i).Upper_Limit & "','"
                tSQL = tSQL & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                tSQL = tSQL & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                tSQL = tSQL & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'"   ' 3段目警報追加
                tSQL = tSQL & GasLists(i).AlarmH & "',"                                                                                                           ' 3段目警報追加
                tSQL = tSQL & GasLists(i).IR_Hi_FullScale & "," & _
                              GasLists(i).IR_Hi_Chg & "," & _
                              GasLists(i).IR_Hi_Point & "," & _
                              "'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' Only the final group closes the statement with ");"; every other group is
                ' followed by a comma.
                tSQL = tSQL & IIf(i = SensorCount - 1 + 1, ");", ",")

            Next

            ' ＳＱＬ文を実行する
            logOleDB.ExecuteSql(tSQL)

            ' SEQNOを取得して　それを使用する
            '最大ＳＥＱＮＯ取得
            sSQL = "SELECT MAX(SEQNO)+1"
            ' Interval_Event numbering is separate from Log_Head: it starts at MAX+1 of its own
            ' table, or 1 when that table is empty.
            sSQL = sSQL & " FROM INTERVAL_EVENT"
            oBuf = logOleDB.SelectSqlScalar(sSQL)
            If oBuf Is DBNull.Value Then
                seqno = 1
            Else
                seqno = CLng(oBuf)
            End If

            ' Inserts every buffered event, including those left out of Dcount, one statement per
            ' row. SeqNo goes up by one per row and RelNo ties each row to the header just
            ' inserted.
            For i = 0 To mEventCount - 1
                tSQL = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                tSQL = tSQL + "Gas1Event,Gas2Event,COMMONDATA) Values ("
                tSQL = tSQL + CStr(seqno) + ","
                tSQL = tSQL + CStr(nextSeqNo) + ","
                tSQL = tSQL + "#" & Format(GasEvents(i).Dates, LocaleDateFormat) & "#,"
                tSQL = tSQL + "#" & Format(GasEvents(i).BaseDate, LocaleDateFormat) & "#,"
                tSQL = tSQL + CStr(GasEvents(i).Gas1Event) + ","
                tSQL = tSQL + CStr(GasEvents(i).Gas2Event) + ","
                tSQL = tSQL + "'" + Replace(GasEvents(i).CommonData, "'", "''") + "');"

                logOleDB.ExecuteSql(tSQL)

                seqno += 1
            Next

        End If

        ' This also runs when the duplicate check skipped the insert, as long as mError is False.
        If mError = False Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

#End Region
End Class
