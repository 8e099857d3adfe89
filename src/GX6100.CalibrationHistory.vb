Option Strict Off
Option Explicit On

Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' Writes a device's downloaded history into the log database, as calibration records when
    ''' GasBase.Sampling is ManCalData and as bump-test records otherwise. It first finds or creates
    ''' a Log_Head header row, and its sequence number becomes RelNo for each detail row. Then it
    ''' inserts one cHistory or bump row per history entry, skipping any entry already stored under
    ''' that header with the same date. On the calibration path it copies the applied and zero
    ''' values that the calibration commands left in m_SDMCal into GasDataHist. It then copies the
    ''' last entry's results into the mail records of flagged channels. All SQL is built by string
    ''' concatenation, with single quotes doubled in text values.
    ''' </summary>
    Friend Overrides Sub InsertCalHist(ByVal logOleDB As General.OleDbCon, ByVal cradleName As String, ByVal calDatePc As Date)
        Dim nCount As Long
        Dim cSQL As String
        Dim m_HeadSeq As Long
        Dim Value As Object
        Dim sqlHead As String
        Dim i As Integer
        Dim Values As Object
        Dim sql As String
        Dim j As Integer
        Dim Valuez As Object
        Dim sqlz As String

        ' The header kind passed to CheckDuplicate follows the same ManCalData test that later
        ' picks cHistory or bump, so the header and its details always agree.
        If GasBase.Sampling = BaseCradle.CraStatus.ManCalData Then
            m_HeadSeq = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)
        Else
            m_HeadSeq = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        End If
        ' A negative result means no matching header was found, so a new one is inserted.
        ' Otherwise the existing sequence number is reused and only detail rows are added.
        If m_HeadSeq < 0 Then
            sqlHead = "SELECT MAX(SEQNO)+1"
            sqlHead = sqlHead & " FROM Log_Head"
            Value = logOleDB.SelectSqlScalar(sqlHead)
            ' MAX(SEQNO)+1 is DBNull on an empty table, so the first header gets 1. If the highest
            ' SeqNo is 41, the new header gets 42.
            If Value Is System.DBNull.Value Then
                m_HeadSeq = 1
            Else
                m_HeadSeq = Value
            End If
            ' Each gas has 21 columns here, and the value loop below appends 21 values per sensor
            ' for SensorCount sensors. The column list names six gases, so both the order and the
            ' count of values must match it.
            cSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            cSQL &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            cSQL &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            cSQL &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            cSQL &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            cSQL &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            cSQL &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            cSQL &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            cSQL &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            cSQL &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            cSQL &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            cSQL &= "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            cSQL &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            cSQL &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            cSQL &= "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            cSQL &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            cSQL &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            cSQL &= "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            cSQL &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            cSQL &= ") Values ("
            cSQL = cSQL & m_HeadSeq & ","
            ' Names is 'Calibration Histories' and Types is 3 for calibration. A bump test gets
            ' 'Bump Test' and 10.
            If (GasBase.Sampling = BaseCradle.CraStatus.ManCalData) Then
                cSQL &= "'Calibration Histories',"
            Else
                cSQL &= "'Bump Test',"
            End If
            ' Dates are written as #...# literals in LocaleDateFormat. This holds for every date
            ' in this method, so a format change affects all of them.
            cSQL = cSQL & "#" & Format$(GasBase.Dates, LocaleDateFormat) & "#,"
            cSQL = cSQL & "#" & Format$(GasBase.Last, LocaleDateFormat) & "#,"
            cSQL = cSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            cSQL = cSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            cSQL = cSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            If (GasBase.Sampling = BaseCradle.CraStatus.ManCalData) Then
                cSQL = cSQL & 3 & ","
            Else
                cSQL = cSQL & 10 & ","
            End If
            cSQL = cSQL & "'" & Replace(Model, "'", "''") & "',"
            cSQL = cSQL & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            cSQL = cSQL & GasBase.Interval & ","
            cSQL = cSQL & GasBase.Sampling & ","
            ' FolderID gets the fixed text '-----'.
            cSQL = cSQL & "'-----',"

            cSQL = cSQL & GasBase.Dcount & ","
            cSQL = cSQL & GasBase.LunchBreak & ","
            cSQL = cSQL & GasBase.LEL_lo & ","
            cSQL = cSQL & GasBase.LEL_hi & ","
            cSQL = cSQL & GasBase.ppm_lo & ","
            cSQL = cSQL & GasBase.ppm_hi & ","
            cSQL = cSQL & GasBase.vol_lo & ","
            cSQL = cSQL & GasBase.vol_hi & ","

            cSQL = cSQL & GasBase.A1H & ","

            ' An empty gas name or unit is written as a single space. The last sensor closes the
            ' statement with ");" and the others add a comma. With SensorCount 6, i = 5 closes it.
            For i = 0 To SensorCount - 1
                cSQL = cSQL & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                cSQL = cSQL & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"

                cSQL = cSQL & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                cSQL = cSQL & "#" & Format$(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format$(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                ' Ratio is the only value in this line written without quotes, and AlarmH fills
                ' the GasNThird column.
                cSQL = cSQL & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"

                cSQL = cSQL & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                cSQL = cSQL & IIf(i = SensorCount - 1, ");", ",")
            Next i
            logOleDB.ExecuteSql(cSQL)
        End If

        If GasBase.Sampling = BaseCradle.CraStatus.ManCalData Then
            For i = 0 To mCount - 1
                ' Duplicates are detected per entry by header and exact date. Running this again
                ' for the same header inserts nothing for dates already stored.
                sql = "SELECT count(*)"
                sql = sql & " FROM cHistory"
                sql = sql & " Where RelNo=" & m_HeadSeq
                sql = sql & " And Dates=#" & Format$(mDates(i), LocaleDateFormat) & "#"
                Values = logOleDB.SelectSqlScalar(sql)
                If Values = 0 Then
                    ' The next SeqNo is queried again for each entry. Each insert runs before the
                    ' next query, so three new entries on a table whose highest SeqNo is 9 get 10,
                    ' 11 and 12.
                    sql = "SELECT MAX(SEQNO)+1"
                    sql = sql & " FROM cHistory"
                    Values = logOleDB.SelectSqlScalar(sql)
                    If Values Is System.DBNull.Value Then
                        nCount = 1
                    Else
                        nCount = Values
                    End If
                    ' Thirteen leading columns come before 22 columns per gas. The values that
                    ' follow must keep this order exactly.
                    cSQL = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err, TEMPERATURE, HUMIDITY,"
                    cSQL = cSQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                    cSQL = cSQL & "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                    cSQL = cSQL & "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                    cSQL = cSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    cSQL = cSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                    cSQL = cSQL & "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                    cSQL = cSQL & "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                    cSQL = cSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    cSQL = cSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,"
                    cSQL = cSQL & "GAS3JUDGE, GAS3WARNING, GAS3ALARM, GAS3THIRD,"
                    cSQL = cSQL & "GAS3APPLIED, GAS3APPLIED_ZERO, GAS3ZERO_JUDGE, GAS3BEFORE_ZERO, GAS3AFTER_ZERO,"
                    cSQL = cSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    cSQL = cSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,"
                    cSQL = cSQL & "GAS4JUDGE, GAS4WARNING, GAS4ALARM, GAS4THIRD,"
                    cSQL = cSQL & "GAS4APPLIED, GAS4APPLIED_ZERO, GAS4ZERO_JUDGE, GAS4BEFORE_ZERO, GAS4AFTER_ZERO,"
                    cSQL = cSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    cSQL = cSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,"
                    cSQL = cSQL & "GAS5JUDGE, GAS5WARNING, GAS5ALARM, GAS5THIRD,"
                    cSQL = cSQL & "GAS5APPLIED, GAS5APPLIED_ZERO, GAS5ZERO_JUDGE, GAS5BEFORE_ZERO, GAS5AFTER_ZERO,"
                    cSQL = cSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    cSQL = cSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,"
                    cSQL = cSQL & "GAS6JUDGE, GAS6WARNING, GAS6ALARM, GAS6THIRD,"
                    cSQL = cSQL & "GAS6APPLIED, GAS6APPLIED_ZERO, GAS6ZERO_JUDGE, GAS6BEFORE_ZERO, GAS6AFTER_ZERO,"
                    cSQL = cSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"

                    cSQL = cSQL & ") Values ("
                    cSQL = cSQL & nCount & "," & m_HeadSeq & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"

                    ' Only entries dated on or after calDatePc get the cradle name, calDatePc,
                    ' err, temperature and humidity. Other entries, and all entries when calDatePc
                    ' is #12/31/1899#, get an empty cradle, #12/31/1899#, 0 and '*****' for both
                    ' readings.
                    If Not calDatePc = #12/31/1899# Then
                        If mDates(i) >= calDatePc Then
                            ' WriteDates is the time of insertion (Now), while Dates is the
                            ' entry's own time.
                            cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & Replace(cradleName, "'", "''") & "',#" & Format$(calDatePc, LocaleDateFormat) & "#," & err & ","
                            For j = 0 To SensorCount - 1
                                ' The m_SDMCal values are set by ZeroCalibrationWrite and
                                ' GasCalibrationWrite2. They overwrite the GasDataHist zero and
                                ' applied fields only for entries in the date range. Earlier
                                ' entries keep whatever GasDataHist held before.
                                GasDataHist(j, i).Applied = m_SDMCal(j).Applied
                                GasDataHist(j, i).AppliedZero = m_SDMCal(j).AppliedZero
                                GasDataHist(j, i).JudgeZero = m_SDMCal(j).JudgeZero
                                GasDataHist(j, i).BeforeZero = m_SDMCal(j).BeforeZero
                                GasDataHist(j, i).AfterZero = m_SDMCal(j).AfterZero
                            Next j
                            ' The two cradle readings fill TEMPERATURE and HUMIDITY, which are the
                            ' last two leading columns.
                            cSQL &= "'" & Replace(Cradle.TemperHumid.Data1, "'", "''") & "','" & Replace(Cradle.TemperHumid.Data2, "'", "''") & "',"
                        Else
                            cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                            cSQL = cSQL & "'*****','*****',"
                        End If
                    Else
                        cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        cSQL = cSQL & "'*****','*****',"
                    End If

                    ' On the calibration path, name, full scale, digit, point, unit and ratio come
                    ' from GasDataHist for that entry. Only the IR fields come from GasLists.
                    For j = 0 To SensorCount - 1
                        cSQL = cSQL & "'" & Replace(GasDataHist(j, i).GasName, "'", "''") & "','" & GasDataHist(j, i).FullScale & "','" & GasDataHist(j, i).Digit & "','" & GasDataHist(j, i).point & "','" & Replace(GasDataHist(j, i).unit, "'", "''") & "','" & GasDataHist(j, i).Ratio & "',"

                        ' Enabled is written unquoted and the other values quoted. BumpJudge fills
                        ' GASnJUDGE and AlarmH fills GASnTHIRD.
                        cSQL = cSQL & GasDataHist(j, i).Enabled & ",'"
                        cSQL = cSQL & GasDataHist(j, i).Before & "','"
                        cSQL = cSQL & GasDataHist(j, i).After & "','"
                        cSQL = cSQL & GasDataHist(j, i).BumpJudge & "','"
                        cSQL = cSQL & GasDataHist(j, i).Warn & "','"
                        cSQL = cSQL & GasDataHist(j, i).Alarm & "','"
                        cSQL = cSQL & GasDataHist(j, i).AlarmH & "','"
                        cSQL = cSQL & GasDataHist(j, i).Applied & "','"
                        cSQL = cSQL & GasDataHist(j, i).AppliedZero & "','"
                        cSQL = cSQL & GasDataHist(j, i).JudgeZero & "','"
                        cSQL = cSQL & GasDataHist(j, i).BeforeZero & "','"
                        cSQL = cSQL & GasDataHist(j, i).AfterZero & "',"


                        cSQL = cSQL & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & Replace(GasLists(j).IR_Hi_Unit, "'", "''") & "'"
                        cSQL = cSQL & IIf(j = SensorCount - 1, ");", ",")

                    Next j
                    logOleDB.ExecuteSql(cSQL)
                End If
            Next i

            ' After all inserts, each channel flagged Yes by GasCalibrationWrite2 takes its test
            ' result, test gas and time from the last entry. With mCount 3, that is entry 2.
            For i = 0 To SensorCount - 1
                If m_SDMMailCal(i).Yes Then
                    m_SDMMailCal(i).After_TestResult = GasDataHist(i, mCount - 1).After
                    m_SDMMailCal(i).Before_TestGas = GasDataHist(i, mCount - 1).Before    'test_gas
                    m_SDMMailCal(i).ResultTime = mDates(mCount - 1)
                End If
            Next i

        Else 'bumptest
            ' The bump path keeps the same duplicate check and SeqNo numbering but writes to the
            ' bump table. It has 11 leading columns and 14 per gas, with no temperature, humidity,
            ' applied or zero fields.
            For i = 0 To mCount - 1

                sql = "SELECT count(*)"
                sql = sql & " FROM bump"
                sql = sql & " Where RelNo=" & m_HeadSeq
                sql = sql & " And Dates=#" & Format$(mDates(i), LocaleDateFormat) & "#"
                Values = logOleDB.SelectSqlScalar(sql)
                If Values = 0 Then
                    sql = "SELECT MAX(SEQNO)+1"
                    sql = sql & " FROM bump"
                    Values = logOleDB.SelectSqlScalar(sql)
                    If Values Is System.DBNull.Value Then
                        nCount = 1
                    Else
                        nCount = Values
                    End If
                    cSQL = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                    cSQL = cSQL & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                    cSQL = cSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    cSQL = cSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                    cSQL = cSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
                    cSQL = cSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Ratio,Gas3Enable,Gas3Before,Gas3After,Gas3Judge,"
                    cSQL = cSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
                    cSQL = cSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Ratio,Gas4Enable,Gas4Before,Gas4After,Gas4Judge,"
                    cSQL = cSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
                    cSQL = cSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Ratio,Gas5Enable,Gas5Before,Gas5After,Gas5Judge,"
                    cSQL = cSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
                    cSQL = cSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Ratio,Gas6Enable,Gas6Before,Gas6After,Gas6Judge,"
                    cSQL = cSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
                    cSQL = cSQL & ") Values ("
                    cSQL = cSQL & nCount & "," & m_HeadSeq & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                    ' The same calDatePc rule sets cradle, Date_Pc and process_err, with no
                    ' readings after them.
                    If Not calDatePc = #12/31/1899# Then
                        If mDates(i) >= calDatePc Then
                            cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & Replace(cradleName, "'", "''") & "',#" & Format$(calDatePc, LocaleDateFormat) & "#," & err & ","
                        Else
                            cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        End If
                    Else
                        cSQL = cSQL & "#" & Format$(Now, LocaleDateFormat) & "#,#" & Format$(mDates(i), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If

                    For j = 0 To SensorCount - 1
                        ' Unlike the calibration path, gas name, scale, digit, point, unit, ratio
                        ' and enabled come from GasLists. Only Before, After and BumpJudge come
                        ' from GasDataHist.
                        cSQL = cSQL & "'" & Replace(GasLists(j).Names, "'", "''") & "','" & GasLists(j).FullScale & "','" & GasLists(j).Digit & "','" & GasLists(j).Points & "','" & Replace(GasLists(j).Units, "'", "''") & "','" & GasLists(j).Ratio & "',"
                        cSQL = cSQL & GasLists(j).Enabled & ",'"
                        cSQL = cSQL & GasDataHist(j, i).Before & "','"
                        cSQL = cSQL & GasDataHist(j, i).After & "',"
                        ' BumpJudge is written unquoted here, while the calibration path quotes
                        ' it.
                        cSQL = cSQL & GasDataHist(j, i).BumpJudge & ","
                        cSQL = cSQL & GasLists(j).IR_Hi_FullScale & "," & GasLists(j).IR_Hi_Chg & "," & GasLists(j).IR_Hi_Point & ",'" & Replace(GasLists(j).IR_Hi_Unit, "'", "''") & "'"
                        cSQL = cSQL & IIf(j = SensorCount - 1, ");", ",")
                    Next j
                    logOleDB.ExecuteSql(cSQL)
                End If
            Next i
        End If

        ' The identity is copied only while SerialNo is empty, so the first call that fills it
        ' fixes UserID, StationID and SerialNo for later calls.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If


    End Sub


End Class
