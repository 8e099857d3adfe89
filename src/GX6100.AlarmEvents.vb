Option Strict Off
Option Explicit On

Imports System.IO
Imports System.IO.Ports

Partial Public Class GX6100
    Inherits BaseDevice

#Region "Save Alarm Trend data to CenterDB"
    ''' <summary>
    ''' Insert Alarm Trend data to Log_Head table
    ''' </summary>
    ''' <param name="logOleDB"></param>
    ''' <remarks></remarks>
    Private Sub InsertAlarmTrend(ByVal logOleDB As General.OleDbCon)
        ' A result of 0 or more from CheckDuplicate means an Alarm header for this reading is
        ' already in Log_Head, so nothing is written. InsertAlarmEvent takes that same kind of
        ' result as the SeqNo of an existing header.
        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarm) >= 0 Then Exit Sub

        Dim i As Integer, FreeFileHandle As Integer
        Dim datafilename As String
        Dim sql As String, SeqNo As Long, obj As Object

        '讀取流水號計數器
        If GasBase.Names <> "" Then
            ' The trend file path is built from the data location's main file name plus "_Trend\",
            ' the serial number, the folder ID and the record name with m_TrendSuffix. When Names
            ' is empty this block is skipped, and Dcount keeps whatever value it already had.
            datafilename = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation()) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & _
                           ValideName(GasBase.Names) & m_TrendSuffix

            FreeFileHandle = FreeFile()
            ' The file is opened read-only in binary mode. This sub has no error handler, so a
            ' missing file raises to the caller.
            FileOpen(FreeFileHandle, datafilename, OpenMode.Binary, OpenAccess.Read)
            ' The file is counted in 32-byte records, then the event counters adjust the total.
            ' For example, a 3200-byte file gives 100, and with mEventCount 5 and mUnitEventCount
            ' 2 Dcount becomes 103.
            GasBase.Dcount = (LOF(FreeFileHandle) / 32) + mEventCount - mUnitEventCount
            FileClose(FreeFileHandle)
        End If

        '---------取得 SeqNo start----------------
        '
        '取得下一個 SeqNo
        sql = "SELECT MAX(SEQNO)+1"
        sql = sql & " FROM Log_Head"
        ' The next SeqNo is one above the current maximum. An empty Log_Head returns DBNull, so
        ' numbering starts at 1.
        obj = logOleDB.SelectSqlScalar(sql)
        If obj Is DBNull.Value Then
            SeqNo = 1
        Else
            SeqNo = CLng(obj)
        End If
        '
        '---------取得 SeqNo end-----------------

        sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
        sql = sql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit," & _
                    "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," & _
                    "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit," & _
                    "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit," & _
                    "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," & _
                    "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit," & _
                    "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit," & _
                    "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," & _
                    "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit," & _
                    "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit," & _
                    "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," & _
                    "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit," & _
                    "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit," & _
                    "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," & _
                    "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit," & _
                    "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,Gas6UpperLimit," & _
                    "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third," & _
                    "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit" & _
                    ") Values ("
        ' Values must follow the column list in the same order. The list names six gas groups of
        ' 22 columns each, so SensorCount gases have to fill exactly those groups for the
        ' statement to be valid.
        sql = sql & SeqNo & ","
        ' Single quotes are doubled so the text stays inside its SQL literal. An empty name is
        ' stored as one space, not as an empty string.
        sql = sql & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
        ' Dates are written as #...# date literals in LocaleDateFormat, the form the other date
        ' columns here also use.
        sql = sql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
        sql = sql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
        sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
        sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
        sql = sql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
        ' The Types column marks this header as an Alarm trend header. InsertAlarmEvent writes
        ' enumHeadAlarmEvent in the same column for event headers.
        sql = sql & DockingE2.General.mdlCalibrationStation.HeaderTypeEnums.enumHeadAlarm & ","
        sql = sql & "'" & Replace(Model, "'", "''") & "',"
        sql = sql & "'" & Replace(RomNumber.Read, "'", "''") & "',"
        sql = sql & GasBase.Interval & ","
        sql = sql & GasBase.Sampling & ","
        sql = sql & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
        ' This is the count worked out from the trend file length above.
        sql = sql & GasBase.Dcount & ","
        sql = sql & GasBase.LunchBreak & ","
        sql = sql & GasBase.LEL_lo & ","
        sql = sql & GasBase.LEL_hi & ","
        sql = sql & GasBase.ppm_lo & ","
        sql = sql & GasBase.ppm_hi & ","
        sql = sql & GasBase.vol_lo & ","
        sql = sql & GasBase.vol_hi & ","
        sql = sql & GasBase.A1H & ","

        For i = 0 To SensorCount - 1
            ' Name, full scale and digit go in as quoted text. Enabled is written as a bare True
            ' or False literal.
            sql = sql & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & _
            IIf(GasLists(i).Enabled = True, "True", "False") & ","
            ' Points is unquoted. Units gets the same quote doubling and single-space rule as the
            ' name.
            sql = sql & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','" & GasLists(i).Upper_Limit & "','"
            sql = sql & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
            ' The per-gas max and min timestamps use the same date-literal format as the header
            ' dates.
            sql = sql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
            ' Ratio is unquoted. AlarmH fills the GasNThird column.
            sql = sql & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
            ' The three IR high-range numbers are unquoted, and only the IR unit text is quoted
            ' and escaped.
            sql = sql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
            ' Only the last gas closes the statement with ");". With SensorCount 0, nothing closes
            ' it and the text ends at the comma after A1H.
            sql = sql & IIf(i = SensorCount - 1, ");", ",")
        Next
        logOleDB.ExecuteSql(sql)
    End Sub
#End Region

#Region "Read Event Logs"

    ''' <summary>
    ''' Set Event Logs and Save Alarm Event Data
    ''' </summary>
    ''' <param name="id">COM_Setting ID</param>
    ''' <param name="logOleDB">Save event log to CenterDB</param>
    ''' <param name="fpath">Read event log file path</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        Dim iCnt As Integer
        Dim freeFileHandle As Integer
        Try
            ' Every header and event written while reading the file shares this transaction. It is
            ' committed only once the whole scan succeeds.
            logOleDB.Begin()

            freeFileHandle = FreeFile()
            FileOpen(freeFileHandle, fpath, OpenMode.Binary, OpenAccess.Read)
            Dim vDat() As Byte
            Dim Offset As Long
            Dim sp As Long

            vDat = getFlashDump(freeFileHandle, EventAlarmSectorEp, 2)
            If (vDat(0) = &HFF) And (vDat(1) = &HFF) Then
                sp = EventAlarmSectorSp
            Else
                sp = EventAlarmSectorEp
            End If

            ' The scan steps through the alarm sector in LG_ALARM_EVENT_SZ blocks, from
            ' EventAlarmSectorSp to the end of the area that starts at EventAlarmSectorEp and runs
            ' EventAlarmSectorSz bytes.
            For i As Long = EventAlarmSectorSp To EventAlarmSectorEp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                ' Each block is read from the open dump file at its own offset.
                vDat = getFlashDump(freeFileHandle, i, LG_ALARM_EVENT_SZ)
                ' Only blocks that start with &HEE &HEE are treated as records. Any other block is
                ' skipped without being parsed.
                If (vDat(0) = &HEE) And (vDat(1) = &HEE) Then
                    Offset = (vDat(2) * 256 + vDat(3))
                    ' The header and event buffers are cleared per record, so nothing carries over
                    ' from the previous block.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    iCnt = 0
                    ' The block's header fields are parsed into the shared header state.
                    ' InsertAlarmEvent later reads that state through GasBase.
                    SetHeader(vDat, iCnt, logOleDB, HeaderTypeEnums.enumHeadAlarm)
                    ' Two further bytes are stepped over before the first event entry.
                    iCnt += 2
                    ' Event entries are read until a byte of &HFF is reached. SetEventData moves
                    ' iCnt forward by two per entry.
                    While vDat(iCnt) <> &HFF
                        ' A False result means an index ran out of range, which ends this record's
                        ' entries.
                        If Not SetEventData(vDat, iCnt, logOleDB) Then Exit While
                        ' Stops at the block boundary so vDat is never indexed past the block.
                        If iCnt = LG_ALARM_EVENT_SZ Then Exit While
                    End While
                    ' Each record's events are saved and the counter reset before the next block,
                    ' so every batch is tied to its own header.
                    If mDataCount > 0 Then
                        InsertAlarmEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next
            ' This writes any events still counted after the scan. Batches are already flushed per
            ' record inside the loop.
            If mDataCount > 0 Then
                InsertAlarmEvent(logOleDB)
                mDataCount = 0
            End If

            ' A 0 result means every header and event insert went through.
            logOleDB.CommitSubTrans()
            AlarmEventFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ' Any exception rolls back all inserts made since Begin and returns -9.
            logOleDB.RollbackSubTrans()
            AlarmEventFileRead = -9
        Finally
            ' The file handle is closed on both success and failure.
            FileClose(freeFileHandle)
        End Try
    End Function

    ''' <summary>
    ''' Set Event value to GasDatas
    ''' </summary>
    ''' <param name="vData"></param>
    ''' <param name="st">current index</param>
    ''' <param name="logOleDB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Try
            ' Each event is two bytes. The first is a gas byte offset by &H70, so &H72 gives gas 2
            ' and &H7F gives &HF, which InsertAlarmEvent stores as "Body".
            GasDatas(mDataCount).GasNo = vData(st) - &H70
            st += 1

            ' The second byte is turned into an event value by CheckToEventValue.
            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(CInt(vData(st)))
            st += 1

            ' Every event takes the date of the record header, not a time of its own.
            GasDatas(mDataCount).Dates = GasBase.Dates

            ' mDataCount is both the next free GasDatas slot and the number of events waiting for
            ' InsertAlarmEvent.
            mDataCount += 1

            SetEventData = True
        Catch ex As Exception
            ' An exception, such as GasDatas being full or vData ending, gives False. The caller
            ' then stops reading entries.
            SetEventData = False
        End Try
    End Function

    ''' <summary>
    ''' Save Alarm Event data to CenterDB
    ''' </summary>
    ''' <param name="logOleDB">The log Database used to save the result</param>
    ''' <remarks></remarks>
    Private Sub InsertAlarmEvent(ByVal logOleDB As General.OleDbCon)
        Dim i As Integer
        Dim seq As Long
        Dim obj As Object
        Dim itmp As Long
        Dim sql As String, vstr As String

        '讀取流水號計數器
        seq = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)
        ' A negative result means no event header exists yet, so one is created. Otherwise the
        ' existing header's SeqNo is reused as RelNo.
        If seq < 0 Then
            '---------取得 seq start----------------
            '
            '取得下一個 seq
            sql = "SELECT MAX(SEQNO)+1"
            sql = sql & " FROM Log_Head"
            ' New header numbers come from the same MAX+1 rule as trend headers, starting at 1 on
            ' an empty table.
            obj = logOleDB.SelectSqlScalar(sql)
            If obj Is DBNull.Value Then
                seq = 1
            Else
                seq = CLng(obj)
            End If
            '
            '---------取得 seq end----------------

            sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            ' This column list has no GasNUpperLimit, so each gas supplies 21 values here. The
            ' trend header supplies 22.
            sql = sql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit," & _
                        "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," & _
                        "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit," & _
                        "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit," & _
                        "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," & _
                        "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit," & _
                        "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit," & _
                        "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," & _
                        "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit," & _
                        "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit," & _
                        "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," & _
                        "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit," & _
                        "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit," & _
                        "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," & _
                        "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit," & _
                        "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit," & _
                        "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third," & _
                        "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit" & _
                        ") Values ("
            sql = sql & seq & ","
            ' Event headers always use the fixed name "Alarm Events" and FolderID "-----". The
            ' record's own name and folder are not used.
            sql = sql & "'Alarm Events',"
            sql = sql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sql = sql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sql = sql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' The Types value marks this row as an alarm-event header, not a trend header.
            sql = sql & DockingE2.General.mdlCalibrationStation.HeaderTypeEnums.enumHeadAlarmEvent & ","
            sql = sql & "'" & Replace(Model, "'", "''") & "',"
            sql = sql & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            sql = sql & GasBase.Interval & ","
            sql = sql & GasBase.Sampling & ","
            sql = sql & "'-----',"
            sql = sql & GasBase.Dcount & ","
            sql = sql & GasBase.LunchBreak & ","
            sql = sql & GasBase.LEL_lo & ","
            sql = sql & GasBase.LEL_hi & ","
            sql = sql & GasBase.ppm_lo & ","
            sql = sql & GasBase.ppm_hi & ","
            sql = sql & GasBase.vol_lo & ","
            sql = sql & GasBase.vol_hi & ","
            sql = sql & GasBase.A1H & ","
            For i = 0 To SensorCount - 1
                sql = sql & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & _
                IIf(GasLists(i).Enabled = True, "True", "False") & ","
                sql = sql & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                sql = sql & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sql = sql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sql = sql & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                sql = sql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                sql = sql & IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sql)
        End If

        Dim j As Long
        ' Each buffered event is checked against Alarm_Event before it is inserted. Reading the
        ' same dump again therefore adds no duplicate rows.
        For j = 0 To mDataCount - 1
            vstr = "SELECT count(*)"
            vstr = vstr & " FROM Alarm_Event"
            ' An event counts as a duplicate when RelNo, GasNo, the header date and Alarm_Type all
            ' match an existing row.
            vstr = vstr & " Where RelNo=" & seq
            vstr = vstr & " And GasNo=" & GasDatas(j).GasNo
            vstr = vstr & " And Dates=#" & Format(GasDatas(j).Dates, LocaleDateFormat) & "#"
            vstr = vstr & " And Alarm_Type = " & GasDatas(j).Events & ";"

            obj = logOleDB.SelectSqlScalar(vstr)
            ' Only when no match exists is a new row numbered and inserted.
            If obj = 0 Then
                vstr = "SELECT MAX(SEQNO)+1"
                vstr = vstr & " FROM Alarm_Event"
                ' Alarm_Event has its own SeqNo sequence, which starts at 1 when the table is
                ' empty.
                obj = logOleDB.SelectSqlScalar(vstr)
                If obj Is System.DBNull.Value Then
                    itmp = 1
                Else
                    itmp = CLng(obj)
                End If

                sql = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sql = sql & itmp & ","
                ' RelNo links the event to the Log_Head row found or created above.
                sql = sql & seq & ","
                sql = sql & GasDatas(j).GasNo & ","
                ' Gas number &HF is stored as "Body". Any other number is used directly as a
                ' GasLists index, so it has to fall inside that list.
                If GasDatas(j).GasNo = &HF Then
                    sql = sql & "'Body',"
                Else
                    ' The stored gas label combines the gas's name, units, full scale and decimal
                    ' points. Its quotes are doubled for the SQL literal.
                    sql = sql & "'" & Replace(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(j).GasNo).Names, GasLists(GasDatas(j).GasNo).Units, _
                                              GasLists(GasDatas(j).GasNo).FullScale, GasLists(GasDatas(j).GasNo).Points), "'", "''") & "',"
                End If

                sql = sql & GasDatas(j).Events & ","
                sql = sql & "#" & Format(GasDatas(j).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sql)
            End If
        Next
    End Sub
#End Region

End Class
