' Runs the automatic bump or calibration pass over every docked device, and holds small form
' helpers plus two database lookups of a device's oldest per-channel service date.
' AutoProcessCheck goes through a fixed order of steps. It sends each waiting cradle its sensor
' mask, drops cradles whose cover check fails, waits for the rest to finish preparing, sets
' solenoids and gas, and then starts the bump or calibration run. m_EnableAutoProcess works as a
' re-entry guard: it is cleared for the length of a run and restored in a Finally. g_InAutoProcess
' is set during the run. The per-cradle booleanTmp flag marks which cradles the wait still counts.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports DockingE2.General

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' IsBump wins over IsCalibration; with neither set, every device left in either standby state
    ''' is returned to Standby. When m_EnableAutoProcess is already False the body is skipped, but
    ''' the outer Finally still clears g_InAutoProcess.
    ''' </summary>
    Friend Sub AutoProcessCheck(ByVal IsBump As Boolean, ByVal IsCalibration As Boolean)
        Dim Str As String = Nothing
        Try
            If m_EnableAutoProcess = True Then
                Try
                    ' Cleared first so a second call made while this run is in progress falls
                    ' through; the inner Finally restores it whether the run ends normally or by
                    ' exception.
                    m_EnableAutoProcess = False

                    g_InAutoProcess = True
                    ' Both values start each run at -1.
                    g_SHisDryGasZero = -1
                    g_SHisDryGasSpan = -1
                    If IsBump = True Then
                        ' 1 selects bump here and 0 selects calibration below; the value is what
                        ' setSolenoidAndGas receives.
                        g_AutoProcessType = 1
                        ' The 12-byte mask, indexes 0 to 11, is reused for each cradle, and both
                        ' inner loops rewrite all 12 entries, so nothing carries over;
                        ' SensorCmdCount must not exceed 12. Example: SensorCmdCount 4 with sensor
                        ' values 5,0,3,0 gives 1,0,1,0 followed by eight zeros.
                        Dim bytCmdIn(11) As Byte
                        Dim intAutoProcNo As Integer = 0
                        For Each X As BaseCradle In g_Cradles
                            ' Polling is turned off and booleanTmp cleared on every cradle, so
                            ' only cradles marked in this pass are counted by the wait below.
                            X.EnablePolling = False
                            X.booleanTmp = False
                            Dim objDevice As BaseDevice = X.Device
                            If objDevice IsNot Nothing Then
                                If objDevice.Status = BaseDevice.EnumStatus.BumpStandby Then
                                    For i As Integer = 0 To objDevice.SensorCmdCount - 1
                                        ' IIf returns Object; Option Strict Off lets the 1 or 0
                                        ' narrow to Byte without a cast.
                                        bytCmdIn(i) = IIf(objDevice.GasCombination.Read.Sensor(i) <> 0, 1, 0)
                                    Next
                                    For i As Integer = objDevice.SensorCmdCount To 11
                                        bytCmdIn(i) = 0
                                    Next
                                    ' Assumes any cradle holding a BumpStandby device is an
                                    ' SDMBASE; any other cradle type raises InvalidCastException,
                                    ' which the inner Catch logs, ending the run.
                                    Dim X0 As SDMBASE = CType(X, SDMBASE)
                                    ' The mask is written before EnablePrepare is raised, and the
                                    ' wait loop treats EnablePrepare falling back to False as this
                                    ' cradle finishing its preparation.
                                    X0.UseItWrite(bytCmdIn)
                                    X0.EnablePrepare = True
                                    X0.booleanTmp = True
                                    intAutoProcNo += 1

                                    '通信をとれる場合、Coverを閉じていないと警告
                                    Dim strTmp As String = "", strPort As String = ""
                                    ' For models matched by is04 or isGW3 the cover lever is read
                                    ' through ADValueRead; character 3 of CoverLever must be "1",
                                    ' so the string needs at least four characters.
                                    If is04(objDevice.Model) Or isGW3(objDevice.Model) Then
                                        Dim objTmp As SDMBASE = CType(objDevice.Cradle, SDMBASE)
                                        objTmp.ADValueRead()
                                        Dim strCover As String = objTmp.CoverLever
                                        If strCover.Substring(3, 1) <> "1" Then
                                            ' strTmp and strPort are declared inside the loop, so
                                            ' each message names the address of this one cradle.
                                            strTmp += strPort & CType(objDevice.Cradle.Address, String)
                                            strPort = ","
                                        End If
                                        If strTmp <> "" Then
                                            ' A cradle with the cover open is dropped from the
                                            ' run: back to Standby, uncounted, unmarked, its bump
                                            ' LED turned off and the address logged.
                                            objDevice.Status = BaseDevice.EnumStatus.Standby
                                            intAutoProcNo -= 1
                                            X0.booleanTmp = False
                                            Str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message672"), strTmp, "", "")
                                            WriteLogList(1, Str)
                                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Str)
                                            X.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.BUMP)
                                        End If
                                    End If

                                End If
                            End If
                        Next
                        ' Runs after the cover checks, so dropped devices, now in Standby, are
                        ' left out of m_selectedDeviceIDAry.
                        For Each X As BaseCradle In g_Cradles
                            Dim objDevice As BaseDevice = X.Device
                            If objDevice IsNot Nothing Then
                                If objDevice.Status = BaseDevice.EnumStatus.BumpStandby Then
                                    m_selectedDeviceIDAry.Add(objDevice.SerialNo)
                                End If
                            End If
                        Next
                        ' Waits with no timeout until every cradle counted above has cleared
                        ' EnablePrepare, or its device has left BumpStandby or been removed. booleanTmp
                        ' is cleared the first time a cradle is seen done, so each cradle lowers the
                        ' count only once. The zero check sits inside the For, so the wait ends on the
                        ' cradle that finishes last.
                        Do
                            For i As Integer = 0 To g_Cradles.Count - 1
                                Dim objDevice As BaseDevice = g_Cradles(i).Device
                                ' A counted cradle is also done once its device is removed or has
                                ' left BumpStandby, so a pulled device cannot hold the wait open.
                                If g_Cradles(i).booleanTmp AndAlso (objDevice Is Nothing OrElse objDevice.Status <> BaseDevice.EnumStatus.BumpStandby) Then
                                    intAutoProcNo -= 1
                                    g_Cradles(i).booleanTmp = False
                                End If
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.BumpStandby AndAlso g_Cradles(i).booleanTmp Then
                                        If g_Cradles(i).EnablePrepare = False Then
                                            intAutoProcNo -= 1
                                            g_Cradles(i).booleanTmp = False

                                            ' PrepareResult picks the log line: a failed
                                            ' preparation logs Message694, while a success logs
                                            ' Message049 with the serial unless applyAll is set.
                                            If g_Cradles(i).PrepareResult = False Then
                                                Str = g_ClsAppMessage.GetMessage("Message694")
                                                WriteLogList(1, Str)
                                                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                                            Else
                                                If g_Cradles(i).applyAll = False Then
                                                    Str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message049"), Trim(objDevice.SerialNo), "", "")
                                                    WriteLogList(1, Str)
                                                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' When the count is zero on entry, the first cradle visited ends
                                ' the wait.
                                If intAutoProcNo = 0 Then
                                    Exit Do
                                End If
                            Next
                        Loop
                        ' When setSolenoidAndGas returns False, any device still waiting is put
                        ' back to Standby with its bump LED off. Whether the bump actually runs is
                        ' then decided by the row count of dtbSolenoidAndGas, not by this return
                        ' value.
                        If setSolenoidAndGas(g_AutoProcessType) = False Then

                            '通信中のものがあれば終了
                            For Each X As BaseCradle In g_Cradles
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.BumpStandby Then
                                        objDevice.Status = BaseDevice.EnumStatus.Standby
                                        X.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.BUMP)
                                    End If
                                End If
                            Next

                            Str = g_ClsAppMessage.GetMessage("Message694")
                            WriteLogList(1, Str)
                            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                        End If
                        ' CloseResult is called on both outcomes of setSolenoidAndGas, before the
                        ' row count is checked.
                        Call CloseResult()
                        If dtbSolenoidAndGas.Rows.Count > 0 Then
                            ' Status and m_PollingThreadCommand are set before ExecuteAutoBump,
                            ' which runs on this same thread and returns before the final pass
                            ' below.
                            Status = EnumStatus.BUMP
                            m_PollingThreadCommand = "ExecuteAutoBump"
                            ExecuteAutoBump()
                        Else    '自動バンプ中断でここに来る
                            ' Devices still waiting are returned to Standby and marked IsSelected,
                            ' so the final pass also flags them as done.
                            For Each X As BaseCradle In g_Cradles
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.BumpStandby Then
                                        objDevice.Status = BaseDevice.EnumStatus.Standby
                                        objDevice.IsSelected = True
                                    End If
                                End If
                            Next
                            RefreshDeviceListStatus()
                            Str = g_ClsAppMessage.GetMessage("Message626")
                            WriteLogList(1, Str)
                        End If
                        ' Every device with IsSelected set at this point, however it got there, is
                        ' unselected and flagged AutoBumpProcDone.
                        For Each X As BaseCradle In g_Cradles
                            Dim objDevice As BaseDevice = X.Device
                            If objDevice IsNot Nothing Then
                                If objDevice.IsSelected Then
                                    objDevice.IsSelected = False
                                    objDevice.AutoBumpProcDone = True
                                End If
                            End If
                        Next
                    Else
                        ' The calibration branch repeats the bump steps, keyed to
                        ' CalibrationStandby, the CAL LED, process type 0, ExecuteAutoCalibration
                        ' and AutoCalProcDone.
                        If IsCalibration = True Then
                            g_AutoProcessType = 0
                            Dim bytCmdIn(11) As Byte
                            Dim intAutoProcNo As Integer = 0
                            For Each X As BaseCradle In g_Cradles
                                X.EnablePolling = False
                                X.booleanTmp = False
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                                        For i As Integer = 0 To objDevice.SensorCmdCount - 1
                                            bytCmdIn(i) = IIf(objDevice.GasCombination.Read.Sensor(i) <> 0, 1, 0)
                                        Next
                                        For i As Integer = objDevice.SensorCmdCount To 11
                                            bytCmdIn(i) = 0
                                        Next
                                        ' The same SDMBASE cast applies here; a cradle of another
                                        ' type raises InvalidCastException, which the inner Catch
                                        ' logs.
                                        Dim X0 As SDMBASE = CType(X, SDMBASE)
                                        X0.UseItWrite(bytCmdIn)
                                        X0.EnablePrepare = True
                                        X0.booleanTmp = True
                                        intAutoProcNo += 1

                                        '通信をとれる場合、Coverを閉じていないと警告
                                        Dim strTmp As String = "", strPort As String = ""
                                        ' The same cover test applies: character 3 of CoverLever
                                        ' must be "1", or the cradle is dropped and its CAL LED
                                        ' turned off.
                                        If is04(objDevice.Model) Or isGW3(objDevice.Model) Then
                                            Dim objTmp As SDMBASE = CType(objDevice.Cradle, SDMBASE)
                                            objTmp.ADValueRead()
                                            Dim strCover As String = objTmp.CoverLever
                                            If strCover.Substring(3, 1) <> "1" Then
                                                strTmp += strPort & CType(objDevice.Cradle.Address, String)
                                                strPort = ","
                                            End If
                                            If strTmp <> "" Then
                                                objDevice.Status = BaseDevice.EnumStatus.Standby
                                                intAutoProcNo -= 1
                                                X0.booleanTmp = False
                                                Str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message672"), strTmp, "", "")
                                                WriteLogList(1, Str)
                                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Str)
                                                X.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.CAL)
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                            ' Only devices still in CalibrationStandby after the cover checks are
                            ' added to m_selectedDeviceIDAry.
                            For Each X As BaseCradle In g_Cradles
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                                        m_selectedDeviceIDAry.Add(objDevice.SerialNo)
                                    End If
                                End If
                            Next
                            ' This is the same counted wait as the bump branch, with no timeout,
                            ' ending when every marked cradle has cleared EnablePrepare or its
                            ' device has left CalibrationStandby.
                            Do
                                For i As Integer = 0 To g_Cradles.Count - 1
                                    Dim objDevice As BaseDevice = g_Cradles(i).Device
                                    If g_Cradles(i).booleanTmp AndAlso (objDevice Is Nothing OrElse objDevice.Status <> BaseDevice.EnumStatus.CalibrationStandby) Then
                                        intAutoProcNo -= 1
                                        g_Cradles(i).booleanTmp = False
                                    End If
                                    If objDevice IsNot Nothing Then
                                        If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby AndAlso g_Cradles(i).booleanTmp Then
                                            If g_Cradles(i).EnablePrepare = False Then
                                                intAutoProcNo -= 1
                                                g_Cradles(i).booleanTmp = False

                                                If g_Cradles(i).PrepareResult = False Then
                                                    Str = g_ClsAppMessage.GetMessage("Message694")
                                                    WriteLogList(1, Str)
                                                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                                                Else
                                                    If g_Cradles(i).applyAll = False Then
                                                        Str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message049"), Trim(objDevice.SerialNo), "", "")
                                                        WriteLogList(1, Str)
                                                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If intAutoProcNo = 0 Then
                                        Exit Do
                                    End If
                                Next
                            Loop
                            ' A False return resets waiting devices to Standby and logs
                            ' Message694; the row count of dtbSolenoidAndGas, checked after
                            ' CloseResult, still decides whether calibration runs.
                            If setSolenoidAndGas(g_AutoProcessType) = False Then
                                '通信中のものがあれば終了
                                For Each X As BaseCradle In g_Cradles
                                    Dim objDevice As BaseDevice = X.Device
                                    If objDevice IsNot Nothing Then
                                        If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                                            objDevice.Status = BaseDevice.EnumStatus.Standby
                                            X.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.CAL)
                                        End If
                                    End If
                                Next
                                Str = g_ClsAppMessage.GetMessage("Message694")
                                WriteLogList(1, Str)
                                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, Str)
                            End If
                            Call CloseResult()
                            If dtbSolenoidAndGas.Rows.Count > 0 Then
                                ' The status and command name are set before
                                ' ExecuteAutoCalibration runs on this thread.
                                Status = EnumStatus.CALIBRATION
                                m_PollingThreadCommand = "ExecuteAutoCalibration"
                                ExecuteAutoCalibration()
                            Else    '自動Cal中断でここに来る
                                ' Devices still waiting are returned to Standby and marked
                                ' IsSelected, so the final pass flags them AutoCalProcDone.
                                For Each X As BaseCradle In g_Cradles
                                    Dim objDevice As BaseDevice = X.Device
                                    If objDevice IsNot Nothing Then
                                        If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                                            objDevice.Status = BaseDevice.EnumStatus.Standby
                                            objDevice.IsSelected = True
                                        End If
                                    End If
                                Next
                                RefreshDeviceListStatus()
                                Str = g_ClsAppMessage.GetMessage("Message626")
                                WriteLogList(1, Str)
                            End If
                            For Each X As BaseCradle In g_Cradles
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.IsSelected Then
                                        objDevice.IsSelected = False
                                        objDevice.AutoCalProcDone = True
                                        ' Unlike the bump branch, this also stores the device
                                        ' status at this moment into intTmp; Option Strict Off
                                        ' allows the enum to go into it.
                                        objDevice.intTmp = objDevice.Status
                                    End If
                                End If
                            Next
                        Else
                            ' With neither flag set, any device waiting for bump or calibration
                            ' goes back to Standby, gets its calibration date checked, and has its
                            ' auto power-off deadline set to now plus WaitingTimeForAutoPowerOff
                            ' seconds. For example, a setting of 300 gives five minutes from now.
                            For Each X As BaseCradle In g_Cradles
                                Dim objDevice As BaseDevice = X.Device
                                If objDevice IsNot Nothing Then
                                    If objDevice.Status = BaseDevice.EnumStatus.BumpStandby Or objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                                        objDevice.Status = BaseDevice.EnumStatus.Standby
                                        CheckCalibrationDate(objDevice, True)
                                        objDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                                    End If
                                End If
                            Next
                            RefreshDeviceListStatus()
                        End If
                    End If
                Catch ex As Exception
                    ' The inner Catch writes the message and stack trace only to the application
                    ' log, with nothing added to the on-screen log list.
                    Str = ex.Message & vbCrLf & ex.StackTrace
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Str)
                Finally
                    m_EnableAutoProcess = True
                End Try
            End If
        Catch ex As UnauthorizedAccessException
            ' The inner Catch takes every Exception, so these handlers see only what escapes it.
            ' One such case is a ThreadAbortException, which the runtime raises again at the end
            ' of each catch block; it is caught below without logging.
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.DEBUG, "Catch UnauthorizedAccessException")
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ' Other escaping exceptions are written to the application log and reported in the log
            ' list as Message620 with "?" filled in.
            Str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message620"), "?", "", "")
            WriteLogList(1, Str)
        Finally
            ' Cleared on every exit path, including when the guard skipped the run.
            g_InAutoProcess = False
        End Try
    End Sub

    Friend Sub CheckDeviceWin(ByVal serialNo As String, ByVal Model As String)
        ' BeginInvoke queues CheckDeviceWin_ on the form's UI thread and returns at once, so
        ' callers on other threads do not wait for it.
        Me.BeginInvoke(New DelegateStr2(AddressOf CheckDeviceWin_), New Object() {serialNo, Model})
    End Sub
    Private Sub CheckDeviceWin_(ByVal serialNo As String, ByVal Model As String)
    End Sub

    ''' <summary>
    ''' The owned windows, without message boxes: under Mono each message box becomes an owned form of
    ''' the main window and stays one after it closes (under Windows a message box is no owned form).
    ''' </summary>
    Public Shadows ReadOnly Property OwnedForms() As Form()
        Get
            ' Forms whose type is declared inside MessageBox are removed. A top-level form type
            ' has no DeclaringType, so the comparison keeps it. Because the property is Shadows,
            ' only calls made through a frmMain reference get this filtered list.
            Return Array.FindAll(MyBase.OwnedForms, Function(f) f.GetType().DeclaringType IsNot GetType(MessageBox))
        End Get
    End Property

    Private Sub EnableMenuCheck()
        ' An empty array has upper bound -1, so menus and commands are re-enabled only when no
        ' owned window other than a message box is open.
        If OwnedForms.GetUpperBound(0) < 0 Then
            EnableMenu(True)
            Call CommandEnable(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the earliest of the latest calibration dates across the channels in use, from the
    ''' device's most recent load. If no channel has a date, it returns the fixed fallback date
    ''' written in the code.
    ''' </summary>
    Private Function LeastCalDate(ByVal serialno As String) As Date
        Dim clsOleDbCon As OleDbCon = Nothing
        Dim clsRS As OleDbDataReader
        Dim i, ID As Integer
        Dim strLastLoadDate As Date
        Dim strModel As String
        Dim strSQL As String
        Dim strResult As Object

        Try
            clsOleDbCon = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            strModel = ""
            strSQL = " SELECT "
            strSQL += " MAX(LOAD_DATE),MODEL,ID"
            strSQL += " FROM IDS "
            ' Rows are grouped by MODEL and ID, and the loop keeps the last row read, so with
            ' several groups the last returned group's load date is used. With no rows,
            ' strLastLoadDate keeps Date's default value.
            strSQL += " WHERE SERIALNO = " & clsOleDbCon.Val2SqlStr(serialno) & " GROUP BY MODEL,ID"
            clsRS = clsOleDbCon.SelectSql(strSQL)
            While clsRS.Read
                strLastLoadDate = clsRS.GetValue(0)
                strModel = clsRS.GetValue(1)
                ID = CInt(clsRS.GetValue(2))
            End While

            Dim intAutoMaintFlg As Integer = 1
            strSQL = "SELECT MIN(CAL_DATE)"
            strSQL += " FROM ("
            ' Builds seven SELECTs joined by UNION, one per channel column, each taking that
            ' channel's latest CAL_DATE. The outer MIN then picks the oldest. Example: channel 1
            ' latest on day 10 and channel 3 latest on day 4 gives day 4.
            For i = 1 To 7
                strSQL += " SELECT "
                strSQL += " MAX(p.CAL_DATE" & i & ") as CAL_DATE"
                strSQL += " FROM PORT p, IDS i "
                strSQL += " WHERE i.SERIALNO = " & clsOleDbCon.Val2SqlStr(serialno)
                strSQL += "  AND i.ID = p.ID "
                ' The database's FORMAT uses nn for minutes and hh for a 24-hour clock, while the
                ' .NET Format string uses MM for month, mm for minutes and HH for hours. Both
                ' produce the same text, so the load date matches to the second.
                strSQL += "  AND FORMAT(i.LOAD_DATE,'yyyy/mm/dd hh:nn:ss') = '" & Format(strLastLoadDate, "yyyy/MM/dd HH:mm:ss") & "'"
                ' Only channels whose CHANNEL_MAP column is non-zero take part; a channel with no
                ' such rows yields NULL, which MIN ignores.
                strSQL += "  AND p.CHANNEL_MAP" & i & " <> 0 "
                If intAutoMaintFlg = 0 Then
                    strSQL += "  AND p.SENSOR_TYPE" & i & " <> " & 6
                    strSQL += "  AND p.SENSOR_TYPE" & i & " <> " & 7
                End If
                strSQL += IIf(i < 7, " UNION ", ")")
            Next
            strResult = clsOleDbCon.SelectSqlScalar(strSQL)
            ' If every channel yields NULL, MIN returns DBNull, and the fixed fallback date is
            ' returned instead.
            If strResult IsNot DBNull.Value Then
                Return CDateFinland(strResult, False)
            End If
            Return #1/1/1900#
        Finally
            ' The connection is closed in Finally, so it is released on both a normal return and
            ' an exception.
            If clsOleDbCon IsNot Nothing Then
                clsOleDbCon.Disconnect()
                clsOleDbCon = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Works like LeastCalDate but reads the BUMP_DATE columns. It gives the oldest of the
    ''' per-channel latest bump dates from the device's most recent load, or the same fixed fallback
    ''' date when no channel has one.
    ''' </summary>
    Private Function LeastBumpDate(ByVal serialno As String) As Date
        Dim clsOleDbCon As OleDbCon = Nothing
        Dim clsRS As OleDbDataReader
        Dim i, ID As Integer
        Dim strLastLoadDate As Date
        Dim strModel As String
        Dim strSQL As String
        Dim strResult As Object

        Try
            clsOleDbCon = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
            strModel = ""
            strSQL = " SELECT "
            strSQL += " MAX(LOAD_DATE),MODEL,ID"
            strSQL += " FROM IDS "
            strSQL += " WHERE SERIALNO = " & clsOleDbCon.Val2SqlStr(serialno) & " GROUP BY MODEL,ID"
            clsRS = clsOleDbCon.SelectSql(strSQL)
            While clsRS.Read
                strLastLoadDate = clsRS.GetValue(0)
                strModel = clsRS.GetValue(1)
                ID = CInt(clsRS.GetValue(2))
            End While

            Dim intAutoMaintFlg As Integer = 1
            strSQL = "SELECT MIN(BUMP_DATE)"
            strSQL += " FROM ("
            For i = 1 To 7
                strSQL += " SELECT "
                strSQL += " MAX(p.BUMP_DATE" & i & ") as BUMP_DATE"
                strSQL += " FROM PORT p, IDS i "
                strSQL += " WHERE i.SERIALNO = " & clsOleDbCon.Val2SqlStr(serialno)
                strSQL += "  AND i.ID = p.ID "
                ' The same cross-format match as in LeastCalDate ties each channel row to the load
                ' date found above, to the second.
                strSQL += "  AND FORMAT(i.LOAD_DATE,'yyyy/mm/dd hh:nn:ss') = '" & Format(strLastLoadDate, "yyyy/MM/dd HH:mm:ss") & "'"
                strSQL += "  AND p.CHANNEL_MAP" & i & " <> 0 "
                If intAutoMaintFlg = 0 Then
                    strSQL += "  AND p.SENSOR_TYPE" & i & " <> " & 6
                    strSQL += "  AND p.SENSOR_TYPE" & i & " <> " & 7
                End If
                strSQL += IIf(i < 7, " UNION ", ")")
            Next
            strResult = clsOleDbCon.SelectSqlScalar(strSQL)
            ' DBNull means no mapped channel had a bump date, so the fallback date is returned.
            If strResult IsNot DBNull.Value Then
                Return CDateFinland(strResult, False)
            End If
            Return #1/1/1900#
        Finally
            If clsOleDbCon IsNot Nothing Then
                clsOleDbCon.Disconnect()
                clsOleDbCon = Nothing
            End If
        End Try

    End Function

End Class
