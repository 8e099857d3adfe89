' Writes GX-6100 leak snapshots and alarm-check results into an OLE DB log database through
' OleDbCon, and looks up column indexes in the two-dimensional LIData table. Both insert routines
' first ask CheckDuplicate for an existing Log_Head row. When there is none, they allocate the
' next SeqNo as MAX(SEQNO)+1, insert a header built from GasBase and GasLists, and then insert a
' detail row into Leak or Alarm_Check that links back through RelNo. The header has to be written
' before the detail row because the detail's RelNo is the header's SeqNo. Every statement is built
' by string concatenation: text values have single quotes doubled, and dates are formatted with
' LocaleDateFormat inside # delimiters.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports DockingE2.General

Partial Public Class GX6100
    Inherits DockingE2.BaseDevice
    ''' <summary>
    ''' Stores one leak snapshot as a Log_Head row with Types 13 followed by a Leak row holding the
    ''' current GasDatasSnap readings. The whole body is skipped when CheckDuplicate returns zero or
    ''' more, so a snapshot whose header already exists gets no new Leak row either.
    ''' </summary>
    Private Sub InsertLeakSnap(ByVal logOleDB As OleDbCon)
        Dim i As Integer, leakSeqNo As Long
        Dim calDuplicateNo As Long, sSQL As String, TmpValue As Object
        '
        calDuplicateNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadLeakSnapShot)
        ' A negative result is taken to mean no matching header exists yet; only then are new rows
        ' written.
        If calDuplicateNo < 0 Then
            '===> Add Head Row #1 Snap
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL = sSQL & " FROM Log_Head"
            ' MAX over an empty table yields NULL, which arrives as DBNull, so the first header
            ' gets SeqNo 1; with an existing maximum of 41 the new SeqNo is 42. With Option Strict
            ' Off the Object result is converted to Long on assignment.
            TmpValue = logOleDB.SelectSqlScalar(sSQL)
            If TmpValue Is System.DBNull.Value Then
                calDuplicateNo = 1
            Else
                calDuplicateNo = TmpValue
            End If
            ' The values appended below must follow this column order exactly, one value per
            ' listed column, or the insert fails or fills the wrong columns.
            sSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSQL = sSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSQL = sSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSQL = sSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSQL = sSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSQL = sSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSQL = sSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSQL = sSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSQL = sSQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sSQL = sSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSQL = sSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSQL = sSQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sSQL = sSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sSQL = sSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sSQL = sSQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            sSQL = sSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sSQL = sSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sSQL = sSQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            sSQL = sSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            sSQL = sSQL & "Model) Values ("

            sSQL = sSQL & calDuplicateNo & ","
            ' An empty name is written as a single space rather than an empty string; the same
            ' rule is used for FolderID and for gas names and units.
            sSQL = sSQL & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            sSQL = sSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSQL = sSQL & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' The Types value is 13 for a leak-snapshot header, while InsertAlarmCheck writes 15,
            ' so the two kinds of header rows can be told apart.
            sSQL = sSQL & 13 & ","
            sSQL = sSQL & "'" & RomNumber.Read & "',"
            sSQL = sSQL & GasBase.Interval & ","
            sSQL = sSQL & GasBase.Sampling & ","
            sSQL = sSQL & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            ' Dcount is fixed at 1 for a snapshot header, whereas the alarm-check header takes
            ' GasBase.Dcount.
            sSQL = sSQL & "1,"
            sSQL = sSQL & GasBase.LunchBreak & ","
            sSQL = sSQL & GasBase.LEL_lo & ","
            sSQL = sSQL & GasBase.LEL_hi & ","
            sSQL = sSQL & GasBase.ppm_lo & ","
            sSQL = sSQL & GasBase.ppm_hi & ","
            sSQL = sSQL & GasBase.vol_lo & ","
            sSQL = sSQL & GasBase.vol_hi & ","
            sSQL = sSQL & GasBase.A1H & ","
            ' The column list names six gas blocks, one per sensor (SensorCount = 6).
            For i = 0 To SensorCount - 1
                ' FullScale and Digit are written as quoted text, Enabled as a True/False literal,
                ' and Points and Ratio further on as unquoted numbers, matching the column types
                ' the statement expects.
                sSQL = sSQL & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sSQL = sSQL & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                sSQL = sSQL & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sSQL = sSQL & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                ' AlarmH fills the GasNThird column, which exists only in this header; the
                ' alarm-check header omits it.
                sSQL = sSQL & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                '>>>>>GX-6100
                sSQL = sSQL & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "',"
                '-----
            Next i
            ' Model is the last listed column, so the constant model text closes the value list
            ' and the statement.
            sSQL = sSQL & "'GX-6100');"
            logOleDB.ExecuteSql(sSQL)
            '===>Add Body Sampling
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL = sSQL & " FROM Leak"
            ' Leak keeps its own SeqNo sequence, computed the same way as the header's but
            ' independent of it.
            TmpValue = logOleDB.SelectSqlScalar(sSQL)
            If TmpValue Is System.DBNull.Value Then
                leakSeqNo = 1
            Else
                leakSeqNo = TmpValue
            End If
            sSQL = "Insert Into Leak (SeqNo,"
            sSQL = sSQL & "RelNo, UserID, StationID, SerialNo, WriteDates, Dates, Mode,"
            sSQL = sSQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            sSQL = sSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            sSQL = sSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            sSQL = sSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            sSQL = sSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts) values ("

            sSQL = sSQL & leakSeqNo & ","
            ' RelNo is the header SeqNo just inserted, which ties this Leak row to its Log_Head
            ' row.
            sSQL = sSQL & calDuplicateNo & ","
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' WriteDates records when the row was written (Now), while Dates carries the device's
            ' own GasBase.Dates.
            sSQL = sSQL & "#" & Format(Now, LocaleDateFormat) & "#,"
            sSQL = sSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            ' Mode is 'PEAK' only when LunchBreak equals GasPeak; any other value is stored as
            ' 'BASE'.
            sSQL = sSQL & IIf(GasBase.LunchBreak = eLunchEnum.GasPeak, "'PEAK'", "'BASE'") & ","
            ' Leak has five gas groups, fewer than SensorCount (6), so this loop stops at the
            ' table's fifth group and the sixth sensor is not stored here.
            For i = 0 To 4
                sSQL = sSQL & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                sSQL = sSQL & GasLists(i).FullScale & "','"
                sSQL = sSQL & GasLists(i).Digit & "',"
                sSQL = sSQL & GasLists(i).Points & ",'"
                sSQL = sSQL & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "',"
                sSQL = sSQL & IIf(GasLists(i).Enabled, "True", "False") & ",'"
                ' The snapshot value is quoted as text, but Events is appended unquoted as a
                ' number.
                sSQL = sSQL & GasDatasSnap(i).Values & "',"
                ' After the fifth group (i = 4) the value list and statement are closed; earlier
                ' groups end with a comma.
                sSQL = sSQL & GasDatasSnap(i).Events & IIf(i = 4, ");", ",")
            Next
            logOleDB.ExecuteSql(sSQL)
        End If
    End Sub
    ''' <summary>
    ''' Records one alarm-check result. A Log_Head row with Types 15 is created only if
    ''' CheckDuplicate finds none, but the Alarm_Check row is then added whenever no row exists yet
    ''' for the same header and PC date.
    ''' </summary>
    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As OleDbCon, ByVal cradle As String,
                                          ByVal calDatePc As Date, ByVal LEDResult As Integer,
                                          ByVal BuzzerResult As Integer, ByVal VibratorResult As Integer)
        Dim sSQL As String, TmpValue As Object
        Dim calDuplicateNo As Long, AlarmCheckSeq As Long, i As Integer
        '
        calDuplicateNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmCheck)
        ' When a header already exists, calDuplicateNo is kept as returned and used directly as
        ' RelNo below.
        If calDuplicateNo < 0 Then
            '===> Add Head Row #1 Snap
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL = sSQL & " FROM Log_Head"
            TmpValue = logOleDB.SelectSqlScalar(sSQL)
            If TmpValue Is System.DBNull.Value Then
                calDuplicateNo = 1
            Else
                calDuplicateNo = TmpValue
            End If
            ' Model sits right after Types here instead of at the end, so its value is appended in
            ' that position.
            sSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSQL = sSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSQL = sSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            sSQL = sSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSQL = sSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSQL = sSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            sSQL = sSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSQL = sSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSQL = sSQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,"
            sSQL = sSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSQL = sSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSQL = sSQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,"
            sSQL = sSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sSQL = sSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sSQL = sSQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,"
            sSQL = sSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sSQL = sSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sSQL = sSQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,"
            sSQL = sSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            sSQL = sSQL & ") Values ("
            sSQL = sSQL & calDuplicateNo & ","
            ' The header name is the fixed text 'Alarm Check', and FolderID below is the fixed
            ' placeholder '-----'.
            sSQL = sSQL & "'Alarm Check',"
            sSQL = sSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSQL = sSQL & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sSQL = sSQL & 15 & ","
            sSQL = sSQL & "'" & Replace(Model, "'", "''") & "',"
            sSQL = sSQL & "'" & RomNumber.Read & "',"
            sSQL = sSQL & GasBase.Interval & ","
            sSQL = sSQL & GasBase.Sampling & ","
            sSQL = sSQL & "'-----',"
            sSQL = sSQL & GasBase.Dcount & ","
            sSQL = sSQL & GasBase.LunchBreak & ","
            sSQL = sSQL & GasBase.LEL_lo & ","
            sSQL = sSQL & GasBase.LEL_hi & ","
            sSQL = sSQL & GasBase.ppm_lo & ","
            sSQL = sSQL & GasBase.ppm_hi & ","
            sSQL = sSQL & GasBase.vol_lo & ","
            sSQL = sSQL & GasBase.vol_hi & ","
            sSQL = sSQL & GasBase.A1H & ","
            ' This header names six gas blocks, one per sensor, without the Third column the leak
            ' header writes.
            For i = 0 To SensorCount - 1
                sSQL = sSQL & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sSQL = sSQL & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                sSQL = sSQL & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sSQL = sSQL & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sSQL = sSQL & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ","
                '>>>>>GX-6100
                sSQL = sSQL & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                '-----
                sSQL = sSQL & IIf(i = SensorCount - 1, ");", ",")
            Next i
            logOleDB.ExecuteSql(sSQL)
        End If
        ' Counting rows with the same RelNo and Dates stops a repeated call for the same header
        ' and PC date from adding a second Alarm_Check row.
        sSQL = "SELECT count(*)"
        sSQL = sSQL & " FROM Alarm_Check"
        sSQL = sSQL & " Where RelNo=" & calDuplicateNo
        sSQL = sSQL & " And Dates=#" & Format(calDatePc, LocaleDateFormat) & "#"
        TmpValue = logOleDB.SelectSqlScalar(sSQL)
        ' TmpValue is an Object; with Option Strict Off the comparison with 0 is resolved at run
        ' time.
        If TmpValue = 0 Then
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL = sSQL & " FROM Alarm_Check"
            TmpValue = logOleDB.SelectSqlScalar(sSQL)
            If TmpValue Is System.DBNull.Value Then
                AlarmCheckSeq = 1
            Else
                AlarmCheckSeq = TmpValue
            End If
            sSQL = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID, SerialNo,"
            sSQL = sSQL & " WriteDates, Dates, CRADLE, Date_Pc,"
            sSQL = sSQL & " VIBRATION, LIGHT, BUZZER"
            sSQL = sSQL & ") Values ("
            ' Values follow the column list: SeqNo, RelNo, UserID, StationID, SerialNo, then the
            ' dates and cradle.
            sSQL = sSQL & AlarmCheckSeq & "," & calDuplicateNo & "," _
               & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'," _
               & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'," _
               & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"

            ' Dates and Date_Pc both receive calDatePc, the same value the duplicate check above
            ' matches on; WriteDates gets the current time.
            sSQL = sSQL & "#" & Format(Now, LocaleDateFormat) & "#" _
               & ",#" & Format(calDatePc, LocaleDateFormat) & "#" _
               & ",'" & Replace(cradle, "'", "''") & "'" _
               & ",#" & Format(calDatePc, LocaleDateFormat) & "#" _
               & ","
            ' The columns are VIBRATION, LIGHT, BUZZER, so the arguments are reordered from their
            ' parameter order (LED, buzzer, vibrator) to Vibrator, LED, Buzzer.
            sSQL = sSQL & VibratorResult & "," _
               & LEDResult & "," & BuzzerResult & ")"
            logOleDB.ExecuteSql(sSQL)
        End If
    End Sub
    ''' <summary>
    ''' Scans row 3 of LIData when GasPare is GasPeak and row 2 otherwise, and returns the index of
    ''' the first entry whose Name contains "CO-H2". For example, if the first match is at index 4,
    ''' the result is 4; with no match the initial value 1 is returned.
    ''' </summary>
    Public Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        Dim ii As Integer, iTablePareNo As Integer, iArr As Integer
        iTablePareNo = 1
        If GasPare = eLunchEnum.GasPeak Then
            iArr = 3
        Else
            iArr = 2
        End If
        ' Every index of the second dimension is examined, but a result of 1 cannot be told apart
        ' from "not found".
        For ii = 0 To UBound(LIData, 2)
            ' InStr returns the 1-based position of the text, or 0 when it is absent; any nonzero
            ' position counts as a match.
            If InStr(LIData(iArr, ii).Name, "CO-H2") Then
                iTablePareNo = ii
                Exit For
            End If
        Next
        GetTablePareNo = iTablePareNo
    End Function
    ''' <summary>
    ''' Returns the first index in row GasIndex of LIData whose Name equals GasName and whose
    ''' FullScale and Unit both equal the device's values from AllGasData.Read for that gas. With no
    ''' such entry it returns 1.
    ''' </summary>
    Public Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        Dim ii As Integer, iTableN As Integer
        iTableN = 1
        For ii = 0 To UBound(LIData, 2)
            If GasName = LIData(GasIndex, ii).Name Then
                ' Name, full scale and unit must all match. An entry that matches by name only is
                ' passed over and the scan continues.
                If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, ii).FullScale Then
                    If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, ii).Unit Then
                        iTableN = ii
                        Exit For
                    End If '  If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, ii).Unit Then
                End If '  If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, ii).FullScale Then
            End If ' If GasName = LIData(GasIndex, ii).Name Then
        Next
        GetTableNByName = iTableN
    End Function

End Class
