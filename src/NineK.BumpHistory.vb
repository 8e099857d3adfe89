' Writes a bump-test session to the log database as literal SQL text run through logOleDB: one
' header row in Log_Head, then one bump row per stored test record. CheckDuplicate is asked for
' the header first, and only a negative result creates a new header, so every bump row is tied to
' either an existing or a freshly numbered header through RelNo. Both tables number new rows as
' the current MAX(SEQNO)+1, or 1 when the table is empty. Values are read from GasBase, GasLists,
' GasDataHist and mDates as already held on this instance.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class NineK
	Inherits DockingE2.BaseDevice
	
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Function QuoteText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
	
	
	'Insert bump test data hist
    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As General.OleDbCon, ByVal cradle As String, ByVal calDatePc As Date)
		
		Dim I As Integer
		Dim J As Integer
        Dim BumpSeqNo As Long
        Dim RelNo As Long
        Dim strSQL As String
		
        ' A non-negative result is taken as the SeqNo of an existing matching header, and the
        ' header insert below is skipped.
        RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
		
		
        ' MAX(SEQNO)+1 yields NULL on an empty table, which arrives as DBNull and maps to 1; with
        ' a highest SeqNo of 41 the new header gets 42.
        If RelNo < 0 Then
            Dim MaxID As Object
            strSQL = "SELECT MAX(SEQNO)+1"
            strSQL = strSQL & " FROM Log_Head"
            MaxID = logOleDB.SelectSqlScalar(strSQL)
            If MaxID Is System.DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(MaxID)
            End If
            
            ' Types is always 10 and FolderID is always '-----' for bump-test headers. The column
            ' list names six gas slots, one per sensor (SensorCount = 6).
            strSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum," & _
                     "[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi," & _
                     "A1H," & _
                     "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit," & _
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
                     ") Values (" & RelNo & ",'Bump Test',#" & VB.Format(GasBase.Dates, LocaleDateFormat) & "#,#" & VB.Format(GasBase.Last, LocaleDateFormat) & "#,'" & _
                     g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "'," & _
                     10 & ",'" & QuoteText(Model) & "','" & QuoteText(RomNumber.Read) & "'," & GasBase.Interval & "," & GasBase.Sampling & ",'-----'," & GasBase.Dcount & "," & GasBase.LunchBreak & "," & GasBase.LEL_lo & "," & GasBase.LEL_hi & "," & GasBase.ppm_lo & "," & GasBase.ppm_hi & "," & GasBase.vol_lo & "," & GasBase.vol_hi & "," & _
                    GasBase.A1H & ","
            ' Appends one group of header values per sensor slot, in the same order as the column
            ' list above, so SensorCount must match the six named slots or the column and value
            ' counts differ.
            For I = 0 To SensorCount - 1
                ' Empty names and units are written as a single space, and Enabled is written as
                ' the literal True or False.
                strSQL = strSQL & "'" & QuoteText(VB.IIf(Len(GasLists(I).Names) > 0, GasLists(I).Names, " ")) & "','" & QuoteText(GasLists(I).FullScale) & "','" & QuoteText(GasLists(I).Digit) & "'," & VB.IIf(GasLists(I).Enabled = True, "True", "False") & ","
                strSQL = strSQL & GasLists(I).Points & ",'" & QuoteText(VB.IIf(Len(GasLists(I).Units) > 0, GasLists(I).Units, " ")) & "','"
                strSQL = strSQL & QuoteText(GasLists(I).Max) & "','" & QuoteText(GasLists(I).Avr) & "','" & QuoteText(GasLists(I).Min) & "',"
                ' Dates go between # delimiters, formatted with LocaleDateFormat, in the same way
                ' as the header's Dates and Last.
                strSQL = strSQL & "#" & VB.Format(GasLists(I).MaxDate, LocaleDateFormat) & "#,#" & VB.Format(GasLists(I).MinDate, LocaleDateFormat) & "#,'"
                strSQL = strSQL & QuoteText(GasLists(I).Warning) & "','" & QuoteText(GasLists(I).Alarm) & "','" & QuoteText(GasLists(I).Stel) & "','" & QuoteText(GasLists(I).Twa) & "'," & GasLists(I).Ratio & ",'" & QuoteText(GasLists(I).AlarmH) & "',"
                strSQL = strSQL & GasLists(I).IR_Hi_FullScale & "," & GasLists(I).IR_Hi_Chg & "," & GasLists(I).IR_Hi_Point & ",'" & QuoteText(GasLists(I).IR_Hi_Unit) & "'"
                ' Only the last slot closes the Values list; with six slots, slots 0 to 4 end in a
                ' comma and slot 5 ends in ");".
                strSQL = strSQL & VB.IIf(I = SensorCount - 1, ");", ",")
            Next I
            logOleDB.ExecuteSQL(strSQL)
        End If

        ' mDates(J) and GasDataHist(I, J) share the record index J, so the loop runs over mCount
        ' test records.
        For J = 0 To mCount - 1

            strSQL = "SELECT count(*)"
            strSQL = strSQL & " FROM bump"
            strSQL = strSQL & " Where RelNo=" & RelNo
            strSQL = strSQL & " And Dates=#" & VB.Format(mDates(J), LocaleDateFormat) & "#"

            Dim ExistSeq As Object
            ExistSeq = logOleDB.SelectSqlScalar(strSQL)
            ' A record already stored under the same RelNo and Dates is skipped, so running the
            ' method again for the same session adds no duplicate bump rows.
            If ExistSeq = 0 Then

                Dim MaxID1 As Object
                ' The next number is read inside the loop after each earlier insert, so two new
                ' records in one call get consecutive numbers such as 10 and 11.
                strSQL = "SELECT MAX(SEQNO)+1"
                strSQL = strSQL & " FROM bump"
                MaxID1 = logOleDB.SelectSqlScalar(strSQL)
                If MaxID1 Is System.DBNull.Value Then
                    BumpSeqNo = 1
                Else
                    BumpSeqNo = CLng(MaxID1)
                End If
                strSQL = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                strSQL = strSQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                strSQL = strSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                strSQL = strSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                strSQL = strSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                strSQL = strSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                strSQL = strSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                strSQL = strSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                strSQL = strSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                strSQL = strSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                strSQL = strSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                strSQL = strSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                strSQL = strSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                strSQL = strSQL & ") Values ("
                ' UserID, StationID and SerialNo are written with the same helpers and lengths as
                ' in the header row, so both rows carry the same identity values.
                strSQL = strSQL & BumpSeqNo & "," & RelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

                ' WriteDates is always Now, and Dates is the record's own time; the cradle,
                ' calDatePc and err values are written only when calDatePc differs from the
                ' literal date and the record is dated on or after calDatePc.
                If calDatePc <> #12/31/1899# Then
                    If mDates(J) >= calDatePc Then
                        strSQL = strSQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(J), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & QuoteText(cradle) & "',#" & VB.Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    Else
                        ' Records dated before calDatePc get an empty cradle, the literal date and
                        ' a process_err of 0, the same as when no calDatePc is given.
                        strSQL = strSQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(J), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                Else
                    strSQL = strSQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(J), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If

                ' Unlike the header, Points and Ratio are written here as quoted text, and empty
                ' names or units are not replaced by a space.
                For I = 0 To SensorCount - 1
                    strSQL = strSQL & "'" & QuoteText(GasLists(I).Names) & "','" & QuoteText(GasLists(I).FullScale) & "','" & QuoteText(GasLists(I).Digit) & "','" & QuoteText(GasLists(I).Points) & "','" & QuoteText(GasLists(I).Units) & "','" & QuoteText(GasLists(I).Ratio) & "',"
                    strSQL = strSQL & GasLists(I).Enabled & ",'" & QuoteText(GasDataHist(I, J).Before) & "','" & QuoteText(GasDataHist(I, J).After) & "'," & GasDataHist(I, J).BumpJudge & ","
                    strSQL = strSQL & GasLists(I).IR_Hi_FullScale & "," & GasLists(I).IR_Hi_Chg & "," & GasLists(I).IR_Hi_Point & ",'" & QuoteText(GasLists(I).IR_Hi_Unit) & "'"

                    ' Closes the Values list after the last sensor slot, as in the header insert.
                    strSQL = strSQL & VB.IIf(I = SensorCount - 1, ");", ",")
                Next I
                ' Each record is inserted on its own, so a failure part way through leaves the
                ' records stored so far in the bump table.
                logOleDB.ExecuteSQL(strSQL)
            Else
            End If
        Next J

    End Sub
End Class
