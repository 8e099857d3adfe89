' Writes a GX-Force instrument's leak snapshot and alarm-check results into the log database as
' SQL text built by string concatenation, and looks up entry indexes in LIData. Both insert
' methods take the same path: CheckDuplicate is asked about the header type, and on a negative
' result a Log_Head row is written under the next SeqNo. A detail row in Leak or Alarm_Check then
' points back to that header through RelNo. All values are read from the shared GasBase, GasLists
' and GasDatasSnap state, so that state must hold the current readings when these run. The two
' lookup functions scan the second dimension of LIData and fall back to index 1 when nothing
' matches.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Records one leak snapshot as a Log_Head header of type 13 plus one Leak row with the
    ''' per-sensor snapshot values. When CheckDuplicate returns zero or more, neither row is
    ''' written, so a repeated snapshot is skipped entirely.
    ''' </summary>
    Private Sub InsertLeakSnap(ByVal logOleDB As OleDbCon)
        Dim RelCode As Long

        ' Only a negative result lets the whole insert below run.
        RelCode = CheckDuplicate(logOleDB, General.mdlCalibrationStation.HeaderTypeEnums.enumHeadLeakSnapShot)
        If RelCode < 0 Then
            Dim CountCol As Object, ii As Long
            Dim strTemp, commandStr As String

            ' The next key is the largest SeqNo plus one; if the highest is 41 the new header gets
            ' 42. On an empty table MAX yields NULL, which arrives as DBNull and falls back to 1.
            strTemp = "SELECT MAX(SEQNO)+1"
            strTemp = strTemp & " FROM Log_Head"
            CountCol = logOleDB.SelectSqlScalar(strTemp)
            If CountCol Is DBNull.Value Then
                RelCode = 1
            Else
                RelCode = CountCol
            End If

            ' The column list names five gas groups of 22 columns each, then Model. The loop below
            ' must emit the same number and order of values, which holds when SensorCount is 4,
            ' since the loop runs from 0 to SensorCount inclusive.
            commandStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            commandStr = commandStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            commandStr = commandStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            commandStr = commandStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            commandStr = commandStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            commandStr = commandStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            commandStr = commandStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            commandStr = commandStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            commandStr = commandStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            commandStr = commandStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            commandStr = commandStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            commandStr = commandStr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            commandStr = commandStr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            commandStr = commandStr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            commandStr = commandStr & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            commandStr = commandStr & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            commandStr = commandStr & "Model) Values ("
            commandStr = commandStr & RelCode & ","
            ' An empty name is stored as a single space, and embedded single quotes are doubled so
            ' the literal stays valid in the SQL text.
            commandStr = commandStr & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            ' Dates are written as #...# literals, the Access/Jet date syntax, formatted with
            ' LocaleDateFormat.
            commandStr = commandStr & "#" & Format(GasBase.Dates, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & "#" & Format(GasBase.Last, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' Types is 13 for leak-snapshot headers; InsertAlarmCheck writes 15.
            commandStr = commandStr & 13 & ","
            ' Written without quotes, so the value goes in as a bare literal; InsertAlarmCheck
            ' writes the same value quoted.
            commandStr = commandStr & RomNumber.Read & ","
            commandStr = commandStr & GasBase.Interval & ","
            commandStr = commandStr & GasBase.Sampling & ","
            commandStr = commandStr & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            ' Dcount is fixed at 1 here, while InsertAlarmCheck takes GasBase.Dcount.
            commandStr = commandStr & "1,"
            commandStr = commandStr & GasBase.LunchBreak & ","
            commandStr = commandStr & GasBase.LEL_lo & ","
            commandStr = commandStr & GasBase.LEL_hi & ","
            commandStr = commandStr & GasBase.ppm_lo & ","
            commandStr = commandStr & GasBase.ppm_hi & ","
            commandStr = commandStr & GasBase.vol_lo & ","
            commandStr = commandStr & GasBase.vol_hi & ","
            commandStr = commandStr & GasBase.A1H & ","
            Dim i As Integer
            ' Emits one value group per sensor, in the same order as the column groups. FullScale,
            ' Max, Warning and similar readings are quoted as text, while Points, Ratio and the
            ' IR_Hi numbers are written bare.
            For i = 0 To SensorCount
                commandStr = commandStr & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                commandStr = commandStr & GasLists(i).FullScale & "','"
                commandStr = commandStr & GasLists(i).Digit & "',"
                ' Enabled becomes the bare literal True or False.
                commandStr = commandStr & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                commandStr = commandStr & GasLists(i).Points & ",'"
                commandStr = commandStr & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                commandStr = commandStr & GasLists(i).Max & "','"
                commandStr = commandStr & GasLists(i).Avr & "','"
                commandStr = commandStr & GasLists(i).Min & "',"
                commandStr = commandStr & "#" & Format(GasLists(i).MaxDate, General.mdlCalibrationStation.LocaleDateFormat) & "#,#"
                commandStr = commandStr & Format(GasLists(i).MinDate, General.mdlCalibrationStation.LocaleDateFormat) & "#,'"
                commandStr = commandStr & GasLists(i).Warning & "','"
                commandStr = commandStr & GasLists(i).Alarm & "','"
                commandStr = commandStr & GasLists(i).Stel & "','"
                commandStr = commandStr & GasLists(i).Twa & "',"
                commandStr = commandStr & GasLists(i).Ratio & ",'"
                ' AlarmH fills the GasNThird column that follows Ratio.
                commandStr = commandStr & GasLists(i).AlarmH & "',"
                commandStr = commandStr & GasLists(i).IR_Hi_FullScale & ","
                commandStr = commandStr & GasLists(i).IR_Hi_Chg & ","
                commandStr = commandStr & GasLists(i).IR_Hi_Point & ",'"
                ' Every group, the last included, ends with a comma because the Model value
                ' follows.
                commandStr = commandStr & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "',"
            Next
            ' Model is the fixed text GX-Force, and this closes the statement.
            commandStr = commandStr & "'" & "GX-Force" & "');"
            logOleDB.ExecuteSql(commandStr)

            ' Leak rows take their own SeqNo by the same MAX+1 rule, independent of the header
            ' key.
            strTemp = "SELECT MAX(SEQNO)+1"
            strTemp = strTemp & " FROM Leak"
            CountCol = logOleDB.SelectSqlScalar(strTemp)
            If CountCol Is DBNull.Value Then
                ii = 1
            Else
                ii = CountCol
            End If

            ' Five gas groups of eight columns. The loop writes eight matching values per sensor,
            ' which again needs five iterations.
            commandStr = "Insert Into Leak (SeqNo,"
            commandStr = commandStr & "RelNo, UserID, StationID, SerialNo, WriteDates, Dates, Mode,"
            commandStr = commandStr & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            commandStr = commandStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            commandStr = commandStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            commandStr = commandStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            commandStr = commandStr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts) values ("
            ' RelNo carries the header's SeqNo, tying this leak row to the Log_Head row just
            ' written.
            commandStr = commandStr & CStr(ii) & "," & RelCode & ","
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' WriteDates records the PC time of writing, while Dates repeats the header date from
            ' GasBase.
            commandStr = commandStr & "#" & Format(Now, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & "#" & Format(GasBase.Dates, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            ' A LunchBreak of 2 marks a PEAK snapshot; every other value, 0 and 1 included, is
            ' written as BASE.
            commandStr = commandStr & IIf(GasBase.LunchBreak = 2, "'PEAK'", "'BASE'") & ","
            For i = 0 To SensorCount
                commandStr = commandStr & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                commandStr = commandStr & GasLists(i).FullScale & "','"
                commandStr = commandStr & GasLists(i).Digit & "',"
                commandStr = commandStr & GasLists(i).Points & ",'"
                commandStr = commandStr & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "',"
                commandStr = commandStr & IIf(GasLists(i).Enabled = True, "True", "False") & ",'"
                ' The snapshot value is quoted as text, while Events is appended bare.
                commandStr = commandStr & GasDatasSnap(i).Values & "',"
                ' The last sensor closes the statement with ");" and the others add a comma.
                commandStr = commandStr & GasDatasSnap(i).Events & IIf(i = SensorCount, ");", ",")
            Next
            logOleDB.ExecuteSql(commandStr)
        End If
    End Sub

    ''' <summary>
    ''' Records an alarm-check result. The Log_Head header (type 15, named Alarm Check) is created
    ''' only when CheckDuplicate finds none. The Alarm_Check row is written in either case under
    ''' RelCode, unless a row with the same RelNo and calDatePc date already exists.
    ''' </summary>
    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As OleDbCon, ByVal cradle As String, ByVal calDatePc As Date, ByVal LEDResult As Integer, ByVal BuzzerResult As Integer, ByVal VibratorResult As Integer)
        Dim RelCode As Long
        Dim CountCol As Object, ii As Long
        Dim strTemp, commandStr As String

        RelCode = CheckDuplicate(logOleDB, General.mdlCalibrationStation.HeaderTypeEnums.enumHeadAlarmCheck)
        ' When a header already exists, the non-negative value from CheckDuplicate is used
        ' unchanged as RelNo further down.
        If RelCode < 0 Then
            strTemp = "SELECT MAX(SEQNO)+1"
            strTemp = strTemp & " FROM Log_Head"
            CountCol = logOleDB.SelectSqlScalar(strTemp)
            If CountCol Is DBNull.Value Then
                RelCode = 1
            Else
                RelCode = CountCol
            End If
            ' Four gas groups of 21 columns. Unlike InsertLeakSnap, there is no GasNThird column,
            ' and Model sits right after Types.
            commandStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            commandStr = commandStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            commandStr = commandStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            commandStr = commandStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            commandStr = commandStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            commandStr = commandStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            commandStr = commandStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            commandStr = commandStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            commandStr = commandStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,"
            commandStr = commandStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            commandStr = commandStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            commandStr = commandStr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,"
            commandStr = commandStr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
            commandStr = commandStr & ") Values ("
            commandStr = commandStr & RelCode & ","
            ' Names is the fixed text Alarm Check rather than GasBase.Names, and FolderID below is
            ' the fixed placeholder '-----'.
            commandStr = commandStr & "'Alarm Check',"
            commandStr = commandStr & "#" & Format(GasBase.Dates, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & "#" & Format(GasBase.Last, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            commandStr = commandStr & "'" & General.mdlCalibrationStation.g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            commandStr = commandStr & 15 & ","
            commandStr = commandStr & "'" & Replace(Model, "'", "''") & "',"
            commandStr = commandStr & "'" & RomNumber.Read & "',"
            commandStr = commandStr & GasBase.Interval & ","
            commandStr = commandStr & GasBase.Sampling & ","
            commandStr = commandStr & "'-----',"
            commandStr = commandStr & GasBase.Dcount & ","
            commandStr = commandStr & GasBase.LunchBreak & ","
            commandStr = commandStr & GasBase.LEL_lo & ","
            commandStr = commandStr & GasBase.LEL_hi & ","
            commandStr = commandStr & GasBase.ppm_lo & ","
            commandStr = commandStr & GasBase.ppm_hi & ","
            commandStr = commandStr & GasBase.vol_lo & ","
            commandStr = commandStr & GasBase.vol_hi & ","
            commandStr = commandStr & GasBase.A1H & ","
            ' Runs SensorCount times (0 to SensorCount-1), unlike the inclusive loop in
            ' InsertLeakSnap. With four column groups, the counts match when SensorCount is 4.
            For i As Integer = 0 To SensorCount - 1
                commandStr = commandStr & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                commandStr = commandStr & GasLists(i).FullScale & "','"
                commandStr = commandStr & GasLists(i).Digit & "',"
                commandStr = commandStr & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                commandStr = commandStr & GasLists(i).Points & ",'"
                commandStr = commandStr & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                commandStr = commandStr & GasLists(i).Max & "','"
                commandStr = commandStr & GasLists(i).Avr & "','"
                commandStr = commandStr & GasLists(i).Min & "',"
                commandStr = commandStr & "#" & Format(GasLists(i).MaxDate, General.mdlCalibrationStation.LocaleDateFormat) & "#,#"
                commandStr = commandStr & Format(GasLists(i).MinDate, General.mdlCalibrationStation.LocaleDateFormat) & "#,'"
                commandStr = commandStr & GasLists(i).Warning & "','"
                commandStr = commandStr & GasLists(i).Alarm & "','"
                commandStr = commandStr & GasLists(i).Stel & "','"
                commandStr = commandStr & GasLists(i).Twa & "',"
                commandStr = commandStr & GasLists(i).Ratio & ","
                commandStr = commandStr & GasLists(i).IR_Hi_FullScale & ","
                commandStr = commandStr & GasLists(i).IR_Hi_Chg & ","
                commandStr = commandStr & GasLists(i).IR_Hi_Point & ",'"
                commandStr = commandStr & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' Only the last group closes the statement; the others are separated by a comma.
                commandStr = commandStr & IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(commandStr)
        End If

        ' Guards against duplicate detail rows by counting rows with this header and the same
        ' calibration date. Calling twice with the same RelCode and calDatePc inserts only on the
        ' first call.
        commandStr = "SELECT count(*)"
        commandStr = commandStr & " FROM Alarm_Check"
        commandStr = commandStr & " Where RelNo=" & RelCode
        commandStr = commandStr & " And Dates=#" & Format(calDatePc, General.mdlCalibrationStation.LocaleDateFormat) & "#"
        CountCol = logOleDB.SelectSqlScalar(commandStr)
        ' With Option Strict Off, the Object returned by the scalar query is compared with 0
        ' through late binding.
        If CountCol = 0 Then
            strTemp = "SELECT MAX(SEQNO)+1"
            strTemp = strTemp & " FROM Alarm_Check"
            CountCol = logOleDB.SelectSqlScalar(strTemp)
            If CountCol Is DBNull.Value Then
                ii = 1
            Else
                ii = CountCol
            End If
            commandStr = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID, SerialNo,"
            commandStr = commandStr & " WriteDates, Dates, CRADLE, Date_Pc,"
            commandStr = commandStr & " VIBRATION, LIGHT, BUZZER"
            commandStr = commandStr & ") Values ("
            ' VIBRATION, LIGHT and BUZZER receive VibratorResult, LEDResult and BuzzerResult in
            ' that order, which differs from the parameter order.
            commandStr = commandStr & ii & "," & RelCode & ",'"
            commandStr = commandStr & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','"
            commandStr = commandStr & General.mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','"
            commandStr = commandStr & General.mdlCalibrationStation.g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            commandStr = commandStr & "#" & Format(Now, General.mdlCalibrationStation.LocaleDateFormat) & "#,#"
            ' calDatePc fills both Dates and Date_Pc, and quotes in the cradle text are doubled.
            commandStr = commandStr & Format(calDatePc, General.mdlCalibrationStation.LocaleDateFormat) & "#,'"
            commandStr = commandStr & Replace(cradle, "'", "''") & "',#"
            commandStr = commandStr & Format(calDatePc, General.mdlCalibrationStation.LocaleDateFormat) & "#,"
            commandStr = commandStr & VibratorResult & "," & LEDResult & "," & BuzzerResult & ")"
            logOleDB.ExecuteSql(commandStr)
        End If
    End Sub

    ''' <summary>
    ''' Returns the LIData entry index whose name contains "CO-H2". It searches row 3 when GasPare
    ''' is 2 and row 2 otherwise. When nothing matches it returns 1, which looks the same as a match
    ''' at index 1. The loop checks every entry, up to and including UBound.
    ''' </summary>
    Public Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        Dim RetValue As Integer = 1
        Dim ii As Integer
        Dim CellNum As Integer

        If GasPare = 2 Then
            CellNum = 3
        Else
            CellNum = 2
        End If

        ' The first index of LIData selects the row and the second the entry, so this walks every
        ' entry of one row.
        For ii = 0 To UBound(LIData, 2)
            If InStr(LIData(CellNum, ii).Name, "CO-H2") <> 0 Then
                RetValue = ii
                ' The jump stops at the first match, so a later entry that also contains CO-H2 is
                ' never returned.
                GoTo Done
            End If
        Next
Done:
        Return RetValue
    End Function

    ''' <summary>
    ''' Returns the first entry in row GasIndex whose name, full scale and unit all equal the
    ''' instrument's current values, or 1 when none match.
    ''' </summary>
    Public Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        Dim RetValue As Integer = 1
        ' Walks the entries of one row the same way as GetTablePareNo.
        For ii As Integer = 0 To UBound(LIData, 2)
            ' The name is matched against the GasName argument, not read from the instrument.
            If GasName = LIData(GasIndex, ii).Name Then
                ' GasIndex is both the LIData row and the sensor position in AllGasData.Read, so
                ' row N must describe sensor N. For example, GasIndex 2 compares the full scale
                ' and unit at sensor index 2 with LIData(2, ii).
                If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, ii).FullScale Then
                    If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, ii).Unit Then
                        RetValue = ii
                        GoTo Done
                    End If
                End If
            End If
        Next
Done:
        Return RetValue
    End Function

End Class
