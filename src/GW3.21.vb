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
            sqlInsert += ") Values ("
            sqlInsert &= headNO & ","
            sqlInsert &= "'" & "Bump Test" & "',"
            sqlInsert &= "#" & Format((GasBase.Dates), LocaleDateFormat) & "#,"
            sqlInsert &= "#" & Format((GasBase.Last), LocaleDateFormat) & "#,"
            sqlInsert &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlInsert &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlInsert &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sqlInsert &= 10 & ","
            sqlInsert &= "'" & SqlLiteral(Model) & "',"
            sqlInsert &= "'" & SqlLiteral(RomNumber.Read) & "',"
            sqlInsert &= GasBase.Interval & ","
            sqlInsert &= GasBase.Sampling & ","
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
            For loopIdx = 0 To SensorCount - 1
                sqlInsert = sqlInsert & "'" & SqlLiteral(IIf(Len(GasLists(loopIdx).Names) > 0, GasLists(loopIdx).Names, " ")) & "','" & SqlLiteral(GasLists(loopIdx).FullScale) & "','" & SqlLiteral(GasLists(loopIdx).Digit) & "'," & IIf(GasLists(loopIdx).Enabled, "True", "False") & ","
                sqlInsert = sqlInsert & GasLists(loopIdx).Points & ",'" & SqlLiteral(IIf(Len(GasLists(loopIdx).Units) > 0, GasLists(loopIdx).Units, " ")) & "','"
                sqlInsert = sqlInsert & SqlLiteral(GasLists(loopIdx).Max) & "','" & SqlLiteral(GasLists(loopIdx).Avr) & "','" & SqlLiteral(GasLists(loopIdx).Min) & "',"
                sqlInsert = sqlInsert & "#" & Format((GasLists(loopIdx).MaxDate), LocaleDateFormat) & "#,#" & Format((GasLists(loopIdx).MinDate), LocaleDateFormat) & "#,'"
                sqlInsert = sqlInsert & SqlLiteral(GasLists(loopIdx).Warning) & "','" & SqlLiteral(GasLists(loopIdx).Alarm) & "','" & SqlLiteral(GasLists(loopIdx).Stel) & "','" & SqlLiteral(GasLists(loopIdx).Twa) & "'," & GasLists(loopIdx).Ratio & ",'" & SqlLiteral(GasLists(loopIdx).AlarmH) & "',"
                sqlInsert = sqlInsert & GasLists(loopIdx).IR_Hi_FullScale & "," & GasLists(loopIdx).IR_Hi_Chg & "," & GasLists(loopIdx).IR_Hi_Point & ",'" & SqlLiteral(GasLists(loopIdx).IR_Hi_Unit) & "'"
                sqlInsert = sqlInsert & IIf(loopIdx = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sqlInsert)
        End If ' end insert header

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
                ' A record made by this bump (on or after the PC's test time) carries the cradle,
                ' the PC time and the error code; older records get the "no PC date" sentinel.
                If calDatePc <> #12/31/1899# AndAlso mDates(idx1) >= calDatePc Then
                    sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'" & SqlLiteral(cradleName) & "',#" & Format((calDatePc), LocaleDateFormat) & "#," & err & ","
                Else
                    sqlInsert &= "#" & Format((Now), LocaleDateFormat) & "#,#" & Format((mDates(idx1)), LocaleDateFormat) & "#," & GasBase.LunchBreak & ",'',#12/31/1899#, 0,"
                End If
                For loopIdx = 0 To SensorCount - 1
                    sqlInsert &= "'" & SqlLiteral(GasLists(loopIdx).Names) & "','" & SqlLiteral(GasLists(loopIdx).FullScale) & "','" & SqlLiteral(GasLists(loopIdx).Digit) & "','" & SqlLiteral(GasLists(loopIdx).Points) & "','" & SqlLiteral(GasLists(loopIdx).Units) & "','" & SqlLiteral(GasLists(loopIdx).Ratio) & "',"
                    sqlInsert &= GasLists(loopIdx).Enabled & ",'" & SqlLiteral(GasDataHist(loopIdx, idx1).Before) & "','" & SqlLiteral(GasDataHist(loopIdx, idx1).After) & "'," & GasDataHist(loopIdx, idx1).BumpJudge & ","
                    sqlInsert = sqlInsert & GasLists(loopIdx).IR_Hi_FullScale & "," & GasLists(loopIdx).IR_Hi_Chg & "," & GasLists(loopIdx).IR_Hi_Point & ",'" & SqlLiteral(GasLists(loopIdx).IR_Hi_Unit) & "'"
                    sqlInsert = sqlInsert & IIf(loopIdx = SensorCount - 1, ");", ",")
                Next
                logOleDB.ExecuteSql(sqlInsert)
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
            If AllGasData.Read.GasName(i - 1) <> GasName.Empty Then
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
