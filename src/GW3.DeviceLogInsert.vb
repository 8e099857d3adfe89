' Prepares a docked GW3 detector for log download and writes its snapshot into the log database.
' Prepare_read runs first. It sets the cradle LEDs, reads the IDs, decides through getLastLoadDate
' whether logs are due, and reserves a database ID through PreInserDeviceLog. Later,
' InsertDeviceLog writes the IDS, PORT and OTHER rows under one caller-supplied ID and connection,
' with Insert_ids and Insert_port each building a single INSERT. getLastDataIds fills LastOperator
' and LastComment, which Insert_ids copies into the new IDS row. The g_deviceID counter is shared
' state, and PreInserDeviceLog increments it under a lock.
Imports DockingE2.General
Imports System.IO.Ports
Imports System.Threading

Partial Public Class GW3
    Inherits BaseDevice


#Region "Fields"
#End Region

#Region "Methods"
    ''' <summary>
    ''' モジュール
    ''' </summary>
    ''' <param name="SensorFullName">gas name and unit</param>
    ''' <returns> Int gas number</returns>
    ''' <remarks>mainCalibPnl</remarks>
    Friend Function CheckIRLIGasNo(ByVal SensorFullName As String) As Integer
        ' Scans the IR rows of LIData and returns the index of the first row whose formatted name,
        ' unit, full scale and point string equals SensorFullName exactly.
        Dim i As Integer
        Const MAX_LI_GAS As Integer = 30
        'IR
        Dim gasType As Integer = GasSensorType.IR
        ' When no row matches, the loop runs to completion and leaves i at MAX_LI_GAS, which is
        ' 30. The test below uses that value to detect the miss: a match at row 4 returns 4, and
        ' no match returns 1.
        For i = 0 To MAX_LI_GAS - 1
            If SensorFullName = g_ClsOther.GasNameAndUnitStr(LIData(gasType, i).Name, LIData(gasType, i).Unit, LIData(gasType, i).FullScale, LIData(gasType, i).Point) Then
                Exit For
            End If
        Next
        If i > MAX_LI_GAS - 1 Then
            CheckIRLIGasNo = 1              'In case of returning -1, Array index is out of the range of an exception as it may occur
        Else
            CheckIRLIGasNo = i
        End If
    End Function

    ''' <summary>
    ''' Each step's failure is logged with Message573 and the cradle address, but the sequence keeps
    ''' going, so one failed read does not stop the load.
    ''' </summary>
    Friend Overrides Sub Prepare_read()
        Dim msg As String
        Dim ret As Integer
        ' Marks the device as loading before the slow serial reads so the device list shows that
        ' state.
        Status = EnumStatus.Load
        g_MainForm.RefreshDeviceList()
        g_MainForm.RefreshDeviceList()
        ' The CAL and BUMP positions both blink orange while the device is being read.
        ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        End If
        ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        End If
        ' These reads run before the database lookups below, which key on SerialNo, Station and
        ' User.
        ret = StationIDRead(True)
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        End If
        ret = UserIDRead(True)
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        End If
        ret = ManufactureNumberRead()
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        Else
            ' The read time is captured only when the manufacture number read succeeds.
            datetimeTmp = Now
        End If

        ' Decides whether logs must be fetched. Say DownLoadInterval is 7: a last load 10 days ago
        ' gives a date 3 days in the past, so the result is GET, while a last load 3 days ago
        ' gives Pass. When MustReadLogs is off, the result is always Pass.
        If g_Setting.MustReadLogs = True Then
            ' If the device has no earlier load, or the lookup fails, getLastLoadDate returns
            ' Date's default (MinValue), so the comparison is true and logs are fetched.
            If getLastLoadDate(SerialNo, Station, User).AddDays(g_Setting.DownLoadInterval) < Now Then
                intTmp = EnumLastcalDate.LastCalDateGET
            Else
                intTmp = EnumLastcalDate.LastCalDatePass
            End If
        Else
            intTmp = EnumLastcalDate.LastCalDatePass
        End If
        ' Reserves or reuses this device's ID in IDS. A failure here only reaches the debug output
        ' and does not stop preparation.
        ret = PreInserDeviceLog(Me)
        If ret <> 0 Then Debug.WriteLine("PreInserDeviceLog ret=" & ret)

        ret = Cradle.FlowValueThresholdRead()
        If ret <> 0 Then
            msg = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message573"), _
                                    Cradle.Address, "", "")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        End If

        ' Clears the cradle's error state once preparation has finished, whatever the individual
        ' reads returned.
        Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
        Cradle.CradleErrorCount = 0
        g_MainForm.RefreshDeviceList()
        msg = g_ClsStringHandler.FormatMessage( _
                                g_ClsAppMessage.GetMessage("Message068"), _
                                Trim(SerialNumber.Read), _
                                Cradle.CommPort, "")
        g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
    End Sub

    ''' <summary>
    ''' Returns the latest LAST value in LOG_HEAD for the given serial, station and user. MAX yields
    ''' DBNull when no row matches, which is mapped to Date's default value.
    ''' </summary>
    Private Function getLastLoadDate(ByVal SerialNo As String, _
                                     ByVal StationID As String, _
                                     ByVal UserID As String) As Date
        Dim oleDB As OleDbCon = Nothing
        Dim strSQL As String
        Dim msg As String
        Dim data As Object
        ' Any exception leaves this default as the result, and the error is written to the app log
        ' and the UI log.
        getLastLoadDate = Nothing
        Dim retDate As Date = Nothing
        Try
            oleDB = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            ' 最後のロード日時取得
            strSQL = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            strSQL &= " FROM LOG_HEAD"
            strSQL &= " WHERE SERIALNO = " & oleDB.Val2SqlStr(SerialNo)
            strSQL &= " AND STATIONID = " & oleDB.Val2SqlStr(StationID)
            strSQL &= " AND USERID = " & oleDB.Val2SqlStr(UserID)
            data = oleDB.SelectSqlScalar(strSQL)
            If data Is DBNull.Value Then
                retDate = Nothing
            Else
                retDate = data
            End If
            Return retDate
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
        Finally
            ' The connection is closed on both the success and the failure path.
            If Not oleDB Is Nothing Then
                oleDB.Disconnect()
                oleDB = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Gets the IDS row ID for this serial number and model, creating the IDS and GW3 rows if none
    ''' exists, and stores the ID in dev.ID. Returns 0 on success and -10 on a logged exception.
    ''' </summary>
    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer
        Dim strSQL As String
        Dim oleDB As OleDbCon = Nothing
        Dim newID As Integer
        Dim msg As String

        Dim reader As OleDb.OleDbDataReader

        Try
            oleDB = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            ' The lookup and the inserts share one transaction, so a new device gets both its IDS
            ' row and its GW3 row together.
            oleDB.BeginTrans()
            Try
                ' Locking keeps the read, the g_deviceID increment and the inserts as one step, so
                ' two devices loading at the same time cannot take the same new ID.
                SyncLock "<DB_PASSWORD>"
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & SerialNo)
                    strSQL = "SELECT ID AS NEW_ONE"
                    strSQL &= " FROM IDS "
                    strSQL &= " WHERE SERIALNO = " & oleDB.Val2SqlStr(SerialNo)
                    strSQL &= "  AND MODEL = " & oleDB.Val2SqlStr(Model)
                    reader = oleDB.SelectSql(strSQL)
                    ' No row means this serial and model have never been loaded. The next free
                    ' g_deviceID is taken and the counter moves past it.
                    If reader.Read = False Then
                        ' 新規ロード
                        newID = g_deviceID
                        g_deviceID += 1

                        strSQL = "INSERT INTO IDS"
                        strSQL &= " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)"
                        strSQL &= " VALUES ("
                        strSQL &= " " & newID & ""
                        ' TYPE is written as -1 because the real log type is not known until
                        ' InsertDeviceLog runs.
                        strSQL &= " ,-1 " ' 暫定タイプ
                        strSQL &= " ," & oleDB.Val2SqlStr(dev.Model)
                        strSQL &= " ," & oleDB.Val2SqlStr(dev.SerialNo)
                        strSQL &= " ," & oleDB.Val2SqlStr(dev.Station)
                        strSQL &= " ," & oleDB.Val2SqlStr(dev.User)
                        strSQL &= " ," & oleDB.Val2SqlStr(Now())
                        strSQL &= " ," & oleDB.Val2SqlStr(Now())
                        strSQL &= ")"
                        oleDB.ExecuteSql(strSQL)

                        strSQL = "INSERT INTO GW3 (ID) VALUES (" & newID & ")"
                        oleDB.ExecuteSql(strSQL)
                    Else
                        ' すでに存在する？
                        newID = reader.GetValue(0)
                    End If
                    reader.Close()
                    oleDB.CommitTrans()
                    ' dev.ID is set only after the commit succeeds.
                    dev.ID = newID
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & SerialNo)
                End SyncLock
            Finally
                If Not oleDB Is Nothing Then
                    oleDB.Disconnect()
                    oleDB = Nothing
                End If
            End Try

        Catch ex As System.Threading.ThreadAbortException
            ' A thread abort leaves the function with its default return value of 0 and skips the
            ' error logging.
            Exit Function
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            g_MainForm.WriteLogList(EnumLogLevel.INFO, msg)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' from LoggingRoutineRecording
    ''' </summary>
    ''' <param name="typ">logtype</param>
    ''' <param name="newID">log id</param>
    ''' <param name="logOleDB">alreadyDB</param>
    ''' <returns>Integer</returns>
    ''' <remarks>BaseDevice</remarks>
    Friend Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, _
                                              ByVal logOleDB As OleDbCon, ByVal GetTime As Date) As Integer
        ' Writes the three tables in a fixed order under the same newID, on the caller's
        ' connection. Opening, closing and any transaction on that connection belong to the
        ' caller.
        InsertDeviceLog = 0

        Try
            ' テーブル"IDS"に書き込み
            Insert_ids(typ, newID, logOleDB, GetTime)

            ' テーブル"PORT"に書き込み
            Insert_port(newID, logOleDB)

            ' テーブル"OTHER"に書き込み
            Insert_other(newID, logOleDB)

            ' インスタンス更新
            m_ID = newID

            ' m_ID is updated only when all three inserts succeed. Any exception returns -1 after
            ' logging, and m_ID keeps its old value.
            Exit Function

        Catch ex As Exception
            InsertDeviceLog = -1

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Reads the newest IDS row (by LOAD_DATE) for this serial and model, and copies its NOTE and
    ''' OPERATOR into LastComment and LastOperator, with DBNull becoming an empty string.
    ''' </summary>
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbCon)
        Dim strSQL As String
        Dim reader As OleDb.OleDbDataReader
        strSQL = "SELECT ID, NOTE, OPERATOR"
        strSQL &= " FROM IDS "
        strSQL &= " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        strSQL &= "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
        strSQL &= " ORDER BY LOAD_DATE DESC "
        reader = logOleDB.SelectSql(strSQL)
        ' When there is no earlier row, LastComment and LastOperator are left unchanged.
        ' Insert_ids later copies them into the new row.
        If reader.Read Then

            If reader.GetValue(1) IsNot DBNull.Value Then
                LastComment = reader.GetValue(1)
            Else
                LastComment = ""
            End If

            If reader.GetValue(2) IsNot DBNull.Value Then
                LastOperator = reader.GetValue(2)
            Else
                LastOperator = ""
            End If
        End If
        reader.Close()
    End Sub

    ''' <summary>
    ''' Builds one INSERT for all 20 IDS columns. The numbered comments pair each column with its
    ''' value, and both lists must stay in the same order.
    ''' </summary>
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, _
                           ByVal logOleDB As OleDbCon, ByVal GetTime As Date)
        Dim strSQL As String

        strSQL = "INSERT INTO IDS ("
        strSQL &= "ID, "        ' 1
        strSQL &= "TYPE, "      ' 2
        strSQL &= "MODEL, "     ' 3
        strSQL &= "SERIALNO, "  ' 4
        strSQL &= "STATIONID, " ' 5
        strSQL &= "USERID, "    ' 6
        strSQL &= "DATE_TIME, " ' 7
        strSQL &= "LOAD_DATE, " ' 8
        strSQL &= "OPERATOR, "  ' 9
        ' NOTE and SUM are bracketed so the SQL parser reads them as column names rather than
        ' keywords.
        strSQL &= "[NOTE], "    ' 10
        strSQL &= "TREND_CYCLE, "
        strSQL &= "ROMNO, "
        strSQL &= "[SUM],"
        strSQL &= "CRADLE_ROMNO, "
        strSQL &= "CRADLE_SUM, "
        strSQL &= "CRADLE_SERIALNO,"
        strSQL &= "SUB_ROMNO,"
        strSQL &= "BLE_ROMNO,"
        strSQL &= "GAS_TABLE_VER,"
        strSQL &= "GAS_TABLE_SUM"

        strSQL &= ") VALUES ("
        strSQL &= " " & newID & ""  ' 1
        strSQL &= " , " & typ  ' 2
        strSQL &= " ," & logOleDB.Val2SqlStr(Model)   ' 3
        strSQL &= " ," & logOleDB.Val2SqlStr(SerialNo) ' 4
        strSQL &= " ," & logOleDB.Val2SqlStr(Station) ' 5
        strSQL &= " ," & logOleDB.Val2SqlStr(User) ' 6
        ' DATE_TIME is the clock value read from the device, while LOAD_DATE is the GetTime passed
        ' in by the caller.
        strSQL &= " ," & logOleDB.Val2SqlStr(DateTime.Read) ' 7
        strSQL &= " ," & logOleDB.Val2SqlStr(GetTime) ' 8
        strSQL &= " ," & logOleDB.Val2SqlStr(LastOperator) ' 9
        strSQL &= " ," & logOleDB.Val2SqlStr(LastComment) ' 10

        strSQL &= " ," & logOleDB.Val2SqlStr(IntervalTrendCycle.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(RomNumber.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(SUMValue.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.RomNumber.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.SUMValue.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.SerialNumber.Read)


        'sub rom number
        strSQL &= " ," & "-1"
        'BLE rom number
        strSQL &= " ," & logOleDB.Val2SqlStr("********")
        'gas table version
        strSQL &= " ," & "-1"
        strSQL &= " ," & "-1"

        strSQL &= ")"

        logOleDB.ExecuteSql(strSQL)

    End Sub
    ''' <summary>
    ''' Writes one wide PORT row with 26 columns per sensor slot, suffixed 1 to SensorCmdCount. With
    ''' SensorCmdCount = 2 the row has ID plus GASNAME1 through CHANNEL_MAP1 and GASNAME2 through
    ''' CHANNEL_MAP2, which is 53 columns.
    ''' </summary>
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        Dim i As Integer
        Dim strSQL As String

        strSQL = "INSERT INTO PORT("
        strSQL &= "ID, "
        For i = 1 To SensorCmdCount
            strSQL &= "GASNAME" & i & ","
            strSQL &= "SENSOR_TYPE" & i & ","
            strSQL &= "POINT" & i & ","
            strSQL &= "ZERO_SUPPRESS" & i & ","
            strSQL &= "FULL_SCALE" & i & ","
            strSQL &= "DIGIT" & i & ","
            strSQL &= "UNIT" & i & ","
            ' WARNING, ALARM and ALARM_H take their values from FirstAlarm, SecondAlarm and
            ' ThirdAlarm respectively.
            strSQL &= "WARNING" & i & ","
            strSQL &= "ALARM" & i & ","
            strSQL &= "ALARM_H" & i & ","
            strSQL &= "STEL" & i & ","
            strSQL &= "TWA" & i & ","
            strSQL &= "CAL_DATE" & i & ","
            strSQL &= "CAL_BEFORE" & i & ","
            strSQL &= "CAL_AFTER" & i & ","
            strSQL &= "BUMP_DATE" & i & ","
            strSQL &= "BUMP_RESULT" & i & ","
            strSQL &= "BUMP_CONCENTRATION" & i & ","
            strSQL &= "AUTO_CAL" & i & ","
            strSQL &= "ZERO_FOLLOWER" & i & ","

            strSQL &= "SDM_CAL_SNO" & i & ","
            strSQL &= "SDM_BUMP_SNO" & i & ","
            strSQL &= "MAINTE_DATE" & i & ","
            strSQL &= "SENSOR_DATE" & i & ","
            strSQL &= "CAL_GROUP" & i & ","
            ' The comma is left off after the last slot's CHANNEL_MAP so the column list closes
            ' cleanly. The value loop below does the same.
            strSQL &= "CHANNEL_MAP" & i & IIf(i < SensorCmdCount, ",", "")
        Next i
        strSQL &= ") VALUES ("
        strSQL &= " " & newID & ", "
        For i = 1 To SensorCmdCount
            ' Column suffixes count from 1, while the device arrays count from 0, hence i - 1.
            ' Every slot writes a full set of values, so the column and value counts always match.
            If AllGasData.Read.GasName(i - 1) <> GasName.Empty Then
                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(SensorType.Read.Type(i - 1)) & ","  ' Sensor Type
                strSQL &= logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                strSQL &= logOleDB.Val2SqlStr(FirstAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(SecondAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(ThirdAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(STELAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(TWAAlarm.Read.SensorValue(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","

                ' BUMP_DATE, BUMP_RESULT and BUMP_CONCENTRATION take LastBump's CalDate, Before
                ' and After.
                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(SDMSno(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(SDMSnoBump(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(MainteDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(PartsDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(CalGroup(i - 1)) & ","
                ' An occupied slot stores its 1-based slot number as CHANNEL_MAP.
                strSQL &= logOleDB.Val2SqlStr(i) & IIf(i < SensorCmdCount, ",", "")
            Else
                ' An empty slot still writes every field, but SENSOR_TYPE is -1 and CHANNEL_MAP is
                ' 0, which marks the slot as unused.
                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(-1) & ","  ' Sensor Type

                strSQL &= logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                strSQL &= logOleDB.Val2SqlStr(FirstAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(SecondAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(ThirdAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(STELAlarm.Read.SensorValue(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(TWAAlarm.Read.SensorValue(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","

                strSQL &= logOleDB.Val2SqlStr(SDMSno(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(SDMSnoBump(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(MainteDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(PartsDate(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(CalGroup(i - 1)) & ","
                strSQL &= logOleDB.Val2SqlStr(0) & IIf(i < SensorCmdCount, ",", "")
            End If
        Next i
        strSQL &= ")"

        logOleDB.ExecuteSql(strSQL)
    End Sub
#End Region

End Class
