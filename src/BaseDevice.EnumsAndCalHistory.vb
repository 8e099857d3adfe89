Imports DockingE2.General

Partial Public MustInherit Class BaseDevice
    Inherits BaseCommunication

#Region " C O N S T A N T S "
    ''' <summary>
    ''' Reply characters of the device protocol: EOT ends every frame, ACK answers a write at
    ''' index 10, and FF or SUB_ at index 10 are the refusal codes that give -6 and -5.
    ''' </summary>
    Protected Const vbEOT As String = ChrW(4)
    Protected Const vbACK As String = ChrW(6)
    Protected Const FF As String = ChrW(12)
    Protected Const SUB_ As String = ChrW(26)
#End Region

#Region " E N U M S "
    ''' <summary>
    ''' Values of GasBase.Sampling. A trend record is fast (0) or normal (1, bar-hole); a
    ''' calibration-area record is a test (0) or a bump (1). The Log_Head SAMPLING column keeps the
    ''' number.
    ''' </summary>
    Public Enum SamplingType As Integer
        SamplingFast = 0
        SamplingNormal = 1
        TEST = 0
        BUMP = 1
        enumCal = 0
        enumBump = 1
    End Enum

    ''' <summary>
    ''' Codes kept in err after a result read. DeviceNotResponding is the communication code -5.
    ''' </summary>
    Public Enum Errors As Integer
        NoError = 0
        DeviceNotResponding = -5
        FlashMemoryErrorForLogFile = -10
    End Enum

    ''' <summary>
    ''' Return values of the log-file readers: 0 on success, -9 when the file could not be stored.
    ''' </summary>
    Public Enum enumResultsSet As Integer
        SUCCESS = 0
        ERR_SETUP_FILE = -9
    End Enum
#End Region

#Region " P R O P E R T I E S "
    ''' <summary>
    ''' Set by getAllParameter when any single read fails; the read sequence goes on and the
    ''' caller looks at the flag afterwards.
    ''' </summary>
    Public Property ErrorOccured As Boolean

    ''' <summary>
    ''' Zero-calibration result per sensor of the last bump test and calibration
    ''' (EnumSuccessOrFail), one entry per sensor slot as in GasDataHist.
    ''' </summary>
    Public BRAVANIADataBumpZero(6) As Integer
    Public BRAVANIADataCalZero(6) As Integer
#End Region

#Region " H E L P E R S "
    ''' <summary>
    ''' Turns an alarm-level field of the gas table into a number. A field that is empty or holds
    ''' only asterisks or dashes (no level set) gives -101, which the callers turn into -121.
    ''' </summary>
    Protected Function CheckToGasValue(ByVal text As String) As Single
        Dim s As String = Trim(text)
        If s = "" OrElse s.Trim("*"c) = "" OrElse s.Trim("-"c) = "" OrElse Not IsNumericComma(s) Then
            Return -101
        End If
        Return CSngComma(s)
    End Function

    ''' <summary>
    ''' Number of decimal places written in a digit (resolution) field, e.g. "0.05" gives 2.
    ''' </summary>
    Protected Function CheckPointPos(ByVal text As String) As Integer
        Return g_ClsOther.CheckPointPos(text)
    End Function
#End Region

#Region " S E T T I N G   E V E N T S "
    ''' <summary>
    ''' Stores the setting-change records of a flash dump. The setting area runs from
    ''' SettingSectorSp for SettingSectorSz bytes in slots of LG_SETTING_REC_SZ. A written slot
    ''' starts with EE EE, then the change date (year, month, day, hour, minute, second), then the
    ''' setting bytes, which are stored as a hex string in SETTING_EVENT.SETTINGDATA under one
    ''' Log_Head row of type 14 per detector. Records already stored are skipped. Returns 0, or -9
    ''' after rolling back.
    ''' </summary>
    Friend Function SettingEventFileRead(ByVal deviceId As Integer, ByVal con As General.OleDbCon, ByVal fileName As String) As Integer
        Const TYPE_SETTING As Integer = 14
        Const DATA_START As Integer = 8
        Dim fno As Integer = 0
        Dim sql As String
        Dim obj As Object
        Dim relNo As Long = -1
        Dim seqNo As Long
        Dim vDat() As Byte
        Dim changeDate As DateTime
        Dim hexStr As System.Text.StringBuilder
        Dim pno As Integer = 0

        Try
            con.Begin()
            If LG_SETTING_REC_SZ <= DATA_START OrElse SettingSectorSz <= 0 Then
                con.CommitSubTrans()
                Return 0
            End If

            fno = FreeFile()
            FileOpen(fno, fileName, OpenMode.Binary, OpenAccess.Read)

            For adr As Long = SettingSectorSp To SettingSectorSp + SettingSectorSz - LG_SETTING_REC_SZ Step LG_SETTING_REC_SZ
                If adr + LG_SETTING_REC_SZ > LOF(fno) Then Exit For
                vDat = getFlashDump(fno, adr, LG_SETTING_REC_SZ)
                If Not (vDat(0) = &HEE And vDat(1) = &HEE) Then Continue For
                pno += 1

                changeDate = logDate(vDat, 2)
                hexStr = New System.Text.StringBuilder
                For i As Integer = DATA_START To LG_SETTING_REC_SZ - 1
                    hexStr.Append(vDat(i).ToString("X2"))
                Next

                ' One header per detector holds all of its setting changes.
                If relNo < 0 Then
                    sql = "SELECT MAX(SEQNO) FROM LOG_HEAD"
                    sql &= " WHERE SERIALNO = ?"
                    sql &= " AND MODEL = ?"
                    sql &= " AND TYPES = " & TYPE_SETTING
                    obj = con.SelectSqlScalar(sql, SerialNo, Model)
                    If obj Is Nothing OrElse obj Is DBNull.Value Then
                        obj = con.SelectSqlScalar("SELECT MAX(SEQNO)+1 FROM LOG_HEAD")
                        If obj Is Nothing OrElse obj Is DBNull.Value Then
                            relNo = 1
                        Else
                            relNo = CLng(obj)
                        End If
                        sql = "INSERT INTO LOG_HEAD(SEQNO,[NAMES],DATES,[LAST],USERID,STATIONID,SERIALNO,TYPES,MODEL,ROMNUM) VALUES ("
                        sql &= "?,'Setting Events',?,?,?,?,?,"
                        sql &= TYPE_SETTING & ",?,?)"
                        con.ExecuteSql(sql, relNo, Now, Now, User, Station, SerialNo, Model, RomNumber.Read)
                    Else
                        relNo = CLng(obj)
                    End If
                End If

                sql = "SELECT COUNT(*) FROM SETTING_EVENT"
                sql &= " WHERE RELNO = ?"
                sql &= " AND CHANGE_DATE = ?"
                sql &= " AND SETTINGDATA = ?"
                If CInt(con.SelectSqlScalar(sql, relNo, changeDate, hexStr.ToString)) > 0 Then Continue For

                obj = con.SelectSqlScalar("SELECT MAX(SEQNO)+1 FROM SETTING_EVENT")
                If obj Is Nothing OrElse obj Is DBNull.Value Then
                    seqNo = 1
                Else
                    seqNo = CLng(obj)
                End If
                sql = "INSERT INTO SETTING_EVENT(SEQNO,RELNO,CHANGE_DATE,SETTINGDATA,PNO) VALUES (?,?,?,?,?)"
                con.ExecuteSql(sql, seqNo, relNo, changeDate, hexStr.ToString, CStr(pno))
            Next

            con.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            con.RollbackSubTrans()
            Return -9
        Finally
            If fno <> 0 Then FileClose(fno)
        End Try
    End Function
#End Region

#Region " L A T E S T   R E S U L T S "
    ''' <summary>
    ''' Keeps the latest calibration the detector reports (LastCalibration) in CLATESTHIST: the
    ''' detector's rows are replaced by one row per used channel with its date, before and after.
    ''' The body of every detector class's InsertLastCalHist.
    ''' </summary>
    Protected Sub WriteLastCalHist(ByVal logOleDB As General.OleDbCon)
        Dim i As Integer

        logOleDB.ExecuteSql("DELETE FROM CLATESTHIST WHERE SERIALNO = ?", SerialNo)

        For i = 1 To SensorCmdCount
            If AllGasData.Read.GasName(i - 1) <> "---" Then
                logOleDB.ExecuteSql("INSERT INTO CLATESTHIST (SERIALNO, MODEL, GASNO, GASNAME, CAL_DATE, CAL_BEFORE, CAL_AFTER, WRITEDATES) VALUES (?,?,?,?,?,?,?,?)",
                                    SerialNo, Model, i, AllGasData.Read.GasName(i - 1),
                                    LastCalibration.Read.CalDate(i - 1), LastCalibration.Read.Before(i - 1), LastCalibration.Read.After(i - 1), Now)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the latest calibration (LastCalibration: date, before, after) into this detector's
    ''' PORT row, whose CAL_DATEn the calibration due-date check reads. The body of every
    ''' detector class's UpdatePortCal.
    ''' </summary>
    Protected Sub WritePortCal(ByVal logOleDB As General.OleDbCon)
        WritePortResult(logOleDB, LastCalibration, "CAL_DATE", "CAL_BEFORE", "CAL_AFTER")
    End Sub

    ''' <summary>
    ''' Writes the latest bump test (LastBump: date, result, concentration) into this detector's
    ''' PORT row, whose BUMP_DATEn the bump due-date check reads. The body of every detector
    ''' class's UpdatePortBump.
    ''' </summary>
    Protected Sub WritePortBump(ByVal logOleDB As General.OleDbCon)
        WritePortResult(logOleDB, LastBump, "BUMP_DATE", "BUMP_RESULT", "BUMP_CONCENTRATION")
    End Sub

    ' Sets the PORT columns dateCol1.., beforeCol1.., afterCol1.. of this detector's row to the
    ' dates, befores and afters of result, one per channel.
    Private Sub WritePortResult(ByVal logOleDB As General.OleDbCon, ByVal result As StructureCommandResponse19, ByVal dateCol As String, ByVal beforeCol As String, ByVal afterCol As String)
        Dim strSQL As String
        Dim values As New List(Of Object)
        Dim i As Integer

        strSQL = "UPDATE PORT SET "
        For i = 1 To SensorCmdCount
            strSQL &= dateCol & i & " = ?," & beforeCol & i & " = ?," & afterCol & i & " = ?" & IIf(i < SensorCmdCount, ",", "")
            values.Add(result.Read.CalDate(i - 1))
            values.Add(result.Read.Before(i - 1))
            values.Add(result.Read.After(i - 1))
        Next
        strSQL &= " WHERE ID = ?"
        values.Add(ID)
        logOleDB.ExecuteSql(strSQL, values.ToArray())
    End Sub
#End Region

End Class
