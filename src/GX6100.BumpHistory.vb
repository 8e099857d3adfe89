Imports System.Runtime.InteropServices
Imports DockingE2.General
Imports DockingE2.BaseCommunication

Partial Public Class GX6100
    Inherits BaseDevice

#Region "Types for Log Information"


#Region "Functions for Log History"

    ''' <summary>
    ''' Writes the bump-test history to the log database. It reuses or creates one Log_Head row,
    ''' then adds one bump row for each of the mCount records, skipping any record already stored
    ''' under that header with the same date.
    ''' </summary>
    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As OleDbCon, ByVal cradle As String, ByVal calDatePc As Date)

        Dim i As Integer
        Dim j As Integer
        Dim i64Seqno As Long
        Dim i64RelNo As Long
        ' A negative result means no header row exists yet, so a new one is built below. Any other
        ' value is used as RelNo for every bump row written by this call.
        i64RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        If i64RelNo < 0 Then
            'Insert Header
            Dim head_str As String
            Dim insertString As String
            Dim RetVal As Object
            ' MAX over an empty table yields NULL, which arrives as DBNull and is mapped to 1.
            ' Otherwise a highest SeqNo of 41 gives 42.
            head_str = "SELECT MAX(SEQNO)+1"
            head_str = head_str + " FROM Log_Head"
            RetVal = logOleDB.SelectSqlScalar(head_str)
            If RetVal Is DBNull.Value Then
                i64RelNo = 1
            Else
                ' Option Strict is off here, so the scalar object is converted implicitly to Long.
                i64RelNo = RetVal
            End If
            ' The statement pairs columns and values by position: 22 header columns, then 21 per
            ' gas. The columns name six gases, so the loop below fills them in order only when
            ' SensorCount is 6.
            insertString = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            insertString = insertString & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            insertString = insertString & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            insertString = insertString & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            insertString = insertString & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            insertString = insertString & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            insertString = insertString & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            insertString = insertString & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            insertString = insertString & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            insertString = insertString & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            insertString = insertString & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            insertString = insertString & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            insertString = insertString & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            insertString = insertString & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            insertString = insertString & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            insertString = insertString & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            insertString = insertString & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            insertString = insertString & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            insertString = insertString & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            insertString = insertString & ") Values ("
            insertString = insertString & i64RelNo & ","
            insertString = insertString & "'Bump Test',"
            ' Dates are written as #...# literals using LocaleDateFormat, so the database must
            ' parse that format as a date.
            insertString = insertString & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            insertString = insertString & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            insertString = insertString & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            insertString = insertString & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            insertString = insertString & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' The Types value is written without quotes, as a number.
            insertString = insertString & 10 & "," 'Bump History = 10
            insertString = insertString & "'" & Model & "',"
            insertString = insertString & "'" & RomNumber.Read & "',"
            insertString = insertString & GasBase.Interval & ","
            insertString = insertString & GasBase.Sampling & ","
            ' FolderID always gets the fixed text shown here for bump headers.
            insertString = insertString & "'-----',"
            insertString = insertString & GasBase.Dcount & ","
            insertString = insertString & GasBase.LunchBreak & ","
            insertString = insertString & GasBase.LEL_lo & ","
            insertString = insertString & GasBase.LEL_hi & ","
            insertString = insertString & GasBase.ppm_lo & ","
            insertString = insertString & GasBase.ppm_hi & ","
            insertString = insertString & GasBase.vol_lo & ","
            insertString = insertString & GasBase.vol_hi & ","
            insertString = insertString & GasBase.A1H & ","
            ' Each pass appends the 21 values for one gas in the same order as its column group.
            ' Text values are quoted and numbers and dates are not.
            For i = 0 To SensorCount - 1
                ' An empty name is stored as a single space. Single quotes are doubled so the name
                ' stays inside its SQL literal, for example O'2 becomes 'O''2'.
                insertString = insertString & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                insertString = insertString & GasLists(i).FullScale & "','"
                insertString = insertString & GasLists(i).Digit & "',"
                ' Enabled goes out as an unquoted True or False boolean literal.
                insertString = insertString & IIf(GasLists(i).Enabled, "True", "False") & ","
                insertString = insertString & GasLists(i).Points & ",'"
                insertString = insertString & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                insertString = insertString & GasLists(i).Max & "','"
                insertString = insertString & GasLists(i).Avr & "','"
                insertString = insertString & GasLists(i).Min & "',"
                insertString = insertString & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,"
                insertString = insertString & "#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                insertString = insertString & GasLists(i).Warning & "','"
                insertString = insertString & GasLists(i).Alarm & "','"
                insertString = insertString & GasLists(i).Stel & "','"
                insertString = insertString & GasLists(i).Twa & "',"
                ' Ratio is unquoted. The following Third column receives AlarmH.
                insertString = insertString & GasLists(i).Ratio & ",'"
                insertString = insertString & GasLists(i).AlarmH & "',"
                insertString = insertString & GasLists(i).IR_Hi_FullScale & ","
                insertString = insertString & GasLists(i).IR_Hi_Chg & ","
                insertString = insertString & GasLists(i).IR_Hi_Point & ",'"
                insertString = insertString & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' The last gas closes the statement with ");", and every other gas ends with a
                ' comma before the next group.
                insertString = insertString & IIf(i = (SensorCount - 1), ");", ",")
            Next

            logOleDB.ExecuteSql(insertString)
        End If
        'Insert Data
        For i = 0 To mCount - 1
            Dim tmp_str As String
            Dim rtnObj As Object

            ' Counts bump rows for this header at this exact record date. A nonzero count means
            ' the record was stored by an earlier run, so running the method again does not
            ' duplicate rows.
            tmp_str = "SELECT count(*)"
            tmp_str = tmp_str & " FROM bump"
            tmp_str = tmp_str & " Where RelNo=" & i64RelNo
            tmp_str = tmp_str & " And Dates=#" & Format(mDates(i), LocaleDateFormat) & "#"

            rtnObj = logOleDB.SelectSqlScalar(tmp_str)

            ' Late-bound comparison of the scalar object with 0; only a zero count leads to an
            ' insert.
            If rtnObj = 0 Then

                'bump系のログは多重書きがありえるので、i64SeqNo
                'にDBの最大値＋1を設定します。
                tmp_str = "SELECT MAX(SEQNO)+1"
                ' Each new row gets its own SeqNo from the whole bump table, not per header.
                tmp_str = tmp_str & " FROM bump"

                rtnObj = logOleDB.SelectSqlScalar(tmp_str)

                If rtnObj Is DBNull.Value Then
                    'no data in table
                    i64Seqno = 1
                Else
                    i64Seqno = rtnObj
                End If


                'Insert Bump
                Dim insertString As String
                ' There are 11 leading columns, then 14 per gas. As in the header insert, the
                ' values below must follow this column order exactly.
                insertString = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                insertString = insertString & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                insertString = insertString & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                insertString = insertString & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                insertString = insertString & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                insertString = insertString & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                insertString = insertString & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                insertString = insertString & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                insertString = insertString & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                insertString = insertString & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                insertString = insertString & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                insertString = insertString & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                insertString = insertString & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                insertString = insertString & ") Values ("
                insertString = insertString & i64Seqno & ","
                insertString = insertString & i64RelNo & ",'"
                insertString = insertString & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','"
                insertString = insertString & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','"
                insertString = insertString & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"

                ' #12/30/1899# is treated as "no cradle date". In that case, and for records dated
                ' before calDatePc, cradle is left empty, Date_Pc gets #12/31/1899# and
                ' process_err gets 0.
                If calDatePc <> #12/30/1899# Then
                    If mDates(i) >= calDatePc Then
                        ' Only records at or after calDatePc carry the cradle name (quotes
                        ' doubled), calDatePc as Date_Pc and err as process_err. WriteDates is the
                        ' current time in every case.
                        insertString = insertString & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & Replace(cradle, "'", "''") & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    Else
                        insertString = insertString & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                Else
                    insertString = insertString & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If
                For j = 0 To SensorCount - 1
                    ' Unlike the header insert, an empty name is written as an empty literal
                    ' rather than a space.
                    insertString = insertString & "'" & Replace(GasLists(j).Names, "'", "''") & "','"
                    insertString = insertString & GasLists(j).FullScale & "','"
                    insertString = insertString & GasLists(j).Digit & "','"
                    insertString = insertString & GasLists(j).Points & "','"
                    insertString = insertString & Replace(GasLists(j).Units, "'", "''") & "','"
                    insertString = insertString & GasLists(j).Ratio & "',"
                    ' The Boolean is concatenated directly, so VB turns it into the text True or
                    ' False.
                    insertString = insertString & GasLists(j).Enabled & ",'"
                    ' GasDataHist is indexed by sensor first and record second. Each row takes the
                    ' Before, After and BumpJudge values for record i across all sensors.
                    insertString = insertString & GasDataHist(j, i).Before & "','"
                    insertString = insertString & GasDataHist(j, i).After & "',"
                    insertString = insertString & GasDataHist(j, i).BumpJudge & ","
                    insertString = insertString & GasLists(j).IR_Hi_FullScale & ","
                    insertString = insertString & GasLists(j).IR_Hi_Chg & ","
                    insertString = insertString & GasLists(j).IR_Hi_Point & ",'"
                    insertString = insertString & Replace(GasLists(j).IR_Hi_Unit, "'", "''") & "'"
                    ' The final sensor closes the statement, so each bump row is one complete
                    ' INSERT.
                    insertString = insertString & IIf(j = (SensorCount - 1), ");", ",")
                Next

                ' Each record is written as a separate statement. A failure on one record does not
                ' undo rows already inserted for earlier records or the header.
                logOleDB.ExecuteSql(insertString)
            Else
                'not anything
            End If
        Next
    End Sub

#End Region 'Functions for Log History

#End Region 'Types for Log Information

End Class
