' Writes device log records into an OLE DB database through hand-built SQL strings, with dates as
' #…# literals in LocaleDateFormat and text escaped by SqlLiteral or g_ClsOther helpers. Both
' insert routines follow one path: CheckDuplicate decides whether a Log_Head header row is needed,
' a new header key is taken as MAX(SeqNo)+1, the header is inserted, and a detail row (Leak or
' Alarm_Check) is linked to it through RelNo. The two lookup functions scan LIData along its
' second dimension for a matching entry and fall back to index 1 when nothing matches.
Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal, e.g. it's
    ''' becomes it''s; Nothing becomes an empty string rather than raising.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Stores one leak snapshot as a header row plus a Leak detail row, and only when
    ''' CheckDuplicate reports no existing header; otherwise nothing at all is written.
    ''' </summary>
    Private Sub InsertLeakSnap(ByVal logOleDB As General.OleDbCon)
        Dim i As Integer
        Dim SeqNumber As Long
        Dim NewSeqNo As Long
        ' A negative result means no matching header exists; any value of zero or more skips both
        ' inserts, so calling this twice for the same snapshot adds no rows.
        SeqNumber = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadLeakSnapShot)
        If SeqNumber < 0 Then
            Dim SQL As String
            ' The next key is one past the current maximum, e.g. a highest SeqNo of 41 gives 42;
            ' on an empty table MAX returns NULL, which arrives as DBNull and is turned into 1.
            SQL = "SELECT MAX(SEQNO)+1"
            SQL = SQL & " FROM Log_Head"
            Dim Obj As Object
            Obj = logOleDB.SelectSqlScalar(SQL)
            If Obj Is System.DBNull.Value Then
                SeqNumber = 1
            Else
                SeqNumber = CType(Obj, Long)
            End If
            ' Each gas group here has 21 columns, and the values appended in the loop below must
            ' follow exactly this column order; Model is the last column and is filled by the
            ' closing literal after the loop.
            SQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            SQL = SQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            SQL = SQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            SQL = SQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            SQL = SQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            SQL = SQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            SQL = SQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            SQL = SQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            SQL = SQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            SQL = SQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            SQL = SQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            SQL = SQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            SQL = SQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            SQL = SQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            SQL = SQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            SQL = SQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            SQL = SQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            SQL = SQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            SQL = SQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            SQL = SQL & "Model) Values ("
            SQL = SQL & SeqNumber & ","
            ' Len of an empty or Nothing name is 0, so a single space is stored instead of an
            ' empty string.
            SQL = SQL & "'" & IIf(Len(Me.GasBase.Names) > 0, SqlLiteral(Me.GasBase.Names), " ") & "',"
            SQL = SQL & "#" & Format(Me.GasBase.Dates, LocaleDateFormat) & "#,"
            SQL = SQL & "#" & Format(Me.GasBase.Last, LocaleDateFormat) & "#,"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "',"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "',"
            SQL = SQL & "'" & SqlLiteral(g_ClsOther.ChkNulls(Me.GasBase.SerialNo, 20)) & "',"
            ' Header type code 13 is written for this record; InsertAlarmCheck writes 15 in the
            ' same column.
            SQL = SQL & 13 & ","
            SQL = SQL & "'" & Me.RomNumber.Read & "',"
            SQL = SQL & Me.GasBase.Interval & ","
            SQL = SQL & Me.GasBase.Sampling & ","
            SQL = SQL & "'" & IIf(Len(Me.GasBase.FolderID) > 0, SqlLiteral(Me.GasBase.FolderID), " ") & "',"
            ' Dcount is fixed at 1 here, whereas InsertAlarmCheck stores GasBase.Dcount.
            SQL = SQL & "1,"
            SQL = SQL & Me.GasBase.LunchBreak & ","
            SQL = SQL & Me.GasBase.LEL_lo & ","
            SQL = SQL & Me.GasBase.LEL_hi & ","
            SQL = SQL & Me.GasBase.ppm_lo & ","
            SQL = SQL & Me.GasBase.ppm_hi & ","
            SQL = SQL & Me.GasBase.vol_lo & ","
            SQL = SQL & Me.GasBase.vol_hi & ","
            SQL = SQL & Me.GasBase.A1H & ","
            ' The column list names six gas groups, one per sensor (SensorCount = 6).
            For i = 0 To Me.SensorCount - 1
                ' Enabled goes in unquoted as True or False, while FullScale and Digit are quoted
                ' as text; every group ends with a comma so the value list runs on into the Model
                ' literal.
                SQL = SQL & "'" & IIf(Len(Me.GasLists(i).Names) > 0, SqlLiteral(Me.GasLists(i).Names), " ") & "','" & Me.GasLists(i).FullScale & "','" & Me.GasLists(i).Digit & "'," & IIf(Me.GasLists(i).Enabled, "True", "False") & ","
                SQL = SQL & Me.GasLists(i).Points & ",'" & IIf(Len(Me.GasLists(i).Units) > 0, SqlLiteral(Me.GasLists(i).Units), " ") & "','"
                SQL = SQL & Me.GasLists(i).Max & "','" & Me.GasLists(i).Avr & "','" & Me.GasLists(i).Min & "',"
                SQL = SQL & "#" & Format(Me.GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(Me.GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                ' AlarmH fills the GasNThird column, which follows Ratio in the column list.
                SQL = SQL & Me.GasLists(i).Warning & "','" & Me.GasLists(i).Alarm & "','" & Me.GasLists(i).Stel & "','" & Me.GasLists(i).Twa & "'," & Me.GasLists(i).Ratio & ",'" & Me.GasLists(i).AlarmH & "',"
                SQL = SQL & Me.GasLists(i).IR_Hi_FullScale & "," & Me.GasLists(i).IR_Hi_Chg & "," & Me.GasLists(i).IR_Hi_Point & ",'" & SqlLiteral(Me.GasLists(i).IR_Hi_Unit) & "',"
            Next
            ' Model is written as a fixed literal here rather than taken from Me.Model.
            SQL = SQL & "'GX-6100');"
            logOleDB.ExecuteSql(SQL)


            ' Leak keeps its own SeqNo sequence, independent of the Log_Head key computed above,
            ' using the same MAX+1 rule with 1 for an empty table.
            SQL = "SELECT MAX(SEQNO)+1"
            SQL = SQL & " FROM Leak"
            Obj = logOleDB.SelectSqlScalar(SQL)
            If Obj Is System.DBNull.Value Then
                NewSeqNo = 1
            Else
                NewSeqNo = CType(Obj, Long)
            End If
            SQL = "Insert Into Leak (SeqNo,"
            SQL = SQL & "RelNo, UserID, StationID, SerialNo, WriteDates, Dates, Mode,"
            SQL = SQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            SQL = SQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            SQL = SQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            SQL = SQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            SQL = SQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts) values ("
            ' NewSeqNo is the Leak row's own key and SeqNumber goes into RelNo, tying the snapshot
            ' to the header just inserted.
            SQL = SQL & NewSeqNo & "," & SeqNumber & ","
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "',"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "',"
            SQL = SQL & "'" & SqlLiteral(g_ClsOther.ChkNulls(Me.GasBase.SerialNo, 20)) & "',"
            ' WriteDates records the PC clock at insert time, while Dates repeats the device's own
            ' GasBase.Dates.
            SQL = SQL & "#" & Format$(Now, LocaleDateFormat) & "#,"
            SQL = SQL & "#" & Format(Me.GasBase.Dates, LocaleDateFormat) & "#,"

            ' Mode is PEAK only when LunchBreak equals 2; any other value, e.g. 0, stores BASE.
            SQL = SQL & IIf(Me.GasBase.LunchBreak = 2, "'PEAK'", "'BASE'") & ","
            ' Leak has five gas groups, fewer than SensorCount (6), so this loop stops at the
            ' table's fifth group and the sixth sensor is not stored here.
            For i = 0 To 4
                ' Value order here is Name, Full, Desit, Point, Unit, Enable, val, sts, matching
                ' the Leak column list, which puts Unit before Enable unlike the Log_Head insert.
                SQL = SQL & "'" & IIf(Len(Me.GasLists(i).Names) > 0, SqlLiteral(Me.GasLists(i).Names), " ") & "','"
                SQL = SQL & Me.GasLists(i).FullScale & "','"
                SQL = SQL & Me.GasLists(i).Digit & "',"
                SQL = SQL & Me.GasLists(i).Points & ",'"
                SQL = SQL & IIf(Len(Me.GasLists(i).Units) > 0, SqlLiteral(Me.GasLists(i).Units), " ") & "',"
                SQL = SQL & IIf(Me.GasLists(i).Enabled, "True", "False") & ",'"
                ' Values is stored quoted as text, while Events is appended unquoted.
                SQL = SQL & Me.GasDatasSnap(i).Values & "',"
                ' On the last entry (i = 4) this closes the statement. The leak insert has no
                ' trailing Model column, unlike the header insert.
                SQL = SQL & Me.GasDatasSnap(i).Events & IIf(i = 4, ");", ",")
            Next
            logOleDB.ExecuteSql(SQL)

        End If
    End Sub

    ''' <summary>
    ''' Ensures a header exists for the alarm check, then adds one Alarm_Check row per pair of
    ''' header key and calibration date, recording the cradle and the LED, buzzer and vibrator
    ''' results.
    ''' </summary>
    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As General.OleDbCon,
        ByVal cradle As String,
        ByVal calDatePc As Date,
        ByVal LEDResult As Integer,
        ByVal BuzzerResult As Integer,
        ByVal VibratorResult As Integer)
        Dim i As Integer
        Dim SeqNumber As Long
        Dim NewSeqNo As Long
        Dim SQL As String
        Dim Obj As Object
        SeqNumber = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmCheck)
        If SeqNumber < 0 Then
            SQL = "SELECT MAX(SEQNO)+1"
            SQL = SQL & " FROM Log_Head"
            Obj = logOleDB.SelectSqlScalar(SQL)
            If Obj Is System.DBNull.Value Then
                SeqNumber = 1
            Else
                SeqNumber = CType(Obj, Long)
            End If
            ' Unlike the leak header, Model sits right after Types and there is no Third column,
            ' so each gas group carries 20 values.
            SQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            SQL = SQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            SQL = SQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            SQL = SQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            SQL = SQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            SQL = SQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            SQL = SQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            SQL = SQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            SQL = SQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,"
            SQL = SQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            SQL = SQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            SQL = SQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,"
            SQL = SQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            SQL = SQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            SQL = SQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,"
            SQL = SQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            SQL = SQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            SQL = SQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,"
            SQL = SQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            SQL = SQL & ") Values ("
            SQL = SQL & SeqNumber & ","
            ' Names is the fixed text Alarm Check instead of the device name.
            SQL = SQL & "'Alarm Check',"
            SQL = SQL & "#" & Format(Me.GasBase.Dates, LocaleDateFormat) & "#,"
            SQL = SQL & "#" & Format(Me.GasBase.Last, LocaleDateFormat) & "#,"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "',"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "',"
            SQL = SQL & "'" & SqlLiteral(g_ClsOther.ChkNulls(Me.GasBase.SerialNo, 20)) & "',"
            SQL = SQL & 15 & ","
            SQL = SQL & "'" & SqlLiteral(Me.Model) & "',"
            SQL = SQL & "'" & Me.RomNumber.Read & "',"
            SQL = SQL & Me.GasBase.Interval & ","
            SQL = SQL & Me.GasBase.Sampling & ","
            ' FolderID is stored as the fixed placeholder -----.
            SQL = SQL & "'-----',"
            SQL = SQL & Me.GasBase.Dcount & ","
            SQL = SQL & Me.GasBase.LunchBreak & ","
            SQL = SQL & Me.GasBase.LEL_lo & ","
            SQL = SQL & Me.GasBase.LEL_hi & ","
            SQL = SQL & Me.GasBase.ppm_lo & ","
            SQL = SQL & Me.GasBase.ppm_hi & ","
            SQL = SQL & Me.GasBase.vol_lo & ","
            SQL = SQL & Me.GasBase.vol_hi & ","
            SQL = SQL & Me.GasBase.A1H & ","
            ' Six gas groups are listed here, one per sensor, with no Third column.
            For i = 0 To Me.SensorCount - 1
                SQL = SQL & "'" & IIf(Len(Me.GasLists(i).Names) > 0, SqlLiteral(Me.GasLists(i).Names), " ") & "','"
                SQL = SQL & Me.GasLists(i).FullScale & "','"
                SQL = SQL & Me.GasLists(i).Digit & "',"
                SQL = SQL & IIf(Me.GasLists(i).Enabled, "True", "False") & ","
                SQL = SQL & Me.GasLists(i).Points & ",'"
                SQL = SQL & IIf(Len(Me.GasLists(i).Units) > 0, SqlLiteral(Me.GasLists(i).Units), " ") & "','"
                SQL = SQL & Me.GasLists(i).Max & "','"
                SQL = SQL & Me.GasLists(i).Avr & "','"
                SQL = SQL & Me.GasLists(i).Min & "',"
                SQL = SQL & "#" & Format(Me.GasLists(i).MaxDate, LocaleDateFormat) & "#,#"
                SQL = SQL & Format(Me.GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                SQL = SQL & Me.GasLists(i).Warning & "','"
                SQL = SQL & Me.GasLists(i).Alarm & "','"
                SQL = SQL & Me.GasLists(i).Stel & "','"
                SQL = SQL & Me.GasLists(i).Twa & "',"
                SQL = SQL & Me.GasLists(i).Ratio & ","
                SQL = SQL & Me.GasLists(i).IR_Hi_FullScale & ","
                SQL = SQL & Me.GasLists(i).IR_Hi_Chg & ","
                SQL = SQL & Me.GasLists(i).IR_Hi_Point & ",'"
                SQL = SQL & SqlLiteral(Me.GasLists(i).IR_Hi_Unit) & "'"
                ' The last sensor closes the statement with ");" because no column follows the gas
                ' groups in this insert.
                SQL = SQL & IIf(i = (Me.SensorCount - 1), ");", ",")
            Next
            logOleDB.ExecuteSql(SQL)

        End If
        ' This check runs whether or not a header was just inserted; SeqNumber is then either the
        ' new key or the non-negative value returned by CheckDuplicate.
        SQL = "SELECT count(*)"
        SQL = SQL & " FROM Alarm_Check"
        SQL = SQL & " Where RelNo=" & SeqNumber
        ' The existing-row test matches on both RelNo and calDatePc, so a second check for the
        ' same header on a different date still adds a row.
        SQL = SQL & " And Dates=#" & Format(calDatePc, LocaleDateFormat) & "#"
        Obj = logOleDB.SelectSqlScalar(SQL)
        ' Only when no row has that RelNo and date is a new Alarm_Check row written; otherwise the
        ' call leaves Alarm_Check unchanged.
        If Obj = 0 Then
            SQL = "SELECT MAX(SEQNO)+1"
            SQL = SQL & " FROM Alarm_Check"
            Obj = logOleDB.SelectSqlScalar(SQL)
            If Obj Is System.DBNull.Value Then
                NewSeqNo = 1
            Else
                NewSeqNo = CType(Obj, Long)
            End If
            SQL = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID, SerialNo,"
            SQL = SQL & " WriteDates, Dates, CRADLE, Date_Pc,"
            SQL = SQL & " VIBRATION, LIGHT, BUZZER"
            SQL = SQL & ") Values ("
            SQL = SQL & NewSeqNo & ","
            SQL = SQL & SeqNumber & ",'"
            SQL = SQL & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "','"
            SQL = SQL & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "','"
            SQL = SQL & SqlLiteral(g_ClsOther.ChkNulls(Me.GasBase.SerialNo, 20)) & "',"
            SQL = SQL & "#" & Format$(Now, LocaleDateFormat) & "#,"
            ' calDatePc fills both Dates and Date_Pc, and Dates is the field the duplicate test
            ' above compares against.
            SQL = SQL & "#" & Format(calDatePc, LocaleDateFormat) & "#,"
            SQL = SQL & "'" & SqlLiteral(cradle) & "',"
            SQL = SQL & "#" & Format(calDatePc, LocaleDateFormat) & "#,"
            ' The columns run VIBRATION, LIGHT, BUZZER, so the results go in as vibrator, LED,
            ' buzzer, which is not the order of the method's parameters.
            SQL = SQL & VibratorResult & ","
            SQL = SQL & LEDResult & ","
            SQL = SQL & BuzzerResult & ")"
            logOleDB.ExecuteSql(SQL)

        End If
    End Sub
    ''' <summary>
    ''' Picks LIData row 3 when GasPare is 2 and row 2 for any other value, then returns the first
    ''' column index whose Name contains CO-H2.
    ''' </summary>
    Public Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        Dim i As Integer = 1
        Dim GasIndex As Integer
        If GasPare = 2 Then
            GasIndex = 3
        Else
            GasIndex = 2
        End If
        Dim ii As Integer
        ' The search covers indexes 0 to UBound, including the entry at UBound(LIData, 2).
        For ii = 0 To UBound(LIData, 2)
            ' InStr returns 0 when the text is absent, so any nonzero position counts as a match,
            ' and Exit For keeps the first one, e.g. matches at 4 and 7 return 4.
            If InStr(LIData(GasIndex, ii).Name, "CO-H2") <> 0 Then
                i = ii
                Exit For
            End If
        Next

        ' When no entry matches, the initial value 1 is returned, which cannot be told apart from
        ' a real match at index 1.
        Return i
    End Function


    ''' <summary>
    ''' Returns the first LIData column index in row GasIndex whose Name equals GasName and whose
    ''' FullScale and Unit both equal the current AllGasData values for that same GasIndex.
    ''' </summary>
    Public Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        Dim IndexNo As Integer = 1
        Dim ii As Integer
        For ii = 0 To UBound(LIData, 2)
            If GasName = LIData(GasIndex, ii).Name Then
                ' All three conditions must hold, so an entry with the right name but a different
                ' full scale or unit is skipped and the search goes on.
                If Me.AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, ii).FullScale Then
                    If Me.AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, ii).Unit Then
                        IndexNo = ii
                        Exit For
                    End If
                End If
            End If
        Next ii
        ' The default of 1 is returned when no entry satisfies all three tests.
        Return IndexNo
    End Function
End Class
