' Records one calibration or bump-test session of the device in the log database. It finds or
' creates a Log_Head row for the session, then writes one detail row per captured reading into
' cHistory when Sampling is 0, or into bump otherwise. Each detail row points back to the header
' through RelNo. Readings come from GasDataHist indexed by sensor and row, with timestamps in
' mDates and the row count in mCount, and per-sensor settings come from GasLists. Every statement
' is built as SQL text and run through the OleDbCon passed in, with text values escaped by
' QuoteText.
Partial Public Class NineK
    Inherits BaseDevice

#Region "Get Last Interval"
#End Region

#Region "INSERT HISTORY"
    Friend Overrides Sub InsertCalHist(ByVal logOleDB As General.OleDbCon, _
                                      ByVal cradle As String, _
                                      ByVal calDatePc As DateTime)
        Dim k As Integer
        ' Header sequence number, either found by CheckDuplicate or newly assigned, and later
        ' written as RelNo on every detail row.
        Dim SeqNo As Long
        ' Sequence number for the detail row being inserted. It is recomputed for each row.
        Dim RowSeqNo As Long
        Dim ValueParams As String
        Dim ls_Sql As String
        Dim vxValue As Object
        Dim nRow As Integer
        Dim pnValue As Object
        Dim theSql As String
        Dim IRow As Integer
        Dim vxvalue1 As Object
        ' Sampling chooses the whole path: 0 selects calibration history, any other value selects
        ' bump test. The header type used for the duplicate lookup follows the same choice.
        If GasBase.Sampling = 0 Then
            SeqNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)
        Else
            SeqNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        End If

        ' A negative result from CheckDuplicate is the only case that creates a header. Any other
        ' value is used as an existing header's SeqNo, and its details are attached to that
        ' header.
        If SeqNo < 0 Then
            ' MAX(SEQNO)+1 returns DBNull on an empty table, so the first header gets 1. If the
            ' highest existing SeqNo is 41, the new header gets 42.
            theSql = "SELECT MAX(SEQNO)+1"
            theSql = theSql & " FROM Log_Head"
            vxvalue1 = logOleDB.SelectSqlScalar(theSql)
            If vxvalue1 Is System.DBNull.Value Then
                SeqNo = 1
            Else
                ' The scalar Object is converted implicitly to Long.
                SeqNo = vxvalue1
            End If
            ' The column list is a single string, so adding or removing a column here requires the
            ' matching value in the same position further down.
            ValueParams = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            ValueParams &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            ValueParams &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            ValueParams &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            ValueParams &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            ValueParams &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            ValueParams &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            ValueParams &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            ValueParams &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            ValueParams &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            ValueParams &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            ValueParams &= "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            ValueParams &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            ValueParams &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            ValueParams &= "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            ValueParams &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            ValueParams &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            ValueParams &= "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            ValueParams &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            ValueParams &= ") Values ("
            ' Values are positional and must follow the column list above exactly. Each gas adds
            ' 21 values, and the list names six gases, one per sensor (SensorCount = 6).
            ValueParams = ValueParams & CStr(SeqNo) & ","
            ' The Names column stores a fixed label that tells the two session kinds apart.
            If GasBase.Sampling = 0 Then
                ValueParams = ValueParams & "'Calibration Histories',"
            Else
                ValueParams = ValueParams & "'Bump Test',"
            End If
            ' Dates are wrapped in # to form date literals in the SQL text, using
            ' LocaleDateFormat. The same pattern is used for every date written in this method.
            ValueParams = ValueParams & "#" & Format$(GasBase.Dates, LocaleDateFormat) & "#,"
            ValueParams = ValueParams & "#" & Format$(GasBase.Last, LocaleDateFormat) & "#,"
            ' UserID and StationID go through ChkNullsQuotes with length 16. SerialNo goes through
            ' ChkNulls with 20 and then QuoteText to double its apostrophes.
            ValueParams = ValueParams & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            ValueParams = ValueParams & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            ValueParams = ValueParams & "'" & QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            ' The Types column receives 3 for a calibration header and 10 for a bump-test header.
            If GasBase.Sampling = 0 Then
                ValueParams = ValueParams & CStr(3) & ","
            Else
                ValueParams = ValueParams & CStr(10) & ","
            End If
            ValueParams = ValueParams & "'" & QuoteText(Model) & "',"
            ValueParams = ValueParams & "'" & QuoteText(RomNumber.Read) & "',"
            ValueParams = ValueParams & CStr(GasBase.Interval) & ","
            ValueParams = ValueParams & CStr(GasBase.Sampling) & ","
            ' FolderID is always written as the literal "-----".
            ValueParams = ValueParams & "'" & "-----" & "',"
            ValueParams = ValueParams & CStr(GasBase.Dcount) & ","
            ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ","
            ValueParams = ValueParams & CStr(GasBase.LEL_lo) & ","
            ValueParams = ValueParams & CStr(GasBase.LEL_hi) & ","
            ValueParams = ValueParams & CStr(GasBase.ppm_lo) & ","
            ValueParams = ValueParams & CStr(GasBase.ppm_hi) & ","
            ValueParams = ValueParams & CStr(GasBase.vol_lo) & ","
            ValueParams = ValueParams & CStr(GasBase.vol_hi) & ","
            ValueParams = ValueParams & CStr(GasBase.A1H) & ","
            ' Appends the 21 values for each sensor in the same order as the GasN column groups.
            ' Sensor k fills group k+1.
            For k = 0 To SensorCount - 1
                ' An empty gas name is written as a single space instead of an empty string. The
                ' same applies to units below.
                ValueParams = ValueParams & "'" & _
                IIf(Len(GasLists(k).Names) > 0, Replace(GasLists(k).Names, "'", "''"), " ") & "','" & _
                QuoteText(GasLists(k).FullScale) & "','" & _
                QuoteText(GasLists(k).Digit) & "'," & _
                IIf(GasLists(k).Enabled, "True", "False") & ","
                ' Points is written without quotes, so it must render as a valid number.
                ValueParams = ValueParams & GasLists(k).Points & ",'" & _
                IIf(Len(GasLists(k).Units) > 0, Replace(GasLists(k).Units, "'", "''"), " ") & "','"
                ValueParams = ValueParams & _
                QuoteText(GasLists(k).Max) & "','" & _
                QuoteText(GasLists(k).Avr) & "','" & _
                QuoteText(GasLists(k).Min) & "',"
                ' MaxDate and MinDate become date literals, so they must be values that Format$
                ' can render as dates.
                ValueParams = ValueParams & _
                "#" & Format$(GasLists(k).MaxDate, LocaleDateFormat) & "#,#" & _
                Format$(GasLists(k).MinDate, LocaleDateFormat) & "#,'"
                ' Ratio is unquoted, while AlarmH fills the GasNThird column.
                ValueParams = ValueParams & _
                QuoteText(GasLists(k).Warning) & "','" & _
                QuoteText(GasLists(k).Alarm) & "','" & _
                QuoteText(GasLists(k).Stel) & "','" & _
                QuoteText(GasLists(k).Twa) & "'," & _
                GasLists(k).Ratio & ",'" & _
                QuoteText(GasLists(k).AlarmH) & "',"

                'IR high scale
                ValueParams = ValueParams & GasLists(k).IR_Hi_FullScale & "," & GasLists(k).IR_Hi_Chg & "," & _
                                            GasLists(k).IR_Hi_Point & ",'" & Replace(GasLists(k).IR_Hi_Unit, "'", "''") & "'"

                ' Closes the statement after the last sensor. With SensorCount 6, k values 0 to 4
                ' append a comma and k = 5 appends ");".
                ValueParams = ValueParams & IIf(k = SensorCount - 1, ");", ",")
            Next
            ' The header insert runs only when no matching header was found, so an existing header
            ' is never rewritten.
            logOleDB.ExecuteSql(ValueParams)
        End If
        If GasBase.Sampling = 0 Then
            ' One detail row per captured reading. Reading nRow is identified by its timestamp
            ' mDates(nRow).
            For nRow = 0 To mCount - 1
                ' Counts existing cHistory rows for this header at the same timestamp. A reading
                ' already stored is skipped, so running again for the same session adds no
                ' duplicates.
                ls_Sql = "SELECT count(*)"
                ls_Sql = ls_Sql & " FROM cHistory"
                ls_Sql = ls_Sql & " Where RelNo=" & SeqNo
                ls_Sql = ls_Sql & " And Dates=#" & Format$(mDates(nRow), LocaleDateFormat) & "#"
                vxValue = logOleDB.SelectSqlScalar(ls_Sql)
                If vxValue = 0 Then
                    ' The next detail number is taken from the table's current maximum before each
                    ' insert. Because of this, rows inserted earlier in this loop are counted.
                    ls_Sql = "SELECT MAX(SEQNO)+1"
                    ls_Sql = ls_Sql & " FROM cHistory"
                    vxValue = logOleDB.SelectSqlScalar(ls_Sql)
                    If vxValue Is System.DBNull.Value Then
                        RowSeqNo = 1
                    Else
                        RowSeqNo = vxValue
                    End If
                    ValueParams = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err, TEMPERATURE, HUMIDITY,"
                    ValueParams &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                    ValueParams &= "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                    ValueParams &= "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                    ValueParams &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    ValueParams &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                    ValueParams &= "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                    ValueParams &= "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                    ValueParams &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    ValueParams &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,"
                    ValueParams &= "GAS3JUDGE, GAS3WARNING, GAS3ALARM, GAS3THIRD,"
                    ValueParams &= "GAS3APPLIED, GAS3APPLIED_ZERO, GAS3ZERO_JUDGE, GAS3BEFORE_ZERO, GAS3AFTER_ZERO,"
                    ValueParams &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    ValueParams &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,"
                    ValueParams &= "GAS4JUDGE, GAS4WARNING, GAS4ALARM, GAS4THIRD,"
                    ValueParams &= "GAS4APPLIED, GAS4APPLIED_ZERO, GAS4ZERO_JUDGE, GAS4BEFORE_ZERO, GAS4AFTER_ZERO,"
                    ValueParams &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    ValueParams &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,"
                    ValueParams &= "GAS5JUDGE, GAS5WARNING, GAS5ALARM, GAS5THIRD,"
                    ValueParams &= "GAS5APPLIED, GAS5APPLIED_ZERO, GAS5ZERO_JUDGE, GAS5BEFORE_ZERO, GAS5AFTER_ZERO,"
                    ValueParams &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    ValueParams &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,"
                    ValueParams &= "GAS6JUDGE, GAS6WARNING, GAS6ALARM, GAS6THIRD,"
                    ValueParams &= "GAS6APPLIED, GAS6APPLIED_ZERO, GAS6ZERO_JUDGE, GAS6BEFORE_ZERO, GAS6AFTER_ZERO,"
                    ValueParams &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                    ValueParams &= ") Values ("
                    ' SeqNo is written as RelNo, which ties this row to its Log_Head header.
                    ValueParams = ValueParams & CStr(RowSeqNo) & "," & CStr(SeqNo) & ",'" & _
                        g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & _
                        g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & _
                        QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

                    ' 12/31/1899 is treated as "no PC calibration date". In that case, and for
                    ' readings older than calDatePc, placeholders are written instead of cradle
                    ' and environment data. With calDatePc at 10:00, a reading at 09:59 gets
                    ' placeholders and a reading at 10:00 gets full data.
                    If Not calDatePc = #12/31/1899# Then
                        If mDates(nRow) >= calDatePc Then
                            ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(nRow), LocaleDateFormat) & "#,"
                            ' Fills LunchBreak, cradle, cal_Date_Pc and process_err, with the
                            ' cradle name's apostrophes doubled.
                            ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'" & Replace(cradle, "'", "''") & "',#" & Format$(calDatePc, LocaleDateFormat) & "#," & err & ","
                            ' Copies the zero and applied-gas results from m_SDMCal into this row
                            ' of GasDataHist before the value loop below reads them. Rows on the
                            ' placeholder branches keep whatever GasDataHist already held.
                            For j As Integer = 0 To SensorCount - 1
                                GasDataHist(j, nRow).Applied = m_SDMCal(j).Applied
                                GasDataHist(j, nRow).AppliedZero = m_SDMCal(j).AppliedZero
                                GasDataHist(j, nRow).JudgeZero = m_SDMCal(j).JudgeZero
                                GasDataHist(j, nRow).BeforeZero = m_SDMCal(j).BeforeZero
                                GasDataHist(j, nRow).AfterZero = m_SDMCal(j).AfterZero
                            Next
                            ' Data1 and Data2 from the cradle fill TEMPERATURE and HUMIDITY, in
                            ' that order.
                            ValueParams = ValueParams & "'" & QuoteText(Me.Cradle.TemperHumid.Data1) & "','" & QuoteText(Me.Cradle.TemperHumid.Data2) & "',"
                        Else
                            ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(nRow), LocaleDateFormat) & "#,"
                            ' Placeholder branch: an empty cradle, the sentinel date, process_err
                            ' 0, and "*****" for both temperature and humidity.
                            ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'',#12/31/1899#, 0,"
                            ValueParams = ValueParams & "'*****','*****',"
                        End If
                    Else
                        ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(nRow), LocaleDateFormat) & "#,"
                        ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'',#12/31/1899#, 0,"
                        ValueParams = ValueParams & "'*****','*****',"
                    End If
                    ' In cHistory, the per-gas settings and results are taken from this row's
                    ' GasDataHist entry. Only the IR high-scale columns come from GasLists.
                    For k = 0 To SensorCount - 1
                        ValueParams = ValueParams & "'" & Replace(GasDataHist(k, nRow).GasName, "'", "''") & "','" & _
                        QuoteText(GasDataHist(k, nRow).FullScale) & "','" & _
                        QuoteText(GasDataHist(k, nRow).Digit) & "','" & _
                        QuoteText(GasDataHist(k, nRow).point) & "','" & _
                        Replace(GasDataHist(k, nRow).unit, "'", "''") & "','" & _
                        QuoteText(GasDataHist(k, nRow).Ratio) & "',"
                        ' Enabled is written unquoted and relies on its string form being accepted
                        ' as a boolean.
                        ValueParams = ValueParams & GasDataHist(k, nRow).Enabled & ",'"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).Before) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).After) & "','"
                        ' BumpJudge fills the GASNJUDGE column. Warn, Alarm and AlarmH follow as
                        ' WARNING, ALARM and THIRD.
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).BumpJudge) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).Warn) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).Alarm) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).AlarmH) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).Applied) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).AppliedZero) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).JudgeZero) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).BeforeZero) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, nRow).AfterZero) & "',"

                        'IR high scale
                        ValueParams = ValueParams & GasLists(k).IR_Hi_FullScale & "," & GasLists(k).IR_Hi_Chg & "," & _
                    GasLists(k).IR_Hi_Point & ",'" & Replace(GasLists(k).IR_Hi_Unit, "'", "''") & "'"

                        ' Closes the statement after the last sensor, the same way as in the
                        ' header insert.
                        ValueParams = ValueParams & IIf(k = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(ValueParams)
                End If
            Next
            ' For sensors flagged in m_SDMMailCal, records the before and after values and the
            ' time of the last reading, index mCount-1. This happens whether or not that row was
            ' just inserted or skipped as a duplicate.
            For k = 0 To SensorCount - 1
                If m_SDMMailCal(k).Yes Then
                    m_SDMMailCal(k).After_TestResult = GasDataHist(k, mCount - 1).After
                    m_SDMMailCal(k).Before_TestGas = GasDataHist(k, mCount - 1).Before
                    m_SDMMailCal(k).ResultTime = mDates(mCount - 1)
                End If
            Next
        Else
            ' The bump-test path follows the same find-or-insert pattern as the calibration path,
            ' against the bump table.
            For IRow = 0 To mCount - 1
                ls_Sql = "SELECT count(*)"
                ls_Sql = ls_Sql & " FROM bump"
                ls_Sql = ls_Sql & " Where RelNo=" & SeqNo
                ls_Sql = ls_Sql & " And Dates=#" & Format$(mDates(IRow), LocaleDateFormat) & "#"
                pnValue = logOleDB.SelectSqlScalar(ls_Sql)
                If pnValue = 0 Then
                    ls_Sql = "SELECT MAX(SEQNO)+1"
                    ls_Sql = ls_Sql & " FROM bump"
                    pnValue = logOleDB.SelectSqlScalar(ls_Sql)
                    If pnValue Is System.DBNull.Value Then
                        RowSeqNo = 1
                    Else
                        RowSeqNo = pnValue
                    End If
                    ' Bump rows carry one Judge column per gas and no temperature, humidity, zero
                    ' or applied-gas columns.
                    ValueParams = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                    ValueParams &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                    ValueParams &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    ValueParams &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                    ValueParams &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    ValueParams &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                    ValueParams &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    ValueParams &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                    ValueParams &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    ValueParams &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                    ValueParams &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    ValueParams &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                    ValueParams &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                    ValueParams &= ") Values ("
                    ValueParams = ValueParams & CStr(RowSeqNo) & "," & CStr(SeqNo) & ",'" & _
                        g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & _
                        g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & _
                        QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
                    ' Uses the same date rule as the calibration path, but nothing is copied from
                    ' m_SDMCal and no environment data is written.
                    If Not calDatePc = #12/31/1899# Then
                        If mDates(IRow) >= calDatePc Then
                            ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(IRow), LocaleDateFormat) & "#,"
                            ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'" & Replace(cradle, "'", "''") & "',#" & Format$(calDatePc, LocaleDateFormat) & "#," & err & ","
                        Else
                            ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(IRow), LocaleDateFormat) & "#,"
                            ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'',#12/31/1899#, 0,"
                        End If
                    Else
                        ValueParams = ValueParams & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(IRow), LocaleDateFormat) & "#,"
                        ValueParams = ValueParams & CStr(GasBase.LunchBreak) & ",'',#12/31/1899#, 0,"
                    End If
                    For k = 0 To SensorCount - 1
                        ' Unlike cHistory, bump rows take name, scale, digit, points, units, ratio
                        ' and enabled from GasLists. Only Before, After and BumpJudge come from
                        ' the row's GasDataHist. An empty name or unit is written as an empty
                        ' string here, not as a space.
                        ValueParams = ValueParams & "'" & Replace(GasLists(k).Names, "'", "''") & "','" & _
                        QuoteText(GasLists(k).FullScale) & "','" & _
                        QuoteText(GasLists(k).Digit) & "','" & _
                        QuoteText(GasLists(k).Points) & "','" & _
                        Replace(GasLists(k).Units, "'", "''") & "','" & _
                        QuoteText(GasLists(k).Ratio) & "',"
                        ValueParams = ValueParams & GasLists(k).Enabled & ",'"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, IRow).Before) & "','"
                        ValueParams = ValueParams & QuoteText(GasDataHist(k, IRow).After) & "',"
                        ' BumpJudge is written unquoted here, whereas cHistory quotes it.
                        ValueParams = ValueParams & GasDataHist(k, IRow).BumpJudge & ","

                        'IR high scale
                        ValueParams = ValueParams & GasLists(k).IR_Hi_FullScale & "," & GasLists(k).IR_Hi_Chg & "," & _
                        GasLists(k).IR_Hi_Point & ",'" & Replace(GasLists(k).IR_Hi_Unit, "'", "''") & "'"

                        ValueParams = ValueParams & IIf(k = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(ValueParams)
                End If
            Next
        End If
        ' The identity of m_lastinterval is set only while its SerialNo is empty, so the first
        ' recorded identity is kept across later calls.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Converts a value with CStr and doubles each apostrophe so it can sit inside a single-quoted
    ''' SQL literal. For example, it's becomes it''s. A conversion that yields Nothing is returned
    ''' as an empty string.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As Object) As String
        Dim text As String = CStr(value)
        If text Is Nothing Then Return ""
        Return text.Replace("'", "''")
    End Function
#End Region

End Class
