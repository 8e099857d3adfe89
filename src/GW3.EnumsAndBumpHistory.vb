Imports DockingE2.General

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Return codes of the read/write commands: 0 success, -5 when the echoed data never matched
    ''' within the retries, -9 for an internal error such as a short reply.
    ''' </summary>
    Private Enum eError
        NONE = 0
        VERIFY_ERROR = -5
        INTERNALERROR = -9
    End Enum

    ''' <summary>Success code of the D3/one-touch/wake-up/power-off commands.</summary>
    Private Const CALIBRATION_OK As Integer = 0

    ''' <summary>
    ''' Kind of a calibration-area record, held in GasBase.Sampling: calibration 0 (as
    ''' InsertCalHist tests GasBase.Sampling = 0), bump test 1.
    ''' </summary>
    Private Enum enumSampling
        cal = 0
        bump = 1
    End Enum

    ''' <summary>Whether the logs must be downloaded now (1) or not (2), as Prepare_read decides.</summary>
    Private Enum EnumLastcalDate
        LastCalDateGET = 1
        LastCalDatePass = 2
    End Enum

    ''' <summary>Level of a line in the main window's log list.</summary>
    Private Enum EnumLogLevel
        INFO = 1
    End Enum

    ''' <summary>Gas name of an unused channel, as AllGasDataRead stores it.</summary>
    Private NotInheritable Class GasName
        Public Const Empty As String = "---"
    End Class

    ''' <summary>Channel whose LI table holds the IR sensor's gases.</summary>
    Private Enum GasSensorType
        IR = 1
    End Enum

    ''' <summary>
    ''' Writes the bump-test records read from the calibration area (mDates/GasDataHist, mCount
    ''' of them) into BUMP under a 'Bump Test' LOG_HEAD header, skipping records already stored.
    ''' </summary>
    Friend Overrides Sub InsertBumpHist(ByVal logOleDB As General.OleDbCon, ByVal cradleName As String, ByVal calDatePc As Date)
        Dim loopIdx As Integer, headNO As Long, sqlInsert As String
        Dim NewID, result As Object
        Dim count As Long
        Dim sqlstring As String
        Dim idx1 As Integer

        headNO = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadBumpTest)

        'Header
        If headNO < 0 Then
            sqlstring = "SELECT MAX(SEQNO)+1"
            sqlstring += " FROM Log_Head"
            NewID = logOleDB.SelectSqlScalar(sqlstring)
            If NewID Is DBNull.Value Then
                headNO = 1
            Else
                headNO = CLng(NewID)
            End If

            sqlInsert = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlInsert += "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlInsert += "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlInsert += "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlInsert += "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlInsert += "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlInsert += "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit"
            sqlInsert += ") Values (?,'Bump Test',?,?,?,?,?,10,?,?,?,?,'-----',?,?,?,?,?,?,?,?,?,"
            Dim values As New List(Of Object) From {headNO, GasBase.Dates, GasBase.Last, g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20),
                Model, RomNumber.Read, GasBase.Interval, GasBase.Sampling, GasBase.Dcount, GasBase.LunchBreak, GasBase.LEL_lo, GasBase.LEL_hi, GasBase.ppm_lo, GasBase.ppm_hi, GasBase.vol_lo, GasBase.vol_hi, GasBase.A1H}
            For loopIdx = 0 To SensorCount - 1
                sqlInsert = sqlInsert & "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(loopIdx = SensorCount - 1, ");", ",")
                values.AddRange(New Object() {IIf(Len(GasLists(loopIdx).Names) > 0, GasLists(loopIdx).Names, " "), CStr(GasLists(loopIdx).FullScale), CStr(GasLists(loopIdx).Digit), GasLists(loopIdx).Enabled,
                    GasLists(loopIdx).Points, IIf(Len(GasLists(loopIdx).Units) > 0, GasLists(loopIdx).Units, " "), CStr(GasLists(loopIdx).Max), CStr(GasLists(loopIdx).Avr), CStr(GasLists(loopIdx).Min),
                    GasLists(loopIdx).MaxDate, GasLists(loopIdx).MinDate, CStr(GasLists(loopIdx).Warning), CStr(GasLists(loopIdx).Alarm), CStr(GasLists(loopIdx).Stel), CStr(GasLists(loopIdx).Twa),
                    GasLists(loopIdx).Ratio, CStr(GasLists(loopIdx).AlarmH), GasLists(loopIdx).IR_Hi_FullScale, GasLists(loopIdx).IR_Hi_Chg, GasLists(loopIdx).IR_Hi_Point, GasLists(loopIdx).IR_Hi_Unit})
            Next
            logOleDB.ExecuteSql(sqlInsert, values.ToArray())
        End If ' end insert header

        For idx1 = 0 To mCount - 1
            'counts
            sqlstring = "SELECT count(*)"
            sqlstring += " FROM bump"
            sqlstring &= " Where RelNo=?"
            sqlstring &= " And Dates=?"
            result = logOleDB.SelectSqlScalar(sqlstring, headNO, mDates(idx1))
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
                sqlInsert += ") Values (?,?,?,?,?,"
                Dim values As New List(Of Object) From {count, headNO, g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20)}
                ' A record made by this bump (on or after the PC's test time) carries the cradle,
                ' the PC time and the error code; older records get the "no PC date" sentinel.
                If calDatePc <> #12/31/1899# AndAlso mDates(idx1) >= calDatePc Then
                    sqlInsert &= "?,?,?,?,?,?,"
                    values.AddRange(New Object() {Now, mDates(idx1), GasBase.LunchBreak, cradleName, calDatePc, err})
                Else
                    sqlInsert &= "?,?,?,'',#12/31/1899#, 0,"
                    values.AddRange(New Object() {Now, mDates(idx1), GasBase.LunchBreak})
                End If
                For loopIdx = 0 To SensorCount - 1
                    sqlInsert = sqlInsert & "?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(loopIdx = SensorCount - 1, ");", ",")
                    values.AddRange(New Object() {GasLists(loopIdx).Names, CStr(GasLists(loopIdx).FullScale), CStr(GasLists(loopIdx).Digit), CStr(GasLists(loopIdx).Points), GasLists(loopIdx).Units, CStr(GasLists(loopIdx).Ratio),
                        GasLists(loopIdx).Enabled, CStr(GasDataHist(loopIdx, idx1).Before), CStr(GasDataHist(loopIdx, idx1).After), GasDataHist(loopIdx, idx1).BumpJudge,
                        GasLists(loopIdx).IR_Hi_FullScale, GasLists(loopIdx).IR_Hi_Chg, GasLists(loopIdx).IR_Hi_Point, GasLists(loopIdx).IR_Hi_Unit})
                Next
                logOleDB.ExecuteSql(sqlInsert, values.ToArray())
            End If
        Next

        If m_lastinterval.SerialNo = "" Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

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
