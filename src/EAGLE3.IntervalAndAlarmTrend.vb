Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Management
Imports DockingE2.General
Imports System.IO

Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Writes one Log_Head row for the unit in GasBase, then one Interval_Event row per entry in
    ''' GasEvents. When Sampling is 1 and BarHole is off, nothing is written and m_lastinterval is
    ''' left as it was.
    ''' </summary>
    Private Sub InsertInterval(ByVal logOleDB As General.OleDbCon)
        Dim FlNo As Integer
        Dim FlName As String
        Dim Dcnt As Long
        Dim Sno As Long
        Dim SQLStr As String

        If GasBase.Sampling = 1 And Not GasBase.BarHole Then

        Else
            ' CheckDuplicate resets and sets mError, and VB's And evaluates both operands left to
            ' right, so mError is read only after the call has refreshed it. Rows are inserted
            ' only when no matching header exists (-1) and the trend file could be opened.
            If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadInterval) < 0 And mError = False Then
                '----Trend File Setting----

                mUnitEventCount = 0
                ' Counts the events to leave out of Dcount. An event counts only when it carries
                ' one of the listed alarm codes and none of Gas2 to Gas4 is below 155 - 256 =
                ' -101. For example, Gas1Event -173 with the others at 0 counts, but Gas1Event
                ' -173 with Gas2Event -120 does not.
                For i As Integer = 0 To mEventCount - 1
                    Dim Alm, NoEvent As Boolean
                    Alm = False : NoEvent = False
                    Select Case GasEvents(i).Gas1Event
                        Case -173, -174, -175, -137 : Alm = True
                    End Select
                    Select Case GasEvents(i).Gas2Event
                        ' Select Case takes the first matching case, so -137 sets Alm and never
                        ' NoEvent, even though it is also below -101.
                        Case -137 : Alm = True
                        Case Is < 155 - 256 : NoEvent = True
                    End Select
                    Select Case GasEvents(i).Gas3Event
                        Case -137 : Alm = True
                        Case Is < 155 - 256 : NoEvent = True
                    End Select
                    Select Case GasEvents(i).Gas4Event
                        Case -137 : Alm = True
                        Case Is < 155 - 256 : NoEvent = True
                    End Select
                    If Alm And (Not NoEvent) Then
                        mUnitEventCount = mUnitEventCount + 1
                    End If
                Next i

                If GasBase.Names <> "" Then
                    ' The trend path is built the same way in CheckDuplicate and
                    ' AlarmTrendFileRead. CheckDuplicate has already opened this file when mError
                    ' is False, so this open does not fail on a missing file.
                    FlName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                    FlNo = FreeFile()
                    FileOpen(FlNo, FlName, OpenMode.Binary, OpenAccess.Read)
                    ' The trend file holds 32-byte records. For example, a 6400-byte file with 10
                    ' events, 2 of them counted above, gives 200 + 10 - 2 = 208.
                    GasBase.Dcount = LOF(FlNo) / 32 + mEventCount - mUnitEventCount
                    FileClose(FlNo)
                Else
                    GasBase.Dcount = mEventCount - mUnitEventCount
                End If

                ' The next sequence number is MAX(SEQNO)+1. An empty table returns DBNull, so
                ' numbering starts at 1.
                SQLStr = "SELECT MAX(SEQNO)+1"
                SQLStr = SQLStr & " FROM Log_Head"
                Dim nextSeqNo = logOleDB.SelectSqlScalar(SQLStr)
                If (nextSeqNo Is DBNull.Value) Then Sno = 1 Else Sno = nextSeqNo

                ' The column list names six gases with 22 columns each, and the loop below adds 22
                ' values per sensor. The value count matches the column count only when
                ' SensorCount is 6.
                SQLStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
                SQLStr = SQLStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
                SQLStr = SQLStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
                SQLStr = SQLStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                SQLStr = SQLStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
                SQLStr = SQLStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
                SQLStr = SQLStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                SQLStr = SQLStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
                SQLStr = SQLStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
                SQLStr = SQLStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                SQLStr = SQLStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit,"
                SQLStr = SQLStr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
                SQLStr = SQLStr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                SQLStr = SQLStr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit,"
                SQLStr = SQLStr & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
                SQLStr = SQLStr & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                SQLStr = SQLStr & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,Gas6UpperLimit,"
                SQLStr = SQLStr & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
                SQLStr = SQLStr & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                SQLStr = SQLStr & ") Values ("
                SQLStr = SQLStr & CStr(Sno) & ","
                ' An empty name is stored as a single space, and embedded single quotes are
                ' doubled so they stay inside the SQL string literal.
                SQLStr = SQLStr & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
                ' Dates are written as #...# literals in LocaleDateFormat, the same format
                ' CheckDuplicate uses to match Dates.
                SQLStr = SQLStr & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
                SQLStr = SQLStr & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
                SQLStr = SQLStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
                SQLStr = SQLStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
                SQLStr = SQLStr & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                ' Types is 1 when Sampling is 0 and 9 otherwise. These are the same values
                ' CheckDuplicate looks for with enumHeadInterval, so a re-import of the same data
                ' is found as a duplicate.
                If GasBase.Sampling = 0 Then
                    SQLStr = SQLStr & CStr(1) & ","
                Else
                    SQLStr = SQLStr & CStr(9) & ","
                End If

                SQLStr = SQLStr & "'" & Model & "',"
                SQLStr = SQLStr & "'" & RomNumber.Read & "',"
                SQLStr = SQLStr & CStr(GasBase.Interval) & ","
                SQLStr = SQLStr & CStr(GasBase.Sampling) & ","
                SQLStr = SQLStr & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
                SQLStr = SQLStr & CStr(GasBase.Dcount) & ","
                SQLStr = SQLStr & CStr(GasBase.LunchBreak) & ","

                SQLStr = SQLStr & CStr(GasBase.LEL_lo) & ","
                SQLStr = SQLStr & CStr(GasBase.LEL_hi) & ","
                SQLStr = SQLStr & CStr(GasBase.ppm_lo) & ","
                SQLStr = SQLStr & CStr(GasBase.ppm_hi) & ","
                SQLStr = SQLStr & CStr(GasBase.vol_lo) & ","
                SQLStr = SQLStr & CStr(GasBase.vol_hi) & ","

                SQLStr = SQLStr & CStr(GasBase.A1H) & ","

                For j As Integer = 0 To SensorCount - 1
                    ' Enabled is written as the bare literal True or False. FullScale, Digit and
                    ' the other text columns are quoted without escaping.
                    SQLStr = SQLStr & "'" & IIf(Len(GasLists(j).Names) > 0, Replace(GasLists(j).Names, "'", "''"), " ") & "','" & GasLists(j).FullScale & "','" & GasLists(j).Digit & "'," & IIf(GasLists(j).Enabled, "True", "False") & ","
                    SQLStr = SQLStr & CStr(GasLists(j).Points) & ",'" & IIf(Len(GasLists(j).Units) > 0, Replace(GasLists(j).Units, "'", "''"), " ") & "','" & GasLists(j).Upper_Limit & "','"
                    SQLStr = SQLStr & GasLists(j).Max & "','" & GasLists(j).Avr & "','" & GasLists(j).Min & "',"
                    SQLStr = SQLStr & "#" & Format(GasLists(j).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(j).MinDate, LocaleDateFormat) & "#,'"
                    SQLStr = SQLStr & GasLists(j).Warning & "','" & GasLists(j).Alarm & "','" & GasLists(j).Stel & "','" & GasLists(j).Twa & "'," & GasLists(j).Ratio & ",'"
                    ' AlarmH fills the GasNThird column. The four IR_Hi values that follow are
                    ' unquoted, except the unit.
                    SQLStr = SQLStr & GasLists(j).AlarmH & "',"
                    SQLStr = SQLStr & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & Replace(GasLists(j).IR_Hi_Unit, "'", "''") & "'"
                    ' Only the last sensor closes the VALUES list with ");"; every other sensor
                    ' ends with a comma.
                    SQLStr = SQLStr & IIf(j = SensorCount - 1, ");", ",")
                Next

                ' The header row must be inserted first, because each event row stores Sno in
                ' RelNo to point back to it.
                logOleDB.ExecuteSql(SQLStr)

                SQLStr = "SELECT MAX(SEQNO)+1"
                SQLStr = SQLStr & " FROM INTERVAL_EVENT"
                nextSeqNo = logOleDB.SelectSqlScalar(SQLStr)
                If (nextSeqNo Is DBNull.Value) Then Dcnt = 1 Else Dcnt = nextSeqNo


                'Insert Event
                For i As Integer = 0 To mEventCount - 1
                    SQLStr = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                    SQLStr = SQLStr & "Gas1Event,Gas2Event,Gas3Event,Gas4Event,COMMONDATA) Values ("
                    ' Event rows get consecutive SeqNo values starting at MAX+1, and all of them
                    ' share RelNo = Sno.
                    SQLStr = SQLStr & CStr(Dcnt) & "," & CStr(Sno) & ","
                    SQLStr = SQLStr & "#" & Format(GasEvents(i).Dates, LocaleDateFormat) & "#,"
                    SQLStr = SQLStr & "#" & Format(GasEvents(i).BaseDate, LocaleDateFormat) & "#,"
                    SQLStr = SQLStr & GasEvents(i).Gas1Event & ","
                    SQLStr = SQLStr & GasEvents(i).Gas2Event & ","
                    SQLStr = SQLStr & GasEvents(i).Gas3Event & ","
                    SQLStr = SQLStr & GasEvents(i).Gas4Event & ",'" & Replace(GasEvents(i).CommonData, "'", "''") & "');"

                    logOleDB.ExecuteSql(SQLStr)
                    Dcnt = Dcnt + 1
                Next
            End If

            ' This runs even when a duplicate header was found and nothing was inserted. The
            ' last-interval identity still follows GasBase whenever the trend file check passed.
            If mError = False Then
                m_lastinterval.UserID = GasBase.UserID
                m_lastinterval.StationID = GasBase.StationID
                m_lastinterval.SerialNo = GasBase.SerialNo
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns the SEQNO of the first Log_Head row that matches Model, SerialNo, UserID, StationID
    ''' and the Types value for typ, or -1 if none matches. Some types also match on Dates. As a
    ''' side result, sets mError to True only when GasBase.Names is set and its trend file cannot be
    ''' opened.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As General.OleDbCon, ByVal typ As HeaderTypeEnums) As Long

        mError = False
        Dim FlNo As Integer
        Dim FlName As String
        Dim SQLStr As String

        Dim rst As OleDbDataReader
        Dim ret As Long = 0
        SQLStr = "Select SEQNO From Log_Head Where "
        SQLStr = SQLStr & " Model='" & Model & "'"
        SQLStr = SQLStr & " And SerialNo='" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "'"
        SQLStr = SQLStr & " And UserID='" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'"
        SQLStr = SQLStr & " And StationID ='" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'"
        Select Case typ
            Case HeaderTypeEnums.enumHeadInterval
                SQLStr = SQLStr & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                If GasBase.Sampling = 0 Then
                    SQLStr = SQLStr & " And Types=" & 1 & ";"
                Else
                    SQLStr = SQLStr & " And Types=" & 9 & ";"
                End If
            Case HeaderTypeEnums.enumHeadEvent
                SQLStr = SQLStr & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                SQLStr = SQLStr & " And Types=" & 2 & ";"
            Case HeaderTypeEnums.enumHeadExchg
                SQLStr = SQLStr & " And Types=" & 3 & ";"
            Case HeaderTypeEnums.enumHeadVpv_pass
                SQLStr = SQLStr & " And Types=" & 10 & ";"
            Case HeaderTypeEnums.enumHeadEolPoint
                SQLStr = SQLStr & " And Types=" & 5 & ";"
            Case HeaderTypeEnums.enumHeadEolFail
                SQLStr = SQLStr & " And Types=" & 6 & ";"
            Case HeaderTypeEnums.enumHeadVpv_failed
                SQLStr = SQLStr & " And Types=" & 7 & ";"
            Case HeaderTypeEnums.enumHeadCalFail
                SQLStr = SQLStr & " And Types=" & 14 & ";"
            Case HeaderTypeEnums.enumHeadBumpSuccess
                SQLStr = SQLStr & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                SQLStr = SQLStr & " And Types=" & 11 & ";"
            Case HeaderTypeEnums.UAR_TypeAlarmBufEp
                SQLStr = SQLStr & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                SQLStr = SQLStr & " And Types=" & 13 & ";"
            ' These header kinds add no condition, so the query matches on the four identity
            ' columns only.
            Case HeaderTypeEnums.enumHeadInfo
            Case HeaderTypeEnums.enumHeadCalibration
            Case HeaderTypeEnums.enumHeadShutDown
            Case HeaderTypeEnums.enumHeadAlarmTrend
        End Select
        rst = logOleDB.SelectSql(SQLStr)
        ' Only the first row is read, so when several headers match, which SEQNO comes back
        ' depends on the row order the query returns.
        If rst.Read Then
            ret = rst.GetValue(0)
        Else
            ret = -1
        End If
        rst.Close()
        'check trend file exist 
        If GasBase.Names <> "" Then
            Try
                FlName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                FlNo = FreeFile()
                ' Opening read-write and closing at once only checks that the file can be opened.
                ' With an empty Names no check runs and mError stays False.
                FileOpen(FlNo, FlName, OpenMode.Binary, OpenAccess.ReadWrite)
                FileClose(FlNo)
                mError = False
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbCrLf & ex.StackTrace)
                mError = True
            End Try
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Walks the alarm header sectors of a flash dump file. Each header that starts with &amp;HEE
    ''' &amp;HEE begins a unit: its trend sector is written to a new trend file, and the unit is
    ''' stored through InsertAlarmTrend. All inserts share one transaction that is committed at the
    ''' end or rolled back on any exception.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

        ' check alarm trend head
        Dim vData() As Byte
        Dim FlNo As Integer
        Dim FlName As String
        Dim FlTrNo As Integer

        Dim VPt As Long
        Dim mrec As Integer
        Dim idx As Long

        Dim epaddress As Long
        Dim item As Integer



        Dim sctsp As Long

        Try

            Dim fsp As Integer

            ' getAlarmSp fills the start address VPt, the end address epaddress and the scan mode
            ' fsp through its ByRef arguments.
            getAlarmSp(fpath, VPt, epaddress, fsp)

            ' Returns before the transaction and the file are opened. False converts to 0 in this
            ' Integer function.
            If VPt = -1 Or fsp = 0 Then
                Return False
            End If

            logOleDB.Begin()

            FlNo = FreeFile()
            FileOpen(FlNo, fpath, OpenMode.Binary, OpenAccess.Read)

            Dim fend As Boolean

            With GasBase

                ' While fend is False, a unit's header is loaded but not yet stored. The unit is
                ' stored when the next valid header appears, or after the loop.
                fend = True ' 最初のレコード（ヘッダー）処理用フラグ

                idx = VPt

                Do

                    '--- ヘッダーレコード走査 ---
                    vData = getFlashDump(FlNo, idx, AlarmHeadSectorSz)

                    mrec = 0
                    If vData(mrec) = &HEE And vData(mrec + 1) = &HEE Then
                        ' The trend sector number is big-endian in bytes 2 and 3. For example,
                        ' &H01 &H02 gives 258, and the trend data is then read at
                        ' AlarmTrendSectorSp + 258 * AlarmTrendSectorSz + AlarmTrendSectorGap.
                        sctsp = vData(mrec + 2) * &H100& + vData(mrec + 3)
                        If Not fend Then
                            ' ２レコード目以降の場合：
                            ' 前回格納した情報をもとにアラームトレンドファイルを生成

                            InsertAlarmTrend(logOleDB)

                            ' The unit already readed.
                            fend = True
                        End If

                        ' 共通のヘッダーレコードを読み込み
                        ClearHeaderBuffer()
                        ' SetHeader must run before the trend path is built, because the path uses
                        ' GasBase.SerialNo, FolderID and Names from this header.
                        SetHeader(vData, mrec, logOleDB, 1)
                        fend = False

                        ' 空の Trend File を新規作成
                        FlName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                        FlTrNo = FreeFile()
                        FileOpen(FlTrNo, FlName, OpenMode.Binary, OpenAccess.Write)

                        Try
                            ' アラームトレンドのヘッダーレコードを読み込んで保存
                            vData = getFlashDump(FlNo, AlarmTrendSectorSp + sctsp * AlarmTrendSectorSz + AlarmTrendSectorGap, LG_ALARM_TREND_SZ)

                            mrec = 0
                            ' item is the record's offset in intervals from the header date. The
                            ' first record is 360 intervals before Dates, so with a 10-second
                            ' interval it falls 3600 s earlier, and the 361st record, with item 0,
                            ' falls at Dates.
                            item = -360
                            For recNo As Integer = 1 To LG_ALARM_RECORD
                                ' SetAlarmData advances mrec by 16 through its ByRef argument, so
                                ' each call reads the next record.
                                SetAlarmData(vData, mrec, logOleDB, FlTrNo, item)
                                item = item + 1
                            Next recNo
                        Finally
                            FileClose(FlTrNo)
                        End Try

                    End If

                    ' 次のヘッダーレコードのファイルポインタを設定
                    If fsp <> 3 Then
                        ' In linear mode, headers from VPt through epaddress inclusive are read,
                        ' and the loop stops after epaddress.
                        If idx < epaddress Then
                            idx = idx + AlarmHeadSectorSz
                        Else
                            Exit Do
                        End If
                    Else
                        ' In wrap mode (fsp = 3), the scan runs to AlarmHeadSectorEp and then
                        ' restarts at AlarmHeadSectorSp. Setting fsp to -1 switches to the linear
                        ' branch, which then stops at epaddress.
                        If idx < AlarmHeadSectorEp Then
                            idx = idx + AlarmHeadSectorSz
                        Else
                            idx = AlarmHeadSectorSp
                            fsp = -1
                        End If
                    End If


                Loop

            End With

            ' The last unit won't be processed by the preceeding codes, save current unit.
            If Not fend Then
                ' The final unit has no following header to trigger its insert, so it is stored
                ' here before the commit.
                InsertAlarmTrend(logOleDB)
                ' The unit already readed.
                fend = True
            End If

            logOleDB.CommitSubTrans()

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(FlNo)
        End Try

    End Function

    ''' <summary>
    ''' Decodes one 16-byte alarm record starting at st. The byte at st+12 holds sign bits, and
    ''' bytes st+2 to st+11 hold five big-endian 16-bit values, one per sensor. Each value is passed
    ''' to PutData with the record's timestamp, and st is left 16 bytes further on.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, _
                                  ByRef st As Long, _
                                  ByVal logOleDB As OleDbCon, _
                                  ByVal Tfno As Integer, _
                                  ByVal Apnt As Integer) As Boolean

        Dim dsfunit As Integer
        Dim final As Integer
        Dim index As Integer
        Dim ConvResult As Single
        Dim ConvSensor As Integer
        Dim di As Date
        Dim Negative() As Integer
        ReDim Negative(4)

        dsfunit = vData(st + 1)

        '各センサーの符号を取得 
        final = 0
        For index = 0 To 4
            ' Bit n of the sign byte marks sensor n as negative. For example, &H05 makes sensors 0
            ' and 2 negative.
            If (vData(st + 12) And CInt(2 ^ index)) <> 0 Then
                Negative(index) = -1
            Else
                Negative(index) = 1
            End If
        Next

        ' The sign byte was read at the original st+12 before this shift. After it, st points at
        ' the first sensor value.
        st = st + 2
        For index = st To st + 10 - 1 Step 2
            TimeCount(final) = TimeCount(final) + 1
            ' Every sensor in the record gets the same timestamp, Dates plus Apnt * Interval
            ' seconds.
            di = DateAdd("s", Apnt * Me.GasBase.Interval, Me.GasBase.Dates)

            ConvSensor = isConcentration(vData(index), vData(index + 1))
            ' A zero from isConcentration means the bytes are a concentration. Any other result is
            ' stored as the value itself.
            If ConvSensor = 0 Then
                If GasLists(final).Points <> -101 Then
                    ' The raw code is high * 256 + low. For example, &H01 &H2C gives 300, and its
                    ' code2ppm result is divided by 10 when Points is 1, then multiplied by the
                    ' sign. A sensor whose Points is -101 gets -101 instead.
                    ConvResult = g_ClsOther.code2ppm(CInt(vData(index) * 256& + vData(index + 1))) / (10.0# ^ GasLists(final).Points) * Negative(final)
                Else
                    ConvResult = -101
                End If
            Else
                ConvResult = ConvSensor
            End If
            ' Sensor numbers passed to PutData are 1-based. TimeCount keeps a separate running
            ' count for each sensor.
            PutData(TimeCount(final), Tfno, final + 1, ConvResult, di)
            final = final + 1
        Next
        ' Moves st on by 2 + 14 = 16 bytes in all, to the start of the next record.
        st = st + 14

        Return True

    End Function


End Class
