' Reads a Welretro gas detector's identifiers at load time and records each download in the IDS,
' WELRETRO and PORT tables. Prepare_read blinks the cradle LEDs and reads the station, user and
' manufacture IDs. It then sets the log-read speed from the last download date that
' getLastLoadDate returns. Finally it calls PreInserDeviceLog, which finds or allocates the
' device's ID. On a download, InsertDeviceLog writes an IDS row and then a PORT row through the
' caller's connection. Insert_ids copies LastOperator and LastComment, which getLastDataIds fills
' from the newest IDS row, so that call must come first for the note and operator to carry
' forward.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports System.Data.OleDb
Imports System.Threading

Partial Public Class Welretro
    Inherits BaseDevice


    '=====================================================================
    'ceate1999
    '=====================================================================
    Friend Function CheckIRLIGasNo(ByVal SensorFullName As String) As Integer
        ' Scans the 30 entries of LIData row 4 and returns the index of the first entry whose
        ' formatted name equals SensorFullName. If nothing matches, it returns 1. For example, a
        ' match at entry 7 returns 7, a match at entry 0 returns 0, and no match also returns 1,
        ' the same as a real match at entry 1.
        Dim i As Integer

        '///////////////////////////////////////////
        'IRLI GasNo = 5
        '///////////////////////////////////////////

        For i = 0 To 29
            ' The match is exact string equality against GasNameAndUnitStr built from name, unit,
            ' full scale and point, so SensorFullName must be formatted the same way.
            If SensorFullName = g_ClsOther.GasNameAndUnitStr(LIData(4, i).Name, LIData(4, i).Unit, LIData(4, i).FullScale, LIData(4, i).Point) Then
                Exit For
            End If
        Next

        ' When the loop runs to the end without Exit For, i finishes at 30, one past the upper
        ' bound, and this test detects the no-match case.
        If i > 29 Then
            CheckIRLIGasNo = 1
        Else
            CheckIRLIGasNo = i
        End If

    End Function
    '===============================================================================================
    ' function : Prepare_read
    ' purpose  : 開始點收
    ' note     : cccr0001
    '===============================================================================================
    Friend Overrides Sub Prepare_read()

        Dim strDetectMessage As String
        Dim ret As Integer
        Dim intSpeed As Short
        Dim LastLoadDate As Date

        ' The status is set to Load before the refresh so the device list shows the loading state
        ' while the reads below run.
        Status = BaseDevice.EnumStatus.Load

        '--- update device display list --------------
        g_MainForm.RefreshDeviceList()
        g_MainForm.RefreshDeviceList()

        ' Each read below returns an Integer compared with False, that is 0. Any nonzero result
        ' logs Message573 with the cradle address, and the method carries on with the next step
        ' instead of stopping.
        ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
        If ret <> False Then strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address)) : g_MainForm.WriteLogList(1, strDetectMessage)

        ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
        If ret <> False Then strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address)) : g_MainForm.WriteLogList(1, strDetectMessage)
        ret = StationIDRead(True)
        If ret <> False Then strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address)) : g_MainForm.WriteLogList(1, strDetectMessage)
        ret = UserIDRead(True)
        If ret <> False Then strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address)) : g_MainForm.WriteLogList(1, strDetectMessage)
        ' datetimeTmp is stamped with the current time only when the manufacture number read
        ' returns 0.
        ret = ManufactureNumberRead()
        If ret <> False Then
            strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address))
            g_MainForm.WriteLogList(1, strDetectMessage)
        Else
            datetimeTmp = Now()
        End If

        'cccr0001-begin
        ' Determine whether to read internal log data
        If g_Setting.MustReadLogs Then
            ' getLastLoadDate returns the minimum Date when there is no history or the query
            ' fails, so either case always leads to intSpeed = 1.
            LastLoadDate = getLastLoadDate(SerialNo, Station, User)
            ' Speed 1 is chosen once the interval has elapsed. With DownLoadInterval 7, a last
            ' load 10 days ago gives a date 3 days in the past, so speed 1; a last load 2 days ago
            ' gives speed 2.
            If LastLoadDate.AddDays(g_Setting.DownLoadInterval) < Now() Then
                intSpeed = 1
            Else
                intSpeed = 2
            End If
        Else
            ' When MustReadLogs is off, the date lookup is skipped entirely and speed 2 is used.
            intSpeed = 2
        End If
        'cccr0001-end

        intTmp = intSpeed
        ' Registers the device or reuses its existing ID before any log data is written. The call
        ' returns 0 on success and -10 on a logged failure.
        ret = PreInserDeviceLog(Me)
        If ret <> False Then Debug.WriteLine("PreInserDeviceLog ret=" & ret)


        ret = Cradle.FlowValueThresholdRead()
        If ret <> False Then strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Cradle.Address)) : g_MainForm.WriteLogList(1, strDetectMessage)

        ' The cradle is marked normal and its error count cleared regardless of the read results
        ' above, and only then is the list refreshed.
        Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
        Cradle.CradleErrorCount = 0
        g_MainForm.RefreshDeviceList()


        ' Logs the completion message with the trimmed device serial number and the cradle's port.
        strDetectMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), Trim(SerialNumber.Read), Cradle.CommPort)
        g_MainForm.WriteLogList(1, strDetectMessage)
    End Sub

    'cccr0001-begin
    '===============================================================================================
    ' function : getLastLoadDate
    ' purpose  : 取出最後一次下載時間
    ' note     : 
    '===============================================================================================
    Private Function getLastLoadDate(ByVal SerialNo As String, ByVal StationID As String, _
                                     ByVal UserID As String) As Date
        ' The connection is opened per call and always disconnected in the Finally block, even
        ' when the query throws.
        Dim OleDB As OleDbCon = Nothing
        ' If the Catch branch runs, the function result is never assigned, so the caller receives
        ' the default Date, the same value used for no history.
        Dim LastLoadDate As Date = New Date
        Dim strMessage As String
        Dim strSQL As String
        Try
            OleDB = New OleDbCon(g_Setting.DataLocation, g_pwd, 1000, 10)
            ' MAX over no matching rows yields NULL, which arrives as DBNull and is handled below.
            ' The serial, station and user values are quoted through Val2SqlStr.
            strSQL = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            strSQL &= " FROM LOG_HEAD"
            strSQL &= " WHERE SERIALNO = " & OleDB.Val2SqlStr(SerialNo)
            strSQL &= " AND STATIONID = " & OleDB.Val2SqlStr(StationID)
            strSQL &= " AND USERID = " & OleDB.Val2SqlStr(UserID)
            Dim objLastLoadDate As Object = OleDB.SelectSqlScalar(strSQL)
            If objLastLoadDate Is System.DBNull.Value Then
                LastLoadDate = New Date
            Else
                LastLoadDate = CType(objLastLoadDate, Date)
            End If
            getLastLoadDate = LastLoadDate
        Catch ex As Exception
            ' Failures are written to the application log and shown as the generic Message000 in
            ' the UI list, but they are not rethrown.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMessage)
        Finally
            If OleDB IsNot Nothing Then
                OleDB.Disconnect()
                OleDB = Nothing
            End If
        End Try
    End Function
    'cccr0001-end

    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer
        ' Returns 0 on success because the result is only assigned on the error path. dev.ID is
        ' set only after the commit.
        Dim logOleDB As OleDbcon = Nothing
        Dim strMessage As String
        Dim newID As Integer
        Dim strSQL As String
        Dim ds As OleDbDataReader
        Try
            ' The transaction starts before the lock is taken, and the connection is disconnected
            ' in the inner Finally whether or not the commit happens.
            logOleDB = New OleDbcon(g_Setting.DataLocation, g_pwd, 1000, 10)
            logOleDB.BeginTrans()
            Try
                ' Locking on the shared g_pwd object serialises the lookup, the g_deviceID
                ' allocation and both inserts across device threads in this process. Without it,
                ' two devices could read the same g_deviceID and get the same newID.
                SyncLock g_pwd
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & Me.SerialNo)
                    strSQL = "SELECT ID AS NEW_ONE"
                    strSQL &= " FROM IDS "
                    strSQL &= " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
                    strSQL &= "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
                    ds = logOleDB.SelectSql(strSQL)
                    ' No IDS row yet exists for this serial and model pair, so a new ID is
                    ' allocated from the in-memory counter.
                    If ds.Read = False Then
                        newID = g_deviceID
                        g_deviceID = g_deviceID + 1

                        ' TYPE -1 marks this as the registration row written before any log data.
                        ' The WELRETRO row that follows must use the same ID.
                        strSQL = "INSERT INTO IDS" &
                        " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)" &
                        " VALUES (" &
                        " " & CStr(newID) & "" &
                        " ,-1 " &
                        " ," & logOleDB.Val2SqlStr(dev.Model) &
                        " ," & logOleDB.Val2SqlStr(dev.SerialNo) &
                        " ," & logOleDB.Val2SqlStr(dev.Station) &
                        " ," & logOleDB.Val2SqlStr(dev.User) &
                        " ," & logOleDB.Val2SqlStr(Now) &
                        " ," & logOleDB.Val2SqlStr(Now) & ")"
                        ' Both inserts and the increment of g_deviceID happen inside the lock, so
                        ' the IDS row and the WELRETRO row always share newID.
                        logOleDB.ExecuteSql(strSQL)

                        strSQL = "INSERT INTO WELRETRO (ID) VALUES (" & CStr(newID) & ")"
                        logOleDB.ExecuteSql(strSQL)
                    Else
                        ' An existing device keeps the ID from the first row the reader returns,
                        ' and no new rows are written.
                        newID = CInt(ds.GetValue(0))
                    End If
                    ' The reader is closed before CommitTrans so the transaction is not committed
                    ' while the result set is still open.
                    ds.Close()
                    logOleDB.CommitTrans()
                    dev.ID = newID
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & Me.SerialNo)
                End SyncLock
            Finally
                If logOleDB IsNot Nothing Then
                    logOleDB.Disconnect()
                    logOleDB = Nothing
                End If
            End Try
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' A ThreadAbortException is caught silently by the clause above without logging, and
            ' the .NET Framework raises it again at the end of that Catch. Other errors are logged
            ' and return -10.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(1, strMessage)
            PreInserDeviceLog = -10
        End Try
    End Function

    '=====================================================================


    ' set device id and type
    Friend Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As DateTime) As Integer
        ' The caller owns the connection and any transaction. This method only adds rows through
        ' logOleDB and returns 0 on success or -1 on any exception.
        Dim lngRet As Integer = 0
        Try
            ' The IDS row is written first, then the PORT and other rows that reuse newID. If a
            ' later insert throws, the earlier rows are not removed here.
            Insert_ids(typ, newID, logOleDB, GetTime)
            Insert_port(newID, logOleDB)
            Insert_other(newID, logOleDB)
            ' m_ID is updated only after all three inserts succeed. CInt throws for values above
            ' the Integer range, which is also reported as -1.
            m_ID = CInt(newID)
        Catch ex As Exception
            lngRet = -1
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try
        Return lngRet
    End Function

    'get last note and operator from ids
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbcon)
        ' LastComment and LastOperator are left unchanged when no IDS row matches the serial and
        ' model.
        Dim strSQL As String
        Dim ds As OleDbDataReader

        strSQL = "SELECT ID, NOTE, OPERATOR"
        strSQL = strSQL & " FROM IDS "
        strSQL = strSQL & " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        strSQL = strSQL & "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
        ' Sorting by LOAD_DATE descending and reading one row picks the most recent download's
        ' note and operator.
        strSQL = strSQL & " ORDER BY LOAD_DATE DESC "
        ds = logOleDB.SelectSql(strSQL)
        If ds.Read Then
            ' Column 1 is NOTE and column 2 is OPERATOR. A NULL in either becomes an empty string,
            ' so Insert_ids never copies DBNull.
            If ds.GetValue(1) IsNot System.DBNull.Value Then LastComment = ds.GetValue(1) Else LastComment = ""
            If ds.GetValue(2) IsNot System.DBNull.Value Then LastOperator = ds.GetValue(2) Else LastOperator = ""
        End If
        ds.Close()
    End Sub
    '===============================================================================================
    ' function : Insert_ids
    ' purpose  : 寫入ids
    ' note     : 
    '===============================================================================================
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As DateTime)
        ' Builds a 20-column INSERT whose VALUES list must stay in the same positional order as
        ' the column list. Adding a column means adding its value at the matching position.
        Dim strSQL As String
        '--- insert data to ids-----------------------------------------------
        strSQL = "INSERT INTO IDS ("
        strSQL = strSQL & "ID, "
        strSQL = strSQL & "TYPE, "
        strSQL = strSQL & "MODEL, "
        strSQL = strSQL & "SERIALNO, "
        strSQL = strSQL & "STATIONID, "
        strSQL = strSQL & "USERID, "
        strSQL = strSQL & "DATE_TIME, "
        strSQL = strSQL & "LOAD_DATE, "
        strSQL = strSQL & "OPERATOR, "
        ' NOTE and SUM are bracketed because they would otherwise clash with SQL keywords.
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

        strSQL = strSQL & " " & CStr(newID) & ""
        ' typ is concatenated as a bare number rather than through Val2SqlStr.
        strSQL = strSQL & " , " & typ
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Model)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SerialNo)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Station)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(User)
        ' DATE_TIME takes the device's own clock reading, while LOAD_DATE takes GetTime supplied
        ' by the caller.
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(DateTime.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(GetTime)
        ' The operator and note are copied forward from the previous download as last read by
        ' getLastDataIds.
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(LastOperator) 'Operator = LastOperator
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(LastComment) 'Note = LastComment 
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(IntervalTrendCycle.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(RomNumber.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SUMValue.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.RomNumber.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.SUMValue.Read)
        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(Cradle.SerialNumber.Read)


        ' The value -1 fills SUB_ROMNO, the 17th column.
        strSQL = strSQL & " ,-1"

        'BLE ROM No.
        If IsNothing(BLERomNumber.Read) = True Then
            ' When the BLE ROM number was never read, a fixed placeholder string is stored instead
            ' of NULL.
            strSQL = strSQL & " ," & logOleDB.Val2SqlStr("********")
        Else
            strSQL = strSQL & " ," & logOleDB.Val2SqlStr(BLERomNumber.Read)
        End If

        ' The value -1 fills GAS_TABLE_VER.
        strSQL = strSQL & " ,-1"

        ' The value -1 fills GAS_TABLE_SUM, the last of the 20 columns.
        strSQL = strSQL & " ,-1"

        strSQL = strSQL & ")"
        logOleDB.ExecuteSql(strSQL)
    End Sub
    '===============================================================================================
    ' function : Insert_port
    ' purpose  : 寫入port
    ' note     : 
    '===============================================================================================
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        ' Writes one wide PORT row with 26 columns per sensor slot, numbered 1 to SensorCmdCount.
        ' For example, a count of 2 gives ID plus GASNAME1 through CHANNEL_MAP2, 53 columns in
        ' all.
        Dim i As Integer
        Dim strSQL As String
        '--- insert data to port----------------------------------------------
        strSQL = "INSERT INTO PORT("
        strSQL = strSQL & "ID, "
        ' Column suffixes are 1-based, while the data arrays below are read with i - 1. With
        ' SensorCmdCount 0 the comma after ID is never dropped, so at least one slot is needed to
        ' form a valid statement.
        For i = CInt(1) To SensorCmdCount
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

            ' Only the last slot's CHANNEL_MAP omits the trailing comma, which closes the column
            ' list.
            strSQL = strSQL & "CHANNEL_MAP" & CStr(i) & (IIf(i < SensorCmdCount, ",", ""))

        Next i
        ' The value loop must emit the 26 values in exactly the column order above for every slot.
        strSQL = strSQL & ") VALUES ("
        strSQL = strSQL & " " & CStr(newID) & ", "
        For i = CInt(1) To SensorCmdCount
            ' A gas name of "---" marks an empty slot. Active slots take their real sensor type
            ' and a channel map equal to i, so slot 3 gets CHANNEL_MAP3 = 3.
            If AllGasData.Read.GasName(i - 1) <> "---" Then
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(SensorType.Read.Type(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                ' FirstAlarm, SecondAlarm and ThirdAlarm fill WARNING, ALARM and ALARM_H, in that
                ' order.
                strSQL = strSQL & logOleDB.Val2SqlStr(FirstAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(SecondAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ThirdAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(STELAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(TWAAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & "," 'CR03 Cal. before
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                ' The last bump's Before and After values fill BUMP_RESULT and BUMP_CONCENTRATION.
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & "," 'CR03 Bump. before
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","

                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSno(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSnoBump(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.PartsDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1)) & ","

                '130131 add for norate function
                strSQL = strSQL & logOleDB.Val2SqlStr(i) & (IIf(i < SensorCmdCount, ",", ""))

            Else
                ' An empty slot still writes all 26 columns from the same arrays so that positions
                ' line up. It differs only in SENSOR_TYPE, which is -1, and CHANNEL_MAP, which is
                ' 0.
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(-1) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(FirstAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(SecondAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ThirdAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(STELAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(TWAAlarm.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & "," 'CR03 Cal. before
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & "," 'CR03 Bump. before
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","

                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSno(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.SDMSnoBump(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me.PartsDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1)) & ","

                '130131 add for norate function
                strSQL = strSQL & logOleDB.Val2SqlStr(0) & (IIf(i < SensorCmdCount, ",", ""))
            End If
        Next
        ' Closes the VALUES list and runs the statement on the caller's connection.
        strSQL = strSQL & ")"
        logOleDB.ExecuteSql(strSQL)
    End Sub

End Class
