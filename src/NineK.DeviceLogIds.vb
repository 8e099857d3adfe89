' Prepares a NineK device on its cradle for reading and records its identity and log header rows
' in the OLE DB data store. Prepare_read sets the cradle LEDs and reads identification values from
' the device. From the last download date it picks 1 or 2 for intTmp, then calls PreInserDeviceLog
' so the device has an ID row before anything else is logged. InsertDeviceLog later writes one
' full record through Insert_ids, Insert_port and Insert_other on a connection the caller passes
' in. getLastDataIds reloads LastOperator and LastComment, which Insert_ids copies into the new
' IDS row.
Imports System.Data.OleDb
Imports DockingE2.BaseCommunication
Imports DockingE2.General
Partial Public Class NineK
    Inherits BaseDevice

#Region "Property"
#End Region

    REM =================================================
    REM Name: Prepare_read
    REM Purpose: Purpose : perform READ module
    REM Create Date : 22 Nov 2006
    REM =================================================
    Friend Overrides Sub Prepare_read()

        Dim strPreMsg As String
        Dim intComRet As Integer
        Dim intNextStatus As Short
        Dim dtLastLoad As Date

        ' Status moves to Load before any device traffic, and the main form's device list is
        ' refreshed afterwards.
        Status = EnumStatus.Load
        mdlCalibrationStation.g_MainForm.RefreshDeviceList()

        mdlCalibrationStation.g_MainForm.RefreshDeviceList()
        If (True = True) Then
            REM Show A03
            intComRet = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
            ' A nonzero return means the step failed, but only a message is formatted and the
            ' sequence goes on, so one failed read or LED write does not stop the ones after it.
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            End If

            REM Show A05
            intComRet = Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            End If

            ' The station and user reads run before getLastLoadDate and PreInserDeviceLog, which
            ' use the Station and User properties.
            intComRet = StationIDRead(True)
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            End If

            intComRet = UserIDRead(True)
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            End If

            intComRet = ManufactureNumberRead()
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            Else
                ' datetimeTmp is stamped only when the manufacture number read succeeds; on
                ' failure it keeps its previous value.
                datetimeTmp = Now
            End If

            If g_Setting.MustReadLogs Then

                'Must Read All Log After some day
                dtLastLoad = getLastLoadDate(SerialNo, Station, User)
                ' Example: with DownLoadInterval 7 and a last load ten days ago, last load plus 7
                ' days lies three days in the past, so the value is 1; a load two days ago gives
                ' 2. When no LOG_HEAD row matches or the lookup fails, getLastLoadDate returns
                ' Date's default (year 1), so the test is true and the value is 1.
                If CDate(dtLastLoad.AddDays(g_Setting.DownLoadInterval)) < Now Then
                    intNextStatus = 1
                Else
                    intNextStatus = 2
                End If
            Else
                intNextStatus = 2
            End If
            ' intTmp carries the chosen value out of this method; it is 2 whenever MustReadLogs is
            ' off.
            intTmp = intNextStatus

            ' PreInserDeviceLog finds or creates the IDS row and sets ID; a failure here is only
            ' written to the debug output.
            intComRet = Me.PreInserDeviceLog(Me)
            If intComRet <> 0 Then Debug.WriteLine("PreInserDeviceLog ret=" & CStr(intComRet))
            intComRet = FlowValueThresholdRead()  'flowValue
            If intComRet <> 0 Then
                strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.Address, "", "")
            End If
            ' The cradle is put back to normal status and its error count cleared whatever the
            ' return codes above were.
            Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
            Cradle.CradleErrorCount = 0

            mdlCalibrationStation.g_MainForm.RefreshDeviceList()
            ' Message068 is filled with the trimmed serial number and the cradle's COM port and
            ' written to the main form's log list.
            strPreMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), _
                                            Trim(SerialNumber.Read), Cradle.CommPort, "")
            mdlCalibrationStation.g_MainForm.WriteLogList(1, strPreMsg)
        End If

    End Sub

    ''' <summary>
    ''' Returns the newest LAST value in LOG_HEAD for this serial number, station and user. MAX over
    ''' no rows yields NULL, which becomes Nothing, so the caller gets Date's default value. After
    ''' an exception, which is logged and reported with Message000, the function also ends with that
    ''' default.
    ''' </summary>
    Private Function getLastLoadDate(ByVal SerialNo As String, ByVal StationID As String, ByVal UserID As String) As Date
        Dim oleCon As OleDbCon = Nothing

        Dim dRet As Date = Nothing
        Dim strInfoMsgErr As String
        Try
            ' Opens a short-lived connection with the same arguments PreInserDeviceLog uses; the
            ' Finally block disconnects it on every path.
            oleCon = New OleDbCon(g_Setting.DataLocation, CStr("l:y:egt2@"), 1000, 10)
            Dim strSQL As String

            strSQL = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            strSQL &= " FROM LOG_HEAD"
            strSQL &= " WHERE SERIALNO = " & oleCon.Val2SqlStr(SerialNo)
            strSQL &= " AND STATIONID = " & oleCon.Val2SqlStr(StationID)
            strSQL &= " AND USERID = " & oleCon.Val2SqlStr(UserID)

            Dim objRet As Object
            objRet = oleCon.SelectSqlScalar(strSQL)
            If objRet Is DBNull.Value Then
                dRet = Nothing
            Else
                dRet = CDate(objRet)
            End If

            Return dRet
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            strInfoMsgErr = g_ClsAppMessage.GetMessage("Message000")
            mdlCalibrationStation.g_MainForm.WriteLogList(1, strInfoMsgErr)
        Finally
            If oleCon IsNot Nothing Then
                oleCon.Disconnect()
                oleCon = Nothing
            End If
        End Try

    End Function

    REM =================================================
    REM Name: PreInserDeviceLog
    REM Create Date : 22 Nov 2006
    REM =================================================
    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer

        ' Finds the IDS row for this serial number and model, or creates one, and stores its ID in
        ' dev.ID. Returns 0 on success or when the thread is aborted, and -10 after any other
        ' exception, which is logged and reported with Message000.
        Dim oleDR As OleDbDataReader
        Dim oleCon As OleDbCon = Nothing
        Dim strInfoMsgErr As String
        Dim newID As Integer

        Try
            oleCon = New OleDbCon(g_Setting.DataLocation, CStr("l:y:egt2@"), 1000, 10)
            ' The transaction covers the lookup and both inserts, so a new IDS row and its GX6100
            ' row are committed together.
            oleCon.BeginTrans()
            Try
                ' The lock is on a string literal, and literals are interned, so every SyncLock on
                ' that same literal in the process is serialized with this one. This keeps two
                ' threads from both missing the row and allocating two IDs for one device.
                SyncLock ("l:y:egt2@")
                    REM Sync start 
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & SerialNo)
                    Dim strSQL As String
                    strSQL = "SELECT ID AS NEW_ONE"
                    strSQL &= " FROM IDS "
                    strSQL &= " WHERE SERIALNO = " & oleCon.Val2SqlStr(SerialNo)
                    strSQL &= "  AND MODEL = " & oleCon.Val2SqlStr(Model)
                    oleDR = oleCon.SelectSql(strSQL)
                    If oleDR.Read = False Then
                        ' A new ID comes from the shared counter g_deviceID, advanced inside the
                        ' lock: with the counter at 57 this device gets 57 and the counter becomes
                        ' 58.
                        newID = g_deviceID
                        g_deviceID += 1

                        strSQL = "INSERT INTO IDS"
                        strSQL &= " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)"
                        strSQL &= " VALUES ("
                        strSQL &= " " & newID & ""
                        strSQL &= " ,-1 " 'Type=-1 as something not finish yet 
                        strSQL &= " ," & oleCon.Val2SqlStr(dev.Model)
                        strSQL &= " ," & oleCon.Val2SqlStr(dev.SerialNo)
                        strSQL &= " ," & oleCon.Val2SqlStr(dev.Station)
                        strSQL &= " ," & oleCon.Val2SqlStr(dev.User)
                        ' DATE_TIME and LOAD_DATE both get the current time.
                        strSQL &= " ," & oleCon.Val2SqlStr(Now)
                        strSQL &= " ," & oleCon.Val2SqlStr(Now)
                        strSQL &= ")"
                        oleCon.ExecuteSql(strSQL)
                        ' Each new ID also gets a GX6100 row holding only the ID.
                        strSQL = "INSERT INTO GX6100 (ID) VALUES (" & newID & ")"
                        oleCon.ExecuteSql(strSQL)
                    Else
                        ' An existing row's ID is reused, so repeated reads of the same device
                        ' keep one ID.
                        newID = oleDR.GetValue(0)
                    End If
                    oleDR.Close()
                    oleCon.CommitTrans()
                    dev.ID = newID
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & SerialNo)
                End SyncLock
            Finally
                ' The connection is disconnected even when the body throws; the exception then
                ' reaches the outer Catch blocks.
                If oleCon IsNot Nothing Then
                    oleCon.Disconnect()
                    oleCon = Nothing
                End If
            End Try
        Catch exThread As System.Threading.ThreadAbortException
            'The thread was aborted because the application was closed by the user.
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            strInfoMsgErr = g_ClsAppMessage.GetMessage("Message000")
            mdlCalibrationStation.g_MainForm.WriteLogList(1, strInfoMsgErr)
            Return -10
        End Try

    End Function

    REM =================================================
    REM Name: InsertDeviceLog
    REM Create Date : 22 Nov 2006
    REM =================================================
    Friend Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date) As Integer

        ' Writes one log record on the caller's connection: the IDS row, then the PORT row, then
        ' Insert_other, all under newID. Returns 0, or -1 after logging the first exception. In
        ' that case m_ID keeps its old value, and rows already inserted by earlier steps are not
        ' removed here.
        Try
            InsertDeviceLog = 0 'OK

            Insert_ids(typ, newID, logOleDB, GetTime)
            Insert_port(newID, logOleDB)
            Insert_other(newID, logOleDB)

            m_ID = newID
        Catch ex As Exception
            InsertDeviceLog = -1
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
        End Try
    End Function

    REM =================================================
    REM Name: getLastDataIds
    REM =================================================
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbCon)
        ' Copies NOTE and OPERATOR from the IDS row with the latest LOAD_DATE for this serial
        ' number and model into LastComment and LastOperator, turning NULL into an empty string.
        ' With no row, both keep their current values. Insert_ids writes these two properties, so
        ' calling this first carries the previous note and operator into the next record.
        Dim oleDR As OleDbDataReader
        Dim strSQL As String
        strSQL = "SELECT ID, NOTE, OPERATOR"
        strSQL &= " FROM IDS "
        strSQL &= " WHERE SERIALNO = " & logOleDB.Val2SqlStr(SerialNo)
        strSQL &= "  AND MODEL = " & logOleDB.Val2SqlStr(Model)
        strSQL &= " ORDER BY LOAD_DATE DESC "
        oleDR = logOleDB.SelectSql(strSQL)
        ' Only the first row, the newest by LOAD_DATE, is read.
        If oleDR.Read Then
            If oleDR.GetValue(1) IsNot System.DBNull.Value Then
                LastComment = CStr(oleDR.GetValue(1))
            Else
                LastComment = ""
            End If
            If oleDR.GetValue(2) IsNot System.DBNull.Value Then
                LastOperator = CStr(oleDR.GetValue(2))
            Else
                LastOperator = ""
            End If
        End If
        oleDR.Close()
    End Sub

    REM =================================================
    REM Name: Insert_ids
    REM Create Date : 22 Nov 2006
    REM Update Date : 12 OCT 2007
    REM =================================================
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As Date)
        ' Inserts the IDS header for one record: twenty columns filled in order. They take the
        ' device identity, the device clock as DATE_TIME and the caller's GetTime as LOAD_DATE.
        ' Then come the carried-over operator and note, the device and cradle ROM and checksum
        ' values, and two NULLs for the gas-table columns.
        Dim strSQL As String
        Dim strCRADLE_ROMNO As String


        strSQL = "INSERT INTO IDS ("
        strSQL &= "ID, "
        strSQL &= "TYPE, "
        strSQL &= "MODEL, "
        strSQL &= "SERIALNO, "
        strSQL &= "STATIONID, "
        strSQL &= "USERID, "
        strSQL &= "DATE_TIME, "
        strSQL &= "LOAD_DATE, "
        strSQL &= "OPERATOR, "
        strSQL &= "[NOTE], "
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
        ' newID and typ are concatenated as plain numbers; the other values go through Val2SqlStr.
        strSQL &= " " & newID & ""
        strSQL &= " , " & typ
        strSQL &= " ," & logOleDB.Val2SqlStr(Model)
        strSQL &= " ," & logOleDB.Val2SqlStr(SerialNo)
        strSQL &= " ," & logOleDB.Val2SqlStr(Station)
        strSQL &= " ," & logOleDB.Val2SqlStr(User)
        strSQL &= " ," & logOleDB.Val2SqlStr(DateTime.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(GetTime)
        strSQL &= " ," & logOleDB.Val2SqlStr(LastOperator)
        strSQL &= " ," & logOleDB.Val2SqlStr(LastComment)
        strSQL &= " ," & logOleDB.Val2SqlStr(IntervalTrendCycle.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(RomNumber.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(SUMValue.Read)

        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.RomNumber.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.SUMValue.Read)
        strSQL &= " ," & logOleDB.Val2SqlStr(Cradle.SerialNumber.Read)

        ' Joins m_VQ.R's PNO, SUM and VER with tab characters. Counted by position, this value
        ' fills SUB_ROMNO, the seventeenth column, while CRADLE_ROMNO gets Cradle.RomNumber.
        strCRADLE_ROMNO = m_VQ.R.PNO + Chr(&H9) + m_VQ.R.SUM + Chr(&H9) + m_VQ.R.VER

        strSQL &= " ," & logOleDB.Val2SqlStr(strCRADLE_ROMNO)
        strSQL &= " ," & logOleDB.Val2SqlStr(BLERomNumber.Read)

        ' GAS_TABLE_VER and GAS_TABLE_SUM are inserted as NULL.
        strSQL &= " ,NULL ,NULL)"
        logOleDB.ExecuteSql(strSQL)
    End Sub


    REM =================================================
    REM Name: Insert_port
    REM Create Date : 22 Nov 2006
    REM Update Date : 01 Oct 2007
    REM =================================================
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        ' Builds one PORT row: ID followed by 23 columns per sensor, each name suffixed with the
        ' sensor number. With SensorCmd7Count = 2 there are 1 + 46 = 47 columns, GASNAME1 through
        ' CHANNEL_MAP2. The second loop appends values in the same order, so the two lists must be
        ' changed together.
        Dim strSQL As String
        Dim i As Integer
        strSQL = "INSERT INTO PORT("
        strSQL = strSQL & "ID, "
        For i = 1 To SensorCmd7Count
            strSQL = strSQL & "GASNAME" & i & ","
            strSQL = strSQL & "SENSOR_TYPE" & i & ","
            strSQL = strSQL & "POINT" & i & ","
            strSQL = strSQL & "ZERO_SUPPRESS" & i & ","
            strSQL = strSQL & "FULL_SCALE" & i & ","
            strSQL = strSQL & "DIGIT" & i & ","
            strSQL = strSQL & "UNIT" & i & ","
            strSQL = strSQL & "WARNING" & i & ","
            strSQL = strSQL & "ALARM" & i & ","
            strSQL = strSQL & "ALARM_H" & i & ","
            strSQL = strSQL & "STEL" & i & ","
            strSQL = strSQL & "TWA" & i & ","
            strSQL = strSQL & "CAL_DATE" & i & ","
            strSQL = strSQL & "CAL_BEFORE" & i & ","
            strSQL = strSQL & "CAL_AFTER" & i & ","
            strSQL = strSQL & "BUMP_DATE" & i & ","
            strSQL = strSQL & "BUMP_RESULT" & i & ","
            strSQL = strSQL & "BUMP_CONCENTRATION" & i & ","
            strSQL = strSQL & "AUTO_CAL" & i & ","
            strSQL = strSQL & "ZERO_FOLLOWER" & i & ","
            strSQL = strSQL & "MAINTE_DATE" & i & ","
            strSQL = strSQL & "CAL_GROUP" & i & ","
            ' The comma is left off after the last sensor's CHANNEL_MAP so the list ends directly
            ' before the closing parenthesis.
            strSQL = strSQL & "CHANNEL_MAP" & i & IIf(i < SensorCmd7Count, ",", "")
        Next
        strSQL = strSQL & ") VALUES ("
        strSQL = strSQL & " " & newID & ", "

        ' Device arrays are zero-based, so sensor i reads element i - 1.
        For i = 1 To SensorCmd7Count
            ' A gas name of "---" marks a sensor slot that stores -1 as SENSOR_TYPE and 0 as
            ' CHANNEL_MAP. Otherwise SENSOR_TYPE comes from the device and CHANNEL_MAP is the
            ' 1-based sensor number. All other values are written the same way in both branches.
            If AllGasData.Read.GasName(i - 1) <> "---" Then
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(SensorType.Read.Type(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                ' Warning, alarm, high alarm, STEL and TWA come from Me(i - 1).R, this class's
                ' default indexed member for that sensor.
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Warning) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Alarm) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.AlarmH) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Stel) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Twa) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","
                ' LastBump's CalDate, Before and After fill BUMP_DATE, BUMP_RESULT and
                ' BUMP_CONCENTRATION, in that order.
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(CalGroup(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(i) & IIf(i < SensorCmd7Count, ",", "")
            Else
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.GasName(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(-1) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Point.Read.Point(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroSuppress.Data(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AllGasData.Read.Digit(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(i - 1))) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Warning) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Alarm) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.AlarmH) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Stel) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(Me(i - 1).R.Twa) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastCalibration.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.CalDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.Before(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(LastBump.Read.After(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(MainteDate(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(CalGroup(i - 1)) & ","
                strSQL = strSQL & logOleDB.Val2SqlStr(0) & IIf(i < SensorCmd7Count, ",", "")
            End If
        Next
        strSQL = strSQL & ")"
        ' Executes on the connection passed in from InsertDeviceLog, like Insert_ids.
        logOleDB.ExecuteSql(strSQL)
    End Sub

End Class
