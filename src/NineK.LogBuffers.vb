' Resets and fills the in-memory log buffers of this device class: the settings-change list, the
' per-gas history grid GasDataHist, the header record GasBase with its per-channel GasLists, and
' the merged event table GasEvents. The Clear routines put slots back to placeholder values
' (IGNORE_DATA, DEFAULT_DATE, empty strings), while setHeaderBuffer and setHistBuffer refill the
' same structures from the device's current readings. Each channel index is turned into a port
' with ch2port, and a port of -1 leaves that channel's entries at their placeholders. Both header
' routines zero mEventCount, which AddEvents treats as the end of its event list, so events added
' before a header reset are no longer searched or counted.
Option Strict Off
Option Explicit On
Imports DockingE2.Common.Declarations
Imports DockingE2.General
Partial Public Class NineK
    Inherits DockingE2.BaseDevice


#Region "構造体定義"

    '@@@@@ADD 052620@@@@@

    '@@@@@ADD END@@@@@
#End Region

    ''' <summary>
    ''' Empties the settings-change list: mSettingCnt goes to 0 and every element up to the array's
    ''' upper bound is reset, not only the first mSettingCnt entries.
    ''' </summary>
    Private Sub ClearSettingBuffer()
        mSettingCnt = 0
        For i As Integer = 0 To UBound(SettingDatas)
            SettingDatas(i).SeqNo = 0
            SettingDatas(i).ChangeDate = DEFAULT_DATE     '変更時の日付
            SettingDatas(i).Pno = CStr(0)              '変更パラメーター番号
            SettingDatas(i).SettingData = ""            '変更設定値
        Next
    End Sub
    ''' <summary>
    ''' Empties the history grid, whose first index is a channel row and second a collection column.
    ''' SeqNo -1 and Enabled False mark a slot as unused, and mCount 0 means no column holds data.
    ''' </summary>
    Private Sub ClearHistBuffer()
        Dim GasCnt As Integer

        mCount = 0
        ' The column loop stops one short of UBound(GasDataHist, 2), and the row loop covers rows
        ' 0 to 5 whatever the size of the first dimension.
        For GasCnt = 0 To UBound(GasDataHist, 2) - 1
            For j As Integer = 0 To 5
                GasDataHist(j, GasCnt).SeqNo = -1
                GasDataHist(j, GasCnt).After = IGNORE_DATA
                GasDataHist(j, GasCnt).Before = IGNORE_DATA
                ' BumpJudge is reset to 0 rather than IGNORE_DATA; within this code only
                ' setBumpBuffer writes a value into it.
                GasDataHist(j, GasCnt).BumpJudge = 0
                GasDataHist(j, GasCnt).Enabled = False
                GasDataHist(j, GasCnt).Warn = IGNORE_DATA
                GasDataHist(j, GasCnt).Alarm = IGNORE_DATA
                GasDataHist(j, GasCnt).AlarmH = IGNORE_DATA
                GasDataHist(j, GasCnt).Applied = IGNORE_DATA
                GasDataHist(j, GasCnt).AppliedZero = IGNORE_DATA
                GasDataHist(j, GasCnt).JudgeZero = IGNORE_DATA
                GasDataHist(j, GasCnt).BeforeZero = IGNORE_DATA
                GasDataHist(j, GasCnt).AfterZero = IGNORE_DATA
                GasDataHist(j, GasCnt).point = IGNORE_DATA
                GasDataHist(j, GasCnt).Digit = IGNORE_DATA
                GasDataHist(j, GasCnt).FullScale = IGNORE_DATA
                GasDataHist(j, GasCnt).GasName = ""
                GasDataHist(j, GasCnt).unit = ""
                GasDataHist(j, GasCnt).Ratio = IGNORE_DATA
                GasDataHist(j, GasCnt).LunchBreak = IGNORE_DATA
                GasDataHist(j, GasCnt).IR_Hi_Chg = IGNORE_DATA
                GasDataHist(j, GasCnt).IR_Hi_FullScale = IGNORE_DATA
                GasDataHist(j, GasCnt).IR_Hi_Point = IGNORE_DATA
                GasDataHist(j, GasCnt).IR_Hi_Unit = IGNORE_DATA
            Next
        Next
    End Sub

    ''' <summary>
    ''' Puts the header back to a blank state: LogNo 0, both dates DEFAULT_DATE, alarm settings 0,
    ''' and every GasLists entry to placeholders with Enabled False. The serial, station and user
    ''' fields are set through g_ClsOther.ChkNulls with a single space and lengths 20 and 16 rather
    ''' than left as empty strings.
    ''' </summary>
    Private Sub ClearHeaderBuffer()
        GasBase.LogNo = 0
        GasBase.Names = ""      '機種
        GasBase.Dates = DEFAULT_DATE      '開始日時
        GasBase.Last = DEFAULT_DATE     '終了日時
        GasBase.SerialNo = g_ClsOther.ChkNulls(" ", 20)     'シリアル番号
        GasBase.StationID = g_ClsOther.ChkNulls(" ", 16)  'ステーションID
        GasBase.UserID = g_ClsOther.ChkNulls(" ", 16)   'ユーザID
        GasBase.FolderID = ""
        GasBase.Interval = 0   'インターバル
        GasBase.Sampling = 0   'サンプリング
        GasBase.BarHole = False    'バーホール
        GasBase.Dcount = 0  '測定点数
        GasBase.LunchBreak = 0  '昼休み
        GasBase.LEL_lo = 0  'LEL 警報第1設定
        GasBase.LEL_hi = 0  'LEL 警報第2設定
        GasBase.ppm_lo = 0  'ppm 警報第1設定
        GasBase.ppm_hi = 0  'ppm 警報第2設定
        GasBase.vol_lo = 0  'vol% 警報第1設定
        GasBase.vol_hi = 0  'vol% 警報第2設定

        '----- UPDATE 2014/07/04 No,003 @@@@@ START @@@@@
        For i As Integer = 0 To GasLists.Length - 1
            GasLists(i).Names = ""        'ガス名
            GasLists(i).FullScale = IGNORE_DATA        'フルスケール
            GasLists(i).Upper_Limit = IGNORE_DATA   'レンジ上限
            GasLists(i).Digit = IGNORE_DATA        '小数点位置
            GasLists(i).Points = IGNORE_DATA               '単位
            GasLists(i).Units = ""   '単位
            GasLists(i).Avr = IGNORE_DATA        '平均値
            GasLists(i).Max = IGNORE_DATA        '最大値
            GasLists(i).Min = IGNORE_DATA       '最小値
            GasLists(i).MaxDate = DEFAULT_DATE    '最大値時刻
            GasLists(i).MinDate = DEFAULT_DATE   '最小値時刻
            GasLists(i).Enabled = False
            GasLists(i).Warning = IGNORE_DATA        '警報１設定
            GasLists(i).Alarm = IGNORE_DATA        '警報２設定
            GasLists(i).Stel = IGNORE_DATA  'STEL値
            GasLists(i).Twa = IGNORE_DATA  'TWA値

            ''@@@@@ 20150902 NINE-K追加分

            GasLists(i).Ratio = IGNORE_DATA
            ' ''@@@@@ 20150902 NINE-K追加分



            GasLists(i).IR_Hi_Chg = IGNORE_DATA
            GasLists(i).IR_Hi_FullScale = IGNORE_DATA
            GasLists(i).IR_Hi_Point = IGNORE_DATA
            GasLists(i).IR_Hi_Unit = ""

            '@@@@@ADD 052620@@@@@
            TimeCount(i) = 0
            '@@@@@ADD END@@@@@
        Next
        '----- UPDATE 2014/07/04 No,003 @@@@@ E N D @@@@@

        cntEvent = 0
        curDate = DEFAULT_DATE
        mUnitEventCount = 0
        mEventCount = 0
    End Sub

    ''' <summary>
    ''' Fills the header from live device readings for a new log: LogNo is -1 instead of the 0 set
    ''' by ClearHeaderBuffer, start and end are both Now, and the serial number and trend interval
    ''' are read from the device. AlarmH is written here but Ratio is not, so Ratio keeps whatever
    ''' value it already held.
    ''' </summary>
    Friend Overrides Sub setHeaderBuffer()
        GasBase.LogNo = -1
        GasBase.Names = ""      '機種
        GasBase.Dates = Now     '開始日時
        GasBase.Last = Now     '終了日時
        GasBase.SerialNo = SerialNumber.Read     'シリアル番号
        GasBase.StationID = Station  'ステーションID
        GasBase.UserID = User   'ユーザID
        GasBase.FolderID = ""
        GasBase.Interval = IntervalTrendCycle.Read   'インターバル
        GasBase.Sampling = 0   'サンプリング
        GasBase.BarHole = False    'バーホール
        GasBase.Dcount = 0  '測定点数
        GasBase.LunchBreak = 0    '昼休み
        GasBase.LEL_lo = 0  'LEL 警報第1設定
        GasBase.LEL_hi = 0  'LEL 警報第2設定
        GasBase.ppm_lo = 0  'ppm 警報第1設定
        GasBase.ppm_hi = 0  'ppm 警報第2設定
        GasBase.vol_lo = 0  'vol% 警報第1設定
        GasBase.vol_hi = 0  'vol% 警報第2設定
        For i As Integer = 0 To GasLists.Length - 1
            ' ch2port turns the list index into a device port; -1 means no sensor is mapped to
            ' this channel, so the entry gets placeholders and Enabled False. For example, if
            ' channel 2 maps to port 3, GasLists(2) takes its name, range and alarm levels from
            ' port 3.
            Dim port As Integer = ch2port(CShort(i))
            If port <> -1 Then
                GasLists(i).Names = Name.Read.Data(port)        'ガス名
                GasLists(i).FullScale = FullScale.Read.Data(port)        'フルスケール
                GasLists(i).Digit = Digit.Read.Data(port)        '小数点位置
                GasLists(i).Points = Point.Read.Point(port)               '単位
                GasLists(i).Units = g_ClsOther.CodeUnitStr(CInt(Unit.Read.Data(port)))  '単位
                GasLists(i).Warning = Me(port).R.Warning.Value        '警報１設定
                GasLists(i).Alarm = Me(port).R.Alarm.Value        '警報２設定
                GasLists(i).AlarmH = Me(port).R.AlarmH.Value 'OEL 警報第2設定
                GasLists(i).Stel = Me(port).R.Stel.Value  'STEL値
                GasLists(i).Twa = Me(port).R.Twa.Value  'TWA値
                GasLists(i).Enabled = True
            Else
                GasLists(i).Names = ""        'ガス名
                GasLists(i).FullScale = IGNORE_DATA        'フルスケール
                GasLists(i).Digit = IGNORE_DATA        '小数点位置
                GasLists(i).Points = IGNORE_DATA               '単位
                GasLists(i).Units = ""   '単位
                GasLists(i).Warning = IGNORE_DATA        '警報１設定
                GasLists(i).Alarm = IGNORE_DATA        '警報２設定
                GasLists(i).AlarmH = IGNORE_DATA        'OEL 警報第2設定
                GasLists(i).Stel = IGNORE_DATA  'STEL値
                GasLists(i).Twa = IGNORE_DATA  'TWA値
                GasLists(i).Enabled = False
            End If
            ' Statistics and their times are reset for enabled and disabled channels alike, so the
            ' new log starts with no average, maximum or minimum.
            GasLists(i).Avr = IGNORE_DATA        '平均値
            GasLists(i).Max = IGNORE_DATA        '最大値
            GasLists(i).Min = IGNORE_DATA       '最小値
            GasLists(i).MaxDate = DEFAULT_DATE    '最大値時刻
            GasLists(i).MinDate = DEFAULT_DATE   '最小値時刻

            GasLists(i).IR_Hi_Chg = IGNORE_DATA
            GasLists(i).IR_Hi_FullScale = IGNORE_DATA
            GasLists(i).IR_Hi_Point = IGNORE_DATA
            GasLists(i).IR_Hi_Unit = ""

            '@@@@@ADD 052620@@@@@
            TimeCount(i) = 0
            '@@@@@ADD END@@@@@
        Next

        cntEvent = 0
        curDate = DEFAULT_DATE
        mUnitEventCount = 0
        mEventCount = 0

    End Sub

    ''' <summary>
    ''' Records a bump-test result in column 0 of the history. The row is the port returned by
    ''' ch2port, whereas setHistBuffer writes rows by channel number, so both address the same row
    ''' only where ch2port returns the channel number itself. A gasNo with no port changes nothing.
    ''' </summary>
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
        Dim port As Integer = ch2port(gasNo)
        If port <> -1 Then
            GasDataHist(port, 0).After = after_result
            GasDataHist(port, 0).Before = before_concentration
            GasDataHist(port, 0).BumpJudge = judge
        End If
    End Sub

    ''' <summary>
    ''' Captures one history snapshot: the grid is cleared, the given time goes into mDates(0),
    ''' mCount becomes 1, and column 0 of each of the first m_SensorDataCount rows is filled from
    ''' the device. A channel without a port gets placeholders instead.
    ''' </summary>
    Friend Overrides Sub setHistBuffer(ByVal dates As Date)
        Dim GasCnt As Short
        Try
            '初期化
            ClearHistBuffer()

            '収集時刻
            mDates(0) = dates
            mCount = 1

            ' Rows at index 6 or above would not be reset by ClearHistBuffer, which stops at row
            ' 5.
            For GasCnt = 0 To m_SensorDataCount - 1
                Dim port As Integer = ch2port(GasCnt)
                If port <> -1 Then
                    GasDataHist(GasCnt, 0).GasName = Name.Read.Data(port)
                    GasDataHist(GasCnt, 0).FullScale = FullScale.Read.Data(port)
                    GasDataHist(GasCnt, 0).Ratio = IGNORE_DATA

                    '----- UPADATE 2014/06/25 アナログ を デジタル に変更 @@@@@ START @@@@@
                    GasDataHist(GasCnt, 0).Digit = Digit.Read.Data(port)
                    '----- UPADATE 2014/06/25 アナログ を デジタル に変更 @@@@@ E N D @@@@@

                    GasDataHist(GasCnt, 0).point = Point.Read.Point(port)
                    GasDataHist(GasCnt, 0).unit = g_ClsOther.CodeUnitStr(CInt(Unit.Read.Data(port)))
                    GasDataHist(GasCnt, 0).Warn = Me(port).R.Warning.Value
                    GasDataHist(GasCnt, 0).Alarm = Me(port).R.Alarm.Value
                    GasDataHist(GasCnt, 0).AlarmH = Me(port).R.AlarmH.Value
                    GasDataHist(GasCnt, 0).Applied = AutoCALDensity.Read.SensorValue(port)
                Else
                    GasDataHist(GasCnt, 0).GasName = ""
                    GasDataHist(GasCnt, 0).FullScale = IGNORE_DATA
                    GasDataHist(GasCnt, 0).Ratio = IGNORE_DATA
                    GasDataHist(GasCnt, 0).Digit = IGNORE_DATA
                    GasDataHist(GasCnt, 0).point = IGNORE_DATA
                    GasDataHist(GasCnt, 0).unit = ""
                    GasDataHist(GasCnt, 0).Warn = IGNORE_DATA
                    GasDataHist(GasCnt, 0).Alarm = IGNORE_DATA
                    GasDataHist(GasCnt, 0).AlarmH = IGNORE_DATA
                    GasDataHist(GasCnt, 0).Applied = IGNORE_DATA

                End If
                ' LunchBreak becomes 0 for every row processed, including channels with no port,
                ' while the IR_Hi fields stay at their placeholders.
                GasDataHist(GasCnt, 0).LunchBreak = 0
                GasDataHist(GasCnt, 0).IR_Hi_Chg = IGNORE_DATA
                GasDataHist(GasCnt, 0).IR_Hi_FullScale = IGNORE_DATA
                GasDataHist(GasCnt, 0).IR_Hi_Point = IGNORE_DATA
                GasDataHist(GasCnt, 0).IR_Hi_Unit = ""    '単位
            Next
        Catch ex As Exception
            ' The exception is logged and not rethrown. The history is cleared again, so mCount is
            ' 0 and no partly filled entry remains.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ClearHistBuffer()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one event to GasEvents, where a row holds one event slot for each of four gases sharing
    ''' the same time. It returns the row used: the first existing row with equal Dates whose slot
    ''' for this gas is still IGNORE_DATA, or else a new row at index mEventCount. For example, with
    ''' an empty table, gas 0 at 10:00 goes to row 0, gas 1 at 10:00 joins row 0, and a second gas 0
    ''' event at 10:00 opens row 1.
    ''' </summary>
    Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As Date, ByVal EventNo As Long, _
                               ByVal BaseDate As Date, ByVal CommonDat As String) As Integer
        Dim idx As Integer = -1
        Dim j As Integer

        ' Only GasNo 0 to 3 are searched; any other value skips the search, so a new row is
        ' appended and, because the second Select also ignores that value, the row gets no event
        ' number.
        Select Case GasNo
            Case 0
                For j = 0 To mEventCount - 1
                    If GasEvents(j).Dates = Dates Then
                        If GasEvents(j).Gas1Event = IGNORE_DATA Then
                            idx = j
                            Exit For
                        End If
                    End If
                Next j
            Case 1
                For j = 0 To mEventCount - 1
                    If GasEvents(j).Dates = Dates Then
                        If GasEvents(j).Gas2Event = IGNORE_DATA Then
                            idx = j
                            Exit For
                        End If
                    End If
                Next j
            Case 2
                For j = 0 To mEventCount - 1
                    If GasEvents(j).Dates = Dates Then
                        If GasEvents(j).Gas3Event = IGNORE_DATA Then
                            idx = j
                            Exit For
                        End If
                    End If
                Next j
            Case 3
                For j = 0 To mEventCount - 1
                    If GasEvents(j).Dates = Dates Then
                        If GasEvents(j).Gas4Event = IGNORE_DATA Then
                            idx = j
                            Exit For
                        End If
                    End If
                Next j
        End Select

        ' A new row starts with all four slots empty so that later events of other gases at the
        ' same time can join it. GasEvents must have room for index mEventCount, since nothing
        ' here checks the bound.
        If idx < 0 Then
            idx = mEventCount
            GasEvents(idx).Gas1Event = IGNORE_DATA
            GasEvents(idx).Gas2Event = IGNORE_DATA
            GasEvents(idx).Gas3Event = IGNORE_DATA
            GasEvents(idx).Gas4Event = IGNORE_DATA
            mEventCount += 1
        End If

        Select Case GasNo
            Case 0
                ' CInt raises an OverflowException if EventNo lies outside the Integer range.
                GasEvents(idx).Gas1Event = CInt(EventNo)
            Case 1
                GasEvents(idx).Gas2Event = CInt(EventNo)
            Case 2
                GasEvents(idx).Gas3Event = CInt(EventNo)
            Case 3
                GasEvents(idx).Gas4Event = CInt(EventNo)
        End Select
        ' Dates is unchanged for a found row, but BaseDate and CommonData are overwritten, so a
        ' row shared by several gases keeps the values of the last event added.
        GasEvents(idx).Dates = Dates
        GasEvents(idx).BaseDate = BaseDate
        GasEvents(idx).CommonData = CommonDat

        Return (idx)
    End Function

End Class
