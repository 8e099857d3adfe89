Imports DockingBase.Common
Imports DockingBase
Imports DockingE2.General
Imports DockingE2.mdlCalibrationStation
Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Writes one bump-test history into the log database: it finds or creates a 'Bump Test' header
    ''' row in Log_Head, then adds one bump row per stored record (0 to mCount-1) that carries the
    ''' header's RelNo. A record is added only if the table has no row with the same RelNo and
    ''' record date, so running this again for the same data adds no rows.
    ''' </summary>
    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As OleDbCon, ByVal cradle As String, ByVal calDatePc As Date)
        Dim i As Integer
        Dim RelNo As Long
        Dim SeqNo As Long
        ' A negative result means no matching header exists, so one is inserted below. Otherwise
        ' the returned number is reused as the RelNo of every bump row.
        RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        If RelNo < 0 Then 'Add a new entry in header
            Dim Sql As String

            ' The new header number is the current maximum SeqNo plus one. For example, a maximum
            ' of 41 gives 42. An empty table makes MAX return NULL, which is handled below by
            ' starting at 1.
            Sql = "SELECT MAX(SEQNO)+1"
            Sql = Sql & " FROM Log_Head"

            Dim myrelno As Object
            myrelno = logOleDB.SelectSqlScalar(Sql)
            If myrelno Is DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(myrelno)
            End If


            ' Each gas adds 21 values in the order of one GasN column group, and the loop below
            ' closes the statement after the last sensor. Digit is stored in GasNDesit and AlarmH
            ' in GasNThird.
            Sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            Sql = Sql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            Sql = Sql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            Sql = Sql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            Sql = Sql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            Sql = Sql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            Sql = Sql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            Sql = Sql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            Sql = Sql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            Sql = Sql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            Sql = Sql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            Sql = Sql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            Sql = Sql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            Sql = Sql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            Sql = Sql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            Sql = Sql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            Sql = Sql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            Sql = Sql & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            Sql = Sql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            Sql = Sql & ") Values ("
            Sql = Sql & RelNo & ","
            Sql = Sql & "'Bump Test',"

            ' Dates are wrapped in # so they are date literals in the SQL text, formatted with
            ' LocaleDateFormat.
            Sql = Sql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            Sql = Sql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            Sql = Sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            Sql = Sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            Sql = Sql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' Types is always written as 10 and FolderID as '-----' for bump headers.
            Sql = Sql & 10 & ","
            Sql = Sql & "'" & EscapeSqlText(Model) & "',"
            Sql = Sql & "'" & EscapeSqlText(RomNumber.Read) & "',"
            Sql = Sql & GasBase.Interval & ","
            Sql = Sql & GasBase.Sampling & ","
            Sql = Sql & "'-----'" & ","
            Sql = Sql & GasBase.Dcount & ","
            Sql = Sql & GasBase.LunchBreak & ","
            Sql = Sql & GasBase.LEL_lo & ","
            Sql = Sql & GasBase.LEL_hi & ","
            Sql = Sql & GasBase.ppm_lo & ","
            Sql = Sql & GasBase.ppm_hi & ","
            Sql = Sql & GasBase.vol_lo & ","
            Sql = Sql & GasBase.vol_hi & ","
            Sql = Sql & GasBase.A1H & ","

            For i = 0 To SensorCount - 1
                ' An empty gas name or unit is stored as one space, not as an empty string.
                ' Enabled becomes the literal True or False.
                Sql = Sql & "'" & EscapeSqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & EscapeSqlText(GasLists(i).FullScale) & "','" & EscapeSqlText(GasLists(i).Digit) & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                Sql = Sql & GasLists(i).Points & ",'" & EscapeSqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                Sql = Sql & EscapeSqlText(GasLists(i).Max) & "','" & EscapeSqlText(GasLists(i).Avr) & "','" & EscapeSqlText(GasLists(i).Min) & "',"
                Sql = Sql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                Sql = Sql & EscapeSqlText(GasLists(i).Warning) & "','" & EscapeSqlText(GasLists(i).Alarm) & "','" & EscapeSqlText(GasLists(i).Stel) & "','" & EscapeSqlText(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ",'" & EscapeSqlText(GasLists(i).AlarmH) & "',"
                Sql = Sql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & EscapeSqlText(GasLists(i).IR_Hi_Unit) & "'"
                ' A comma follows each gas group except the last, which closes the values list
                ' instead.
                Sql = Sql & IIf(i = SensorCount - 1, ");", ",")
            Next

            ' The header is inserted before any bump row, so the RelNo those rows reference
            ' already exists in Log_Head.
            logOleDB.ExecuteSql(Sql)
        End If

        ' Record i takes its date from mDates(i) and its readings from column i of GasDataHist.
        For i = 0 To mCount - 1
            Dim Sql As String

            Sql = "SELECT count(*)"
            Sql = Sql & " FROM bump"
            Sql = Sql & " Where RelNo=" & RelNo
            ' RelNo together with the record date is the duplicate key. A record whose date is
            ' already stored under this header is skipped.
            Sql = Sql & " And Dates=#" & Format(mDates(i), LocaleDateFormat) & "#"

            Dim mycount As Object
            mycount = logOleDB.SelectSqlScalar(Sql)
            If mycount = 0 Then
                ' Same max-plus-one numbering as the header, but counted separately in the bump
                ' table.
                Sql = "SELECT MAX(SEQNO)+1"
                Sql = Sql & " FROM bump"

                Dim myseq As Object
                myseq = logOleDB.SelectSqlScalar(Sql)
                If myseq Is DBNull.Value Then
                    SeqNo = 1
                Else
                    SeqNo = CLng(myseq)
                End If

                Sql = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                Sql = Sql & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                Sql = Sql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                Sql = Sql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                Sql = Sql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                Sql = Sql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                Sql = Sql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                Sql = Sql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                Sql = Sql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                Sql = Sql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                Sql = Sql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                Sql = Sql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                Sql = Sql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                Sql = Sql & ") Values ("
                Sql = Sql & SeqNo & "," & RelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                ' #12/31/1899# means there is no PC calibration date. If there is none, or the
                ' record is older than calDatePc, the cradle is blank, Date_Pc is that same date
                ' and process_err is 0. Example: with calDatePc on 1 March, a record from 5 March
                ' gets the cradle, calDatePc and err, while a record from 28 February gets the
                ' blank values.
                If calDatePc <> #12/31/1899# Then
                    If mDates(i) >= calDatePc Then
                        ' Single quotes in the cradle text are doubled so it stays inside one SQL
                        ' string literal. WriteDates is the current time, and Dates is the
                        ' record's own time.
                        Sql = Sql & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & Replace(cradle, "'", "''") & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    Else
                        Sql = Sql & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                Else
                    Sql = Sql & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If

                For j As Integer = 0 To SensorCount - 1
                    ' Unlike the header, Points and Ratio are written here as quoted text.
                    Sql = Sql & "'" & EscapeSqlText(GasLists(j).Names) & "','" & EscapeSqlText(GasLists(j).FullScale) & "','" & EscapeSqlText(GasLists(j).Digit) & "','" & EscapeSqlText(GasLists(j).Points) & "','" & EscapeSqlText(GasLists(j).Units) & "','" & EscapeSqlText(GasLists(j).Ratio) & "',"
                    ' Concatenating the Boolean Enabled produces True or False. Before, After and
                    ' BumpJudge come from GasDataHist, indexed by gas j and record i.
                    Sql = Sql & GasLists(j).Enabled & ",'" & EscapeSqlText(GasDataHist(j, i).Before) & "','" & EscapeSqlText(GasDataHist(j, i).After) & "'," & GasDataHist(j, i).BumpJudge & ","
                    Sql = Sql & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & EscapeSqlText(GasLists(j).IR_Hi_Unit) & "'"
                    Sql = Sql & IIf(j = SensorCount - 1, ");", ",")
                Next

                logOleDB.ExecuteSql(Sql)
            Else
                Continue For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Doubles every single quote after converting to text, so values placed between quotes in the
    ''' SQL text cannot end the literal early. For example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

End Class
