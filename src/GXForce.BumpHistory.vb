' Writes a device's bump-test history to the log database. It adds one Log_Head header row for the
' bump-test log and one bump row per stored test date. InsertBumpHist asks CheckDuplicate for an
' existing bump-test header and creates a header only when none is returned; every new bump row is
' then linked to that header through RelNo. Header values come from GasBase, per-sensor settings
' from GasLists, and each test's readings and judgement from GasDataHist, indexed by sensor and
' test. All SQL is built as text: SqlText doubles single quotes, and dates sit between #
' delimiters in LocaleDateFormat.
Partial Public Class GXForce
    Inherits BaseDevice

#Region "Local Variable declarations"

#End Region

    ''' <summary>
    ''' GasBase, GasLists, GasDataHist, mDates, mCount and SensorCount must already hold the
    ''' read-out data, since this method only reads them. cradle and calDatePc reach a bump row only
    ''' under the date check further down.
    ''' </summary>
    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As General.OleDbCon,
                                        ByVal cradle As String,
                                        ByVal calDatePc As Date)
        Dim i As Integer
        Dim sSql As String
        Dim cmdSelect As String
        Dim SqlScalar As Object
        Dim RelSeqNo As Long
        Dim lSeqNo As Long

        ' A non-negative result is taken as the SeqNo of a stored header, so no header is written
        ' and the bump rows attach to that SeqNo.
        RelSeqNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        If RelSeqNo < 0 Then

            ' The new header key is one past the largest Log_Head SeqNo. On an empty table MAX
            ' yields NULL, which the DBNull branch turns into 1.
            cmdSelect = "SELECT MAX(SEQNO)+1"
            cmdSelect = cmdSelect & " FROM Log_Head"

            SqlScalar = logOleDB.SelectSqlScalar(cmdSelect)
            If SqlScalar Is DBNull.Value Then
                RelSeqNo = 1
            Else
                RelSeqNo = CLng(SqlScalar)
            End If

            ' Value order below must match this column list: header fields first, then per sensor
            ' a 21-column block. Desit receives Digit and Third receives AlarmH.
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            'Add 4-Gas
            sSql &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSql &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSql &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSql &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSql &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSql &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sSql &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSql &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSql &= "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sSql &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
            sSql &= ") Values ("
            sSql &= RelSeqNo & ","

            sSql &= "'Bump Test',"
            ' The date is formatted with LocaleDateFormat inside # delimiters, so that format must
            ' be one the database reads as a date literal.
            sSql &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & SqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            ' Types holds the same bump-test header type that CheckDuplicate is asked about, which
            ' lets a later run find this header again.
            sSql &= HeaderTypeEnums.enumHeadBumpTest & ","
            sSql &= "'" & SqlText(Me.Model) & "',"
            sSql &= "'" & SqlText(Me.RomNumber.Read) & "',"

            sSql &= GasBase.Interval & ","
            sSql &= GasBase.Sampling & ","
            sSql &= "'-----',"
            sSql &= GasBase.Dcount & ","
            sSql &= GasBase.LunchBreak & ","
            sSql &= GasBase.LEL_lo & ","
            sSql &= GasBase.LEL_hi & ","

            sSql &= GasBase.ppm_lo & ","
            sSql &= GasBase.ppm_hi & ","
            sSql &= GasBase.vol_lo & ","
            sSql &= GasBase.vol_hi & ","
            sSql &= GasBase.A1H & ","

            'Add 4-Gas
            'Write Gas 1-4 Informaiton
            For i = 0 To SensorCount - 1
                ' An empty or Nothing name has Len 0 and is stored as a single space; the bump
                ' insert below keeps names as they are.
                sSql = sSql & "'" & SqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','"
                sSql = sSql & SqlText(GasLists(i).FullScale) & "','"
                sSql = sSql & SqlText(GasLists(i).Digit) & "',"
                ' Enabled is written as an unquoted True/False literal rather than as quoted text.
                sSql = sSql & IIf(GasLists(i).Enabled, "True", "False") & ","

                sSql = sSql & GasLists(i).Points & ",'"
                sSql = sSql & SqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"

                sSql = sSql & SqlText(GasLists(i).Max) & "','"
                sSql = sSql & SqlText(GasLists(i).Avr) & "','"
                sSql = sSql & SqlText(GasLists(i).Min) & "',"

                sSql = sSql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,"
                sSql = sSql & "#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sSql = sSql & SqlText(GasLists(i).Warning) & "','"
                sSql = sSql & SqlText(GasLists(i).Alarm) & "','"
                sSql = sSql & SqlText(GasLists(i).Stel) & "','"

                sSql = sSql & SqlText(GasLists(i).Twa) & "',"
                sSql = sSql & GasLists(i).Ratio & ",'"

                ' AlarmH fills the GasNThird column, matching its position in the column list.
                sSql = sSql & SqlText(GasLists(i).AlarmH) & "',"

                sSql = sSql & GasLists(i).IR_Hi_FullScale & ","
                sSql = sSql & GasLists(i).IR_Hi_Chg & ","
                sSql = sSql & GasLists(i).IR_Hi_Point & ",'"
                sSql = sSql & SqlText(GasLists(i).IR_Hi_Unit) & "'"

                ' Each sensor block ends with a comma except the last, which closes the value
                ' list. With SensorCount = 4, blocks 0 to 2 end in "," and block 3 ends in ");".
                sSql = sSql & IIf(i = SensorCount - 1, ");", ",")
            Next
            ' Runs only when a new header was built, so a reused header is never written again.
            logOleDB.ExecuteSql(sSql)

        End If

        ' Index i ties mDates(i) to column i of GasDataHist; both describe the same test.
        For i = 0 To mCount - 1
            'Confirm Dup
            sSql = "SELECT count(*)"
            sSql = sSql & " FROM bump"
            sSql = sSql & " Where RelNo=" & RelSeqNo
            ' Duplicates are matched on header link plus exact test date, so a repeated run skips
            ' tests already stored.
            sSql = sSql & " And Dates=#" & Format(mDates(i), LocaleDateFormat) & "#"

            SqlScalar = logOleDB.SelectSqlScalar(sSql)

            ' For example, with mCount = 3 and one of those dates already stored under RelSeqNo,
            ' only the other two dates are inserted.
            If SqlScalar = 0 Then
                ' Same MAX+1 scheme as the header, but applied to the bump table, with 1 used when
                ' the table is empty.
                sSql = "SELECT MAX(SEQNO)+1"
                sSql = sSql & " FROM bump"

                SqlScalar = logOleDB.SelectSqlScalar(sSql)
                If SqlScalar Is DBNull.Value Then
                    lSeqNo = 1
                Else
                    lSeqNo = CLng(SqlScalar)
                End If


                ' Each sensor adds 14 columns, and the loop below appends the 14 values in the
                ' same order.
                sSql = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                'Add 4-Gas
                sSql = sSql & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                sSql = sSql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                sSql = sSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                sSql = sSql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                sSql = sSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                sSql = sSql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                sSql = sSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                sSql = sSql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
                sSql = sSql & ") Values ("
                sSql = sSql & lSeqNo & "," & RelSeqNo
                sSql = sSql & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16)
                sSql = sSql & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16)
                sSql = sSql & "','" & SqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

                ' Cradle, Date_Pc and process_err are filled only when calDatePc is not 12/31/1899
                ' and the test date is on or after it. Otherwise they get '', 12/31/1899 and 0.
                If calDatePc <> #12/31/1899# Then
                    If mDates(i) >= calDatePc Then
                        sSql = sSql & "#" & Format(Now(), LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#,"
                        ' The cradle text has its quotes doubled inline; err is appended unquoted.
                        sSql = sSql & GasBase.LunchBreak & ",'" & Replace(cradle, "'", "''") & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    Else
                        sSql = sSql & "#" & Format(Now(), LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#,"
                        sSql = sSql & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                Else
                    ' WriteDates always gets the current time, while Dates keeps the device's own
                    ' test date.
                    sSql = sSql & "#" & Format(Now(), LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#,"
                    sSql = sSql & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If

                'Add 4-Gas
                'Write Gas 1-4 Informaiton
                For j = 0 To SensorCount - 1
                    sSql = sSql & "'" & SqlText(GasLists(j).Names) & "','"
                    sSql = sSql & SqlText(GasLists(j).FullScale) & "','"
                    sSql = sSql & SqlText(GasLists(j).Digit) & "','"
                    sSql = sSql & SqlText(GasLists(j).Points) & "','"
                    sSql = sSql & SqlText(GasLists(j).Units) & "','"
                    sSql = sSql & SqlText(GasLists(j).Ratio) & "',"
                    ' Concatenating a Boolean produces True or False, the same literals the header
                    ' insert writes.
                    sSql = sSql & GasLists(j).Enabled & ",'"

                    ' GasDataHist is indexed (sensor, test), the reverse order of the loop
                    ' nesting.
                    sSql = sSql & SqlText(GasDataHist(j, i).Before) & "','"
                    sSql = sSql & SqlText(GasDataHist(j, i).After) & "',"
                    sSql = sSql & GasDataHist(j, i).BumpJudge & ","

                    sSql = sSql & GasLists(j).IR_Hi_FullScale & ","
                    sSql = sSql & GasLists(j).IR_Hi_Chg & ","
                    sSql = sSql & GasLists(j).IR_Hi_Point & ",'"
                    sSql = sSql & SqlText(GasLists(j).IR_Hi_Unit) & "'"

                    ' Closes the statement after the last sensor, as in the header insert.
                    sSql = sSql & IIf(j = SensorCount - 1, ");", ",")
                Next
                ' Issues one INSERT per test date not already stored.
                logOleDB.ExecuteSql(sSql)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts the value with CStr and doubles each single quote so it can sit inside a quoted SQL
    ''' literal; for example, it's becomes it''s.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

End Class
