Imports DockingE2.General

Partial Public Class Welretro
	Inherits BaseDevice

    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As OleDbCon, ByVal cradle As String, ByVal calDatePc As Date)

        Dim i As Integer = 0
        Dim j As Integer
        ' CheckDuplicate returns the header sequence number to reuse, or a negative value, which
        ' makes the method create a new Log_Head row first; either way seqno becomes the RelNo of
        ' every bump row inserted below.
        Dim seqno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        Dim sqlstr As String
        If seqno < 0 Then
            ' The next header number is one past the current maximum, so a table whose largest
            ' SeqNo is 41 yields 42; an empty table gives NULL, read back as DBNull and replaced
            ' by 1.
            sqlstr = "SELECT MAX(SEQNO)+1"
            sqlstr &= " FROM Log_Head"
            Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
            If objSeq Is DBNull.Value Then
                seqno = 1
            Else
                seqno = objSeq
            End If
            ' The value list must follow this column order exactly: 22 fixed columns, then one
            ' Gas1 group and one Gas2 group of 21 columns each, filled by the sensor loop below.
            sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlstr &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlstr &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sqlstr &= ") Values ("
            sqlstr &= seqno & ","
            sqlstr &= "'Bump Test',"
            sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sqlstr &= 10 & ","
            sqlstr &= "'" & ToSqlText(Model) & "',"
            sqlstr &= "'" & ToSqlText(RomNumber.Read) & "',"
            sqlstr &= GasBase.Interval & ","
            sqlstr &= GasBase.Sampling & ","
            sqlstr &= "'-----',"
            sqlstr &= GasBase.Dcount & ","
            sqlstr &= GasBase.LunchBreak & ","
            sqlstr &= GasBase.LEL_lo & ","
            sqlstr &= GasBase.LEL_hi & ","
            sqlstr &= GasBase.ppm_lo & ","
            sqlstr &= GasBase.ppm_hi & ","
            sqlstr &= GasBase.vol_lo & ","
            sqlstr &= GasBase.vol_hi & ","
            sqlstr &= GasBase.A1H & ","
            For i = 0 To SensorCount - 1
                ' Each pass appends one sensor's 21 values in the order of one GasN column group;
                ' an empty name or unit is stored as a single space instead.
                sqlstr &= "'" & IIf(Len(GasLists(i).Names) > 0, ToSqlText(GasLists(i).Names), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sqlstr &= GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, ToSqlText(GasLists(i).Units), " ") & "','"
                sqlstr &= GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sqlstr &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sqlstr &= GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "',"
                sqlstr &= GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & ToSqlText(GasLists(i).IR_Hi_Unit) & "'"
                ' Only the last sensor closes the statement with ");"; every earlier sensor ends
                ' with a comma so the next group can follow.
                sqlstr &= IIf(i = SensorCount - 1, ");", ",")
            Next
            ' The header is written before any bump row so that seqno already refers to a stored
            ' Log_Head row.
            logOleDB.ExecuteSql(sqlstr)
        End If

        ' Each of the mCount history entries becomes at most one bump row, matched to the header
        ' by RelNo and its entry date.
        For j = 0 To mCount - 1
            sqlstr = "SELECT count(*)"
            sqlstr &= " FROM bump"
            sqlstr &= " Where RelNo=" & seqno
            sqlstr &= " And Dates=#" & Format(mDates(j), LocaleDateFormat) & "#"
            Dim obj As Object = logOleDB.SelectSqlScalar(sqlstr)
            ' An existing row with this RelNo and date makes the entry be skipped, so running the
            ' method again over the same history adds no duplicates.
            If obj = 0 Then
                ' Bump sequence numbers are derived like the header's, from the table's largest
                ' SeqNo plus one, or 1 when the table is empty.
                sqlstr = "SELECT MAX(SEQNO)+1"
                sqlstr &= " FROM bump"
                Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
                Dim bumpseq As Long
                If objSeq Is DBNull.Value Then
                    bumpseq = 1
                Else
                    bumpseq = objSeq
                End If
                sqlstr = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                sqlstr &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
                sqlstr &= ") Values ("
                sqlstr &= bumpseq & "," & seqno & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"

                ' Cradle, calDatePc and err are stored only when calDatePc is not #12/31/1899# and
                ' the entry is dated at or after it; an entry one hour after calDatePc takes them,
                ' one an hour before gets an empty cradle, #12/31/1899# and 0.
                If calDatePc <> #12/31/1899# Then
                    If mDates(j) >= calDatePc Then
                        ' WriteDates receives the current time of the write, while Dates keeps the
                        ' entry's own timestamp used by the duplicate check above.
                        sqlstr &= "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(j), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & ToSqlText(cradle) & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    Else
                        sqlstr &= "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(j), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                Else
                    sqlstr &= "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(j), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If
                For i = 0 To SensorCount - 1
                    ' Sensor settings come from GasLists(i) and are the same in every row, while
                    ' Before, After and BumpJudge come from GasDataHist(i, j) for sensor i and
                    ' history entry j, giving the 14 values of one GasN bump group.
                    sqlstr &= "'" & ToSqlText(GasLists(i).Names) & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "','" & GasLists(i).Points & "','" & ToSqlText(GasLists(i).Units) & "','" & GasLists(i).Ratio & "',"
                    sqlstr &= GasLists(i).Enabled & ",'" & GasDataHist(i, j).Before & "','" & GasDataHist(i, j).After & "'," & GasDataHist(i, j).BumpJudge & ","
                    sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & ToSqlText(GasLists(i).IR_Hi_Unit) & "'"
                    sqlstr &= IIf(i = SensorCount - 1, ");", ",")
                Next
                logOleDB.ExecuteSql(sqlstr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal, for example a'b
    ''' becomes a''b; Nothing becomes an empty string rather than raising an error.
    ''' </summary>
    Private Shared Function ToSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

End Class
