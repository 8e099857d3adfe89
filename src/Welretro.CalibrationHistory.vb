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
        ' The code reads a non-negative result from CheckDuplicate as the SEQNO of a header to
        ' reuse, and a negative one as a signal to create a new header. Either way, seqno ends up
        ' as the RelNo that every cHistory row below links to.
        Dim seqno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadHistory)

        If seqno < 0 Then
            sqlstr = "SELECT MAX(SEQNO)+1"
            sqlstr &= " FROM Log_Head"
            Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
            ' MAX over an empty Log_Head returns NULL, which arrives as DBNull, so the first
            ' header gets 1. Otherwise the number follows the highest one: a top SEQNO of 41 gives
            ' 42.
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
            ' The fixed part has 19 placeholders, matched in order by the 19 values in the list
            ' built next, because OleDb parameters are positional. Names, Types (3) and FolderID
            ' are literals and take no value.
            sqlstr &= ") Values (?,'Calibration Histories',?,?,?,?,?,3,?,?,?,?,'-----',?,?,?,?,?,?,?,?,?,"
            ' UserID and StationID pass through ChkNulls with 16, and SerialNo with 20. The
            ' cHistory row below uses the same limits.
            Dim values As New List(Of Object) From {seqno, GasBase.Dates, GasBase.Last, g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20),
                Model, RomNumber.Read, GasBase.Interval, GasBase.Sampling, GasBase.Dcount, GasBase.LunchBreak, GasBase.LEL_lo, GasBase.LEL_hi, GasBase.ppm_lo, GasBase.ppm_hi, GasBase.vol_lo, GasBase.vol_hi, GasBase.A1H}
            For i = 0 To SensorCount - 1
                ' Each sensor adds 21 placeholders, one per Gas column of its block; the last
                ' group closes the statement with ");" and the others with ",". The column list
                ' names only Gas1 and Gas2, so the statement matches only when SensorCount is 2:
                ' group 0 ends "," and group 1 ends ");".
                sqlstr &= "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(i = SensorCount - 1, ");", ",")
                ' Empty gas names and units are stored as a single space. Numeric settings go
                ' through CStr, while the dates, Enabled, Points, Ratio and the IR-Hi fields are
                ' passed as they are.
                values.AddRange(New Object() {IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " "), CStr(GasLists(i).FullScale), CStr(GasLists(i).Digit), GasLists(i).Enabled,
                    GasLists(i).Points, IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " "), CStr(GasLists(i).Max), CStr(GasLists(i).Avr), CStr(GasLists(i).Min),
                    GasLists(i).MaxDate, GasLists(i).MinDate, CStr(GasLists(i).Warning), CStr(GasLists(i).Alarm), CStr(GasLists(i).Stel), CStr(GasLists(i).Twa),
                    GasLists(i).Ratio, CStr(GasLists(i).AlarmH), GasLists(i).IR_Hi_FullScale, GasLists(i).IR_Hi_Chg, GasLists(i).IR_Hi_Point, GasLists(i).IR_Hi_Unit})
            Next
            logOleDB.ExecuteSql(sqlstr, values.ToArray())
        End If

        ' Walks the mCount records held in mDates; index j also selects the column of GasDataHist
        ' for the same record.
        For j = 0 To mCount - 1
            sqlstr = "SELECT count(*)"
            sqlstr &= " FROM cHistory"
            sqlstr &= " Where RelNo=?"
            sqlstr &= " And Dates=?"
            ' Counts rows already under this header with the same record date. A nonzero count
            ' means the record was stored on an earlier run, so it is skipped and rerunning over
            ' the same area adds no duplicates.
            Dim obj As Object = logOleDB.SelectSqlScalar(sqlstr, seqno, mDates(j))
            If obj = 0 Then
                ' cHistory numbers its rows independently of Log_Head, with the same NULL-to-1
                ' rule for an empty table.
                sqlstr = "SELECT MAX(SEQNO)+1"
                sqlstr &= " FROM cHistory"
                Dim objSeq As Object = logOleDB.SelectSqlScalar(sqlstr)
                Dim calseq As Long
                If objSeq Is DBNull.Value Then
                    calseq = 1
                Else
                    calseq = objSeq
                End If
                ' The 13 fixed columns get their values in two parts: five shared identity values
                ' first, then eight that depend on whether the record belongs to this calibration.
                sqlstr = "Insert Into cHistory (SeqNo,RelNo,UserID,StationID,SerialNo,WriteDates,Dates,LunchBreak, cradle, cal_Date_Pc, process_err,TEMPERATURE, HUMIDITY,"
                sqlstr &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Ratio,Gas1Enable,Gas1Before,Gas1After,"
                sqlstr &= "GAS1JUDGE, GAS1WARNING, GAS1ALARM, GAS1THIRD,"
                sqlstr &= "GAS1APPLIED, GAS1APPLIED_ZERO, GAS1ZERO_JUDGE, GAS1BEFORE_ZERO, GAS1AFTER_ZERO,"
                sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
                sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Ratio,Gas2Enable,Gas2Before,Gas2After,"
                sqlstr &= "GAS2JUDGE, GAS2WARNING, GAS2ALARM, GAS2THIRD,"
                sqlstr &= "GAS2APPLIED, GAS2APPLIED_ZERO, GAS2ZERO_JUDGE, GAS2BEFORE_ZERO, GAS2AFTER_ZERO,"
                sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
                sqlstr &= ") Values (?,?,?,?,?,"
                Dim values As New List(Of Object) From {calseq, seqno, g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20)}
                ' #12/31/1899# is the sentinel for no PC calibration time. A record counts as this
                ' calibration's when its date is not earlier than calDatePc: with calDatePc at
                ' 10:00, records at 10:00 and 10:05 take this branch, and one at 09:50 takes the
                ' other.
                If calDatePc <> #12/31/1899# AndAlso mDates(j) >= calDatePc Then
                    sqlstr &= "?,?,?,?,?,?,"
                    ' WriteDates gets the insert time, not the record's own date, and err fills
                    ' process_err.
                    values.AddRange(New Object() {Now, mDates(j), GasBase.LunchBreak, cradleName, calDatePc, err})
                    For i = 0 To SensorCount - 1
                        ' Overwrites the history entry with the station's applied-gas and zero
                        ' results so that the shared per-sensor loop below writes them. Records
                        ' outside this calibration keep whatever GasDataHist already held.
                        GasDataHist(i, j).Applied = m_SDMCal(i).Applied
                        GasDataHist(i, j).AppliedZero = m_SDMCal(i).AppliedZero
                        GasDataHist(i, j).JudgeZero = m_SDMCal(i).JudgeZero
                        GasDataHist(i, j).BeforeZero = m_SDMCal(i).BeforeZero
                        GasDataHist(i, j).AfterZero = m_SDMCal(i).AfterZero
                    Next
                    sqlstr &= "?,?,"
                    ' Data1 and Data2 fill TEMPERATURE and HUMIDITY, in that order.
                    values.AddRange(New Object() {Cradle.TemperHumid.Data1, Cradle.TemperHumid.Data2})
                Else
                    ' Older records get an empty cradle, the sentinel date and a process_err of 0
                    ' as literals, so only three values are added here. Their temperature and
                    ' humidity become '*****'.
                    sqlstr &= "?,?,?,'',#12/31/1899#, 0,"
                    values.AddRange(New Object() {Now, mDates(j), GasBase.LunchBreak})
                    sqlstr &= "'*****','*****',"
                End If
                For i = 0 To SensorCount - 1
                    ' Adds 22 placeholders per sensor, one per Gas column of a cHistory block. The
                    ' same two-sensor rule as the header insert applies.
                    sqlstr &= "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(i = SensorCount - 1, ");", ",")
                    ' The IR-Hi fields come from GasLists, the current sensor settings, not from
                    ' the history record. Every row inserted in a run therefore carries the same
                    ' IR-Hi values.
                    values.AddRange(New Object() {GasDataHist(i, j).GasName, CStr(GasDataHist(i, j).FullScale), CStr(GasDataHist(i, j).Digit), CStr(GasDataHist(i, j).point), GasDataHist(i, j).unit, CStr(GasDataHist(i, j).Ratio),
                        GasDataHist(i, j).Enabled, CStr(GasDataHist(i, j).Before), CStr(GasDataHist(i, j).After), CStr(GasDataHist(i, j).BumpJudge), CStr(GasDataHist(i, j).Warn), CStr(GasDataHist(i, j).Alarm), CStr(GasDataHist(i, j).AlarmH),
                        CStr(GasDataHist(i, j).Applied), CStr(GasDataHist(i, j).AppliedZero), CStr(GasDataHist(i, j).JudgeZero), CStr(GasDataHist(i, j).BeforeZero), CStr(GasDataHist(i, j).AfterZero),
                        GasLists(i).IR_Hi_FullScale, GasLists(i).IR_Hi_Chg, GasLists(i).IR_Hi_Point, GasLists(i).IR_Hi_Unit})
                Next
                logOleDB.ExecuteSql(sqlstr, values.ToArray())
            End If
        Next

        ' The mail of this calibration takes the last record's values for the sensors it covers.
        For i = 0 To SensorCount - 1
            ' Index mCount - 1 is the last record read, so this step needs at least one record
            ' whenever a sensor is flagged. Before and After here are the values read from the
            ' device, since the copy above only touches the applied and zero fields.
            If m_SDMMailCal(i).Yes = True Then
                m_SDMMailCal(i).After_TestResult = GasDataHist(i, mCount - 1).After
                m_SDMMailCal(i).Before_TestGas = GasDataHist(i, mCount - 1).Before
                m_SDMMailCal(i).ResultTime = mDates(mCount - 1)
            End If
        Next

        ' The identity is filled only while SerialNo is still empty, so values set earlier are not
        ' overwritten.
        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Forwards the connection unchanged to WriteLastCalHist; the two overrides below do the same
    ''' with WritePortCal and WritePortBump.
    ''' </summary>
    Public Overrides Sub InsertLastCalHist(ByVal logOleDB As General.OleDbCon)
        WriteLastCalHist(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortCal(ByVal logOleDB As General.OleDbCon)
        WritePortCal(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortBump(ByVal logOleDB As General.OleDbCon)
        WritePortBump(logOleDB)
    End Sub

End Class
