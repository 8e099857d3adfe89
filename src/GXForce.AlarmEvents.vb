' Reads alarm-event records from a binary dump file and stores them in a log database through
' OleDb, as a Log_Head header row plus Alarm_Event detail rows. AlarmEventFileRead walks the
' file's fixed-size records inside a sub-transaction, lets SetHeader and SetEventData fill the
' shared header and GasDatas buffers, and calls InsertAlarmEvent for each record that yields
' events. InsertAlarmEvent creates or reuses a type 5 header and adds only events not already
' stored, while InsertAlarmTrend writes a type 2 header for the trend log. mDataCount is shared
' state: SetEventData raises it, the reader sets it back to zero after each insert, and it bounds
' the insert loop. Sequence numbers are one past the current table maximum, starting at 1 on an
' empty table.
Imports System
Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice    'Add Extends 180314


    ''' <summary>
    ''' Writes one Log_Head row of type 2 for the current trend log as a single literal SQL string
    ''' built from GasBase and GasLists; text values have single quotes doubled so they cannot end
    ''' the literal early.
    ''' </summary>
    Private Sub InsertAlarmTrend(ByVal logOleDB As OleDbCon)

        ' A non-negative result means a matching alarm header already exists, so nothing is
        ' written and a repeated import adds no second row.
        If CheckDuplicate(logOleDB, mdlCalibrationStation.HeaderTypeEnums.enumHeadAlarm) >= 0 Then Exit Sub

        Dim filenum As Integer
        Dim LogFile As String
        Dim SeqNo As Long

        Dim SqlStmt As String
        Dim RsValue As Object

        ' Dcount is recomputed only when the log has a name; otherwise the value already held in
        ' GasBase.Dcount is written unchanged.
        If GasBase.Names <> "" Then

            ' The trend file lies under the data location's main name with _Trend appended, then
            ' the serial number, then the folder ID passed through SwitchRL, and is named after
            ' the log plus m_TrendSuffix; opening it for read throws if it is not there.
            LogFile = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(mdlCalibrationStation.g_Setting.DataLocation) & "_Trend\" & _
             ValideName(Trim(GasBase.SerialNo)) & "\" & mdlCalibrationStation.g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & _
             ValideName(GasBase.Names) & m_TrendSuffix

            filenum = FreeFile()
            FileOpen(filenum, LogFile, OpenMode.Binary, OpenAccess.Read)
            ' Counts 32-byte trend records from the file length and adjusts by the event counters;
            ' a 3200-byte file with mEventCount 5 and mUnitEventCount 2 gives 100 + 5 - 2 = 103.
            GasBase.Dcount = CLng(LOF(filenum) / 32 + mEventCount - mUnitEventCount)
            FileClose(filenum)
        End If

        ' MAX over an empty table returns NULL, which comes back as DBNull and makes the first
        ' sequence number 1.
        SqlStmt = "SELECT MAX(SEQNO)+1"
        SqlStmt = SqlStmt & " FROM Log_Head"


        RsValue = logOleDB.SelectSqlScalar(SqlStmt)

        If RsValue Is DBNull.Value Then
            SeqNo = 1
        Else
            SeqNo = RsValue
        End If

        SqlStmt = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
        SqlStmt = SqlStmt & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
        SqlStmt = SqlStmt & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
        SqlStmt = SqlStmt & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
        SqlStmt = SqlStmt & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
        SqlStmt = SqlStmt & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
        SqlStmt = SqlStmt & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
        SqlStmt = SqlStmt & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
        SqlStmt = SqlStmt & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
        SqlStmt = SqlStmt & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
        SqlStmt = SqlStmt & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit,"
        SqlStmt = SqlStmt & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
        SqlStmt = SqlStmt & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
        SqlStmt = SqlStmt & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit,"
        SqlStmt = SqlStmt & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
        SqlStmt = SqlStmt & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit"
        SqlStmt = SqlStmt & ") Values ("
        SqlStmt = SqlStmt & CStr(SeqNo) & ","

        SqlStmt = SqlStmt & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"

        ' Dates are wrapped in # to form date literals, with LocaleDateFormat giving their text
        ' form.
        SqlStmt = SqlStmt & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
        SqlStmt = SqlStmt & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
        SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
        SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
        SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
        ' Type 2 marks a trend header; InsertAlarmEvent writes type 5 for alarm-event headers.
        SqlStmt = SqlStmt & (2) & ","
        SqlStmt = SqlStmt & "'" & Replace(Model, "'", "''") & "',"
        SqlStmt = SqlStmt & "'" & Replace(RomNumber.Read, "'", "''") & "',"
        SqlStmt = SqlStmt & CStr(GasBase.Interval) & ","
        SqlStmt = SqlStmt & CStr(GasBase.Sampling) & ","

        SqlStmt = SqlStmt & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"

        SqlStmt = SqlStmt & CStr(GasBase.Dcount) & "," 'Interval Alarm Events
        SqlStmt = SqlStmt & CStr(GasBase.LunchBreak) & ","
        SqlStmt = SqlStmt & CStr(GasBase.LEL_lo) & ","
        SqlStmt = SqlStmt & CStr(GasBase.LEL_hi) & ","

        SqlStmt = SqlStmt & CStr(GasBase.ppm_lo) & ","
        SqlStmt = SqlStmt & CStr(GasBase.ppm_hi) & ","

        SqlStmt = SqlStmt & CStr(GasBase.vol_lo) & ","
        SqlStmt = SqlStmt & CStr(GasBase.vol_hi) & ","

        SqlStmt = SqlStmt & CStr(GasBase.A1H) & ","

        Dim i As Integer
        ' The loop writes SensorCount + 1 value groups of 22 values each while the column list
        ' names five groups, so the statement matches only when SensorCount is four; the last
        ' group closes the list with ');' instead of a comma.
        For i = 0 To SensorCount - 1 + 1
            SqlStmt = SqlStmt & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "',"
            SqlStmt = SqlStmt & "'" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "',"
            ' Enabled goes in as the bare words True or False, not as a quoted string.
            SqlStmt = SqlStmt & IIf(GasLists(i).Enabled, "True", "False") & ","
            SqlStmt = SqlStmt & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','" & GasLists(i).Upper_Limit & "','"

            SqlStmt = SqlStmt & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
            SqlStmt = SqlStmt & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"

            SqlStmt = SqlStmt & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"

            SqlStmt = SqlStmt & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"

            SqlStmt = SqlStmt & IIf(i = SensorCount - 1 + 1, ");", ",")
        Next

        logOleDB.ExecuteSql(SqlStmt)


    End Sub

    ''' <summary>
    ''' Imports the alarm-event area of the dump file at fpath in one sub-transaction; returns 0
    ''' after CommitSubTrans, or logs the exception, calls RollbackSubTrans and returns -9.
    ''' </summary>
    Private Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim filenum As Integer = 0

        Dim bufs() As Byte
        Dim st As Long

        Dim Counter As Long
        Dim stSp As Long

        Try
            logOleDB.Begin()

            filenum = FreeFile()
            FileOpen(filenum, fpath, OpenMode.Binary, OpenAccess.Read)

            bufs = getFlashDump(filenum, EventAlarmSectorEp, 2)
            If bufs(0) = &HFFUS And bufs(1) = &HFFUS Then
                'Empty
                stSp = EventAlarmSectorSp
            Else
                stSp = EventAlarmSectorEp
            End If

            ' Steps one record of LG_ALARM_EVENT_SZ bytes at a time from EventAlarmSectorSp to the
            ' last byte of the sector at EventAlarmSectorEp.
            For st = EventAlarmSectorSp To EventAlarmSectorEp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                bufs = getFlashDump(filenum, st, LG_ALARM_EVENT_SZ)
                ' Only records that begin with the marker bytes 0xEE 0xEE are decoded; any other
                ' record is passed over.
                If bufs(0) = &HEEUS And bufs(1) = &HEEUS Then
                    Counter = bufs(2) * 256 + bufs(3)

                    ' Both buffers are cleared for each record so that values from the previous
                    ' record do not carry into this one.
                    Call ClearHeaderBuffer()
                    Call ClearEventBuffer()
                    Dim i As Integer
                    i = 0
                    Call SetHeader(bufs, i, logOleDB, 2)
                    i = i + 2
                    ' Event pairs are read until a 0xFF byte ends the list, SetEventData fails, or
                    ' i lands exactly on the record size.
                    While (bufs(i) <> 255US)
                        If Not SetEventData(bufs, i, logOleDB) Then Exit While
                        If i = LG_ALARM_EVENT_SZ Then Exit While
                    End While
                    ' Each record's events are stored at once and mDataCount is reset, so GasDatas
                    ' is refilled from index 0 for the next record.
                    If mDataCount > 0 Then
                        Call InsertAlarmEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next st

            If mDataCount > 0 Then
                Call InsertAlarmEvent(logOleDB)
                mDataCount = 0
            End If


            ' The commit comes only after every record is processed, so an exception reaching this
            ' Try block cancels the whole import.
            logOleDB.CommitSubTrans()

            AlarmEventFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)

            logOleDB.RollbackSubTrans()

            AlarmEventFileRead = -9
        Finally
            FileClose(filenum)
        End Try

    End Function

    ''' <summary>
    ''' Decodes one two-byte event at index st into GasDatas(mDataCount) and advances st by two
    ''' through ByRef, so the caller's loop moves to the next pair. The first byte is the gas number
    ''' offset by 0x70, so 0x72 gives gas 2; the second is mapped to an event code by
    ''' CheckToEventValue. Any exception is logged and returns False, which ends the caller's loop.
    ''' </summary>
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Try

            GasDatas(mDataCount).GasNo = vData(st) - &H70

            st = st + 1

            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(vData(st)) : st = st + 1

            ' Every event takes the header time held in GasBase.Dates.
            GasDatas(mDataCount).Dates = GasBase.Dates
            ' The count rises only once all fields are set, so a decode that throws leaves
            ' mDataCount unchanged.
            mDataCount += 1
            SetEventData = True
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            SetEventData = False
        End Try
    End Function

    ''' <summary>
    ''' Stores the events buffered in GasDatas under an alarm-event header. It creates that header
    ''' when CheckDuplicate returns a negative value, and otherwise uses the returned sequence
    ''' number as RelNo.
    ''' </summary>
    Private Sub InsertAlarmEvent(ByVal logOleDB As OleDbCon)

        Dim i As Integer
        Dim CheckSeqNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)
        Dim SqlStmt As String
        Dim Rs As Object

        Dim SeqNo As Long
        Dim EventNo As Long

        ' A new header takes the next Log_Head sequence number, which then serves as RelNo for
        ' every event below.
        If CheckSeqNo < 0 Then
            'Insert HEAD()
            SqlStmt = "SELECT MAX(SEQNO)+1"
            SqlStmt = SqlStmt & " FROM Log_Head"
            Rs = logOleDB.SelectSqlScalar(SqlStmt)

            If Rs Is DBNull.Value Then
                CheckSeqNo = 1
            Else
                CheckSeqNo = CLng(Rs)
            End If

            ' This header lists four gas groups without an UpperLimit column, 21 values each, and
            ' the loop writes SensorCount groups, so the statement matches only when SensorCount
            ' is four.
            SqlStmt = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            SqlStmt = SqlStmt & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            SqlStmt = SqlStmt & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            SqlStmt = SqlStmt & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            SqlStmt = SqlStmt & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            SqlStmt = SqlStmt & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            SqlStmt = SqlStmt & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            SqlStmt = SqlStmt & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            SqlStmt = SqlStmt & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            SqlStmt = SqlStmt & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            SqlStmt = SqlStmt & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            SqlStmt = SqlStmt & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            SqlStmt = SqlStmt & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
            SqlStmt = SqlStmt & ") Values ("
            SqlStmt = SqlStmt & CStr(CheckSeqNo) & ","
            ' The name is the fixed text Alarm Events, the type is 5 and the folder ID is '-----',
            ' whereas the trend header copies these from GasBase.
            SqlStmt = SqlStmt & "'Alarm Events',"

            SqlStmt = SqlStmt & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            SqlStmt = SqlStmt & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            SqlStmt = SqlStmt & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            SqlStmt = SqlStmt & (5) & ","
            SqlStmt = SqlStmt & "'" & Replace(Model, "'", "''") & "',"
            SqlStmt = SqlStmt & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            SqlStmt = SqlStmt & CStr(GasBase.Interval) & ","
            SqlStmt = SqlStmt & CStr(GasBase.Sampling) & ","
            SqlStmt = SqlStmt & "'-----',"
            SqlStmt = SqlStmt & CStr(GasBase.Dcount) & "," 'Interval Alarm Events
            SqlStmt = SqlStmt & CStr(GasBase.LunchBreak) & ","
            SqlStmt = SqlStmt & CStr(GasBase.LEL_lo) & ","
            SqlStmt = SqlStmt & CStr(GasBase.LEL_hi) & ","

            SqlStmt = SqlStmt & CStr(GasBase.ppm_lo) & ","
            SqlStmt = SqlStmt & CStr(GasBase.ppm_hi) & ","

            SqlStmt = SqlStmt & CStr(GasBase.vol_lo) & ","
            SqlStmt = SqlStmt & CStr(GasBase.vol_hi) & ","

            SqlStmt = SqlStmt & CStr(GasBase.A1H) & ","

            For i = 0 To SensorCount - 1
                SqlStmt = SqlStmt & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "',"
                SqlStmt = SqlStmt & "'" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "',"
                SqlStmt = SqlStmt & IIf(GasLists(i).Enabled, "True", "False") & ","
                SqlStmt = SqlStmt & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"

                SqlStmt = SqlStmt & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                SqlStmt = SqlStmt & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"

                SqlStmt = SqlStmt & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"

                SqlStmt = SqlStmt & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"

                SqlStmt = SqlStmt & IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(SqlStmt)

        End If

        ' Each buffered event is looked up by header, gas number, date and alarm type, and is
        ' inserted only when no such row exists, so reading the same dump twice adds no duplicate
        ' events.
        For EventNo = 0 To mDataCount - 1

            SqlStmt = "SELECT count(*)"
            SqlStmt = SqlStmt & " FROM Alarm_Event"
            SqlStmt = SqlStmt & " Where RelNo=" & CheckSeqNo
            SqlStmt = SqlStmt & " And GasNo=" & GasDatas(EventNo).GasNo
            SqlStmt = SqlStmt & " And Dates=#" & Format(GasDatas(EventNo).Dates, LocaleDateFormat) & "#"
            SqlStmt = SqlStmt & " And Alarm_Type = " & GasDatas(EventNo).Events & ";"
            Rs = logOleDB.SelectSqlScalar(SqlStmt)

            If Rs = 0 Then
                ' Each event row takes one past the largest Alarm_Event sequence number, or 1 when
                ' that table is empty.
                SqlStmt = "SELECT MAX(SEQNO)+1"
                SqlStmt = SqlStmt & " FROM Alarm_Event"
                Rs = logOleDB.SelectSqlScalar(SqlStmt)

                If Rs Is DBNull.Value Then
                    SeqNo = 1
                Else
                    SeqNo = CLng(Rs)
                End If

                SqlStmt = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                SqlStmt = SqlStmt & CStr(SeqNo) & "," & CStr(CheckSeqNo) & ","
                SqlStmt = SqlStmt & CStr(GasDatas(EventNo).GasNo) & ","
                ' Gas number 15 is stored under the name Body; any other number is used directly
                ' as an index into GasLists to build the name and unit text, so it must lie within
                ' GasLists.
                If GasDatas(EventNo).GasNo = 15 Then
                    SqlStmt = SqlStmt & "'" & "Body" & "',"
                Else
                    SqlStmt = SqlStmt & "'" & Replace(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(EventNo).GasNo).Names, GasLists(GasDatas(EventNo).GasNo).Units, GasLists(GasDatas(EventNo).GasNo).FullScale, GasLists(GasDatas(EventNo).GasNo).Points), "'", "''") & "',"
                End If
                SqlStmt = SqlStmt & CStr(GasDatas(EventNo).Events) & ","
                SqlStmt = SqlStmt & "#" & Format(GasDatas(EventNo).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(SqlStmt)

            End If

        Next 'Event
    End Sub


End Class
