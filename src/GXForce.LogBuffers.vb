' Builds and resets the device's in-memory log buffers: the header and per-gas list, the
' per-channel history snapshot, the setting-change list and the event table. ClearHeaderBuffer and
' setHeaderBuffer both zero the event counters that AddEvents relies on, so either must run before
' events are added. setHistBuffer clears the history and writes a single snapshot into column 0,
' which setBumpBuffer then fills with bump results. Channels that ch2port reports as -1 get
' placeholder values (-101 or empty strings) instead of device readings.
Option Strict Off
Option Explicit On 

Imports DockingE2.General
Imports VB = Microsoft.VisualBasic

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Reset to the placeholder date by both header methods and not otherwise read in this code.
    ''' </summary>
    Private curDate As DateTime
    Private mUnitEventCount As Long

    ''' <summary>
    ''' Setting-change records counted by mSettingCnt; ClearSettingBuffer needs the array already
    ''' allocated, because UBound fails on an unallocated array.
    ''' </summary>
    Private SettingDatas() As ChangeSettingType
    Private mSettingCnt As Long

    ''' <summary>
    ''' Sets the count to zero before blanking the entries, so readers that go by the count see no
    ''' records even though every slot still exists.
    ''' </summary>
    Private Sub ClearSettingBuffer()

        mSettingCnt = 0

        For i As Integer = 0 To UBound(SettingDatas)
            SettingDatas(i).SeqNo = 0
            ' This tick constant is the "no date" placeholder used for every date field in this
            ' class.
            SettingDatas(i).ChangeDate = New Date(599266080000000000)
            SettingDatas(i).Pno = 0
            SettingDatas(i).SettingData = String.Empty
        Next

    End Sub

    ''' <summary>
    ''' Fills the history grid with -101 and empty strings and sets mCount to zero, so a fresh
    ''' snapshot starts from known placeholder values.
    ''' </summary>
    Private Sub ClearHistBuffer()

        mCount = 0
        For j As Integer = 0 To UBound(GasDataHist, 2) - 1
            ' The fixed bound of 5 needs the first dimension of GasDataHist to have at least six
            ' rows.
            For i As Integer = 0 To 5
                With GasDataHist(i, j)
                    .SeqNo = -1
                    .After = -101
                    .Before = -101
                    .BumpJudge = 0
                    .Enabled = False
                    .Warn = -101
                    .Alarm = -101
                    .AlarmH = -101
                    .Applied = -101
                    .AppliedZero = -101
                    .JudgeZero = -101
                    .BeforeZero = -101
                    .AfterZero = -101
                    .point = -101
                    .Digit = -101
                    .FullScale = -101
                    .GasName = ""
                    .unit = ""
                    .Ratio = -101
                    .LunchBreak = -101
                    .IR_Hi_Chg = -101
                    .IR_Hi_FullScale = -101
                    .IR_Hi_Point = -101
                    .IR_Hi_Unit = -101
                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns the header, the gas list, the time counters and the event counters to their empty
    ''' state.
    ''' </summary>
    Private Sub ClearHeaderBuffer()

        With GasBase
            .LogNo = 0
            .Names = ""
            .Dates = New Date(599266080000000000)
            .Last = New Date(599266080000000000)
            ' ChkNulls is given widths 20 and 16, which keeps these three fields at a fixed length
            ' even when empty.
            .SerialNo = g_ClsOther.ChkNulls(" ", 20)
            .StationID = g_ClsOther.ChkNulls(" ", 16)
            .UserID = g_ClsOther.ChkNulls(" ", 16)
            .FolderID = ""
            .Interval = 0
            .Sampling = 0
            .BarHole = False
            .Dcount = 0
            .LunchBreak = 0
            .LEL_lo = 0
            .LEL_hi = 0
            .ppm_lo = 0
            .ppm_hi = 0
            .vol_lo = 0
            .vol_hi = 0
        End With

        ' TimeCount is indexed in step with GasLists, so it must be at least as long as GasLists.
        For i As Integer = 0 To GasLists.Length - 1
            With GasLists(i)
                .Names = ""
                .FullScale = -101
                .Upper_Limit = -101
                .Digit = -101
                .Points = -101
                .Units = ""
                .Avr = -101
                .Max = -101
                .Min = -101
                .MaxDate = New Date(599266080000000000)
                .MinDate = New Date(599266080000000000)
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
            TimeCount(i) = 0
        Next

        ' With mEventCount at zero, the next AddEvents call writes into row 0.
        cntEvent = 0
        curDate = New Date(599266080000000000)
        mUnitEventCount = 0
        mEventCount = 0

    End Sub

    ''' <summary>
    ''' Fills the header from live device readings; LogNo is -1 and both Dates and Last take the
    ''' current time.
    ''' </summary>
    Friend Overrides Sub setHeaderBuffer()

        With GasBase
            .LogNo = -1
            .Names = ""
            .Dates = Now
            .Last = Now
            .SerialNo = Me.SerialNumber.Read
            .StationID = Me.Station
            .UserID = Me.User
            .FolderID = ""
            .Interval = Me.IntervalTrendCycle.Read
            .Sampling = 0
            .BarHole = False
            .Dcount = 0
            .LunchBreak = 0
            .LEL_lo = 0
            .LEL_hi = 0
            .ppm_lo = 0
            .ppm_hi = 0
            .vol_lo = 0
            .vol_hi = 0
        End With

        For i As Integer = 0 To GasLists.Length - 1
            ' A result of -1 means the channel has no port; the else branch then stores
            ' placeholders.
            Dim no As Integer = ch2port(i)
            If no <> -1 Then
                With GasLists(i)
                    .Names = Me.Name.Read.Data(no)
                    .FullScale = Me.FullScale.Read.Data(no)
                    .Digit = Me.Digit.Read.Data(no)
                    .Points = Me.Point.Read.Point(no)
                    .Units = g_ClsOther.CodeUnitStr(Me.Unit.Read.Data(no))
                    .Warning = Me(no).R.Warning
                    .Alarm = Me(no).R.Alarm
                    .AlarmH = Me(no).R.AlarmH
                    .Stel = Me(no).R.Stel
                    .Twa = Me(no).R.Twa
                    .Enabled = True '2009.04.23 有効であっても必ず"1"としてformatを設定する
                End With
            Else
                With GasLists(i)
                    .Names = ""
                    .FullScale = -101
                    .Digit = -101
                    .Points = -101
                    .Units = ""
                    .Warning = -101 
                    .Alarm = -101
                    .AlarmH = -101
                    .Stel = -101
                    .Twa = -101
                    .Enabled = False
                End With
            End If
            ' The statistics and IR fields are reset whatever the mapping result, so old values
            ' never carry over.
            With GasLists(i)
                .Avr = -101
                .Max = -101
                .Min = -101
                .MaxDate = New Date(599266080000000000)
                .MinDate = New Date(599266080000000000)

                .IR_Hi_Chg = -101
                .IR_Hi_FullScale = -101
                .IR_Hi_Point = -101
                .IR_Hi_Unit = -101
            End With
            TimeCount(i) = 0
        Next

        ' Zeroes the same counters as ClearHeaderBuffer, so events begin at row 0 after either
        ' call.
        cntEvent = 0
        curDate = New Date(599266080000000000)
        mUnitEventCount = 0
        mEventCount = 0

    End Sub

    ''' <summary>プレハンに最新のバンプテスト結果を設定する</summary>
    ''' <remarks>この処理が呼ばれるのはプレハンのバッファがクリアされた直後か初期設定値のバッファである必要がある</remarks>
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)

        ' Only column 0 is written, and the row is chosen by the port number; an unmapped gasNo is
        ' ignored without any error.
        Dim no As Integer = ch2port(gasNo)
        If no <> -1 Then
            GasDataHist(no, 0).After = after_result
            GasDataHist(no, 0).Before = before_concentration
            GasDataHist(no, 0).BumpJudge = judge
        End If

    End Sub

    ''' <summary>
    ''' Clears the history, then stores one snapshot in column 0 stamped with dates, giving mCount =
    ''' 1. Any exception is logged and not rethrown, so the buffer can stay partly filled.
    ''' </summary>
    Friend Overrides Sub setHistBuffer(ByVal dates As Date)

        Try
            ClearHistBuffer()

            mDates(0) = dates
            mCount = 1

            ' The 1S literal keeps the bound a Short, matching the loop variable.
            For j As Short = 0 To m_SensorDataCount - 1S

                Dim no As Integer = ch2port(j)
                If no <> -1 Then
                    With GasDataHist(j, 0)
                        .GasName = Me.Name.Read.Data(no)
                        .FullScale = Me.FullScale.Read.Data(no)
                        .Ratio = -101 '2008.04.03 add 
                        .Digit = Me.Digit.Read.Data(no)
                        .point = Me.Point.Read.Point(no)
                        .unit = g_ClsOther.CodeUnitStr(Me.Unit.Read.Data(no))
                        .Warn = Me(no).R.Warning
                        .Alarm = Me(no).R.Alarm
                        .AlarmH = Me(no).R.AlarmH
                        .Applied = Me.AutoCALDensity.Read.SensorValue(no)
                    End With
                Else
                    With GasDataHist(j, 0) '2009.05.19
                        .GasName = "" '2011.04.06
                        .FullScale = -101
                        .Ratio = -101
                        .Digit = -101
                        .point = -101
                        .unit = "" '2011.04.06
                        .Warn = -101
                        .Alarm = -101
                        .AlarmH = -101 '2010.07.12
                        .Applied = -101
                    End With
                End If
                ' These fields are set for mapped and unmapped channels alike.
                GasDataHist(j, 0).LunchBreak = 0
                GasDataHist(j, 0).IR_Hi_Chg = -101
                GasDataHist(j, 0).IR_Hi_FullScale = -101
                GasDataHist(j, 0).IR_Hi_Point = -101
                GasDataHist(j, 0).IR_Hi_Unit = "" '2011.04.06
            Next

        Catch ex As Exception
            ' The message and stack trace go to the release log, and the caller is not told the
            ' call failed.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Puts each gas's event into a shared row keyed by timestamp and returns that row's index. A
    ''' row is reused only if its date matches and that gas's column is still -101. Example: gas 0
    ''' at T creates row 0, gas 1 at T fills row 0, and a second gas 0 event at T finds Gas1Event
    ''' taken and creates row 1.
    ''' </summary>
    Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As Date, ByVal EventNo As Long, ByVal BaseDate As Date, ByVal CommonDat As String) As Integer
        Dim i As Integer
        Dim Index As Integer = -1

        ' Searches only the first mEventCount rows; rows beyond the count are never matched.
        Select Case GasNo
            Case 0
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas1Event = -101 Then
                            Index = i
                            Exit For
                        End If
                    End If
                Next i
            Case 1
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas2Event = -101 Then
                            Index = i
                            Exit For
                        End If
                    End If
                Next i
            Case 2
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas3Event = -101 Then
                            Index = i
                            Exit For
                        End If
                    End If
                Next i
            Case 3
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas4Event = -101 Then
                            Index = i
                            Exit For
                        End If
                    End If
                Next i
        End Select

        ' A new row gets -101 in all four gas columns, so events from other gases at the same time
        ' can fill it later.
        If Index < 0 Then
            Index = mEventCount
            GasEvents(Index).Gas1Event = -101
            GasEvents(Index).Gas2Event = -101
            GasEvents(Index).Gas3Event = -101
            GasEvents(Index).Gas4Event = -101
            mEventCount = mEventCount + 1
        End If

        ' A GasNo outside 0–3 sets no gas column but still adds a row, because the search found
        ' nothing.
        Select Case GasNo
            Case 0
                GasEvents(Index).Gas1Event = EventNo
            Case 1
                GasEvents(Index).Gas2Event = EventNo
            Case 2
                GasEvents(Index).Gas3Event = EventNo
            Case 3
                GasEvents(Index).Gas4Event = EventNo
        End Select
        ' On a reused row, BaseDate and CommonData are overwritten, so the values from the last
        ' event added win.
        GasEvents(Index).Dates = Dates
        GasEvents(Index).BaseDate = BaseDate
        GasEvents(Index).CommonData = CommonDat
        Return (Index)

    End Function

End Class
