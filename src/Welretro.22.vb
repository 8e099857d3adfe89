Imports DockingE2.General

Partial Public Class Welretro
    Inherits BaseDevice

    ''' <summary>Frame terminator and the acknowledgement character of a write reply.</summary>
    Private NotInheritable Class ControlChar
        Public Const EOT As String = ChrW(4)
        Public Const ACK As String = ChrW(6)
    End Class

    ''' <summary>Return codes of the gas-index and sensor-setting routines.</summary>
    Private Enum CommErrCode
        NORMAL_END = 0
        INVALID_VALUE = -9
    End Enum

    Private Const COMMA As String = ","
    ''' <summary>Status character of a SUB reply (busy / not finished).</summary>
    Private Const SUB1 As String = ChrW(26)

    ' Sub-commands: read, write, check.
    Private Const FUNC_R As String = "R"
    Private Const FUNC_W As String = "W"
    Private Const FUNC_C As String = "C"

    ' Commands.
    Private Const CMD_S4 As String = "S4"
    Private Const CMD_LQ As String = "LQ"
    Private Const CMD_US As String = "US"
    Private Const CMD_UZ As String = "UZ"
    Private Const CMD_SO As String = "SO"
    Private Const CMD_H1 As String = "H1"
    Private Const CMD_BO As String = "BO"
    Private Const CMD_H3 As String = "H3"
    Private Const CMD_PS As String = "PS"
    Private Const CMD_SZ As String = "SZ"
    Private Const CMD_S2 As String = "S2"

    ''' <summary>
    ''' Kind of a calibration-area record, held in GasBase.Sampling: calibration (plug-in) 0,
    ''' bump test (trickle) 1.
    ''' </summary>
    Private Enum PlugInTrickleValues
        Plugin = 0
        Trickle = 1
    End Enum

    ''' <summary>Zero-calibration result per sensor: "1" from the device is not OK, "0" OK.</summary>
    Private Enum SdmIsOk
        NotOk = 0
        Ok = 1
    End Enum

    ''' <summary>Header types written to LOG_HEAD.TYPES.</summary>
    Private NotInheritable Class TypeEnums
        Public Enum EnumInstrumentType
            ''' <summary>The power-event header (type 7 in every sibling class).</summary>
            TYPE_GASWATCH_A1 = 7
        End Enum
    End Class

    ''' <summary>
    ''' Writes the calibration records read from the calibration area (mDates/GasDataHist, mCount
    ''' of them) into CHISTORY under a 'Calibration Histories' LOG_HEAD header, skipping records
    ''' already stored. A record made by this calibration also gets the station's applied gas and
    ''' zero results, the cradle, the PC time and its temperature and humidity.
    ''' </summary>
    Friend Overrides Sub InsertCalHist(ByVal logOleDB As General.OleDbCon, ByVal cradleName As String, ByVal calDatePc As Date)
        Dim i As Integer
        Dim j As Integer
        Dim sqlstr As String
        Dim seqno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)

        If seqno < 0 Then
            sqlstr = "SELECT MAX(SEQNO)+1"
            sqlstr &= " FROM Log_Head"
            Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
            If objSeq Is DBNull.Value Then
                seqno = 1
            Else
                seqno = objSeq
            End If
            sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlstr &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlstr &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sqlstr &= ") Values ("
            sqlstr &= seqno & ","
            sqlstr &= "'Calibration Histories',"
            sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sqlstr &= 3 & ","
            sqlstr &= "'" & ToSqlText(Model) & "',"
            sqlstr &= "'" & ToSqlText(RomNumber.Read) & "',"
            sqlstr &= GasBase.Interval & ","
            sqlstr &= GasBase.Sampling & ","
            sqlstr &= "'-----',"
            sqlstr &= GasBase.Dcount & ","
            sqlstr &= GasBase.LunchBreak & ","
            sqlstr &= GasBase.LEL_lo & ","
            sqlstr &= GasBase.LEL_hi & ","
            sqlstr &= GasBase.ppm_lo & ","
            sqlstr &= GasBase.ppm_hi & ","
            sqlstr &= GasBase.vol_lo & ","
            sqlstr &= GasBase.vol_hi & ","
            sqlstr &= GasBase.A1H & ","
            For i = 0 To SensorCount - 1
                sqlstr &= "'" & IIf(Len(GasLists(i).Names) > 0, ToSqlText(GasLists(i).Names), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sqlstr &= GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, ToSqlText(GasLists(i).Units), " ") & "','"
                sqlstr &= GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                sqlstr &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sqlstr &= GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "',"
                sqlstr &= GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & ToSqlText(GasLists(i).IR_Hi_Unit) & "'"
                sqlstr &= IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sqlstr)
        End If

        For j = 0 To mCount - 1
            sqlstr = "SELECT count(*)"
            sqlstr &= " FROM cHistory"
            sqlstr &= " Where RelNo=" & seqno
            sqlstr &= " And Dates=#" & Format(mDates(j), LocaleDateFormat) & "#"
            Dim obj As Object = logOleDB.SelectSqlScalar(sqlstr)
            If obj = 0 Then
                sqlstr = "SELECT MAX(SEQNO)+1"
                sqlstr &= " FROM cHistory"
                Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
                Dim calseq As Long
                If objSeq Is DBNull.Value Then
                    calseq = 1
                Else
                    calseq = objSeq
                End If
                sqlstr = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err,TEMPERATURE, HUMIDITY,"
                sqlstr &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                sqlstr &= "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                sqlstr &= "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                sqlstr &= "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                sqlstr &= "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
                sqlstr &= ") Values ("
                sqlstr &= calseq & "," & seqno & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
                If calDatePc <> #12/31/1899# AndAlso mDates(j) >= calDatePc Then
                    sqlstr &= "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(j), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & ToSqlText(cradleName) & "',#" & Format(calDatePc, LocaleDateFormat) & "#," & err & ","
                    For i = 0 To SensorCount - 1
                        GasDataHist(i, j).Applied = m_SDMCal(i).Applied
                        GasDataHist(i, j).AppliedZero = m_SDMCal(i).AppliedZero
                        GasDataHist(i, j).JudgeZero = m_SDMCal(i).JudgeZero
                        GasDataHist(i, j).BeforeZero = m_SDMCal(i).BeforeZero
                        GasDataHist(i, j).AfterZero = m_SDMCal(i).AfterZero
                    Next
                    sqlstr &= "'" & ToSqlText(Cradle.TemperHumid.Data1) & "','" & ToSqlText(Cradle.TemperHumid.Data2) & "',"
                Else
                    sqlstr &= "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(mDates(j), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                    sqlstr &= "'*****','*****',"
                End If
                For i = 0 To SensorCount - 1
                    sqlstr &= "'" & ToSqlText(GasDataHist(i, j).GasName) & "','" & GasDataHist(i, j).FullScale & "','" & GasDataHist(i, j).Digit & "','" & GasDataHist(i, j).point & "','" & ToSqlText(GasDataHist(i, j).unit) & "','" & GasDataHist(i, j).Ratio & "',"
                    sqlstr &= GasDataHist(i, j).Enabled & ",'" & GasDataHist(i, j).Before & "','" & GasDataHist(i, j).After & "','" & GasDataHist(i, j).BumpJudge & "','" & GasDataHist(i, j).Warn & "','" & GasDataHist(i, j).Alarm & "','" & GasDataHist(i, j).AlarmH & "','" & GasDataHist(i, j).Applied & "','" & GasDataHist(i, j).AppliedZero & "','" & GasDataHist(i, j).JudgeZero & "','" & GasDataHist(i, j).BeforeZero & "','" & GasDataHist(i, j).AfterZero & "',"
                    sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & ToSqlText(GasLists(i).IR_Hi_Unit) & "'"
                    sqlstr &= IIf(i = SensorCount - 1, ");", ",")
                Next
                logOleDB.ExecuteSql(sqlstr)
            End If
        Next

        ' The mail of this calibration takes the last record's values for the sensors it covers.
        For i = 0 To SensorCount - 1
            If m_SDMMailCal(i).Yes = True Then
                m_SDMMailCal(i).After_TestResult = GasDataHist(i, mCount - 1).After
                m_SDMMailCal(i).Before_TestGas = GasDataHist(i, mCount - 1).Before
                m_SDMMailCal(i).ResultTime = mDates(mCount - 1)
            End If
        Next

        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Keeps the latest calibration the detector reports (LastCalibration) in CLATESTHIST: the
    ''' detector's rows are replaced by one row per used channel with its date, before and after.
    ''' </summary>
    Public Overrides Sub InsertLastCalHist(ByVal logOleDB As General.OleDbCon)
        Dim strSQL As String
        Dim i As Integer

        strSQL = "DELETE FROM CLATESTHIST"
        strSQL &= " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        logOleDB.ExecuteSql(strSQL)

        For i = 1 To SensorCmdCount
            If AllGasData.Read.GasName(i - 1) <> "---" Then
                strSQL = "INSERT INTO CLATESTHIST (SERIALNO, MODEL, GASNO, GASNAME, CAL_DATE, CAL_BEFORE, CAL_AFTER, WRITEDATES) VALUES ("
                strSQL &= logOleDB.Val2SqlStr(SerialNo) & ","
                strSQL &= logOleDB.Val2SqlStr(Model) & ","
                strSQL &= logOleDB.Val2SqlStr(i) & ","
                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(Now) & ")"
                logOleDB.ExecuteSql(strSQL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the latest calibration (LastCalibration: date, before, after) into this detector's
    ''' PORT row, whose CAL_DATEn the calibration due-date check reads.
    ''' </summary>
    Public Overrides Sub UpdatePortCal(ByVal logOleDB As General.OleDbCon)
        Dim strSQL As String
        Dim i As Integer

        strSQL = "UPDATE PORT SET "
        For i = 1 To SensorCmdCount
            strSQL &= "CAL_DATE" & i & " = " & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
            strSQL &= "CAL_BEFORE" & i & " = " & logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
            strSQL &= "CAL_AFTER" & i & " = " & logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & IIf(i < SensorCmdCount, ",", "")
        Next
        strSQL &= " WHERE ID = " & ID
        logOleDB.ExecuteSql(strSQL)
    End Sub

    ''' <summary>
    ''' Writes the latest bump test (LastBump: date, result, concentration) into this detector's
    ''' PORT row, whose BUMP_DATEn the bump due-date check reads.
    ''' </summary>
    Public Overrides Sub UpdatePortBump(ByVal logOleDB As General.OleDbCon)
        Dim strSQL As String
        Dim i As Integer

        strSQL = "UPDATE PORT SET "
        For i = 1 To SensorCmdCount
            strSQL &= "BUMP_DATE" & i & " = " & logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
            strSQL &= "BUMP_RESULT" & i & " = " & logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & ","
            strSQL &= "BUMP_CONCENTRATION" & i & " = " & logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & IIf(i < SensorCmdCount, ",", "")
        Next
        strSQL &= " WHERE ID = " & ID
        logOleDB.ExecuteSql(strSQL)
    End Sub

End Class
