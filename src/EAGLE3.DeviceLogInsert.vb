' Reads an EAGLE3 gas detector in its cradle, reserves a database ID for it, and writes the
' downloaded settings, calibration and bump results into the log database. Prepare_read runs
' first: it blinks the cradle LEDs and reads the device identity. It then decides whether a log
' download is due and calls PreInserDeviceLog, which finds or creates the device's row in IDS and
' stores its ID in dev.ID. InsertDeviceLog later runs on a connection and transaction owned by the
' caller, writing one IDS row and one PORT row under the new ID. getLastDataIds can be called
' beforehand so that the previous operator and note carry over into that IDS row.
#Region "Imports"

Option Explicit On 

Imports DockingE2.General
Imports DockingE2.BaseCommunication
Imports System.Threading
Imports System.Data.OleDb

#End Region

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "Declares_EAGLE3"

#End Region

#Region "DOWNLOAD DATA FROM DEVICE"

    ''' <summary>
    ''' Runs the pre-download sequence in a fixed order: LEDs, identity reads, download-due check,
    ''' ID reservation, flow threshold read, then cradle reset. A non-zero return from any step only
    ''' fills an error text; the sequence is not aborted, so later steps still run after a failed
    ''' read.
    ''' </summary>
    Friend Overrides Sub Prepare_read()

        Dim DevErrTxt As String
        Dim Ret As Integer
        Dim LastLoadDate As Date

        '-----LED ON-----
        Status = EnumStatus.Load
        g_MainForm.RefreshDeviceList()
        g_MainForm.RefreshDeviceList()

        ' Both the CAL and BUMP LEDs blink orange while the device is being read; the status reset
        ' near the end of this method covers the LED-off step.
        Ret = Me.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        End If
        Ret = Me.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        End If

        '-----BASICS-----
        Ret = StationIDRead(True)
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        End If
        Ret = UserIDRead(True)
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        End If
        ' datetimeTmp is stamped only when the manufacture number was read successfully; after a
        ' failed read it keeps its earlier value.
        Ret = ManufactureNumberRead()
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        Else
            datetimeTmp = Now
        End If

        '-----CHECK 'LAST LOAD DATE'-----
        If g_Setting.MustReadLogs Then
            LastLoadDate = Me.getLastLoadDate(Me.SerialNo, Me.Station, Me.User)
            ' intTmp = 1 means a download is due. Example: DownLoadInterval 7 and a last load 10
            ' days ago gives last load + 7 days, which is still 3 days before now, so the result
            ' is 1. With no history, getLastLoadDate returns the default Date, so the result is
            ' also 1.
            If LastLoadDate.AddDays(g_Setting.DownLoadInterval) < Now Then
                intTmp = 1
            Else
                intTmp = 2
            End If
        Else
            ' When the settings do not require log reads, intTmp is 2 regardless of the last load
            ' date.
            intTmp = 2
        End If

        '-----PREPARE DATABASE FOR INSERTION OF MEASUREMENT DATA-----
        Ret = PreInserDeviceLog(Me)
        ' A failure here is only written to debug output; dev.ID then keeps whatever value it had
        ' before.
        If Ret <> 0 Then
            Debug.WriteLine("PreInserDeviceLog ret=" & Ret)
        End If

        Ret = FlowValueThresholdRead()
        If Ret <> 0 Then
            DevErrTxt = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Me.Cradle.Address), "", "")
        End If

        '-----LED OFF-----
        Me.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
        ' Resetting the error count together with the normal status ends the load state that was
        ' set at the start of this method.
        Me.Cradle.CradleErrorCount = 0
        g_MainForm.RefreshDeviceList()

        ' Writes a log entry built from message 068, filled with the trimmed serial number and the
        ' cradle's comm port.
        g_MainForm.WriteLogList(1, g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), Trim(Me.SerialNumber.Read), Me.Cradle.CommPort, ""))

    End Sub

    ''' <summary>
    ''' Returns the newest LAST value in LOG_HEAD for this serial, station and user combination.
    ''' When no row matches, MAX yields DBNull and the result is Nothing, which is Date.MinValue. If
    ''' an exception occurs, it is logged and the function falls through to return the default Date,
    ''' so callers see the same value as for "never loaded".
    ''' </summary>
    Private Function getLastLoadDate(ByVal SerialNo As String, ByVal StationID As String, ByVal UserID As String) As Date
        Dim OleDB As OleDbCon = Nothing
        Dim LastLoad As Date = Nothing
        Dim Msg As String
        Dim Query As String
        Dim Result As Object

        Try
            OleDB = New OleDbCon(g_Setting.DataLocation, "<DATABASE_PASSWORD>", 1000, 10)

            ' LAST is bracketed because it is also an SQL keyword. MAX over zero rows still
            ' returns one row holding NULL, which is why the DBNull check below is sufficient.
            Query = "SELECT MAX([LAST]) AS LAST_LOAD_DATE"
            Query = Query & " FROM LOG_HEAD"
            Query = Query & " WHERE SERIALNO = " & OleDB.Val2SqlStr(SerialNo)
            Query = Query & " AND STATIONID = " & OleDB.Val2SqlStr(StationID)
            Query = Query & " AND USERID = " & OleDB.Val2SqlStr(UserID)
            Result = OleDB.SelectSqlScalar(Query)

            If Result Is DBNull.Value Then
                LastLoad = Nothing
            Else
                LastLoad = CDate(Result)
            End If
            Return LastLoad
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")

            g_MainForm.WriteLogList(1, Msg)
        Finally
            ' The connection is disconnected on every path, including the exception path, because
            ' the Finally block runs after both the Return and the Catch.
            If OleDB IsNot Nothing Then
                OleDB.Disconnect()
                OleDB = Nothing
            End If
        End Try
    End Function

#End Region

#Region "Prepare PRE_LOGOUT TABELLEN FOR INSERTION OF MEASUREMENT DATA"

    ''' <summary>
    ''' Looks up the device's ID in IDS by serial number and model. If none exists, it takes the
    ''' next value of g_deviceID and inserts placeholder rows in IDS and EAGLE3. It returns 0 on
    ''' success, including when a ThreadAbortException is swallowed, and -10 on any other exception.
    ''' </summary>
    Private Function PreInserDeviceLog(ByVal dev As BaseDevice) As Integer
        'The ID is acquired in this function and can be accessed via dev.ID
        Dim DS As OleDbDataReader
        Dim OleDB As OleDbCon = Nothing
        Dim Msg As String
        Dim Query As String

        Try
            OleDB = New OleDbCon(g_Setting.DataLocation, "<DATABASE_PASSWORD>", 1000, 10)

            ' The lookup and the possible inserts run in one transaction, so the IDS and EAGLE3
            ' placeholder rows are committed together or not at all.
            OleDB.BeginTrans()

            Try
                Dim tmpNewId As Integer
                ' A string literal is interned, so every lock on this literal shares one object.
                ' Concurrent calls therefore cannot both read the same g_deviceID value before it
                ' is incremented.
                SyncLock "<DATABASE_PASSWORD>"
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start PreInserDeviceLog " & SerialNo)
                    Query = "SELECT ID AS NEW_ONE"
                    Query = Query & " FROM IDS "
                    Query = Query & " WHERE SERIALNO = " & OleDB.Val2SqlStr(Me.SerialNo)
                    Query = Query & "  AND MODEL = " & OleDB.Val2SqlStr(Me.Model)
                    DS = OleDB.SelectSql(Query)

                    ' No row means this serial and model pair has never been seen, so a new ID is
                    ' reserved.
                    If Not DS.Read Then
                        ' g_deviceID is read and then advanced. Example: if it is 57, this device
                        ' gets ID 57 and the next new device gets 58.
                        tmpNewId = g_deviceID
                        g_deviceID = g_deviceID + 1

                        Query = "INSERT INTO IDS"
                        Query = Query & " (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE)"
                        Query = Query & " VALUES ("
                        Query = Query & " " & tmpNewId & ""
                        Query = Query & " ,-1 " 'Als Type bei der Voransage wird die eigene device.typ noch nicht verwendet. Wert also einfach auf einen ungültigen Typ setzen, welcher sicher nicht auftaucht
                        Query = Query & " ," & OleDB.Val2SqlStr(dev.Model)
                        Query = Query & " ," & OleDB.Val2SqlStr(dev.SerialNo)
                        Query = Query & " ," & OleDB.Val2SqlStr(dev.Station)
                        Query = Query & " ," & OleDB.Val2SqlStr(dev.User)
                        Query = Query & " ," & OleDB.Val2SqlStr(Now)
                        Query = Query & " ," & OleDB.Val2SqlStr(Now)
                        Query = Query & ")"
                        OleDB.ExecuteSql(Query)

                        ' The EAGLE3 row holds only the ID at this point; it reserves the key for
                        ' the device-specific data written later.
                        Query = "INSERT INTO EAGLE3 (ID) VALUES (" & tmpNewId & ")"
                        OleDB.ExecuteSql(Query)
                    Else
                        ' An existing device reuses its first ID; nothing is inserted, but the
                        ' transaction is still committed below.
                        tmpNewId = DS.GetValue(0)
                    End If
                    DS.Close()
                    ' The reader is closed before the commit, and dev.ID is assigned only after
                    ' the commit succeeds.
                    OleDB.CommitTrans()
                    dev.ID = tmpNewId
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end PreInserDeviceLog " & SerialNo)
                End SyncLock
            Finally
                If OleDB IsNot Nothing Then
                    OleDB.Disconnect()
                    OleDB = Nothing
                End If
            End Try
        Catch ex As ThreadAbortException
            'Sollte nicht vorkommen. Thread Abortexception Nicht anzeigen beim User
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")

            g_MainForm.WriteLogList(1, Msg)
            Return -10
        End Try
    End Function


#End Region


#Region "INSERT DATA IN DATABASE"

    ''' <summary>
    ''' Writes the IDS row first, then the PORT row, then the remaining tables, all on the caller's
    ''' connection, which this method does not close. It returns 0 on success and -1 if any step
    ''' throws. m_ID is set only after all three steps succeed.
    ''' </summary>
    Friend Overrides Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As DateTime) As Integer

        Try
            Insert_ids(typ, newID, logOleDB, GetTime)
            Insert_port(newID, logOleDB)
            Insert_other(newID, logOleDB)
            m_ID = newID

        Catch ex As Exception
            InsertDeviceLog = -1

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function


    '''' <summary>
    '''' Liest die zuletzt geladenen IDS Daten aus der Datenbank
    '''' </summary>
    Friend Sub getLastDataIds(ByVal logOleDB As OleDbCon)
        ' Copies NOTE and OPERATOR from the most recent IDS row for this serial and model into
        ' LastComment and LastOperator, mapping NULL to an empty string. If no row exists, both
        ' fields keep their current values. Insert_ids writes these fields into OPERATOR and NOTE,
        ' so calling this first carries the previous load's values forward.
        Dim DS As OleDbDataReader
        Dim Query As String

        Query = "SELECT ID, NOTE, OPERATOR"
        Query = Query & " FROM IDS "
        Query = Query & " WHERE SERIALNO = " & logOleDB.Val2SqlStr(Me.SerialNo)
        Query = Query & "  AND MODEL = " & logOleDB.Val2SqlStr(Me.Model)
        ' Sorting by LOAD_DATE descending makes the first row read the latest load; any further
        ' rows are ignored.
        Query = Query & " ORDER BY LOAD_DATE DESC "
        DS = logOleDB.SelectSql(Query)

        If DS.Read Then
            If DS.GetValue(1) IsNot DBNull.Value Then
                LastComment = DS.GetValue(1)
            Else
                LastComment = ""
            End If
            If DS.GetValue(2) IsNot DBNull.Value Then
                LastOperator = DS.GetValue(2)
            Else
                LastOperator = ""
            End If
        End If
        DS.Close()
    End Sub

    ''' <summary>
    ''' Builds a single INSERT with 20 columns and 20 values in matching order. The last two
    ''' columns, GAS_TABLE_VER and GAS_TABLE_SUM, are always written as NULL.
    ''' </summary>
    Private Sub Insert_ids(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As OleDbCon, ByVal GetTime As DateTime)
        Dim Query As String
        Dim tmp As String
        Query = "INSERT INTO IDS ("
        Query = Query & "ID, "
        Query = Query & "TYPE, "
        Query = Query & "MODEL, "
        Query = Query & "SERIALNO, "
        Query = Query & "STATIONID, "
        Query = Query & "USERID, "
        Query = Query & "DATE_TIME, "
        Query = Query & "LOAD_DATE, "
        Query = Query & "OPERATOR, "
        Query = Query & "[NOTE], "
        Query = Query & "TREND_CYCLE, "
        Query = Query & "ROMNO, "
        Query = Query & "[SUM],"
        Query = Query & "CRADLE_ROMNO, "
        Query = Query & "CRADLE_SUM, "
        Query = Query & "CRADLE_SERIALNO,"
        Query = Query & "SUB_ROMNO,"
        Query = Query & "BLE_ROMNO,"
        Query = Query & "GAS_TABLE_VER,"
        Query = Query & "GAS_TABLE_SUM"
        Query = Query & ") VALUES ("
        Query = Query & " " & newID & ""
        Query = Query & " , " & typ & ""
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.Model)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.SerialNo)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.Station)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.User)
        ' DATE_TIME comes from the device clock, while LOAD_DATE below is the caller's GetTime, so
        ' the two times can differ.
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.DateTime.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(GetTime) 'ws LOADDATE
        Query = Query & " ," & logOleDB.Val2SqlStr(LastOperator)
        Query = Query & " ," & logOleDB.Val2SqlStr(LastComment)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.IntervalTrendCycle.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.RomNumber.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.SUMValue.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.Cradle.RomNumber.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.Cradle.SUMValue.Read)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.Cradle.SerialNumber.Read)
        ' SUB_ROMNO stores three values from m_VQ.R in one column, tab-separated: PNO, then SUM,
        ' then VER.
        tmp = m_VQ.R.PNO & vbTab & m_VQ.R.SUM & vbTab & m_VQ.R.VER
        Query = Query & " ," & logOleDB.Val2SqlStr(tmp)
        Query = Query & " ," & logOleDB.Val2SqlStr(Me.BLERomNumber.Read)
        Query = Query & " ,NULL ,NULL)"
        logOleDB.ExecuteSql(Query)
    End Sub


    ''' <summary>
    ''' Writes one PORT row whose columns repeat a group of 22 per sensor slot, numbered 1 to
    ''' SensorCmd7Count. Column suffixes are 1-based, while every data array is indexed with I - 1.
    ''' </summary>
    Private Sub Insert_port(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        Dim Query As String
        Dim I As Integer

        Query = "INSERT INTO PORT("
        Query = Query & "ID, "

        ' With SensorCmd7Count = 2, the column list runs from GASNAME1 through CHANNEL_MAP1, then
        ' GASNAME2 through CHANNEL_MAP2. The comma is dropped after the final CHANNEL_MAP only.
        For I = 1 To SensorCmd7Count
            Query = Query & "GASNAME" & I & ","
            Query = Query & "SENSOR_TYPE" & I & ","
            Query = Query & "POINT" & I & ","
            Query = Query & "ZERO_SUPPRESS" & I & ","
            Query = Query & "FULL_SCALE" & I & ","
            Query = Query & "DIGIT" & I & ","
            Query = Query & "UNIT" & I & ","
            Query = Query & "WARNING" & I & ","
            Query = Query & "ALARM" & I & ","
            Query = Query & "ALARM_H" & I & ","
            Query = Query & "STEL" & I & ","
            Query = Query & "TWA" & I & ","

            Query = Query & "CAL_DATE" & I & ","
            Query = Query & "CAL_BEFORE" & I & ","
            Query = Query & "CAL_AFTER" & I & ","
            Query = Query & "BUMP_DATE" & I & ","
            Query = Query & "BUMP_RESULT" & I & ","
            Query = Query & "BUMP_CONCENTRATION" & I & ","

            Query = Query & "AUTO_CAL" & I & ","
            Query = Query & "ZERO_FOLLOWER" & I & ","
            Query = Query & "CAL_GROUP" & I & ","
            Query = Query & "CHANNEL_MAP" & I & IIf(I < SensorCmd7Count, ",", "")
        Next I
        Query = Query & ") VALUES ("
        Query = Query & " " & newID & ", "
        ' The value loop must emit exactly the same 22 values per slot, in the same order as the
        ' column loop, or the INSERT will not line up.
        For I = 1 To SensorCmd7Count
            ' A gas name of "---" marks an unused slot. It still receives a full set of values,
            ' but its sensor type becomes -1 and its channel map becomes 0.
            If AllGasData.Read.GasName(I - 1) <> "---" Then
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.GasName(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(SensorType.Read.Type(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(Point.Read.Point(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(ZeroSuppress.Data(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.Digit(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(I - 1))) & ","

                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Warning) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Alarm) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.AlarmH) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Stel) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Twa) & ","

                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.Before(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.After(I - 1)) & ","
                ' BUMP_DATE, BUMP_RESULT and BUMP_CONCENTRATION are filled from the CalDate,
                ' Before and After arrays of LastBump, matching the column order above.
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.CalDate(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.Before(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.After(I - 1)) & ","

                Query = Query & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(CalGroup(I - 1)) & ","
                ' CHANNEL_MAP for a used slot is its 1-based slot number; for example, the third
                ' slot stores 3.
                Query = Query & logOleDB.Val2SqlStr(I) & IIf(I < SensorCmd7Count, ",", "")
            Else
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.GasName(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(-1) & ","
                Query = Query & logOleDB.Val2SqlStr(Point.Read.Point(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(ZeroSuppress.Data(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.FullScale(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(AllGasData.Read.Digit(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(g_ClsOther.StrUnitCode(AllGasData.Read.Unit(I - 1))) & ","

                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Warning) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Alarm) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.AlarmH) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Stel) & ","
                Query = Query & logOleDB.Val2SqlStr(cmdA7(I - 1).R.Twa) & ","

                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.CalDate(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.Before(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastCalibration.Read.After(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.CalDate(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.Before(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(LastBump.Read.After(I - 1)) & ","

                Query = Query & logOleDB.Val2SqlStr(AutoCALDensity.Read.SensorValue(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(CalGroup(I - 1)) & ","
                Query = Query & logOleDB.Val2SqlStr(0) & IIf(I < SensorCmd7Count, ",", "")
            End If

        Next I
        Query = Query & ")"
        logOleDB.ExecuteSql(Query)
    End Sub

#End Region

End Class
