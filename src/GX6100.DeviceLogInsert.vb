' Prepares a GX6100 device for a log download and writes its identity and per-sensor settings as
' rows through an OleDb connection. Prepare_read runs the preparation. It sets the cradle LEDs,
' reads the device identifiers and thresholds, and decides from the last stored load date whether
' logs are due. It also calls PreInserDeviceLog, so the device has a database ID before any log
' rows are written. InsertDeviceLog later runs on a connection the caller supplies, writing an IDS
' row, a PORT row and the remaining tables in that order, and getLastDataIds fills LastOperator
' and LastComment, which Insert_ids copies into the new IDS row.
Option Strict Off
Option Explicit On

Imports DockingE2.BaseCommunication
Imports DockingE2.General

Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' 下載前置作業
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overrides Sub Prepare_read()
        Dim strMessage As String
        Dim intRet As Integer
        Dim intNextAction As Short

        ' The device is marked as loading first, so the refreshed device list shows that state
        ' while the reads below run.
        Status = BaseDevice.EnumStatus.Load
        g_MainForm.RefreshDeviceList()
        g_MainForm.RefreshDeviceList()

        '------------------------------------------------------------------------------------
        ' PASS 08 (cradle.sln) 2012-09-12 modify for cal station
        '------------------------------------------------------------------------------------
        intRet = Me.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
        ' A nonzero return from this and each later LED write or read only builds a message into
        ' strMessage; nothing stops the sequence, so later steps run even when earlier ones fail.
        If Not intRet = 0 Then strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        '------------------------------------------------------------------------------------
        ' PASS 08 (cradle.sln) 2012-09-12 modify for cal station
        '------------------------------------------------------------------------------------
        intRet = Me.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
        If Not intRet = 0 Then strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")

        '------------------------------------------------------------------------------------
        ' PASS 09 (xgdocking.vbp) 2012-08-01 add 
        '------------------------------------------------------------------------------------
        intRet = Me.StationIDRead(True)
        If Not intRet = 0 Then strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")

        '------------------------------------------------------------------------------------
        ' PASS 09 (xgdocking.vbp) 2012-08-01 add 
        '------------------------------------------------------------------------------------
        intRet = Me.UserIDRead(True)
        If Not intRet = 0 Then strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")

        '------------------------------------------------------------------------------------
        ' PASS 11 (xgdocking.vbp) 2016-10-26 add 
        '------------------------------------------------------------------------------------
        intRet = Me.ManufactureNumberRead
        If Not intRet = 0 Then
            strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        Else
            ' datetimeTmp is set only when the manufacture number read succeeds; on failure it
            ' keeps whatever value it held before.
            datetimeTmp = Now
        End If

        ' When logs need not be read, the stored load date is never queried and the action is 2.
        If g_Setting.MustReadLogs Then
            'get the last load date and compare it with the download interval
            Dim varLastLoadDate As Date = getLastLoadDate(SerialNo, Station, User)

            ' With DownLoadInterval 7 and a last load 10 days ago, the sum lies 3 days in the
            ' past, so the action is 1; a load 2 days ago gives 2. With no stored load the date is
            ' Date.MinValue, the sum stays far in the past, and the action is 1.
            If varLastLoadDate.AddDays(g_Setting.DownLoadInterval) < Now Then
                intNextAction = 1
            Else
                intNextAction = 2
            End If
        Else
            intNextAction = 2
        End If

        ' The chosen action is kept in the class member intTmp, so it outlives this method.
        intTmp = intNextAction

        ' PreInserDeviceLog assigns Me.ID from the IDS table; a nonzero result only goes to debug
        ' output and the sequence continues.
        intRet = PreInserDeviceLog(Me)
        If Not intRet = 0 Then Debug.WriteLine("PreInserDeviceLog ret=" & CStr(intRet))

        '------------------------------------------------------------------------------------
        ' PASS 15 XGCAL6000.exe 2020-07-13 add
        '------------------------------------------------------------------------------------
        intRet = Me.FlowValueThresholdRead()
        If Not intRet = 0 Then strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")

        'Clear the error counter 	
        Me.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
        ' The cradle status and error count are cleared here whatever the earlier steps returned.
        Me.Cradle.CradleErrorCount = 0
        g_MainForm.RefreshDeviceList()

        ' Message068 receives the trimmed serial number and the cradle's comm port and is added to
        ' the main form's log list.
        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), Trim(SerialNumber.Read), Me.Cradle.CommPort, "")
        g_MainForm.WriteLogList(1, strMessage)
    End Sub

    ''' <summary>
    ''' Returns the newest LAST value in LOG_HEAD for this serial, station and user; each value
    ''' passes through Val2SqlStr before being joined into the SQL text.
    ''' </summary>
    Private Function getLastLoadDate(ByVal SerialNo As String, ByVal StationID As String, ByVal UserID As String) As Date
        Dim clsOleDB As OleDbCon = Nothing
        Dim strMessage As String
        Dim strSql As String
        Dim varLastLoadDate As Date
        varLastLoadDate = Nothing

        Try
            ' A fresh connection is opened per call, and Finally disconnects it on every path,
            ' including the early Return.
            clsOleDB = New OleDbCon(g_Setting.DataLocation, g_DBPassWord, 1000, 10)
            strSql = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            strSql = strSql & " FROM LOG_HEAD"
            strSql = strSql & " WHERE SERIALNO = " & clsOleDB.Val2SqlStr(SerialNo)
            strSql = strSql & " AND STATIONID = " & clsOleDB.Val2SqlStr(StationID)
            strSql = strSql & " AND USERID = " & clsOleDB.Val2SqlStr(UserID)

            Dim vartmpLast As Object = clsOleDB.SelectSqlScalar(strSql)
            ' MAX over no matching rows yields DBNull, which maps to Nothing, that is
            ' Date.MinValue for a Date.
            If vartmpLast Is DBNull.Value Then
                varLastLoadDate = Nothing
            Else
                varLastLoadDate = CDate(vartmpLast)
            End If
            Return varLastLoadDate

        Catch exp As Exception
            ' On any exception the error is logged and Message000 shown; the function then ends
            ' without a Return, giving the default Date, which Prepare_read treats like no prior
            ' load.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMessage)
        Finally
            If Not clsOleDB Is Nothing Then
                clsOleDB.Disconnect()
                clsOleDB = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' Finds the device's ID in IDS by serial number and model, creating an IDS row and a GX6100
    ''' row holding only that ID when none exists, then stores it in dev.ID. Returns -10 after a
    ''' logged exception; otherwise no value is assigned, so the result is 0.
    ''' </summary>
    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer

        Dim ThreadEx As Threading.ThreadAbortException
        Dim clsOleDB As OleDbCon = Nothing
        Dim dtrReader As Data.OleDb.OleDbDataReader
        Dim strMessage As String
        Dim strSql As String
        Dim newID As Integer
        Try


            ' BeginTrans is called before the lock is taken; the lookup and both inserts are then
            ' committed together.
            clsOleDB = New OleDbCon(g_Setting.DataLocation, g_DBPassWord, 1000, 10)
            '初始化交易
            clsOleDB.BeginTrans()
            Try
                ' The lock object is the shared g_DBPassWord reference, so all callers locking on
                ' it are serialized; this keeps the read of g_deviceID and its increment from
                ' interleaving between devices.
                SyncLock g_DBPassWord
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & SerialNo)

                    strSql = "SELECT ID AS NEW_ONE"
                    strSql = strSql & " FROM IDS "
                    strSql = strSql & " WHERE SERIALNO = " & clsOleDB.Val2SqlStr(SerialNo)
                    strSql = strSql & "  AND MODEL = " & clsOleDB.Val2SqlStr(Model)

                    dtrReader = clsOleDB.SelectSql(strSql)

                    ' With no existing row the new ID comes from the in-memory counter g_deviceID,
                    ' not from the database, and the counter advances by one before the inserts
                    ' run.
                    If Not dtrReader.Read() Then
                        newID = g_deviceID
                        g_deviceID = g_deviceID + 1
                        strSql = "INSERT INTO IDS"
                        strSql = strSql & " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)"
                        strSql = strSql & " VALUES ("
                        strSql = strSql & " " & CStr(newID) & ""
                        ' TYPE is fixed at -1 here, while Insert_ids writes the caller's typ;
                        ' DATE_TIME and LOAD_DATE both take the PC clock.
                        strSql = strSql & " ,-1 "
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(dev.Model)
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(dev.SerialNo)
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(dev.Station)
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(dev.User)
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(Now)
                        strSql = strSql & " ," & clsOleDB.Val2SqlStr(Now)
                        strSql = strSql & ")"
                        clsOleDB.ExecuteSql(strSql)

                        'insert data into new table
                        strSql = "INSERT INTO GX6100 (ID) VALUES (" & newID & ")"

                        ' The GX6100 row holds only the new ID and shares the transaction with the
                        ' IDS row.
                        clsOleDB.ExecuteSql(strSql)
                    Else
                        ' An existing row's ID is reused, so repeated preparations of the same
                        ' serial number and model keep one ID and add no rows.
                        newID = CInt(dtrReader.GetValue(0))
                    End If

                    ' The reader is closed before CommitTrans, and dev.ID is set only after the
                    ' commit returns.
                    dtrReader.Close()
                    '終止交易
                    clsOleDB.CommitTrans()
                    dev.ID = newID
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & SerialNo)
                End SyncLock
            Finally
                If Not clsOleDB Is Nothing Then
                    clsOleDB.Disconnect()
                    clsOleDB = Nothing
                End If

            End Try
        Catch ThreadEx
        Catch exp As Exception
            ' A ThreadAbortException is caught above with no action, so the function returns 0;
            ' other exceptions are logged, shown as Message000, and give -10.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMessage)
            Return -10
        End Try

    End Function

    ''' <summary>
    ''' Writes one download's rows through the caller's connection, so any transaction belongs to
    ''' the caller. Rows go in the order IDS, PORT, then Insert_other. An exception at any step
    ''' skips the rest and returns -1, and m_ID keeps its old value because it is assigned only
    ''' after all three steps succeed.
    ''' </summary>
    Friend Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date) As Integer

        Dim ex As Exception
        Try
            InsertDeviceLog = 0
            Insert_ids(typ, newID, logOleDB, GetTime)
            Insert_port(newID, logOleDB)

            Insert_other(newID, logOleDB)

            m_ID = newID

        Catch ex
            InsertDeviceLog = -1
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Reads NOTE and OPERATOR from the IDS row with the latest LOAD_DATE for this serial number
    ''' and model, turning DBNull into an empty string. Insert_ids copies these two fields, so
    ''' calling this first carries them into the next row; with no matching row both fields keep
    ''' their previous values.
    ''' </summary>
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbCon)
        Dim strSql As String
        Dim dtrReader As Data.OleDb.OleDbDataReader
        strSql = "SELECT ID, NOTE, OPERATOR"
        strSql = strSql & " FROM IDS "
        strSql = strSql & " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        strSql = strSql & "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
        strSql = strSql & " ORDER BY LOAD_DATE DESC "

        dtrReader = logOleDB.SelectSql(strSql)

        If dtrReader.Read() Then

            If Not dtrReader.GetValue(1) Is DBNull.Value Then LastComment = CStr(dtrReader.GetValue(1)) Else LastComment = ""
            If Not dtrReader.GetValue(2) Is DBNull.Value Then LastOperator = CStr(dtrReader.GetValue(2)) Else LastOperator = ""

        End If
        dtrReader.Close()
    End Sub

    ''' <summary>
    ''' Builds one IDS insert whose 20 columns and 20 values are listed in matching order; the last
    ''' two columns are written as NULL.
    ''' </summary>
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date)
        Dim strSql As String
        strSql = "INSERT INTO IDS ("
        strSql = strSql & "ID, "
        strSql = strSql & "TYPE, "
        strSql = strSql & "MODEL, "
        strSql = strSql & "SERIALNO, "
        strSql = strSql & "STATIONID, "
        strSql = strSql & "USERID, "
        strSql = strSql & "DATE_TIME, "
        strSql = strSql & "LOAD_DATE, "
        strSql = strSql & "OPERATOR, "
        ' Brackets make the SQL parser read these names as column identifiers; SUM is also the
        ' name of an aggregate function.
        strSql = strSql & "[NOTE], "
        strSql = strSql & "TREND_CYCLE, "
        strSql = strSql & "ROMNO, "
        strSql = strSql & "[SUM],"
        strSql = strSql & "CRADLE_ROMNO, "
        strSql = strSql & "CRADLE_SUM, "
        strSql = strSql & "CRADLE_SERIALNO,"
        strSql = strSql & "SUB_ROMNO,"
        strSql = strSql & "BLE_ROMNO,"
        strSql = strSql & "GAS_TABLE_VER,"
        strSql = strSql & "GAS_TABLE_SUM"
        strSql = strSql & ") VALUES ("
        strSql = strSql & " " & CStr(newID) & ""
        strSql = strSql & " , " & CStr(typ)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(Model)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(SerialNo)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(Station)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(User)
        ' DATE_TIME takes the clock value read from the device, while LOAD_DATE takes the GetTime
        ' supplied by the caller.
        strSql = strSql & " ," & logOleDB.Val2SqlStr(DateTime.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(GetTime)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(LastOperator)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(LastComment)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(IntervalTrendCycle.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(RomNumber.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(SUMValue.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(Cradle.RomNumber.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(Cradle.SUMValue.Read)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(Cradle.SerialNumber.Read)
        ' The three m_VQ.R values are joined with tab characters into one string, stored in
        ' SUB_ROMNO.
        Dim sPNO As String = m_VQ.R.PNO & vbTab & m_VQ.R.SUM & vbTab & m_VQ.R.VER
        strSql = strSql & " ," & logOleDB.Val2SqlStr(sPNO)
        strSql = strSql & " ," & logOleDB.Val2SqlStr(BLERomNumber.Read)

        ' GAS_TABLE_VER and GAS_TABLE_SUM are left NULL.
        strSql = strSql & " ,NULL ,NULL)"

        logOleDB.ExecuteSql(strSql)

    End Sub


    ''' <summary>
    ''' Builds one PORT row with ID plus 23 columns per sensor slot, suffixed 1 to SensorCmd7Count.
    ''' With 4 slots the statement has 1 + 23×4 = 93 columns and 93 values. Column suffixes are
    ''' 1-based while every array and Me(...) index is 0-based, hence intIndex - 1.
    ''' </summary>
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        Dim strSql As String
        Dim intIndex As Integer

        strSql = "INSERT INTO PORT("
        strSql = strSql & "ID, "

        For intIndex = 1 To SensorCmd7Count
            strSql = strSql & "GASNAME" & CStr(intIndex) & ","
            strSql = strSql & "SENSOR_TYPE" & CStr(intIndex) & ","
            strSql = strSql & "POINT" & CStr(intIndex) & ","
            strSql = strSql & "ZERO_SUPPRESS" & CStr(intIndex) & ","
            strSql = strSql & "FULL_SCALE" & CStr(intIndex) & ","
            strSql = strSql & "DIGIT" & CStr(intIndex) & ","
            strSql = strSql & "UNIT" & CStr(intIndex) & ","
            strSql = strSql & "WARNING" & CStr(intIndex) & ","
            strSql = strSql & "ALARM" & CStr(intIndex) & ","
            strSql = strSql & "ALARM_H" & CStr(intIndex) & ","
            strSql = strSql & "STEL" & CStr(intIndex) & ","
            strSql = strSql & "TWA" & CStr(intIndex) & ","
            strSql = strSql & "CAL_DATE" & CStr(intIndex) & ","
            strSql = strSql & "CAL_BEFORE" & CStr(intIndex) & ","
            strSql = strSql & "CAL_AFTER" & CStr(intIndex) & ","
            strSql = strSql & "BUMP_DATE" & CStr(intIndex) & ","
            strSql = strSql & "BUMP_RESULT" & CStr(intIndex) & ","
            strSql = strSql & "BUMP_CONCENTRATION" & CStr(intIndex) & ","
            strSql = strSql & "AUTO_CAL" & CStr(intIndex) & ","
            strSql = strSql & "ZERO_FOLLOWER" & CStr(intIndex) & ","
            strSql = strSql & "MAINTE_DATE" & CStr(intIndex) & ","
            strSql = strSql & "CAL_GROUP" & CStr(intIndex) & ","
            ' IIf omits the comma after the last slot's CHANNEL_MAP so none precedes the closing
            ' parenthesis.
            strSql = strSql & "CHANNEL_MAP" & CStr(intIndex) & IIf(intIndex < SensorCmd7Count, ",", "")
        Next intIndex

        strSql = strSql & ") VALUES ("
        strSql = strSql & " " & CStr(newID) & ", "

        For intIndex = 1 To SensorCmd7Count
            ' A slot whose gas name is "---" still gets a full set of values, keeping the value
            ' count equal to the column count; only SENSOR_TYPE, written as -1, and CHANNEL_MAP,
            ' written as 0, differ from a filled slot.
            If AllGasData.Read.GasName(intIndex - 1) <> "---" Then
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.GasName(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(SensorType.Read.Type(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Point.Read.Point(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(ZeroSuppress.Data(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.Digit(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(intIndex - 1))) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Warning) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Alarm) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.AlarmH) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Stel) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Twa) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.Before(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.After(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.CalDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.Before(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.After(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(MainteDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(CalGroup(intIndex - 1)) & ","
                ' CHANNEL_MAP records the 1-based slot number of a present gas, for example 3 for
                ' the third slot.
                strSql = strSql & logOleDB.Val2SqlStr(intIndex) & IIf(intIndex < SensorCmd7Count, ",", "")
            Else
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.GasName(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(-1) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Point.Read.Point(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(ZeroSuppress.Data(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AllGasData.Read.Digit(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(intIndex - 1))) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Warning) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Alarm) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.AlarmH) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Stel) & ","
                strSql = strSql & logOleDB.Val2SqlStr(Me(intIndex - 1).R.Twa) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.Before(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastCalibration.Read.After(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.CalDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.Before(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(LastBump.Read.After(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(MainteDate(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(CalGroup(intIndex - 1)) & ","
                strSql = strSql & logOleDB.Val2SqlStr(0) & IIf(intIndex < SensorCmd7Count, ",", "")
            End If

        Next intIndex

        strSql = strSql & ")"
        ' The whole row goes in one ExecuteSql on the caller's connection; an exception propagates
        ' to InsertDeviceLog, which returns -1.
        logOleDB.ExecuteSql(strSql)
    End Sub

End Class
