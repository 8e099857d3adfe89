Imports System.Data.OleDb
Partial Public Class GW3
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Saves one downloaded log. If CheckDuplicate returns a negative number, a Log_Head row is
    ''' inserted first. Then one row per record, from index 0 to mCount - 1, goes into cHistory when
    ''' GasBase.Sampling is 0, or into bump otherwise. A record is skipped if a row with the same
    ''' RelNo and Dates already exists, so calling this twice for the same log adds nothing new.
    ''' GasBase, GasLists, GasDataHist, mDates and mCount must be filled before the call.
    ''' </summary>
    Friend Overrides Sub InsertCalHist(ByVal logOleDB As General.OleDbCon, ByVal cradleName As String, ByVal calDatePc As Date)

        Dim loopIdx As Integer, headNO As Long, sqlInsert As String
        ' These are Object because SelectSqlScalar returns Object, and the value can be DBNull
        ' when a table has no rows.
        Dim NewID, data, result As Object
        Dim count As Long
        Dim sqlstring As String
        Dim idx1 As Integer

        ' The header type passed to CheckDuplicate follows the same Sampling switch as the tables
        ' below. A non-negative result is reused as headNO, which becomes the RelNo of every
        ' history row.
        If GasBase.Sampling = 0 Then
            headNO = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)
        Else
            headNO = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)
        End If

        'Header
        If headNO < 0 Then
            ' The next SeqNo is the largest existing one plus one. For example, if the maximum is
            ' 41, headNO becomes 42. On an empty table MAX gives NULL, so numbering starts at 1.
            sqlstring = "SELECT MAX(SEQNO)+1"
            sqlstring += " FROM Log_Head"
            NewID = logOleDB.SelectSqlScalar(sqlstring)
            If NewID Is DBNull.Value Then
                headNO = 1
            Else
                headNO = CLng(NewID)
            End If

            ' The column list has exactly two gas groups of 21 columns each. The loop below adds
            ' one group of values per sensor, so SensorCount must match the number of Gas groups
            ' here, or the value count will differ from the column count.
            sqlInsert = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlInsert += "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlInsert += "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlInsert += "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlInsert += "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlInsert += "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlInsert += "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit"
            sqlInsert += ") Values ("
            sqlInsert &= headNO & ","
            ' The Names column gets a fixed label, and Types (below) gets 3 for calibration or 10
            ' for bump test. Both follow the same Sampling switch used to choose the header type
            ' and the history table.
            If GasBase.Sampling = 0 Then
                sqlInsert &= "'" & "Calibration Histories" & "',"
            Else
                sqlInsert &= "'" & "Bump Test" & "',"
            End If
            ' Dates are written as #...# literals in LocaleDateFormat. The cHistory and bump
            ' queries build their Dates match in the same format, so these strings must stay
            ' consistent with each other.
            sqlInsert &= "#" & Format((GasBase.Dates), LocaleDateFormat) & "#,"
            sqlInsert &= "#" & Format((GasBase.Last), LocaleDateFormat) & "#,"
            ' UserID and StationID are limited to 16 characters and SerialNo to 20. The history
            ' inserts below use the same calls and limits.
            sqlInsert &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlInsert &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlInsert &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            If GasBase.Sampling = 0 Then
                sqlInsert &= 3 & ","
            Else
                sqlInsert &= 10 & ","
            End If
            sqlInsert &= "'" & SqlLiteral(Model) & "',"
            sqlInsert &= "'" & SqlLiteral(RomNumber.Read) & "',"
            sqlInsert &= GasBase.Interval & ","
            sqlInsert &= GasBase.Sampling & ","
            ' FolderID always gets the fixed text '-----'.
            sqlInsert &= "'-----',"
            sqlInsert &= GasBase.Dcount & ","
            sqlInsert &= GasBase.LunchBreak & ","
            sqlInsert &= GasBase.LEL_lo & ","
            sqlInsert &= GasBase.LEL_hi & ","
            sqlInsert &= GasBase.ppm_lo & ","
            sqlInsert &= GasBase.ppm_hi & ","
            sqlInsert &= GasBase.vol_lo & ","
            sqlInsert &= GasBase.vol_hi & ","
            sqlInsert &= GasBase.A1H & ","
            ' Each sensor adds 21 values in this order: 6 identity values (name through unit), 11
            ' reading and alarm values, and 4 IR high-range values. This matches one Gas group in
            ' the column list.
            For loopIdx = 0 To SensorCount - 1
                ' An empty gas name or unit is stored as a single space rather than an empty
                ' string. Enabled is written as the literal True or False.
                sqlInsert = sqlInsert & "'" & SqlLiteral(IIf(Len(GasLists(loopIdx).Names) > 0, GasLists(loopIdx).Names, " ")) & "','" & SqlLiteral(GasLists(loopIdx).FullScale) & "','" & SqlLiteral(GasLists(loopIdx).Digit) & "'," & IIf(GasLists(loopIdx).Enabled, "True", "False") & ","
                sqlInsert = sqlInsert & GasLists(loopIdx).Points & ",'" & SqlLiteral(IIf(Len(GasLists(loopIdx).Units) > 0, GasLists(loopIdx).Units, " ")) & "','"
                sqlInsert = sqlInsert & SqlLiteral(GasLists(loopIdx).Max) & "','" & SqlLiteral(GasLists(loopIdx).Avr) & "','" & SqlLiteral(GasLists(loopIdx).Min) & "',"
                sqlInsert = sqlInsert & "#" & Format((GasLists(loopIdx).MaxDate), LocaleDateFormat) & "#,#" & Format((GasLists(loopIdx).MinDate), LocaleDateFormat) & "#,'"
                sqlInsert = sqlInsert & SqlLiteral(GasLists(loopIdx).Warning) & "','" & SqlLiteral(GasLists(loopIdx).Alarm) & "','" & SqlLiteral(GasLists(loopIdx).Stel) & "','" & SqlLiteral(GasLists(loopIdx).Twa) & "'," & GasLists(loopIdx).Ratio & ",'" & SqlLiteral(GasLists(loopIdx).AlarmH) & "',"

                sqlInsert = sqlInsert & GasLists(loopIdx).IR_Hi_FullScale & "," & GasLists(loopIdx).IR_Hi_Chg & "," & GasLists(loopIdx).IR_Hi_Point & ",'" & SqlLiteral(GasLists(loopIdx).IR_Hi_Unit) & "'"

                ' The last sensor closes the statement with ");" and earlier sensors add a comma.
                ' With SensorCount 2, index 0 adds "," and index 1 adds ");". If SensorCount were
                ' 0, the statement would never be closed.
                sqlInsert = sqlInsert & IIf(loopIdx = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sqlInsert)
        End If ' end insert header

        'history
        If GasBase.Sampling = 0 Then
            ' Records are handled in index order. Before each insert, the count query finds any
            ' row for this header with the same record date.
            For idx1 = 0 To mCount - 1
                'counts
                sqlstring = "SELECT count(*)"
                sqlstring += " FROM cHistory"
                sqlstring &= " Where RelNo=" & headNO
                sqlstring &= " And Dates=#" & Format((mDates(idx1)), LocaleDateFormat) & "#"
                data = logOleDB.SelectSqlScalar(sqlstring)

                ' A count of 0 means this record date is not stored yet under headNO, so a new
                ' SeqNo is taken from cHistory's own maximum, starting at 1 when the table is
                ' empty.
                If data = 0 Then
                    'NewID
                    sqlstring = "SELECT MAX(SEQNO)+1"
                    sqlstring += " FROM cHistory"
                    data = logOleDB.SelectSqlScalar(sqlstring)
                    If data Is DBNull.Value Then
                        count = 1
                    Else
                        count = CLng(data)
                    End If
                    sqlInsert = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err,TEMPERATURE, HUMIDITY,"
                    sqlInsert += "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                    sqlInsert += "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                    sqlInsert += "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                    sqlInsert += "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    sqlInsert += "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                    sqlInsert += "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                    sqlInsert += "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                    sqlInsert += "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
                    sqlInsert += ") Values ("
                    sqlInsert &= count & "," & headNO & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                    ' The cradle columns are filled in only when calDatePc differs from
                    ' #12/31/1899# and the record is not older than calDatePc. In every other case
                    ' the row gets an empty cradle, #12/31/1899# for cal_Date_Pc, 0 for
                    ' process_err and "*****" for temperature and humidity.
                    If calDatePc <> #12/31/1899# Then
                        ' Example: with calDatePc at 10:00, a record at 10:05 gets cradleName,
                        ' calDatePc, err and the cradle temperature and humidity, while a record
                        ' at 09:30 gets the placeholders.
                        If mDates(idx1) >= calDatePc Then
                            sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & SqlLiteral(cradleName) & "',#" & Format((calDatePc), LocaleDateFormat) & "#," & err & ","
                            For loopIdx = 0 To SensorCount - 1
                                ' The applied and zero values from m_SDMCal are copied into this
                                ' record's GasDataHist slots before the value loop below reads
                                ' them. Changing this order would store the record's old values
                                ' instead. Records older than calDatePc keep whatever GasDataHist
                                ' already held.
                                GasDataHist(loopIdx, idx1).Applied = m_SDMCal(loopIdx).Applied
                                GasDataHist(loopIdx, idx1).AppliedZero = m_SDMCal(loopIdx).AppliedZero
                                GasDataHist(loopIdx, idx1).JudgeZero = m_SDMCal(loopIdx).JudgeZero
                                GasDataHist(loopIdx, idx1).BeforeZero = m_SDMCal(loopIdx).BeforeZero
                                GasDataHist(loopIdx, idx1).AfterZero = m_SDMCal(loopIdx).AfterZero
                            Next
                            ' TEMPERATURE and HUMIDITY are read from the cradle at the time of
                            ' saving, not from the record, so every qualifying record gets the
                            ' same pair.
                            sqlInsert &= "'" & SqlLiteral(Cradle.TemperHumid.Data1) & "','" & SqlLiteral(Cradle.TemperHumid.Data2) & "',"
                        Else
                            sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                            sqlInsert &= "'" & "*****" & "','" & "*****" & "',"
                        End If
                    Else
                        sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        sqlInsert &= "'" & "*****" & "','" & "*****" & "',"
                    End If
                    For loopIdx = 0 To SensorCount - 1
                        ' Each sensor adds 22 values: 6 identity values, 12 result, alarm and zero
                        ' values, and 4 IR high-range values. Point and ratio are quoted as text
                        ' here, while the header stores them unquoted.
                        sqlInsert &= "'" & SqlLiteral(GasDataHist(loopIdx, idx1).GasName) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).FullScale) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).Digit) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).point) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).unit) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).Ratio) & "',"
                        sqlInsert &= GasDataHist(loopIdx, idx1).Enabled & ",'" & SqlLiteral(GasDataHist(loopIdx, idx1).Before) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).After) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).BumpJudge) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).Warn) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).Alarm) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).AlarmH) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).Applied) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).AppliedZero) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).JudgeZero) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).BeforeZero) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).AfterZero) & "',"

                        ' The IR high-range fields come from GasLists, the current sensor
                        ' settings, not from the record, so they are the same on every row.
                        sqlInsert = sqlInsert & GasLists(loopIdx).IR_Hi_FullScale & "," & GasLists(loopIdx).IR_Hi_Chg & "," & GasLists(loopIdx).IR_Hi_Point & ",'" & SqlLiteral(GasLists(loopIdx).IR_Hi_Unit) & "'"

                        sqlInsert = sqlInsert & IIf(loopIdx = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(sqlInsert)
                End If
            Next

            ' For each sensor flagged Yes in m_SDMMailCal, the Before and After values and the
            ' time of the last record (index mCount - 1) are copied. This depends on mCount being
            ' at least 1.
            For loopIdx = 0 To SensorCount - 1
                If m_SDMMailCal(loopIdx).Yes = True Then
                    m_SDMMailCal(loopIdx).After_TestResult = GasDataHist(loopIdx, mCount - 1).After
                    m_SDMMailCal(loopIdx).Before_TestGas = GasDataHist(loopIdx, mCount - 1).Before
                    m_SDMMailCal(loopIdx).ResultTime = mDates(mCount - 1)
                End If

            Next
        Else

            ' The bump test branch uses the same duplicate check and SeqNo numbering, but against
            ' the bump table. Its rows have no temperature, humidity, applied or zero columns.
            For idx1 = 0 To mCount - 1
                'counts
                sqlstring = "SELECT count(*)"
                sqlstring += " FROM bump"
                sqlstring &= " Where RelNo=" & headNO
                sqlstring &= " And Dates=#" & Format((mDates(idx1)), LocaleDateFormat) & "#"
                result = logOleDB.SelectSqlScalar(sqlstring)
                If result = 0 Then
                    'NewID
                    sqlstring = "SELECT MAX(SEQNO)+1"
                    sqlstring += " FROM bump"
                    result = logOleDB.SelectSqlScalar(sqlstring)
                    If result Is DBNull.Value Then
                        count = 1
                    Else
                        count = CLng(result)
                    End If
                    sqlInsert = "Insert Into bump (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, Date_Pc, process_err,"
                    sqlInsert += "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,Gas1Judge,"
                    sqlInsert += "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                    sqlInsert += "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,Gas2Judge,"
                    sqlInsert += "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
                    sqlInsert += ") Values ("
                    sqlInsert &= count & "," & headNO & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                    ' This uses the same calDatePc rule as cHistory: cradle, Date_Pc and err only
                    ' for records at or after calDatePc, and placeholders otherwise.
                    If calDatePc <> #12/31/1899# Then
                        If mDates(idx1) >= calDatePc Then
                            sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & SqlLiteral(cradleName) & "',#" & Format((calDatePc), LocaleDateFormat) & "#," & err & ","
                        Else
                            sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                        End If
                    Else
                        sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    End If
                    For loopIdx = 0 To SensorCount - 1
                        ' The gas name, scale, point, unit, ratio and enabled values come from
                        ' GasLists. Only Before, After and BumpJudge come from the record. Unlike
                        ' the header, an empty name or unit is not replaced with a space here.
                        sqlInsert &= "'" & SqlLiteral(GasLists(loopIdx).Names) & "','" & SqlLiteral(GasLists(loopIdx).FullScale) & "','" & SqlLiteral(GasLists(loopIdx).Digit) & "','" & SqlLiteral(GasLists(loopIdx).Points) & "','" & SqlLiteral(GasLists(loopIdx).Units) & "','" & SqlLiteral(GasLists(loopIdx).Ratio) & "',"
                        ' BumpJudge is added without quotes, so its string form must already be a
                        ' valid literal for the Gas1Judge and Gas2Judge columns.
                        sqlInsert &= GasLists(loopIdx).Enabled & ",'" & SqlLiteral(GasDataHist(loopIdx, idx1).Before) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).After) & "'," & GasDataHist(loopIdx, idx1).BumpJudge & ","

                        sqlInsert = sqlInsert & GasLists(loopIdx).IR_Hi_FullScale & "," & GasLists(loopIdx).IR_Hi_Chg & "," & GasLists(loopIdx).IR_Hi_Point & ",'" & SqlLiteral(GasLists(loopIdx).IR_Hi_Unit) & "'"

                        sqlInsert = sqlInsert & IIf(loopIdx = SensorCount - 1, ");", ",")
                    Next
                    logOleDB.ExecuteSql(sqlInsert)
                End If
            Next

        End If

        ' The identity is recorded only while m_lastinterval.SerialNo is empty. The first save
        ' fills it in, and later saves leave it unchanged until something else clears SerialNo.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal. For example, it's
    ''' becomes it''s. Nothing gives an empty string.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
End Class
