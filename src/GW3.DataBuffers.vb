' Resets and fills the in-memory buffers that hold one gas-instrument log (settings, per-channel
' history, header and timed events), then writes the header and its events to the log database.
' Header and history fills map each logical channel to a device port with ch2port, read live
' values for mapped channels and store -101 (or an empty string) for unmapped ones. AddEvents
' merges per-timestamp events for two gases into GasEvents. InsertInterval reads GasBase, GasLists
' and GasEvents as filled by those routines and writes one Log_Head row plus one Interval_Event
' row per event, linked through RelNo.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports DockingE2.Status
Imports DockingE2.BaseCommunication

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Empties every slot of SettingDatas and resets mSettingCnt to zero, using 1900-01-01 as the
    ''' blank date.
    ''' </summary>
    Private Sub ClearSettingBuffer()
        mSettingCnt = 0

        For cnts As Integer = 0 To UBound(SettingDatas)
            SettingDatas(cnts).SeqNo = 0
            SettingDatas(cnts).ChangeDate = #1/1/1900#
            SettingDatas(cnts).Pno = 0
            SettingDatas(cnts).SettingData = ""
        Next
    End Sub

    ''' <summary>
    ''' Resets the history store: mCount goes to zero, and rows 0 to 5 of columns 0 up to
    ''' UBound(GasDataHist, 2) - 1 are blanked. SeqNo becomes -1, BumpJudge 0, Enabled False, text
    ''' fields empty and numeric fields -101.
    ''' </summary>
    Private Sub ClearHistBuffer()
        mCount = 0
        Dim tch As Integer, i As Integer

        For tch = 0 To UBound(GasDataHist, 2) - 1
            For i = 0 To 5
                GasDataHist(i, tch).SeqNo = -1
                GasDataHist(i, tch).After = -101
                GasDataHist(i, tch).Before = -101
                GasDataHist(i, tch).BumpJudge = 0
                GasDataHist(i, tch).Enabled = False
                GasDataHist(i, tch).Warn = -101
                GasDataHist(i, tch).Alarm = -101
                GasDataHist(i, tch).AlarmH = -101
                GasDataHist(i, tch).Applied = -101
                GasDataHist(i, tch).AppliedZero = -101
                GasDataHist(i, tch).JudgeZero = -101
                GasDataHist(i, tch).BeforeZero = -101
                GasDataHist(i, tch).AfterZero = -101
                GasDataHist(i, tch).point = -101
                GasDataHist(i, tch).Digit = -101
                GasDataHist(i, tch).FullScale = -101
                GasDataHist(i, tch).GasName = ""
                GasDataHist(i, tch).unit = ""
                GasDataHist(i, tch).Ratio = -101
                GasDataHist(i, tch).LunchBreak = -101

                GasDataHist(i, tch).IR_Hi_Chg = -101
                GasDataHist(i, tch).IR_Hi_FullScale = -101
                GasDataHist(i, tch).IR_Hi_Point = -101
                GasDataHist(i, tch).IR_Hi_Unit = -101
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the header and per-gas summary buffers to a blank state and zeroes the event
    ''' counters, so that AddEvents starts again at row 0.
    ''' </summary>
    Private Sub ClearHeaderBuffer()
        GasBase.LogNo = 0
        GasBase.Names = ""
        GasBase.Dates = #1/1/1900#
        GasBase.Last = #1/1/1900#
        ' SerialNo, StationID and UserID go through ChkNulls with widths 20, 16 and 16.
        ' InsertInterval passes the same widths when it writes these fields.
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

        Dim g As Integer

        For g = 0 To GasLists.Length - 1
            GasLists(g).Names = ""
            GasLists(g).FullScale = -101
            GasLists(g).Upper_Limit = -101
            GasLists(g).Digit = -101
            GasLists(g).Points = -101
            GasLists(g).Units = ""
            GasLists(g).Avr = -101
            GasLists(g).Max = -101
            GasLists(g).Min = -101
            GasLists(g).MaxDate = #1/1/1900#
            GasLists(g).MinDate = #1/1/1900#
            GasLists(g).Enabled = False
            GasLists(g).Warning = -101
            GasLists(g).Alarm = -101
            GasLists(g).Stel = -101
            GasLists(g).Twa = -101

            GasLists(g).Ratio = -101

            GasLists(g).IR_Hi_Chg = -101
            GasLists(g).IR_Hi_FullScale = -101
            GasLists(g).IR_Hi_Point = -101
            GasLists(g).IR_Hi_Unit = ""
            ' TimeCount shares its index with GasLists, so it needs at least as many entries as
            ' GasLists.
            TimeCount(g) = 0
        Next

        ' Clearing mEventCount and mUnitEventCount here means a later InsertInterval sees no
        ' events until AddEvents runs again.
        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0
    End Sub

    ''' <summary>
    ''' Builds a new header from live device readings: LogNo -1, both Dates and Last set to Now, and
    ''' serial number, station, user and trend interval taken from the device. Each gas entry is
    ''' then filled from its mapped port. Upper_Limit and Ratio are not assigned here, so they keep
    ''' the values left by the last clear or fill.
    ''' </summary>
    Friend Overrides Sub setHeaderBuffer()
        GasBase.LogNo = -1
        GasBase.Names = ""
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

        Dim g As Integer, p As Integer

        For g = 0 To GasLists.Length - 1
            ' ch2port returns -1 when a channel has no port. That channel is then marked disabled
            ' and given -101 placeholders instead of being read.
            p = ch2port(g)
            If p <> -1 Then
                GasLists(g).Names = Name.Read.Data(p)
                GasLists(g).FullScale = FullScale.Read.Data(p)
                GasLists(g).Digit = Digit.Read.Data(p)
                GasLists(g).Points = Point.Read.Point(p)
                ' The unit comes from the device as a code, and CodeUnitStr turns it into the text
                ' stored in Units.
                GasLists(g).Units = g_ClsOther.CodeUnitStr(Unit.Read.Data(p))
                GasLists(g).Warning = FirstAlarm.Read.SensorValue(p)
                GasLists(g).Alarm = SecondAlarm.Read.SensorValue(p)
                GasLists(g).Stel = STELAlarm.Read.SensorValue(p)
                GasLists(g).Twa = TWAAlarm.Read.SensorValue(p)
                GasLists(g).Enabled = True
            Else
                GasLists(g).Names = ""
                GasLists(g).FullScale = -101
                GasLists(g).Digit = -101
                GasLists(g).Points = -101
                GasLists(g).Units = ""
                GasLists(g).Warning = -101
                GasLists(g).Alarm = -101
                GasLists(g).Stel = -101
                GasLists(g).Twa = -101
                GasLists(g).Enabled = False
            End If
            ' The statistics (average, max, min and their dates) are not read from the device, so
            ' they always start as -101 and 1900-01-01 in a freshly built header.
            GasLists(g).Avr = -101
            GasLists(g).Max = -101
            GasLists(g).Min = -101
            GasLists(g).MaxDate = #1/1/1900#
            GasLists(g).MinDate = #1/1/1900#

            GasLists(g).IR_Hi_Chg = -101
            GasLists(g).IR_Hi_FullScale = -101
            GasLists(g).IR_Hi_Point = -101
            GasLists(g).IR_Hi_Unit = ""

            TimeCount(g) = 0
        Next

        ' Event counters are zeroed so that events for the new header are numbered from row 0.
        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0
    End Sub

    ''' <summary>
    ''' Records a bump-test result (after value, before concentration and judgement) for one gas. It
    ''' writes to the row given by the gas's port, in column 0. When the gas has no port, nothing is
    ''' written.
    ''' </summary>
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
        Dim p As Integer = ch2port(gasNo)
        If p <> -1 Then
            ' Only one 'log set' is supported for data bump
            GasDataHist(p, 0).After = after_result
            GasDataHist(p, 0).Before = before_concentration
            GasDataHist(p, 0).BumpJudge = judge
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the history buffer as a single log set. It clears everything, stamps mDates(0) with
    ''' the given time and fills column 0 for each of the m_SensorDataCount channels. Rows are
    ''' indexed by channel g, while values are read from port p.
    ''' </summary>
    Friend Overrides Sub setHistBuffer(ByVal dates As DateTime)
        Try
            ' Handles only ONE log
            Call ClearHistBuffer()
            ' Only column 0 and mDates(0) are used, which is why mCount is fixed at 1 rather than
            ' counted.
            mDates(0) = dates
            mCount = 1 ' Only storing 1 set of data records
            Dim p As Integer
            For g As Short = 0 To m_SensorDataCount - 1
                p = ch2port(g)
                If p <> -1 Then
                    GasDataHist(g, 0).GasName = Name.Read.Data(p)
                    GasDataHist(g, 0).FullScale = FullScale.Read.Data(p)
                    GasDataHist(g, 0).Ratio = -101
                    GasDataHist(g, 0).Digit = Digit.Read.Data(p)
                    GasDataHist(g, 0).point = Point.Read.Point(p)
                    GasDataHist(g, 0).unit = g_ClsOther.CodeUnitStr(Unit.Read.Data(p))
                    GasDataHist(g, 0).Warn = FirstAlarm.Read.SensorValue(p)
                    GasDataHist(g, 0).Alarm = SecondAlarm.Read.SensorValue(p)
                    GasDataHist(g, 0).AlarmH = ThirdAlarm.Read.SensorValue(p)
                    ' Applied holds the auto-calibration density reading. AppliedZero and the
                    ' other zero fields stay at the -101 that ClearHistBuffer set.
                    GasDataHist(g, 0).Applied = AutoCALDensity.Read.SensorValue(p)
                Else
                    GasDataHist(g, 0).GasName = ""
                    GasDataHist(g, 0).FullScale = -101
                    GasDataHist(g, 0).Ratio = -101
                    GasDataHist(g, 0).Digit = -101
                    GasDataHist(g, 0).point = -101
                    GasDataHist(g, 0).unit = ""
                    GasDataHist(g, 0).Warn = -101
                    GasDataHist(g, 0).Alarm = -101
                    GasDataHist(g, 0).AlarmH = -101
                    GasDataHist(g, 0).Applied = -101
                End If
                ' LunchBreak is set to 0 for every channel, mapped or not, unlike the -101
                ' placeholder used for the other unmapped fields.
                GasDataHist(g, 0).LunchBreak = 0

                GasDataHist(g, 0).IR_Hi_Chg = -101
                GasDataHist(g, 0).IR_Hi_FullScale = -101
                GasDataHist(g, 0).IR_Hi_Point = -101
                GasDataHist(g, 0).IR_Hi_Unit = ""

            Next
        Catch ex As Exception
            ' If any device read fails, mCount goes back to 0 so that callers treat the buffer as
            ' holding no log set. Rows filled before the failure are left as they are.
            mCount = 0
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or merges one event into GasEvents and returns its row index. For gas 0 or 1 it looks
    ''' for an existing row with the same timestamp whose slot for that gas is still -101 (empty).
    ''' If none is found, it appends a row at mEventCount with both slots empty. Example: gas 0 at
    ''' 10:00 creates row 0; gas 1 at 10:00 fills row 0's Gas2Event; a second gas-0 event at 10:00
    ''' finds Gas1Event taken and appends row 1.
    ''' </summary>
    Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As DateTime, ByVal EventNo As Long, ByVal BaseDate As DateTime, ByVal CommonDat As String) As Integer
        Dim GasIdx As Integer
        Dim i As Integer
        GasIdx = -1

        ' Any GasNo other than 0 or 1 skips the search. It always appends a row with both gas
        ' slots at -101 and fills only the date fields and CommonData.
        Select Case GasNo
            Case 0
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas1Event = -101 Then
                            GasIdx = i
                            Exit For
                        End If
                    End If
                Next
            Case 1
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates Then
                        If GasEvents(i).Gas2Event = -101 Then
                            GasIdx = i
                            Exit For
                        End If
                    End If
                Next
        End Select

        ' Appending relies on GasEvents already having an element at index mEventCount. The array
        ' is never resized here.
        If GasIdx < 0 Then
            GasIdx = mEventCount
            GasEvents(GasIdx).Gas1Event = -101
            GasEvents(GasIdx).Gas2Event = -101

            mEventCount += 1
        End If

        Select Case GasNo
            Case 0
                GasEvents(GasIdx).Gas1Event = EventNo
            Case 1
                GasEvents(GasIdx).Gas2Event = EventNo
        End Select
        ' On a merge, Dates stays the same, but BaseDate and CommonData are overwritten with the
        ' values from the latest call.
        GasEvents(GasIdx).Dates = Dates
        GasEvents(GasIdx).BaseDate = BaseDate
        GasEvents(GasIdx).CommonData = CommonDat

        Return GasIdx

    End Function

    ''' <summary>
    ''' Writes the current header and its events to the log database. It skips everything when
    ''' Sampling is 1 without BarHole. It also skips the inserts when CheckDuplicate finds a
    ''' matching header or mError is set. Otherwise it counts unit events, derives Dcount, inserts
    ''' one Log_Head row and then one Interval_Event row per buffered event.
    ''' </summary>
    Private Sub InsertInterval(ByVal logOleDB As OleDbCon)
        Dim cnt As Integer, filenos As Integer
        Dim FILENAME As String, ret As Long, tmp As Long
        Dim sqlStr As String
        Dim Flag As Boolean, Flag2 As Boolean
        Dim obj As Object
        Dim sqlStr2 As String

        If GasBase.Sampling = 1 And GasBase.BarHole = False Then
            Exit Sub
        End If

        ' A duplicate header (CheckDuplicate >= 0) blocks the inserts. With mError still False,
        ' the m_lastinterval update at the end still runs.
        If Not (CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadInterval) >= 0 Or mError = True) Then

            mUnitEventCount = 0
            ' Counts the events that Dcount should leave out. Flag is set by Gas1Event -173, -174,
            ' -175 or -137, or by Gas2Event -137. Flag2 is set by any other Gas2Event below -101.
            ' Example: Gas1 -173 with Gas2 -101 counts; Gas1 -173 with Gas2 -150 does not; Gas1
            ' -101 with Gas2 -137 counts.
            For cnt = 0 To mEventCount - 1
                Flag = False
                Flag2 = False
                Select Case GasEvents(cnt).Gas1Event
                    Case -173, -174, -175, -137
                        Flag = True
                End Select
                Select Case GasEvents(cnt).Gas2Event
                    ' Case -137 is listed before Case Is < -101, so -137 sets Flag and never
                    ' reaches Flag2.
                    Case -137
                        Flag = True
                    Case Is < -101
                        Flag2 = True
                End Select
                If Flag = True And Flag2 = False Then
                    mUnitEventCount += 1
                End If
            Next

            ' With a named log, Dcount is the trend file's length divided by 32, plus the events
            ' not counted as unit events. Example: a 3200-byte file with 5 events, 2 of them unit
            ' events, gives 100 + 5 - 2 = 103. The trend file must exist at that path, or FileOpen
            ' raises.
            If GasBase.Names <> "" Then
                FILENAME = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                filenos = FreeFile()
                FileOpen(filenos, FILENAME, OpenMode.Binary, OpenAccess.Read)
                GasBase.Dcount = (LOF(filenos) / 32) + mEventCount - mUnitEventCount
                FileClose(filenos)
            Else
                GasBase.Dcount = mEventCount - mUnitEventCount
            End If

            ' MAX(SEQNO)+1 is DBNull when Log_Head is empty, so the first header gets SeqNo 1. The
            ' same number becomes RelNo on every event row below.
            sqlStr = "SELECT MAX(SEQNO)+1"
            sqlStr = sqlStr & " FROM Log_Head"
            obj = logOleDB.SelectSqlScalar(sqlStr)
            If obj Is System.DBNull.Value Then
                ret = 1
            Else
                ret = CLng(obj)
            End If

            sqlStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlStr = sqlStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            sqlStr = sqlStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlStr = sqlStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlStr = sqlStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            sqlStr = sqlStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlStr = sqlStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sqlStr = sqlStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            sqlStr = sqlStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sqlStr = sqlStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit "
            sqlStr = sqlStr & ") Values ("

            sqlStr = sqlStr & ret & ","
            ' Single quotes inside text values are doubled for the SQL literal. Empty names and
            ' folder IDs are written as a single space.
            sqlStr = sqlStr & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            sqlStr = sqlStr & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlStr = sqlStr & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlStr = sqlStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlStr = sqlStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlStr = sqlStr & "'" & Replace(g_ClsOther.ChkNulls(GasBase.SerialNo, 20), "'", "''") & "',"
            ' The Types column is 1 for Sampling 0 and 9 for any other sampling mode.
            If GasBase.Sampling = 0 Then
                sqlStr = sqlStr & 1 & ","
            Else
                sqlStr = sqlStr & 9 & ","
            End If
            sqlStr = sqlStr & "'" & Replace(Model, "'", "''") & "',"
            sqlStr = sqlStr & "'" & Replace(RomNumber.Read, "'", "''") & "',"

            sqlStr = sqlStr & GasBase.Interval & ","
            sqlStr = sqlStr & GasBase.Sampling & ","
            sqlStr = sqlStr & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            sqlStr = sqlStr & GasBase.Dcount & ","
            sqlStr = sqlStr & GasBase.LunchBreak & ","
            sqlStr = sqlStr & GasBase.LEL_lo & ","
            sqlStr = sqlStr & GasBase.LEL_hi & ","
            sqlStr = sqlStr & GasBase.ppm_lo & ","
            sqlStr = sqlStr & GasBase.ppm_hi & ","
            sqlStr = sqlStr & GasBase.vol_lo & ","
            sqlStr = sqlStr & GasBase.vol_hi & ","
            sqlStr = sqlStr & GasBase.A1H & ","

            ' The loop runs cnt from 0 to SensorCount, which is SensorCount + 1 gas groups. The
            ' column list names exactly three groups, so the value list matches it only when
            ' SensorCount is 2.
            For cnt = 0 To SensorCount - 1 + 1
                sqlStr = sqlStr & "'" & IIf(Len(GasLists(cnt).Names) > 0, Replace(GasLists(cnt).Names, "'", "''"), " ") & "',"
                sqlStr = sqlStr & "'" & GasLists(cnt).FullScale & "',"
                sqlStr = sqlStr & "'" & GasLists(cnt).Digit & "',"
                sqlStr = sqlStr & IIf(GasLists(cnt).Enabled, "True", "False") & ","
                sqlStr = sqlStr & GasLists(cnt).Points & ","
                sqlStr = sqlStr & "'" & IIf(Len(GasLists(cnt).Units) > 0, Replace(GasLists(cnt).Units, "'", "''"), " ") & "',"
                sqlStr = sqlStr & "'" & GasLists(cnt).Upper_Limit & "','"

                sqlStr = sqlStr & GasLists(cnt).Max & "','"
                sqlStr = sqlStr & GasLists(cnt).Avr & "','"
                sqlStr = sqlStr & GasLists(cnt).Min & "',"
                sqlStr = sqlStr & "#" & Format(GasLists(cnt).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(cnt).MinDate, LocaleDateFormat) & "#,'"

                sqlStr = sqlStr & GasLists(cnt).Warning & "','"
                sqlStr = sqlStr & GasLists(cnt).Alarm & "','"
                sqlStr = sqlStr & GasLists(cnt).Stel & "','"
                sqlStr = sqlStr & GasLists(cnt).Twa & "',"
                sqlStr = sqlStr & GasLists(cnt).Ratio & ",'"
                ' The group's Third column gets GasLists(cnt).AlarmH.
                sqlStr = sqlStr & GasLists(cnt).AlarmH & "',"

                sqlStr = sqlStr & GasLists(cnt).IR_Hi_FullScale & ","
                sqlStr = sqlStr & GasLists(cnt).IR_Hi_Chg & ","
                sqlStr = sqlStr & GasLists(cnt).IR_Hi_Point & ",'"
                sqlStr = sqlStr & Replace(GasLists(cnt).IR_Hi_Unit, "'", "''") & "'"


                ' The last group closes the statement with ");". Every earlier group ends with a
                ' comma.
                sqlStr = sqlStr & IIf(cnt = SensorCount - 1 + 1, ");", ",")
            Next cnt

            logOleDB.ExecuteSql(sqlStr)

            ' Event SeqNo also starts at MAX+1 (or 1 on an empty table) and goes up by one per
            ' inserted row. Every row shares RelNo ret with the header just written.
            sqlStr = "SELECT MAX(SEQNO)+1"
            sqlStr = sqlStr & " FROM INTERVAL_EVENT"
            obj = logOleDB.SelectSqlScalar(sqlStr)
            If obj Is System.DBNull.Value Then
                tmp = 1
            Else
                tmp = CLng(obj)
            End If

            For cnt = 0 To mEventCount - 1
                sqlStr2 = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                sqlStr2 = sqlStr2 & "Gas1Event,Gas2Event,COMMONDATA) Values ("

                sqlStr2 = sqlStr2 & tmp & ","
                sqlStr2 = sqlStr2 & ret & ","
                sqlStr2 = sqlStr2 & "#" & Format(GasEvents(cnt).Dates, LocaleDateFormat) & "#,"
                sqlStr2 = sqlStr2 & "#" & Format(GasEvents(cnt).BaseDate, LocaleDateFormat) & "#,"
                sqlStr2 = sqlStr2 & GasEvents(cnt).Gas1Event & ","
                sqlStr2 = sqlStr2 & GasEvents(cnt).Gas2Event & ","
                sqlStr2 = sqlStr2 & "'" & Replace(GasEvents(cnt).CommonData, "'", "''") & "');"

                logOleDB.ExecuteSql(sqlStr2)

                tmp += 1
            Next cnt
        End If

        ' m_lastinterval takes the header's user, station and serial whenever mError is False.
        ' This happens both after a successful insert and when the insert was skipped as a
        ' duplicate, but not after the early Sampling exit.
        If mError = False Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

End Class
