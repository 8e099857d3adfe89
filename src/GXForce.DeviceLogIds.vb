' Prepares a docked device for reading and records its identity and sensor settings in the log
' database. Prepare_read sets the cradle LEDs to blinking orange, reads the station, user,
' manufacture and flow-threshold values, decides whether logs are due, and makes sure the device
' has an ID through PreInserDeviceLog. InsertDeviceLog later writes a snapshot on a connection the
' caller supplies: one IDS row, one PORT row holding a column group per sensor, then Insert_other.
' getLastDataIds fills LastOperator and LastComment from the newest IDS row for the same serial
' and model, and Insert_ids copies them into the new row, so calling it first carries them
' forward. Each SQL statement is built as text, with every value passed through Val2SqlStr.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Data.OleDb
Imports DockingE2.General
Imports DockingE2.Logic
Imports DockingE2.GasMonitor
Imports VB = Microsoft.VisualBasic

#If DEBUG Then

#End If
Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Operator and note carried over from the newest IDS row by getLastDataIds and written again
    ''' by Insert_ids; they stay unchanged when no earlier row exists.
    ''' </summary>
    Private LastComment As String
    Private LastOperator As String
    ''' <summary>
    ''' Each read step logs Message573 with the cradle address when it fails and then carries on, so
    ''' a single failed read never stops the preparation. The only outcomes are the log-list
    ''' messages and the values stored in intTmp, datetimeTmp and the device ID.
    ''' </summary>
    Friend Overrides Sub Prepare_read()
        Dim MsgText As String
        Dim RetVal As Integer
        Dim TmpNeedGetLog As Short
        Dim tmpDate As DateTime

        ' Marks the device as loading before any cradle traffic, so the device list refreshed next
        ' shows that state.
        Status = EnumStatus.Load

        '2012-03-07(1)_bump2013
        'Refresh device List
        g_MainForm.RefreshDeviceList()
        g_MainForm.RefreshDeviceList()

        'cradle CAL_LED is working -> Blink Orange
        RetVal = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
        ' A nonzero return from the LED write is only reported. The BUMP LED write and the device
        ' reads still go ahead.
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText)


        'cradle BUMP_LED is working -> Blink Orange
        RetVal = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText)

        'read station ID
        RetVal = StationIDRead(True)
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText)

        'read user ID
        RetVal = UserIDRead(True)
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText)

        'read manufacture
        RetVal = ManufactureNumberRead()
        ' datetimeTmp is stamped with the current time only when the manufacture number read
        ' succeeds.
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText) Else datetimeTmp = VB.Now

        '****** Read Logs **************************************************
        If g_Setting.MustReadLogs = True Then
            'read last connect to PC    Mod 2011-05-03
            tmpDate = getLastLoadDate(SerialNo, Station, User)

            ' Logs are due once the last load plus DownLoadInterval days is earlier than now. With
            ' an interval of 7, a load 10 days ago gives 3 days ago < now, so the value is 1; a
            ' load 2 days ago gives 5 days ahead, so the value is 2. A missing date comes back as
            ' DateTime.MinValue and so always gives 1.
            If tmpDate.AddDays(g_Setting.DownLoadInterval) < CDate(VB.Now) Then
                TmpNeedGetLog = 1
            Else
                TmpNeedGetLog = 2
            End If
            '***************************************************************
        Else
            ' When MustReadLogs is off, the value is 2, the same as "not due", without a database
            ' query.
            TmpNeedGetLog = 2
        End If
        ' The decision is kept in the intTmp field rather than returned.
        intTmp = TmpNeedGetLog

        ' A failure here only writes a debug line, and the preparation continues even if dev.ID
        ' was not set.
        RetVal = PreInserDeviceLog(Me)
        If RetVal <> 0 Then
            Debug.WriteLine("PreInserDeviceLog ret=" & RetVal)
        End If

        RetVal = FlowValueThresholdRead()
        If RetVal <> 0 Then MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "") : g_MainForm.WriteLogList(1, MsgText)

        ' After the reads, the cradle is put back to normal status and its error count is cleared,
        ' whatever the individual read results were.
        Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
        Cradle.CradleErrorCount = 0
        '--------------------------------

        g_MainForm.RefreshDeviceList()

        '****************************************
        'both method to read
        '****************************************
        MsgText = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), Trim(SerialNumber.Read), Cradle.CommPort, "")

        'write in log list box
        g_MainForm.WriteLogList(1, MsgText)
    End Sub
    ''' <summary>
    ''' Returns the latest LAST value in LOG_HEAD for the given serial, station and user. When no
    ''' row matches, MAX yields DBNull and the result is Nothing, which is DateTime.MinValue. On an
    ''' exception the error is logged and the function also returns the default date.
    ''' </summary>
    Private Function getLastLoadDate(ByVal SerialNo As String, _
    ByVal StationID As String, ByVal UserID As String) As DateTime
        Dim strMsg As String
        Dim strSql As String
        Dim objCon As OleDbCon = Nothing
        Dim oRet As Object
        Dim dtRet As DateTime = Nothing
        Try
            ' A fresh connection is opened for this single query and closed in Finally, whether
            ' the query succeeds or fails.
            objCon = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            strSql = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            strSql &= " FROM LOG_HEAD"
            strSql &= " WHERE SERIALNO = " & objCon.Val2SqlStr(SerialNo)
            strSql &= " AND STATIONID = " & objCon.Val2SqlStr(StationID)
            strSql &= " AND USERID = " & objCon.Val2SqlStr(UserID)

            oRet = objCon.SelectSqlScalar(strSql)
            ' MAX over zero rows still returns one row, holding DBNull, so this check covers the
            ' "never loaded" case before CDate is applied.
            If oRet Is DBNull.Value Then
                dtRet = Nothing
            Else
                dtRet = CDate(oRet)
            End If
            Return dtRet

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMsg)
        Finally
            If Not objCon Is Nothing Then
                objCon.Disconnect()
                objCon = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Finds or allocates the ID for this serial number and model and assigns it to dev.ID. It
    ''' returns 0 on success, and also when the thread is aborted. It returns -10 after logging any
    ''' other exception. The lookup uses Me while the insert uses dev, so both must refer to the
    ''' same device, as in the call from Prepare_read.
    ''' </summary>
    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer
        Dim strMsg As String
        Dim objCon As OleDbCon = Nothing
        Dim strSql As String
        Dim objRdr As OleDbDataReader
        Dim iNewDev As Integer
        Try
            '新しいOleDBCon
            objCon = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            ' The transaction covers both inserts, so the IDS row and the GXFORCE row are
            ' committed together.
            objCon.BeginTrans()
            Try
                ' The lock serializes the check-then-insert across threads, so two devices never
                ' read the same g_deviceID value or insert the same serial twice at once.
                SyncLock ("<DB_PASSWORD>")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & Me.SerialNo)
                    strSql = "SELECT ID AS NEW_ONE"
                    strSql &= " FROM IDS "
                    strSql &= " WHERE SERIALNO = " & objCon.Val2SqlStr(Me.SerialNo)
                    strSql &= "  AND MODEL = " & objCon.Val2SqlStr(Me.Model)
                    objRdr = objCon.SelectSql(strSql)
                    ' No existing row means a new device. The next value of the shared counter is
                    ' taken and the counter is advanced, so a counter at 42 gives this device 42
                    ' and leaves 43 for the next one.
                    If objRdr.Read = False Then
                        iNewDev = g_deviceID
                        g_deviceID = g_deviceID + 1

                        strSql = "INSERT INTO IDS"
                        strSql &= " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)"
                        strSql &= " VALUES ("
                        strSql &= " " & iNewDev & ""
                        ' TYPE -1 marks this placeholder IDS row, unlike the rows written by
                        ' Insert_ids, which store the caller's typ.
                        strSql &= " ,-1 "
                        strSql &= " ," & objCon.Val2SqlStr(dev.Model)
                        strSql &= " ," & objCon.Val2SqlStr(dev.SerialNo)
                        strSql &= " ," & objCon.Val2SqlStr(dev.Station)
                        strSql &= " ," & objCon.Val2SqlStr(dev.User)
                        strSql &= " ," & objCon.Val2SqlStr(VB.Now)
                        strSql &= " ," & objCon.Val2SqlStr(VB.Now)
                        strSql &= ")"
                        objCon.ExecuteSql(strSql)

                        strSql = "INSERT INTO GXFORCE (ID) VALUES (" & iNewDev & ")"
                        objCon.ExecuteSql(strSql)
                    Else
                        ' With an existing device, the ID from the first matching row is reused
                        ' and nothing is inserted.
                        iNewDev = objRdr.GetValue(0)
                    End If
                    objRdr.Close()
                    ' The commit happens before dev.ID is set, so the ID is assigned only after
                    ' both rows are stored.
                    objCon.CommitTrans()
                    dev.ID = iNewDev
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & Me.SerialNo)
                End SyncLock
            Finally
                ' The connection is closed on both the success and the failure path. An exception
                ' skips CommitTrans and goes to the outer handlers.
                If Not objCon Is Nothing Then
                    objCon.Disconnect()
                    objCon = Nothing
                End If
            End Try

        Catch objThreadEx As System.Threading.ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMsg)
            Return -10
        End Try
    End Function
    ''' <summary>
    ''' Writes the IDS row, then the PORT row, then Insert_other, all with the same newID on the
    ''' caller's connection. m_ID is updated only if all three succeed. Any exception stops the
    ''' sequence, is logged, and returns -1. Earlier inserts are not undone here; that is left to
    ''' whatever transaction the caller holds on logOleDB.
    ''' </summary>
    Friend Overloads Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date) As Integer
        Dim ex As Exception
        InsertDeviceLog = 0
        Try
            Insert_ids(typ, newID, logOleDB, GetTime)
            Insert_port(newID, logOleDB)
            Insert_other(newID, logOleDB)
            Me.m_ID = newID
        Catch ex
            InsertDeviceLog = -1
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads the newest IDS row for this serial and model, ordered by LOAD_DATE descending, and
    ''' keeps its NOTE and OPERATOR. A DBNull value becomes an empty string. With no matching row,
    ''' both fields keep their previous values.
    ''' </summary>
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbCon)
        Dim objRdr As OleDbDataReader
        Dim strSQL As String
        strSQL = "SELECT ID, NOTE, OPERATOR"
        strSQL &= " FROM IDS "
        strSQL &= " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        strSQL &= "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
        strSQL &= " ORDER BY LOAD_DATE DESC "
        objRdr = logOleDB.SelectSql(strSQL)
        If objRdr.Read() Then
            If objRdr.GetValue(1) IsNot DBNull.Value Then
                LastComment = CStr(objRdr.GetValue(1))
            Else
                LastComment = ""
            End If
            If objRdr.GetValue(2) IsNot DBNull.Value Then
                LastOperator = CStr(objRdr.GetValue(2))
            Else
                LastOperator = ""
            End If
        End If
        objRdr.Close()
    End Sub

    ''' <summary>
    ''' Builds one INSERT with 20 columns and 20 values in matching order, so adding a column means
    ''' adding its value at the same position. DATE_TIME takes the device clock from DateTime.Read,
    ''' while LOAD_DATE takes the caller's GetTime. NOTE and SUM are bracketed so they are read as
    ''' column names.
    ''' </summary>
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date)
        Dim strSQL As String
        strSQL = "INSERT INTO IDS ("
        'mod 2006/04/26 v.3.11.1.10
        strSQL = strSQL & "ID, "
        strSQL = strSQL & "TYPE, "
        strSQL = strSQL & "MODEL, "
        strSQL = strSQL & "SERIALNO, "
        strSQL = strSQL & "STATIONID, "
        strSQL = strSQL & "USERID, "
        strSQL = strSQL & "DATE_TIME, "
        strSQL = strSQL & "LOAD_DATE, "
        strSQL = strSQL & "OPERATOR, "
        strSQL = strSQL & "[NOTE], "
        strSQL = strSQL & "TREND_CYCLE, "
        strSQL = strSQL & "ROMNO, "
        strSQL = strSQL & "[SUM],"
        strSQL = strSQL & "CRADLE_ROMNO, "
        strSQL = strSQL & "CRADLE_SUM, "
        strSQL = strSQL & "CRADLE_SERIALNO,"
        strSQL = strSQL & "SUB_ROMNO,"
        strSQL = strSQL & "BLE_ROMNO,"
        strSQL = strSQL & "GAS_TABLE_VER,"
        strSQL = strSQL & "GAS_TABLE_SUM"
        strSQL = strSQL & ") VALUES ("
        strSQL = strSQL & " " & newID & ""
        ' typ is appended as a bare number without Val2SqlStr, like newID.
        strSQL = strSQL & " , " & typ   ''2006/02/22 m.3.11.0.6
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Model)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SerialNo)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Station)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(User)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(DateTime.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(GetTime)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(LastOperator)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(LastComment)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(IntervalTrendCycle.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(RomNumber.Read) 'add m.3.11.0.6
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SUMValue.Read) 'add m.3.11.0.6
        ' The three cradle values are stored with every device row, so each snapshot records which
        ' cradle it was read through.
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.RomNumber.Read) 'add m.3.11.0.6
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.SUMValue.Read) 'add m.3.11.0.6
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.SerialNumber.Read) 'add m.3.11.0.6 2005/12/09
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SUBRomSUMVer.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(BLERomNumber.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(GasTableVer)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(GasTableSUM)

        strSQL = strSQL & ")"
        logOleDB.ExecuteSql(strSQL)
        'mod end 2006/04/26 v.3.11.1.10


    End Sub
    'm.3.11.1.10  2006/04/25  ポート情報保存処理を変更
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        Dim i As Integer
        Dim strSQL As String = "INSERT INTO PORT("
        'mod 2006/04/26 v.3.11.1.10
        strSQL &= "ID, "

        For i = 1 To Me.SensorCmdCount
            strSQL = strSQL & "GASNAME" & CStr(i) & ","
            strSQL = strSQL & "SENSOR_TYPE" & CStr(i) & ","
            strSQL = strSQL & "POINT" & CStr(i) & ","
            strSQL = strSQL & "ZERO_SUPPRESS" & CStr(i) & ","
            strSQL = strSQL & "FULL_SCALE" & CStr(i) & ","
            strSQL = strSQL & "DIGIT" & CStr(i) & ","
            strSQL = strSQL & "UNIT" & CStr(i) & ","
            strSQL = strSQL & "WARNING" & CStr(i) & ","
            strSQL = strSQL & "ALARM" & CStr(i) & ","
            strSQL = strSQL & "ALARM_H" & CStr(i) & ","
            strSQL = strSQL & "STEL" & CStr(i) & ","
            strSQL = strSQL & "TWA" & CStr(i) & ","
            strSQL = strSQL & "CAL_DATE" & CStr(i) & ","
            strSQL = strSQL & "CAL_BEFORE" & CStr(i) & ","
            strSQL = strSQL & "CAL_AFTER" & CStr(i) & ","
            strSQL = strSQL & "BUMP_DATE" & CStr(i) & ","
            strSQL = strSQL & "BUMP_RESULT" & CStr(i) & ","
            strSQL = strSQL & "BUMP_CONCENTRATION" & CStr(i) & ","
            strSQL = strSQL & "AUTO_CAL" & CStr(i) & ","
            strSQL = strSQL & "ZERO_FOLLOWER" & CStr(i) & ","
            strSQL = strSQL & "SDM_CAL_SNO" & CStr(i) & ","
            strSQL = strSQL & "SDM_BUMP_SNO" & CStr(i) & ","
            strSQL = strSQL & "MAINTE_DATE" & CStr(i) & ","
            strSQL = strSQL & "SENSOR_DATE" & CStr(i) & ","
            strSQL = strSQL & "CAL_GROUP" & CStr(i) & ","
            ' Only the last sensor's CHANNEL_MAP omits the trailing comma, which keeps the column
            ' list closed before ") VALUES (".
            strSQL = strSQL & "CHANNEL_MAP" & CStr(i) & IIf(i < Me.SensorCmdCount, ",", "")
        Next
        'mod end 2006/04/26 v.3.11.1.10

        strSQL = strSQL & ") VALUES ("
        strSQL = strSQL & " " & newID & ", "

        Dim SensorCount As Integer
        SensorCount = Me.SensorCmdCount
        ' The value list must follow the column order exactly: 26 values per sensor, in both
        ' branches.
        For i = 1 To SensorCount

            ' A gas name of "---" marks an inactive sensor. It is still written in full so that
            ' the column count stays the same, but SENSOR_TYPE is set to -1 and CHANNEL_MAP to 0.
            If Me.AllGasData.Read.GasName(i - 1) <> "---" Then
                'Activated
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.GasName(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SensorType.Read.Type(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(Me.AllGasData.Read.Unit(i - 1))) & ","

                ' The alarm thresholds come through the class's default indexer at position i - 1,
                ' not from the AllGasData arrays.
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Warning) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Alarm) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.AlarmH) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Stel) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Twa) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.After(i - 1)) & ","
                ' The last-bump date, before value and after value fill BUMP_DATE, BUMP_RESULT and
                ' BUMP_CONCENTRATION, in that order.
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.ZeroFollower.Read.Sensor(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSno(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSnoBump(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.PartsDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.CalGroup(i - 1)) & ","
                ' For an active sensor, CHANNEL_MAP stores its 1-based position i, so sensor 3
                ' stores 3.
                strSQL = strSQL & logOleDB.Val2SqlStr(i) & IIf(i < Me.SensorCmdCount, ",", "")

            Else
                'Not Activated
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.GasName(i - 1)) & ","
                ' -1 in SENSOR_TYPE, together with 0 in CHANNEL_MAP below, distinguishes inactive
                ' slots from active ones in the stored row.
                strSQL = strSQL & logOleDB.Val2SqlStr(-1) & ","                 '2006/03/28 -1にする
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(Me.AllGasData.Read.Unit(i - 1))) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Warning) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Alarm) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.AlarmH) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Stel) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Twa) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastCalibration.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.ZeroFollower.Read.Sensor(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSno(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSnoBump(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.PartsDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.CalGroup(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(0) & IIf(i < Me.SensorCmdCount, ",", "")
            End If
        Next

        ' The statement runs on the caller's connection and inside its transaction. An error
        ' propagates to InsertDeviceLog, which then skips Insert_other.
        strSQL = strSQL & ")"
        logOleDB.ExecuteSql(strSQL)

    End Sub
End Class
