Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Data.OleDb
Imports DockingE2.General
Partial Public Class EAGLE3 : Inherits BaseDevice

    ''' <summary>
    ''' Writes the device's current header and then one detail row per stored record date, into the
    ''' calibration-history tables when GasBase.Sampling is 0 and into the bump-test tables for any
    ''' other value. An existing Log_Head row is reused when CheckDuplicate finds one; otherwise a
    ''' new one is inserted first. strCradle and calDatePc reach only the detail rows dated on or
    ''' after calDatePc. GasBase, GasLists, GasDataHist, mDates and mCount must already be filled
    ''' before this is called, because every value is read from them.
    ''' </summary>
    Friend Overrides Sub InsertCalHist(ByVal logOleDB As OleDbCon, ByVal strCradle As String, ByVal calDatePc As Date)
        Dim lRelNo, lSeqNo As Long
        Dim i As Integer
        Dim j As Integer
        Dim strSql As String
        Dim objRes As Object
        Dim sTempSqlCommand As String
        ' CheckDuplicate is given the header type that matches Sampling. A negative result means
        ' no matching header exists yet. Any other result is used directly as the RelNo that links
        ' the detail rows to that header.
        If GasBase.Sampling = 0 Then 'History
            lRelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)
        Else 'Bump test
            lRelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        End If
        ' A new Log_Head row is written only when no header matched. Otherwise the detail rows
        ' below attach to the existing header, and repeated records are filtered out there by
        ' date.
        If lRelNo < 0 Then
            ' The next key is MAX(SEQNO)+1. On an empty table MAX yields NULL, so the scalar comes
            ' back as DBNull and numbering starts at 1. For example, existing SeqNos 1 to 41 give
            ' 42.
            strSql = "SELECT MAX(SEQNO)+1"
            strSql = strSql & " FROM Log_Head"
            objRes = logOleDB.SelectSqlScalar(strSql)
            If objRes Is DBNull.Value Then
                lRelNo = 1
            Else
                lRelNo = CLng(objRes)
            End If
            ' The Values part below is appended in exactly this column order. Each gas slot spans
            ' 21 columns: Name to Unit, Max to MinDate, Warning to Third, and the four IR
            ' high-range columns.
            sTempSqlCommand = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sTempSqlCommand = sTempSqlCommand & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sTempSqlCommand = sTempSqlCommand & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sTempSqlCommand = sTempSqlCommand & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sTempSqlCommand = sTempSqlCommand & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sTempSqlCommand = sTempSqlCommand & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sTempSqlCommand = sTempSqlCommand & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sTempSqlCommand = sTempSqlCommand & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            sTempSqlCommand = sTempSqlCommand & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            sTempSqlCommand = sTempSqlCommand & ") Values ("
            sTempSqlCommand = sTempSqlCommand & lRelNo & ","
            ' Names and Types both follow Sampling. History rows get 'Calibration Histories' with
            ' type 3, and bump-test rows get 'Bump Test' with type 10.
            If GasBase.Sampling = 0 Then 'History
                sTempSqlCommand = sTempSqlCommand & "'Calibration Histories',"
            Else ' Bump test
                sTempSqlCommand = sTempSqlCommand & "'Bump Test',"
            End If
            ' Dates are written as #-delimited literals formatted with LocaleDateFormat. The
            ' detail-row lookups below compare Dates using the same format, so the duplicate check
            ' matches only rows written this way.
            sTempSqlCommand = sTempSqlCommand & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sTempSqlCommand = sTempSqlCommand & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            ' UserID and StationID go through ChkNullsQuotes with a length argument of 16, and
            ' SerialNo goes through ChkNulls with 20. The detail inserts repeat the same calls, so
            ' header and detail rows carry identical identifying text.
            sTempSqlCommand = sTempSqlCommand & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sTempSqlCommand = sTempSqlCommand & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sTempSqlCommand = sTempSqlCommand & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            If GasBase.Sampling = 0 Then ' History
                sTempSqlCommand = sTempSqlCommand & 3 & ","
            Else ' Bump test
                sTempSqlCommand = sTempSqlCommand & 10 & ","
            End If
            sTempSqlCommand = sTempSqlCommand & "'" & Model & "',"
            sTempSqlCommand = sTempSqlCommand & "'" & RomNumber.Read & "',"
            sTempSqlCommand = sTempSqlCommand & GasBase.Interval & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.Sampling & ","
            ' FolderID is always the fixed text '-----' for headers created here.
            sTempSqlCommand = sTempSqlCommand & "'" & "-----" & "',"
            sTempSqlCommand = sTempSqlCommand & GasBase.Dcount & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.LunchBreak & ","

            sTempSqlCommand = sTempSqlCommand & GasBase.LEL_lo & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.LEL_hi & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.ppm_lo & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.ppm_hi & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.vol_lo & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.vol_hi & ","
            sTempSqlCommand = sTempSqlCommand & GasBase.A1H & ","
            ' Each sensor contributes one 21-value group matching its Gas slot. Digit fills the
            ' DESIT column and AlarmH fills Third. An empty Names or Units is replaced by a single
            ' space. Enabled becomes the literal True or False. Ratio and the first three IR
            ' values are written unquoted.
            For i = 0 To SensorCount - 1
                sTempSqlCommand = sTempSqlCommand & "'" & IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sTempSqlCommand = sTempSqlCommand & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ") & "','"
                sTempSqlCommand = sTempSqlCommand & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sTempSqlCommand = sTempSqlCommand & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sTempSqlCommand = sTempSqlCommand & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                sTempSqlCommand = sTempSqlCommand & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & GasLists(i).IR_Hi_Unit & "'"

                ' The last sensor closes the Values list with ");", and each earlier sensor adds a
                ' comma instead.
                sTempSqlCommand = sTempSqlCommand & IIf(i = SensorCount - 1, ");", ",")
            Next

            logOleDB.ExecuteSql(sTempSqlCommand)
        End If
        ' History branch: each stored record i, from 0 to mCount-1, becomes at most one cHistory
        ' row linked to lRelNo.
        If GasBase.Sampling = 0 Then ' History
            For i = 0 To mCount - 1
                ' A record is skipped when a row with the same RelNo and Dates already exists.
                ' Running the import again over the same device data therefore adds no second row
                ' for that date. The comparison of objRes with 0 is late-bound under Option Strict
                ' Off.
                strSql = "SELECT count(*)"
                strSql = strSql & " FROM cHistory"
                strSql = strSql & " Where RelNo=" & lRelNo
                strSql = strSql & " And Dates=#" & Format(mDates(i), LocaleDateFormat) & "#"
                objRes = logOleDB.SelectSqlScalar(strSql)
                If objRes = 0 Then
                    ' The key uses the same MAX+1 numbering as the header. It is re-read for every
                    ' record, so each insert sees the row added in the previous pass.
                    strSql = "SELECT MAX(SEQNO)+1"
                    strSql = strSql & " FROM cHistory"
                    objRes = logOleDB.SelectSqlScalar(strSql)
                    If objRes Is DBNull.Value Then
                        lSeqNo = 1
                    Else
                        lSeqNo = CLng(objRes)
                    End If
                    sTempSqlCommand = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err, TEMPERATURE, HUMIDITY,"
                    sTempSqlCommand = sTempSqlCommand & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS3JUDGE, GAS3WARNING, GAS3ALARM, GAS3THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS3APPLIED, GAS3APPLIED_ZERO, GAS3ZERO_JUDGE, GAS3BEFORE_ZERO, GAS3AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS4JUDGE, GAS4WARNING, GAS4ALARM, GAS4THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS4APPLIED, GAS4APPLIED_ZERO, GAS4ZERO_JUDGE, GAS4BEFORE_ZERO, GAS4AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS5JUDGE, GAS5WARNING, GAS5ALARM, GAS5THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS5APPLIED, GAS5APPLIED_ZERO, GAS5ZERO_JUDGE, GAS5BEFORE_ZERO, GAS5AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,"
                    sTempSqlCommand = sTempSqlCommand & "GAS6JUDGE, GAS6WARNING, GAS6ALARM, GAS6THIRD,"
                    sTempSqlCommand = sTempSqlCommand & "GAS6APPLIED, GAS6APPLIED_ZERO, GAS6ZERO_JUDGE, GAS6BEFORE_ZERO, GAS6AFTER_ZERO,"
                    sTempSqlCommand = sTempSqlCommand & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                    sTempSqlCommand = sTempSqlCommand & ") Values ("
                    sTempSqlCommand = sTempSqlCommand & lSeqNo & "," & lRelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                    ' Three cases fill WriteDates through HUMIDITY, and WriteDates is always Now.
                    ' When calDatePc equals #12/31/1899#, or the record is dated before calDatePc,
                    ' the row gets an empty cradle, that same 12/31/1899 date, process_err 0, and
                    ' '*****' for both temperature and humidity. Only records dated on or after
                    ' calDatePc get strCradle, calDatePc, err and the cradle's TemperHumid
                    ' readings. Example: with calDatePc at 10:00, a record at 09:30 gets the
                    ' placeholders and one at 10:05 gets the cradle data.
                    If calDatePc <> #12/31/1899# Then
                        If (mDates(i) >= calDatePc) Then
                            sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & strCradle & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                            ' For these later records, the applied and zero values from m_SDMCal
                            ' overwrite GasDataHist for record i before the sensor loop below
                            ' reads them. Earlier records keep whatever GasDataHist already held.
                            ' The overwrite persists in GasDataHist after this method returns.
                            For j = 0 To SensorCount - 1
                                GasDataHist(j, i).Applied = m_SDMCal(j).Applied
                                GasDataHist(j, i).AppliedZero = m_SDMCal(j).AppliedZero
                                GasDataHist(j, i).JudgeZero = m_SDMCal(j).JudgeZero
                                GasDataHist(j, i).BeforeZero = m_SDMCal(j).BeforeZero
                                GasDataHist(j, i).AfterZero = m_SDMCal(j).AfterZero
                            Next j
                            sTempSqlCommand = sTempSqlCommand & "'" & Cradle.TemperHumid.Data1 & "','" & Cradle.TemperHumid.Data2 & "',"
                        Else
                            sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                            sTempSqlCommand = sTempSqlCommand & "'*****','*****',"
                        End If
                    Else
                        sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        sTempSqlCommand = sTempSqlCommand & "'*****','*****',"
                    End If
                    ' Each sensor contributes 22 values matching its Gas slot. The descriptive
                    ' values come from the per-record GasDataHist entry, while the four IR
                    ' high-range values come from the current GasLists. BumpJudge fills JUDGE and
                    ' AlarmH fills THIRD. Enabled is written unquoted.
                    For j = 0 To SensorCount - 1
                        sTempSqlCommand = sTempSqlCommand & "'" & GasDataHist(j, i).GasName & "','" & GasDataHist(j, i).FullScale & "','" & GasDataHist(j, i).Digit & "','" & GasDataHist(j, i).point & "','" & GasDataHist(j, i).unit & "','" & GasDataHist(j, i).Ratio & "',"
                        sTempSqlCommand = sTempSqlCommand & GasDataHist(j, i).Enabled & ",'"
                        sTempSqlCommand = sTempSqlCommand & GasDataHist(j, i).Before & "','" & GasDataHist(j, i).After & "','" & GasDataHist(j, i).BumpJudge & "','" & GasDataHist(j, i).Warn & "','" & GasDataHist(j, i).Alarm & "','" & GasDataHist(j, i).AlarmH & "','" & GasDataHist(j, i).Applied & "','" & GasDataHist(j, i).AppliedZero & "','" & GasDataHist(j, i).JudgeZero & "','" & GasDataHist(j, i).BeforeZero & "','" & GasDataHist(j, i).AfterZero & "',"
                        sTempSqlCommand = sTempSqlCommand & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & GasLists(j).IR_Hi_Unit & "'"
                        sTempSqlCommand = sTempSqlCommand & IIf(j = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(sTempSqlCommand)
                End If
            Next
            ' After the record loop, each sensor flagged Yes in m_SDMMailCal takes Before, After
            ' and the date from the record at index mCount-1. This happens even when every record
            ' was skipped as already stored.
            For i = 0 To SensorCount - 1
                If m_SDMMailCal(i).Yes Then
                    m_SDMMailCal(i).After_TestResult = GasDataHist(i, mCount - 1).After
                    m_SDMMailCal(i).Before_TestGas = GasDataHist(i, mCount - 1).Before
                    m_SDMMailCal(i).ResultTime = mDates(mCount - 1)
                End If
            Next i
        Else
            ' The bump branch mirrors the history branch against the bump table, with the same
            ' per-date duplicate check and MAX+1 numbering. It has no temperature or humidity
            ' columns, does not copy values from m_SDMCal, and leaves m_SDMMailCal untouched.
            For i = 0 To mCount - 1
                strSql = "SELECT count(*)"
                strSql = strSql & " FROM bump"
                strSql = strSql & " Where RelNo=" & lRelNo
                strSql = strSql & " And Dates=#" & Format(mDates(i), LocaleDateFormat) & "#"
                objRes = logOleDB.SelectSqlScalar(strSql)
                If objRes = 0 Then
                    strSql = "SELECT MAX(SEQNO)+1"
                    strSql = strSql & " FROM bump"
                    objRes = logOleDB.SelectSqlScalar(strSql)
                    If objRes Is DBNull.Value Then
                        lSeqNo = 1
                    Else
                        lSeqNo = CLng(objRes)
                    End If
                    sTempSqlCommand = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                    sTempSqlCommand = sTempSqlCommand & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    sTempSqlCommand = sTempSqlCommand & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                    sTempSqlCommand = sTempSqlCommand & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                    sTempSqlCommand = sTempSqlCommand & ") Values ("
                    sTempSqlCommand = sTempSqlCommand & lSeqNo & "," & lRelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                    ' This uses the same three-way date choice as the history branch. Here
                    ' calDatePc goes into Date_Pc, and records before it or with the 12/31/1899
                    ' value get an empty cradle and process_err 0.
                    If calDatePc <> #12/31/1899# Then
                        If (mDates(i) >= calDatePc) Then
                            sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & strCradle & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                        Else
                            sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        End If
                    Else
                        sTempSqlCommand = sTempSqlCommand & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                    ' Each sensor contributes 14 values. The description fields (name, full scale,
                    ' digit, points, units, ratio, enabled) come from the current GasLists rather
                    ' than the per-record snapshot. Only Before, After and BumpJudge come from
                    ' GasDataHist, and BumpJudge is written unquoted, unlike in the history rows.
                    For j = 0 To SensorCount - 1
                        sTempSqlCommand = sTempSqlCommand & "'" & GasLists(j).Names & "','" & GasLists(j).FullScale & "','" & GasLists(j).Digit & "','" & GasLists(j).Points & "','" & GasLists(j).Units & "','" & GasLists(j).Ratio & "',"
                        sTempSqlCommand = sTempSqlCommand & GasLists(j).Enabled & ",'" & GasDataHist(j, i).Before & "','" & GasDataHist(j, i).After & "'," & GasDataHist(j, i).BumpJudge & ","
                        sTempSqlCommand = sTempSqlCommand & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & GasLists(j).IR_Hi_Unit & "'"
                        sTempSqlCommand = sTempSqlCommand & IIf(j = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(sTempSqlCommand)
                End If
            Next
        End If
        ' m_lastinterval takes this device's UserID, StationID and SerialNo only while its
        ' SerialNo is still empty. The first call that reaches this point fills it, and later
        ' calls leave the stored values as they were.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

End Class
