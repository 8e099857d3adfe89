Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Adds a header when none exists, then one cHistory or bump row per downloaded event not yet
    ''' stored. It then records the latest calibration values for e-mail.
    ''' </summary>
    Friend Overrides Sub InsertCalHist(logOleDB As General.OleDbCon, cradleName As String, calDatePc As Date)
        Dim lID As Long
        Dim RelNo As Long
        Dim SQL As String
        Dim RecordSets As Object
        Dim stMsg As String
        Dim i As Integer
        Dim RcdCnt As Object

        Dim j As Integer

        Const charStop As String = ","
        Const charStopstr As String = "','"

        If GasBase.Sampling = 0 Then
            RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)
        Else
            RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        End If
        ' A negative RelNo means no matching header exists. Otherwise the existing header's number
        ' is reused, and the event rows below attach to it.
        If RelNo < 0 Then
            stMsg = "SELECT MAX(SEQNO)+1"
            stMsg = stMsg & " FROM Log_Head"
            RecordSets = logOleDB.SelectSqlScalar(stMsg)
            ' MAX over an empty table returns NULL, so the first header gets 1. If the highest
            ' SeqNo is 41, the new one is 42.
            If RecordSets Is DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(RecordSets)
            End If

            SQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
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
            SQL = SQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
            SQL = SQL & ") Values ("
            SQL &= RelNo & ","
            ' Names and Types below follow the same Sampling test as CheckDuplicate, so the header
            ' kind stays consistent.
            If GasBase.Sampling = 0 Then
                SQL = SQL & "'Calibration Histories',"
            Else
                SQL = SQL & "'Bump Test',"
            End If
            ' Dates go in as #...# literals built with LocaleDateFormat. Every date in these
            ' statements must use that same format.
            SQL = SQL & "#" & VB.Format(GasBase.Dates, LocaleDateFormat) & "#,"
            SQL = SQL & "#" & VB.Format(GasBase.Last, LocaleDateFormat) & "#,"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            SQL = SQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            SQL = SQL & "'" & QuoteSqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            If GasBase.Sampling = 0 Then
                SQL = SQL & CStr(3) & ","
            Else
                SQL = SQL & CStr(10) & ","
            End If
            SQL = SQL & "'" & QuoteSqlText(Model) & "',"
            SQL = SQL & "'" & QuoteSqlText(RomNumber.Read) & "',"
            SQL = SQL & GasBase.Interval & ","
            SQL = SQL & GasBase.Sampling & ","
            ' FolderID is always written as '-----' for headers made here.
            SQL = SQL & "'-----',"
            SQL = SQL & GasBase.Dcount & ","
            SQL = SQL & GasBase.LunchBreak & ","
            SQL = SQL & GasBase.LEL_lo & ","
            SQL = SQL & GasBase.LEL_hi & ","
            SQL = SQL & GasBase.ppm_lo & ","
            SQL = SQL & GasBase.ppm_hi & ","
            SQL = SQL & GasBase.vol_lo & ","
            SQL = SQL & GasBase.vol_hi & ","
            SQL = SQL & GasBase.A1H & ","
            ' The column list names four sensors with 21 columns each. The insert only matches
            ' when SensorCount is 4. Digit goes into DESIT and AlarmH into Third.
            For i = 0 To SensorCount - 1
                ' An empty name or unit is stored as one space rather than an empty string.
                SQL = SQL & "'" & QuoteSqlText(IIf(VB.Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" _
                & QuoteSqlText(GasLists(i).FullScale) & "','" & QuoteSqlText(GasLists(i).Digit) & "'," _
                & IIf(GasLists(i).Enabled, "True", "False") & charStop
                SQL = SQL & GasLists(i).Points & "," _
                & "'" & QuoteSqlText(IIf(VB.Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"

                SQL = SQL & QuoteSqlText(GasLists(i).Max) & "','" _
                & QuoteSqlText(GasLists(i).Avr) & "','" & QuoteSqlText(GasLists(i).Min) & "'," _
                & "#" & VB.Format(GasLists(i).MaxDate, LocaleDateFormat) & "#" & charStop _
                & "#" & VB.Format(GasLists(i).MinDate, LocaleDateFormat) & "#" & charStop _
                & "'"

                SQL = SQL & QuoteSqlText(GasLists(i).Warning) & "','" _
                & QuoteSqlText(GasLists(i).Alarm) & "','" _
                & QuoteSqlText(GasLists(i).Stel) & "','" _
                & QuoteSqlText(GasLists(i).Twa) & "'," _
                & GasLists(i).Ratio & "," _
                & "'" & QuoteSqlText(GasLists(i).AlarmH) & "'" & charStop
                SQL = SQL & GasLists(i).IR_Hi_FullScale & "," _
                    & GasLists(i).IR_Hi_Chg & "," _
                    & GasLists(i).IR_Hi_Point & "," _
                    & "'" & QuoteSqlText(GasLists(i).IR_Hi_Unit) & "'"

                ' Each sensor but the last ends with a comma. The last one closes the statement,
                ' so the parenthesis depends on the loop reaching SensorCount - 1.
                SQL = SQL & IIf(i = SensorCount - 1, ");", charStop)
            Next
            logOleDB.ExecuteSql(SQL)
        End If

        ' Sampling 0 writes calibration history to cHistory. Any other value writes bump tests to
        ' bump.
        If GasBase.Sampling = 0 Then 'calibration history
            For i = 0 To mCount - 1

                SQL = "SELECT count(*)"
                SQL = SQL & " FROM cHistory"
                SQL = SQL & " Where RelNo=" & RelNo
                SQL = SQL & " And Dates=#" & VB.Format(mDates(i), LocaleDateFormat) & "#"

                RecordSets = logOleDB.SelectSqlScalar(SQL)

                ' A row with the same RelNo and event date is skipped, so docking the same device
                ' again adds no duplicates.
                If RecordSets = 0 Then
                    SQL = "SELECT MAX(SEQNO)+1"
                    SQL = SQL & " FROM cHistory"
                    RecordSets = logOleDB.SelectSqlScalar(SQL)
                    If RecordSets Is DBNull.Value Then
                        lID = 1
                    Else
                        lID = CLng(RecordSets)
                    End If

                    SQL = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err, TEMPERATURE, HUMIDITY,"

                    SQL = SQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                    SQL = SQL & "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                    SQL = SQL & "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                    SQL = SQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"

                    SQL = SQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                    SQL = SQL & "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                    SQL = SQL & "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                    SQL = SQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"

                    SQL = SQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,"
                    SQL = SQL & "GAS3JUDGE, GAS3WARNING, GAS3ALARM, GAS3THIRD,"
                    SQL = SQL & "GAS3APPLIED, GAS3APPLIED_ZERO, GAS3ZERO_JUDGE, GAS3BEFORE_ZERO, GAS3AFTER_ZERO,"
                    SQL = SQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"

                    SQL = SQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,"
                    SQL = SQL & "GAS4JUDGE, GAS4WARNING, GAS4ALARM, GAS4THIRD,"
                    SQL = SQL & "GAS4APPLIED, GAS4APPLIED_ZERO, GAS4ZERO_JUDGE, GAS4BEFORE_ZERO, GAS4AFTER_ZERO,"
                    SQL = SQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
                    SQL = SQL & ") Values ("

                    SQL = SQL & lID & "," & RelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) _
                    & "','" & QuoteSqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

                    ' A calPcDate of 12/31/1899 means no PC-side date. The row then gets an empty
                    ' cradle, that same date, error 0 and '*****' for temperature and humidity.
                    If Not calDatePc = #12/31/1899# Then
                        ' Only events on or after calDatePc belong to this docking session. They
                        ' alone get the cradle name, error code, cradle readings and this
                        ' session's applied and zero values.
                        If mDates(i) >= calDatePc Then
                            ' WriteDates is the time of writing. Dates is the event's own time on
                            ' the device.
                            SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'" & QuoteSqlText(cradleName) & "',#" & VB.Format(calDatePc, LocaleDateFormat) & "#," & err & ","

                            ' Copies the session's applied and zero results into event i before
                            ' the row is built. For older events these fields keep whatever
                            ' GasDataHist already held.
                            For j = 0 To SensorCount - 1
                                GasDataHist(j, i).Applied = m_SDMCal(j).Applied
                                GasDataHist(j, i).AppliedZero = m_SDMCal(j).AppliedZero
                                GasDataHist(j, i).JudgeZero = m_SDMCal(j).JudgeZero
                                GasDataHist(j, i).BeforeZero = m_SDMCal(j).BeforeZero
                                GasDataHist(j, i).AfterZero = m_SDMCal(j).AfterZero
                            Next
                            SQL = SQL & "'" & QuoteSqlText(Cradle.TemperHumid.Data1) & "','" & QuoteSqlText(Cradle.TemperHumid.Data2) & "',"

                        Else
                            SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                            SQL = SQL & "'*****','*****',"
                        End If
                    Else
                        SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        SQL = SQL & "'*****','*****',"
                    End If

                    ' Each sensor adds 22 values in the order of its column block: 7 settings, 11
                    ' results, then 4 IR high-range values.
                    For j = 0 To SensorCount - 1
                        SQL = SQL & "'" & QuoteSqlText(GasDataHist(j, i).GasName) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).FullScale) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).Digit) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).point) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).unit) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).Ratio) & "'," _
                        & GasDataHist(j, i).Enabled & ",'"

                        SQL = SQL & QuoteSqlText(GasDataHist(j, i).Before) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).After) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).BumpJudge) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).Warn) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).Alarm) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).AlarmH) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).Applied) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).AppliedZero) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).JudgeZero) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).BeforeZero) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).AfterZero) & "',"

                        ' IR high-range settings come from the current sensor list, not from the
                        ' event. Every row gets the device's present values.
                        SQL = SQL & GasLists(j).IR_Hi_FullScale & "," _
                            & GasLists(j).IR_Hi_Chg & "," _
                            & GasLists(j).IR_Hi_Point & "," _
                            & "'" & QuoteSqlText(GasLists(j).IR_Hi_Unit) & "'"

                        SQL = SQL & IIf(j = SensorCount - 1, ");", charStop)
                    Next
                    logOleDB.ExecuteSql(SQL)
                End If
            Next
            ' Reads the last event, so mCount must be at least 1. This runs even when every row
            ' was skipped as already stored.
            For i = 0 To SensorCount - 1
                If m_SDMMailCal(i).Yes Then
                    m_SDMMailCal(i).After_TestResult = GasDataHist(i, mCount - 1).After
                    m_SDMMailCal(i).Before_TestGas = GasDataHist(i, mCount - 1).Before
                    m_SDMMailCal(i).ResultTime = mDates(mCount - 1)
                End If
            Next
        Else
            For i = 0 To mCount - 1
                SQL = "SELECT count(*)"
                SQL = SQL & " FROM bump"
                SQL = SQL & " Where RelNo=" & RelNo
                SQL = SQL & " And Dates=#" & VB.Format(mDates(i), LocaleDateFormat) & "#"

                RecordSets = logOleDB.SelectSqlScalar(SQL)

                If RecordSets = 0 Then
                    SQL = "SELECT MAX(SEQNO)+1"
                    SQL = SQL & " FROM bump"
                    RecordSets = logOleDB.SelectSqlScalar(SQL)
                    If RecordSets Is DBNull.Value Then
                        lID = 1
                    Else
                        lID = CLng(RecordSets)
                    End If

                    ' The bump table has no temperature or humidity columns, so the date branches
                    ' below add no '*****' values.
                    SQL = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"

                    SQL = SQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                    SQL = SQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"

                    SQL = SQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                    SQL = SQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"

                    SQL = SQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                    SQL = SQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"

                    SQL = SQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                    SQL = SQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
                    SQL = SQL & ") Values ("
                    SQL &= lID & "," & RelNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) _
                    & "','" & QuoteSqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

                    If Not calDatePc = #12/31/1899# Then
                        If mDates(i) >= calDatePc Then
                            SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'" & QuoteSqlText(cradleName) & "',#" & VB.Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                        Else
                            SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        End If
                    Else
                        SQL = SQL & "#" & VB.Format(Now, LocaleDateFormat) & "#,#" & VB.Format(mDates(i), LocaleDateFormat) & "#," _
                            & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If

                    ' Bump rows take names and settings from the current sensor list. Only Before,
                    ' After and the judge come from each event.
                    For j = 0 To SensorCount - 1
                        SQL = SQL & "'" & QuoteSqlText(GasLists(j).Names) & "','" _
                        & QuoteSqlText(GasLists(j).FullScale) & "','" _
                        & QuoteSqlText(GasLists(j).Digit) & "','" _
                        & QuoteSqlText(GasLists(j).Points) & "','" _
                        & QuoteSqlText(GasLists(j).Units) & "','" _
                        & QuoteSqlText(GasLists(j).Ratio) & "'," _
                        & GasLists(j).Enabled & ",'"

                        SQL = SQL & QuoteSqlText(GasDataHist(j, i).Before) & "','" _
                        & QuoteSqlText(GasDataHist(j, i).After) & "'," _
                        & GasDataHist(j, i).BumpJudge & ","

                        SQL = SQL & GasLists(j).IR_Hi_FullScale & "," _
                            & GasLists(j).IR_Hi_Chg & "," _
                            & GasLists(j).IR_Hi_Point & "," _
                            & "'" & QuoteSqlText(GasLists(j).IR_Hi_Unit) & "'"

                        SQL = SQL & IIf(j = SensorCount - 1, ");", charStop)
                    Next
                    logOleDB.ExecuteSql(SQL)
                End If
            Next
        End If

        ' Filled only while the stored serial is empty, so the first device's identity stays until
        ' something else clears it.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If

    End Sub

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a '...' literal. For example, 5'A becomes 5''A.
    ''' </summary>
    Private Shared Function QuoteSqlText(value As Object) As String
        Return VB.Replace(CStr(value), "'", "''")
    End Function

End Class
