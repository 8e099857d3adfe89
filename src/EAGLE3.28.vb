Partial Public Class EAGLE3
    Inherits BaseDevice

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
