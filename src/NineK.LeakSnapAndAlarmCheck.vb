' Records gas-detector log entries in an OLE DB log database and looks up rows in the LIData
' table. InsertLeakSnap and InsertAlarmCheck each first ask CheckDuplicate for an existing header
' number. When it is negative, they take the next Log_Head sequence number and insert a header
' built from GasBase and GasLists. Detail rows in Leak or Alarm_Check then point back to that
' header through RelNo. Every statement is concatenated text: SqlText and Replace double single
' quotes, and dates are wrapped in # delimiters using LocaleDateFormat. GetTablePareNo and
' GetTableNByName scan LIData rows for a matching index and fall back to 1.
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.General

Partial Public Class NineK
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Writes a leak snapshot as one Log_Head header plus one linked Leak row. Both inserts sit
    ''' inside the RelNo &lt; 0 branch, so when CheckDuplicate reports an existing header neither
    ''' row is written and the call does nothing.
    ''' </summary>
    Private Sub InsertLeakSnap(ByVal logOleDB As OleDbCon)
        ' enumHeadLeakSnapShot = 13,
        Dim RelNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadLeakSnapShot)
        Dim objectValue As Object
        Dim strSQL As String
        Dim i As Integer

        If RelNo < 0 Then
            ' The next key is one past the largest SeqNo, so existing keys 1 to 7 give 8. On an
            ' empty table MAX yields NULL, which arrives as DBNull and makes numbering start at 1.
            strSQL = "SELECT MAX(SEQNO)+1"
            strSQL = strSQL & " FROM Log_Head"
            objectValue = logOleDB.SelectSqlScalar(strSQL)
            If objectValue Is System.DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(objectValue)
            End If

            ' The column list fixes the order of the Values text built below, so each appended
            ' value must land in the same position; the final Model column is filled by the
            ' literal after the loop.
            strSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            strSQL = strSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            strSQL = strSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            strSQL = strSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            strSQL = strSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            strSQL = strSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            strSQL = strSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            strSQL = strSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            strSQL = strSQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            strSQL = strSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            strSQL = strSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            strSQL = strSQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            strSQL = strSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            strSQL = strSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            strSQL = strSQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            strSQL = strSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            strSQL = strSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            strSQL = strSQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            strSQL = strSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            strSQL = strSQL & "Model) Values ("
            strSQL = strSQL & RelNo & ","
            ' An empty name is stored as a single space rather than an empty string, and embedded
            ' quotes are doubled so the literal stays closed.
            strSQL = strSQL & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            ' The # delimiters mark a date literal; LocaleDateFormat decides the text between
            ' them.
            strSQL = strSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            strSQL = strSQL & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            'data header
            strSQL = strSQL & CInt(HeaderTypeEnums.enumHeadLeakSnapShot) & ","

            strSQL = strSQL & "'" & RomNumber.Read & "',"

            strSQL = strSQL & GasBase.Interval & ","
            strSQL = strSQL & GasBase.Sampling & ","
            strSQL = strSQL & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            ' Dcount is the constant 1 for a snapshot, whereas the alarm-check header takes
            ' GasBase.Dcount.
            strSQL = strSQL & CStr(1) & ","
            strSQL = strSQL & GasBase.LunchBreak & ","
            strSQL = strSQL & GasBase.LEL_lo & ","
            strSQL = strSQL & GasBase.LEL_hi & ","
            strSQL = strSQL & GasBase.ppm_lo & ","
            strSQL = strSQL & GasBase.ppm_hi & ","
            strSQL = strSQL & GasBase.vol_lo & ","
            strSQL = strSQL & GasBase.vol_hi & ","
            strSQL = strSQL & GasBase.A1H & ","
            ' Each pass writes 21 values for one GasN column group, in the column order above, and
            ' AlarmH goes into GasNThird. The loop covers indices 0 to SensorCount - 1, one pass
            ' for each of the six gas groups in the column list.
            For i = 0 To SensorCount - 1
                ' Text fields pass through SqlText to double quotes, while Enabled is written as
                ' the bare word True or False without quotes.
                strSQL = strSQL & "'" & SqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & SqlText(GasLists(i).FullScale) & "','" & SqlText(GasLists(i).Digit) & "'," _
                               & IIf(GasLists(i).Enabled, "True", "False") & ","
                strSQL = strSQL & GasLists(i).Points & ",'" & SqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                strSQL = strSQL & SqlText(GasLists(i).Max) & "','" & SqlText(GasLists(i).Avr) & "','" & SqlText(GasLists(i).Min) & "',"
                ' MaxDate and MinDate go in as date literals and Ratio as an unquoted number,
                ' while Warning, Alarm, Stel and Twa are quoted text.
                strSQL = strSQL & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) _
                               & "#,'" & SqlText(GasLists(i).Warning) & "','" & SqlText(GasLists(i).Alarm) & "','" & SqlText(GasLists(i).Stel) & "','" & SqlText(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ",'" & SqlText(GasLists(i).AlarmH) & "',"
                ' Each group ends with a comma because Model still follows; the last group's comma
                ' separates it from the model literal.
                strSQL = strSQL & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & SqlText(GasLists(i).IR_Hi_Unit) & "',"
            Next
            ' Model is the fixed text GX-6100 here rather than the Model property used by
            ' InsertAlarmCheck, and the semicolon ends the statement.
            strSQL = strSQL & "'GX-6100');"

            ' The header goes in before the Leak row, because that row stores RelNo as its link to
            ' the header.
            logOleDB.ExecuteSql(strSQL)

            ' Leak keys are numbered separately from Log_Head, with the same rule that DBNull from
            ' an empty table gives 1.
            strSQL = "SELECT MAX(SEQNO)+1"
            strSQL = strSQL & " FROM Leak"
            objectValue = logOleDB.SelectSqlScalar(strSQL)
            Dim seqNo As Long
            If objectValue Is System.DBNull.Value Then
                seqNo = 1
            Else
                seqNo = CLng(objectValue)
            End If

            ' Leak groups use a different order from the header: Point and Unit come before
            ' Enable, and each group ends with val and sts instead of statistics.
            strSQL = "Insert Into Leak (SeqNo,"
            strSQL = strSQL & "RelNo, UserID, StationID, SerialNo, WriteDates, Dates, Mode,"
            strSQL = strSQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            strSQL = strSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            strSQL = strSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            strSQL = strSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            strSQL = strSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts) values ("
            strSQL = strSQL & seqNo & ","
            strSQL = strSQL & RelNo & ","

            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"

            ' WriteDates records the moment of writing, while Dates copies the instrument's
            ' GasBase.Dates.
            strSQL = strSQL & "#" & Format(Now, LocaleDateFormat) & "#,"
            strSQL = strSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            ' Mode is PEAK only when LunchBreak is exactly 2; any other value, including 0, gives
            ' BASE.
            strSQL = strSQL & IIf(GasBase.LunchBreak = 2, "'PEAK'", "'BASE'") & ","
            ' Leak has five gas groups, fewer than SensorCount (6), so this loop stops at the
            ' table's fifth group and the sixth sensor is not stored here.
            For i = 0 To 4
                strSQL = strSQL & "'" & SqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','"
                strSQL = strSQL & SqlText(GasLists(i).FullScale) & "','"
                strSQL = strSQL & SqlText(GasLists(i).Digit) & "',"
                strSQL = strSQL & GasLists(i).Points & ",'"
                strSQL = strSQL & SqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "',"
                strSQL = strSQL & IIf(GasLists(i).Enabled, "True", "False") & ",'"
                ' The measured value and status come from GasDatasSnap rather than GasLists, and
                ' Events is appended unquoted as a number.
                strSQL = strSQL & SqlText(GasDatasSnap(i).Values) & "',"
                ' The fifth group closes the Values list and the statement instead of adding a
                ' comma, so changing the loop bound means changing this test too.
                strSQL = strSQL & GasDatasSnap(i).Events & IIf(i = 4, ");", ",")
            Next
            logOleDB.ExecuteSql(strSQL)
        End If
    End Sub 'InsertLeakSnap

    ''' <summary>
    ''' Writes an alarm-check result by making sure a type-15 header exists in Log_Head, then adding
    ''' an Alarm_Check row. Unlike InsertLeakSnap, the detail part runs whether the header was just
    ''' created or already existed.
    ''' </summary>
    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As General.OleDbCon, _
                                 ByVal cradle As String, _
                                 ByVal calDatePc As Date, _
                                 ByVal LEDResult As Integer, _
                                 ByVal BuzzerResult As Integer, _
                                 ByVal VibratorResult As Integer)
        Dim objectValue As Object
        Dim strSQL As String
        ' A non-negative result is reused as the RelNo link for the Alarm_Check row.
        Dim RelNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmCheck)
        Dim seqNo As Long
        Dim i As Integer
        If RelNo < 0 Then
            strSQL = "SELECT MAX(SEQNO)+1"
            strSQL = strSQL & " FROM Log_Head"
            objectValue = logOleDB.SelectSqlScalar(strSQL)
            If objectValue Is System.DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(objectValue)
            End If

            ' This column list differs from the snapshot header. Model follows Types and there is
            ' no GasNThird. The values below must keep this order.
            strSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            strSQL = strSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            strSQL = strSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            strSQL = strSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            strSQL = strSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            strSQL = strSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            strSQL = strSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            strSQL = strSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            strSQL = strSQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,"
            strSQL = strSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            strSQL = strSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            strSQL = strSQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,"
            strSQL = strSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            strSQL = strSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            strSQL = strSQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,"
            strSQL = strSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            strSQL = strSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            strSQL = strSQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,"
            strSQL = strSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            strSQL = strSQL & ") Values ("
            strSQL = strSQL & RelNo & ","
            ' The Names column always holds the fixed label Alarm Check rather than a device name.
            strSQL = strSQL & "'Alarm Check',"

            strSQL = strSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            strSQL = strSQL & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            strSQL = strSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            'data header
            strSQL = strSQL & CInt(15) & ","
            strSQL = strSQL & "'" & SqlText(Model) & "',"


            strSQL = strSQL & "'" & SqlText(RomNumber.Read) & "',"

            strSQL = strSQL & GasBase.Interval & ","
            strSQL = strSQL & GasBase.Sampling & ","
            ' FolderID gets the placeholder text ----- for alarm checks.
            strSQL = strSQL & "'-----',"
            strSQL = strSQL & GasBase.Dcount & ","
            strSQL = strSQL & GasBase.LunchBreak & ","
            strSQL = strSQL & GasBase.LEL_lo & ","
            strSQL = strSQL & GasBase.LEL_hi & ","
            strSQL = strSQL & GasBase.ppm_lo & ","
            strSQL = strSQL & GasBase.ppm_hi & ","
            strSQL = strSQL & GasBase.vol_lo & ","
            strSQL = strSQL & GasBase.vol_hi & ","
            strSQL = strSQL & GasBase.A1H & ","

            For i = 0 To SensorCount - 1
                strSQL = strSQL & "'" & SqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & SqlText(GasLists(i).FullScale) & "','" & SqlText(GasLists(i).Digit) & "'," _
                               & IIf(GasLists(i).Enabled, "True", "False") & ","
                strSQL = strSQL & GasLists(i).Points & ",'" & SqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                strSQL = strSQL & SqlText(GasLists(i).Max) & "','" & SqlText(GasLists(i).Avr) & "','" & SqlText(GasLists(i).Min) & "',"
                strSQL = strSQL & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) _
                    & "#,'" & SqlText(GasLists(i).Warning) & "','" & SqlText(GasLists(i).Alarm) & "','" & SqlText(GasLists(i).Stel) & "','" & SqlText(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ","
                ' There is no trailing comma after the unit, because the next line adds either the
                ' separator or the closing.
                strSQL = strSQL & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & SqlText(GasLists(i).IR_Hi_Unit) & "'"

                ' After the group at index SensorCount - 1 the Values list and statement are
                ' closed; every earlier group gets a comma.
                strSQL = strSQL & IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(strSQL)
        End If
        ' This guard counts Alarm_Check rows with this RelNo whose Dates equals calDatePc. A
        ' second call with the same header and calibration time therefore adds no row.
        strSQL = "SELECT count(*)"
        strSQL = strSQL & " FROM Alarm_Check"
        strSQL = strSQL & " Where RelNo=" & RelNo
        strSQL = strSQL & " And Dates=#" & Format(calDatePc, LocaleDateFormat) & "#"

        objectValue = logOleDB.SelectSqlScalar(strSQL)

        If objectValue = 0 Then
            ' Alarm_Check uses the same MAX+1 numbering, so an empty table gives 1.
            strSQL = "SELECT MAX(SEQNO)+1"
            strSQL = strSQL & " FROM Alarm_Check"
            objectValue = logOleDB.SelectSqlScalar(strSQL)
            If objectValue Is System.DBNull.Value Then
                seqNo = 1
            Else
                seqNo = CLng(objectValue)
            End If

            strSQL = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID, SerialNo,"
            strSQL = strSQL & " WriteDates, Dates, CRADLE, Date_Pc,"
            strSQL = strSQL & " VIBRATION, LIGHT, BUZZER"
            strSQL = strSQL & ") Values ("
            ' The values follow the column list: Dates and Date_Pc both receive calDatePc, and
            ' CRADLE gets cradle with its quotes doubled.
            strSQL = strSQL & seqNo & "," & RelNo & ",'"
            strSQL = strSQL & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            strSQL = strSQL & "#" & Format(Now, LocaleDateFormat) & "#,#"
            strSQL = strSQL & Format(calDatePc, LocaleDateFormat) & "#,'"
            strSQL = strSQL & Replace(cradle, "'", "''") & "',#" & Format(calDatePc, LocaleDateFormat) & "#,"

            ' The order differs from the parameter list. VIBRATION takes VibratorResult, LIGHT
            ' takes LEDResult and BUZZER takes BuzzerResult, matching the column order above.
            strSQL = strSQL & VibratorResult & "," & LEDResult & "," & BuzzerResult & ")"

            logOleDB.ExecuteSql(strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Converts any value to text with CStr and doubles each single quote, so ab'c becomes ab''c
    ''' and can sit between quotes in the SQL text.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Scans column 3 of LIData when GasPare is 2, otherwise column 2. Returns the first row index
    ''' from 0 to UBound whose name contains "CO-H2", or 1 if no such row is found.
    ''' </summary>
    Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        GetTablePareNo = 1
        Dim CellNum As Integer
        ' A GasPare of 2 selects column 3; every other value, including 0 or negatives, selects
        ' column 2.
        If GasPare = 2 Then
            CellNum = 3
        Else
            CellNum = 2
        End If

        ' UBound(LIData, 2) is the last index of the second dimension, so rows are scanned from 0
        ' through the last one.
        For i As Integer = 0 To UBound(LIData, 2)
            ' InStr returns the 1-based position of the text, or 0 if it is absent, and any
            ' non-zero position counts as True. A name starting with CO-H2 gives 1 and matches;
            ' Exit For keeps the first matching row.
            If InStr(LIData(CellNum, i).Name, "CO-H2") Then
                GetTablePareNo = i
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Finds the first LIData row in column GasIndex whose Name equals GasName and whose FullScale
    ''' and Unit equal AllGasData.Read's values at that same index, returning 1 when none matches.
    ''' GasIndex picks both the LIData column and the AllGasData entry, so the two must be indexed
    ''' alike.
    ''' </summary>
    Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        GetTableNByName = 1
        For GasTypeRow As Integer = 0 To UBound(LIData, 2)
            If GasName = LIData(GasIndex, GasTypeRow).Name Then
                ' Because the three tests are nested, a row with the right name but a different
                ' full scale or unit is skipped and the scan continues.
                If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, GasTypeRow).FullScale Then
                    If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, GasTypeRow).Unit Then
                        GetTableNByName = GasTypeRow
                        Exit For
                    End If
                End If
            End If
        Next
    End Function

End Class
