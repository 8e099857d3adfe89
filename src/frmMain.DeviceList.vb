' Rebuilds the device list view from the database and the live cradle collection, keeping the
' user's selection across the rebuild. The serial numbers of the selected rows are saved first,
' the list is cleared, and one query combines the ID table with three per-family settings tables,
' optionally limited to devices now seated in a cradle. Each returned row is matched against
' g_Cradles to choose a connected, error, failure or disconnected icon and to fill the port,
' status, due-date and setting columns. Cradles whose port produced no database row are then added
' as placeholder rows. The list is then sorted, status is refreshed, commands are re-enabled when
' a config or status window is open, and the saved selection is restored.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Any exception raised during the rebuild is caught at the bottom, written to the application
	''' log with its stack trace, and reported to the user only as a generic localized error message
	''' box.
	''' </summary>
	Public Sub RefreshDeviceList_()
		Try
			Dim i As Integer
			Dim fForm As Form
			Dim fTarget As Boolean
			Dim itmCurrent As ListViewItem
			Dim rsData As General.OleDbCon
			Dim selectedSerialNos As ArrayList
            ' Selection is stored by serial-number text rather than by index, because Items.Clear
            ' discards the old items and the later Sort reorders the new ones. The list is read
            ' back at the end to reselect the matching rows.
            selectedSerialNos = New ArrayList
            For i = 0 To lvwDevice.SelectedIndices.Count - 1
                ' SelectedIndices and SelectedItems describe the same selection, so the count of
                ' one bounds indexing into the other. The serial text is read from the column
                ' whose index is chdSerialNo.Index.
                selectedSerialNos.Add(lvwDevice.SelectedItems(i).SubItems(chdSerialNo.Index).Text)
            Next

			' BeginUpdate suspends repainting of the list view while it is emptied and refilled
			' row by row.
			lvwDevice.BeginUpdate()
			lvwDevice.Items.Clear()
            ' Connects to the database at the configured data location. The inner Finally
            ' disconnects it and clears the reference whether the query and both passes succeed or
            ' fail.
            rsData = New General.OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)
            Try
                Dim ColLeastBumpDate As Integer
                Dim ColCalibrationNextDueDays As Integer
                Dim ColLengthOfBumpDate As Integer
                Dim ColLengthOfCalibrationDate As Integer
                Dim ColAutoCalibration As Integer
                Dim ColAlarmMode As Integer
                Dim ColUnitNo As Integer
                Dim ColModel As Integer
                Dim ColType As Integer
                Dim ColID As Integer
                Dim ColSerialNo As Integer
                Dim ColStationID As Integer
                Dim ColUserID As Integer
                Dim ColDatetime As Integer
                Dim ColLoadDate As Integer
                Dim ColTrend As Integer
                Dim ColMR As Integer
                Dim dr As System.Data.OleDb.OleDbDataReader
                Dim strPort As String
                Dim device As BaseDevice
                Dim objCradle As BaseCradle
                Dim strPassThroughPort As String
                Dim dtpLeastCalDate As Date
                Dim iBumpInterval As Integer
                Dim iCalibrationNextDueDays As Integer
                Dim strCondition As String
                Dim strSQL As String
                Dim fSearchDevice As Boolean
                Dim strPorts As String
                Dim results As BaseCommunication.StructureCommandResponse9
                Dim strRead As String
                Dim deviceModel As String
                Dim j As Short

                ' strCondition is appended verbatim after each of the three WHERE clauses, so it
                ' must either be empty or begin with AND and form one complete parenthesised
                ' group.
                strCondition = ""
                If chkConnectedDevice.Checked Then
                    strCondition &= " AND ("
                    ' fSearchDevice stays True until the first seated device is written, so only
                    ' later terms get an OR prefix. For example, two seated devices give ' AND (
                    ' QD.SERIALNO = s1 AND QD.MODEL = m1 OR QD.SERIALNO = s2 AND QD.MODEL = m2)'.
                    ' Each pair holds together because AND binds tighter than OR.
                    If g_Cradles.Count > 0 Then
                        fSearchDevice = True
                        For Each objCradle In g_Cradles
                            device = objCradle.Device
                            If Not device Is Nothing Then
                                If fSearchDevice Then fSearchDevice = False Else strCondition &= " OR"
                                ' The serial and model are passed through rsData.Val2SqlStr before
                                ' they are concatenated into the SQL text.
                                strCondition &= " " & "QD.SERIALNO = " & rsData.Val2SqlStr(device.SerialNo)
                                strCondition &= " AND " & "QD.MODEL = " & rsData.Val2SqlStr(device.Model)
                            End If
                        Next
                        ' When no cradle holds a device, no term was written. A literal serial
                        ' comparison keeps the parentheses non-empty so the query still parses.
                        ' The Else branch does the same when there are no cradles at all.
                        If fSearchDevice Then strCondition &= " " & "QD.SERIALNO = 'DummyDummy'"
                    Else
                        strCondition &= " " & "QD.SERIALNO = 'DummyDummyDummy'"
                    End If
                    strCondition &= ")"
                End If

                ' All three SELECTs must list the same columns in the same order for UNION ALL to
                ' combine them. Each joins the ID table to one settings table on ID and repeats
                ' the same filter. The final ORDER BY sorts the combined result by serial number.
                strSQL = ""
                strSQL &= "SELECT "
                strSQL &= "QD.ID,"
                strSQL &= "QD.TYPE,"
                strSQL &= "QD.MODEL,"
                strSQL &= "QD.SERIALNO,"
                strSQL &= "QD.STATIONID,"
                strSQL &= "QD.USERID,"
                strSQL &= "QD.DATE_TIME,"
                strSQL &= "QD.LOAD_DATE,"
                strSQL &= "QD.TREND_CYCLE,"
                strSQL &= "QD.CRADLE_SERIALNO, "
                strSQL &= "F.AP," 'Auto
                strSQL &= "F.SC," 'LeastBumpDate
                strSQL &= "F.SD," 'LeastCalDate
                strSQL &= "F.SM," 'Alarm mode
                strSQL &= "F.BK," 'length of bump date
                strSQL &= "F.BJ," 'length of calibration date
                strSQL &= "F.BL," 'Next long pump
                strSQL &= "F.MR " 'Mode
                strSQL &= " FROM IDS AS QD, GXFORCE AS F"
                strSQL &= " WHERE QD.ID = F.ID"
                strSQL &= strCondition
                strSQL &= " UNION ALL "
                strSQL &= "SELECT "
                strSQL &= "QD.ID,"
                strSQL &= "QD.TYPE,"
                strSQL &= "QD.MODEL,"
                strSQL &= "QD.SERIALNO,"
                strSQL &= "QD.STATIONID,"
                strSQL &= "QD.USERID,"
                strSQL &= "QD.DATE_TIME,"
                strSQL &= "QD.LOAD_DATE,"
                strSQL &= "QD.TREND_CYCLE,"
                strSQL &= "QD.CRADLE_SERIALNO, "
                strSQL &= "Z.AP," 'Auto
                strSQL &= "Z.SC," 'LeastBumpDate
                strSQL &= "Z.SD," 'LeastCalDate
                strSQL &= "Z.SM," 'Alarm mode
                strSQL &= "Z.BK," 'length of bump date
                strSQL &= "Z.BJ," 'length of calibration date
                strSQL &= "Z.BL," 'Next long pump
                strSQL &= "Z.MR " 'Mode
                strSQL &= " FROM IDS AS QD, WELRETRO AS Z"
                strSQL &= " WHERE QD.ID = Z.ID"
                strSQL &= strCondition
                strSQL &= " UNION ALL "
                strSQL &= "SELECT "
                strSQL &= "QD.ID,"
                strSQL &= "QD.TYPE,"
                strSQL &= "QD.MODEL,"
                strSQL &= "QD.SERIALNO,"
                strSQL &= "QD.STATIONID,"
                strSQL &= "QD.USERID,"
                strSQL &= "QD.DATE_TIME,"
                strSQL &= "QD.LOAD_DATE,"
                strSQL &= "QD.TREND_CYCLE,"
                strSQL &= "QD.CRADLE_SERIALNO, "
                strSQL &= "W.AP," 'Auto
                strSQL &= "W.SC," 'LeastBumpDate
                strSQL &= "W.SD," 'LeastCalDate
                strSQL &= "W.SM," 'Alarm mode
                strSQL &= "W.BK," 'length of bump date
                strSQL &= "W.BJ," 'length of calibration date
                strSQL &= "W.BL," 'Next long pump
                strSQL &= "W.MR " 'Mode
                strSQL &= " FROM IDS AS QD, GW3 AS W"
                strSQL &= " WHERE QD.ID = W.ID"
                strSQL &= strCondition
                strSQL &= " ORDER BY SERIALNO ASC"
                ' SelectSql returns an open data reader. It is closed explicitly after the row
                ' loop, before the cradle pass runs.
                dr = rsData.SelectSql(strSQL)

                ' Column ordinals are looked up once by name, so the loop does not depend on
                ' select-list positions.
                ColModel = dr.GetOrdinal("MODEL")
                ColType = dr.GetOrdinal("TYPE")

                ColID = dr.GetOrdinal("ID")
                ColSerialNo = dr.GetOrdinal("SERIALNO")
                ColStationID = dr.GetOrdinal("STATIONID")
                ColUserID = dr.GetOrdinal("USERID")
                ColDatetime = dr.GetOrdinal("DATE_TIME")
                ColLoadDate = dr.GetOrdinal("LOAD_DATE")
                ColTrend = dr.GetOrdinal("TREND_CYCLE")
                ColAutoCalibration = dr.GetOrdinal("AP")
                ' By the way these ordinals are used below, SC supplies the number of days added
                ' to the last calibration date, and SD is shown through Bool2OnOff as an on/off
                ' column.
                ColCalibrationNextDueDays = dr.GetOrdinal("SC")
                ColLeastBumpDate = dr.GetOrdinal("SD")
                ColAlarmMode = dr.GetOrdinal("SM")
                ColLengthOfBumpDate = dr.GetOrdinal("BK")
                ColLengthOfCalibrationDate = dr.GetOrdinal("BJ")
                ColUnitNo = dr.GetOrdinal("BL")
                ColMR = dr.GetOrdinal("MR")

                Dim strLeastBumpDate As String
                Dim strLeastCalDate As String
                Dim strAutoCalibration As String
                Dim strAlarmMode As String
                Dim itmDevice As ListViewItem

                ' These are initialised once before the loop. Every row whose TYPE is not -1
                ' reassigns the two date strings and the auto-calibration string.
                strLeastBumpDate = ""
                strLeastCalDate = ""
                strAutoCalibration = ""
                strAlarmMode = ""

                itmDevice = Nothing
                ' strPorts collects "port," for each database row that has a seated device. The
                ' cradle pass after the loop searches it to find cradles that produced no row.
                strPorts = ""
                Dim statusText As String = ""

                While dr.Read
                    ' DeviceBySerialNo looks for a live device with this serial and model. When it
                    ' returns Nothing, the stored device is not seated now, so port, address and
                    ' read text become "___" and the status text is blank.
                    device = g_Cradles.DeviceBySerialNo(dr.GetValue(ColSerialNo), dr.GetValue(ColModel))
                    If Not device Is Nothing Then
                        strPort = device.Cradle.CommPort
                        results = device.Cradle.SerialNumber
                        strRead = Trim(results.Read)
                        ' The cradle address is padded on the left to two characters, so address 3
                        ' becomes " 3" and the bracketed labels line up with two-digit addresses.
                        strPassThroughPort = CStr(device.Cradle.Address).PadLeft(2, " "c)
                        statusText = GetStatusStr(device.Status)
                        strPorts &= strPort & ","
                    Else
                        strPassThroughPort = "___"
                        strPort = "___"
                        strRead = "___"
                        statusText = ""
                    End If

                    ' The icon depends first on the cradle state (error, failure, or otherwise
                    ' connected) and then on the model family. is04 and isGW3 classify model
                    ' strings that are not listed by name. Two listed models have empty cases and
                    ' create no item here.
                    If Not device Is Nothing Then
                        If device.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_ERROR Then
                            Select Case device.Model
                                Case "GX-6100"
                                Case "9000Series"
                                Case "EAGLE3" : itmDevice = New ListViewItem("", _enumListViewImage.PP_IS04)
                                Case "GX-Force" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_GXFORCE)
                                Case Else
                                    If is04(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_IS04)
                                    ElseIf isGW3(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_GW3)
                                    End If
                            End Select
                        ElseIf device.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE Then
                            Select Case device.Model
                                Case "GX-6100"
                                Case "9000Series"
                                Case "EAGLE3" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_FAILURE_IS04)
                                Case "GX-Force" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_FAILURE_GXFORCE)
                                Case Else
                                    If is04(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_FAILURE_IS04)
                                    ElseIf isGW3(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_FAILURE_GW3)
                                    End If
                            End Select
                        Else
                            Select Case device.Model
                                Case "GX-6100"
                                Case "9000Series"
                                Case "EAGLE3" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_CONNCET_IS04)
                                Case "GX-Force" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_CONNCET_GXFORCE)
                                Case Else
                                    If is04(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_CONNCET_IS04)
                                    ElseIf isGW3(device.Model) Then
                                        itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_CONNCET_GW3)
                                    End If
                            End Select
                        End If
                    Else
                        ' When no device is seated, the model is taken from the database row
                        ' instead, and the disconnected icon set is used.
                        deviceModel = CStr(dr.GetValue(ColModel))
                        Select Case deviceModel
                            Case "GX-6100"
                            Case "9000Series"
                            Case "EAGLE3" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_DISCONNECT_IS04)
                            Case "GX-Force" : itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_DISCONNECT_GXFORCE)
                            Case Else
                                If is04(deviceModel) Then
                                    itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_DISCONNECT_IS04)
                                ElseIf isGW3(deviceModel) Then
                                    itmDevice = New ListViewItem(strPort, _enumListViewImage.PP_DISCONNECT_GW3)
                                End If
                        End Select
                    End If


                    ' Rows whose TYPE is -1 skip every date and setting calculation and get "-" in
                    ' those columns further down.
                    If dr.GetValue(ColType) <> -1 Then
                        ' The next bump date is the last bump date plus the BK interval. If
                        ' LeastBumpDate returns the sentinel date, the last calibration date plus
                        ' the same interval is used, and the field is blank if that is also
                        ' missing. For example, a last bump on day D with BK = 30 shows D + 30 as
                        ' a short date.
                        dtpLeastCalDate = LeastBumpDate(dr.GetValue(ColSerialNo))
                        iBumpInterval = dr.GetValue(ColLengthOfBumpDate)
                        If dtpLeastCalDate <> #1/1/1900# Then
                            strLeastBumpDate = Format(dtpLeastCalDate.AddDays(iBumpInterval), "Short Date")
                        Else
                            dtpLeastCalDate = LeastCalDate(dr.GetValue(ColSerialNo))
                            If dtpLeastCalDate <> #1/1/1900# Then
                                strLeastBumpDate = Format(dtpLeastCalDate.AddDays(iBumpInterval), "Short Date")
                            Else
                                strLeastBumpDate = ""
                            End If
                        End If

                        ' The next calibration date is the last calibration date plus SC days, or
                        ' blank when LeastCalDate returns the sentinel. For example, with SC = 180
                        ' a calibration on day D gives D + 180. This string also drives the orange
                        ' and red highlighting below.
                        dtpLeastCalDate = LeastCalDate(dr.GetValue(ColSerialNo))
                        If dtpLeastCalDate <> #1/1/1900# Then
                            strLeastCalDate = Format(dtpLeastCalDate.AddDays(dr.GetValue(ColCalibrationNextDueDays)), "Short Date")
                        Else
                            strLeastCalDate = ""
                        End If

                        ' A NULL AP value shows blank. Otherwise Bool2OnOff turns the flag into
                        ' the on/off display text.
                        If Not dr.IsDBNull(ColAutoCalibration) Then
                            strAutoCalibration = g_ClsStringHandler.Bool2OnOff(dr.GetValue(ColAutoCalibration))
                        Else
                            strAutoCalibration = ""
                        End If

                        If Not dr.IsDBNull(ColAlarmMode) Then
                            ' Alarm-mode values 0, 1 and 2 map to localized message strings. Any
                            ' other non-null value matches no case, so nothing is assigned in this
                            ' Select.
                            Select Case CInt(dr.GetValue(ColAlarmMode))
                                Case 0 : strAlarmMode = g_ClsAppMessage.GetMessage("String221")
                                Case 1 : strAlarmMode = g_ClsAppMessage.GetMessage("String222")
                                Case 2 : strAlarmMode = g_ClsAppMessage.GetMessage("String223")
                            End Select
                        Else
                            strAlarmMode = ""
                        End If
                        ' fTarget is raised when the seated device is in a bump or calibration
                        ' state, including both standby states.
                        If Not device Is Nothing Then
                            If _
                                device.Status = BaseDevice.EnumStatus.BumpStandby Or _
                                device.Status = BaseDevice.EnumStatus.Bump Or _
                                device.Status = BaseDevice.EnumStatus.CalibrationStandby Or _
                                device.Status = BaseDevice.EnumStatus.Calibration _
                            Then fTarget = True
                        End If
                    End If

                    ' The item text puts "[address] status" on the first line and the serial
                    ' number on the next. Sub-items are added in the list's column order, and the
                    ' serial must land in the chdSerialNo column because the selection restore
                    ' reads it from there.
                    With itmDevice
                        .Text = "[" & strPassThroughPort & "] " & statusText & vbCrLf & dr.GetValue(ColSerialNo)
                        .SubItems.Add(strPassThroughPort)
                        .SubItems.Add(dr.GetValue(ColSerialNo))
                        .SubItems.Add(strPort)
                        ' The model column text is added only for the model strings listed here.
                        ' Any unlisted model shows "-".
                        Select Case dr.GetValue(ColModel)
                            Case "GX-Force" : .SubItems.Add("GX-Force")
                            Case "GX-6100" 'keep original l display
                            Case "9000Series" 'keep original l display
                            Case "EAGLE3" 'keep original l display
                            Case "CO-04" : .SubItems.Add("CO-04")
                            Case "CX-04" : .SubItems.Add("CX-04")
                            Case "CX-04BT" : .SubItems.Add("CX-04BT")
                            Case "HS-04" : .SubItems.Add("HS-04")
                            Case "OX-04" : .SubItems.Add("OX-04")
                            Case "SC-04" : .SubItems.Add("SC-04")
                            Case "OX-04G" : .SubItems.Add("OX-04G")
                            Case "CO-04(C-)" : .SubItems.Add("CO-04(C-)")
                            Case "CO-04BT(C-)" : .SubItems.Add("CO-04BT(C-)")
                            Case "CMS-4" : .SubItems.Add("CMS-4")
                            Case "GW-3(O2)" : .SubItems.Add("GW-3(O2)")
                            Case "GW-3(OX)" : .SubItems.Add("GW-3(OX)")
                            Case "GW-3(CO)" : .SubItems.Add("GW-3(CO)")
                            Case "GW-3(HS)" : .SubItems.Add("GW-3(HS)")
                            Case "GW-3(C-)" : .SubItems.Add("GW-3(C-)")
                            Case "GW-3(CX)" : .SubItems.Add("GW-3(CX)")
                            Case Else : .SubItems.Add("-")
                        End Select

                        .SubItems.Add("")
                        .SubItems.Add(dr.GetValue(ColStationID))
                        .SubItems.Add(dr.GetValue(ColUserID))
                        If dr.GetValue(ColType) <> -1 Then
                            .SubItems.Add(strLeastBumpDate)
                            .SubItems.Add(strLeastCalDate)
                            .SubItems.Add(strAutoCalibration)
                            .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(ColTrend)))
                            .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(ColCalibrationNextDueDays)))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(dr.GetValue(ColLeastBumpDate)))
                            .SubItems.Add(strAlarmMode)
                            .SubItems.Add(Format(dr.GetValue(ColDatetime), "G"))
                            .SubItems.Add(Format(dr.GetValue(ColLoadDate), "G"))
                            .SubItems.Add(dr.GetValue(ColID))
                        Else
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                        End If

                        'Recalibration notice highlight
                        If strLeastCalDate <> "" Then
                            ' The row turns orange once today is within ReCalibrationNotice days
                            ' of the due date. The overdue check runs second, so red overrides
                            ' orange once today is past due. For example, with a notice of 14 days
                            ' and a due date 5 days away, the row is orange. The due date is
                            ' parsed back from its formatted short-date text.
                            If Today > CDateFinland(strLeastCalDate, False).AddDays(-g_Setting.ReCalibrationNotice) Then itmDevice.BackColor = System.Drawing.Color.Orange

                            'Overdue highlight
                            If Today > CDateFinland(strLeastCalDate, False) Then itmDevice.BackColor = System.Drawing.Color.Red
                        End If
                    End With
                    lvwDevice.Items.Add(itmDevice)
                    lvwDevice.Refresh()

                    For iItem As Integer = 0 To lvwDevice.Items.Count - 1
                        Debug.Print("i=" & iItem & " " & lvwDevice.Items.Item(iItem).Text)
                    Next

                End While

                ' The reader is closed here because the cradle pass that follows does not use the
                ' database.
                dr.Close()

                ' This second pass adds a placeholder row for each cradle whose CommPort is not
                ' found by a substring search of the comma-joined strPorts. j runs from 1 to
                ' Count, so each cradle is reached as g_Cradles(j - 1).
                For j = 1 To g_Cradles.Count
                    If InStr(strPorts, g_Cradles(j - 1).CommPort) = 0 Then
                        itmDevice = Nothing
                        ' A cradle in error gets a failure icon chosen by the cradle's own model.
                        ' In any other state it gets a disconnected icon, except for the first
                        ' listed cradle model, which picks the icon from the model of the device
                        ' it holds.
                        If g_Cradles(j - 1).CradleStatus = BaseCradle.EnumStatus.STS_ERROR Then
                            Select Case g_Cradles(j - 1).Model
                                Case "GHOST-SDM"
                                Case "SDM-6100"
                                Case "SDM-9000"
                                Case "SDM-EAGLE3" : itmDevice = New ListViewItem("", _enumListViewImage.FAILURE_EAGLE3)
                                Case "SDM-Force" : itmDevice = New ListViewItem("", _enumListViewImage.FAILURE_GXFORCE)
                                Case "SDM-GW3" : itmDevice = New ListViewItem("", _enumListViewImage.FAILURE_GW3)
                                Case "SDM-04" : itmDevice = New ListViewItem("", _enumListViewImage.FAILURE_EAGLE3)
                            End Select
                        Else
                            Select Case g_Cradles(j - 1).Model
                                Case "GHOST-SDM"
                                    Select Case g_Cradles(j - 1).Device.Model
                                        Case "GX-6100"
                                        Case "9000Series"
                                        Case "EAGLE3" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_IS04)
                                        Case "GX-Force" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_GXFORCE)
                                        Case Else
                                            If is04(g_Cradles(j - 1).Device.Model) Then
                                                itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_IS04)
                                            ElseIf isGW3(g_Cradles(j - 1).Device.Model) Then
                                                itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_GW3)
                                            End If
                                    End Select
                                Case "SDM-6100"
                                Case "SDM-9000"
                                Case "SDM-EAGLE3" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_IS04)
                                Case "SDM-Force" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_GXFORCE)
                                Case "SDM-GW3" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_GW3)
                                Case "SDM-04" : itmDevice = New ListViewItem("", _enumListViewImage.DISCONNECT_IS04)
                            End Select
                        End If

                        ' GX-6100 and 9000Series links (empty cases above) get no row.
                        If itmDevice Is Nothing Then Continue For
                        With itmDevice
                            ' The placeholder row shows only the cradle address, "-" for the
                            ' serial, the port and the cradle model, followed by "-" in every
                            ' remaining column.
                            .Text = "[" & CStr(g_Cradles(j - 1).Address) & "]"
                            .SubItems.Add(CStr(g_Cradles(j - 1).Address))
                            .SubItems.Add("-")
                            .SubItems.Add(g_Cradles(j - 1).CommPort)
                            .SubItems.Add(g_Cradles(j - 1).Model)

                            'Faild list not support
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                        End With

                        For iItem As Integer = 0 To lvwDevice.Items.Count - 1
                            Debug.Print("i = " & iItem & " " & lvwDevice.Items.Item(iItem).Text)
                        Next

                        lvwDevice.Items.Add(itmDevice)
                    End If
                Next
            Finally
                ' The database is disconnected here on both the normal and the exception path,
                ' before the outer Catch logs any error.
                If rsData Is Nothing = False Then
                    rsData.Disconnect()
                    rsData = Nothing
                End If
            End Try
            ' Status is refreshed and the list sorted only after both passes have added all their
            ' rows. Ascending sorting orders the items by their text, which begins with the
            ' bracketed address.
            RefreshDeviceListStatus()
			lvwDevice.Sorting = System.Windows.Forms.SortOrder.Ascending
			lvwDevice.AutoArrange = True
			lvwDevice.Sort()

            Dim blnIsValid As Boolean
            blnIsValid = False
            ' CommandEnable(-1) runs only if at least one form owned by this one is a config or
            ' status window.
            For Each fForm In OwnedForms
                If TypeOf fForm Is frmConfig Or TypeOf fForm Is frmStatus Then blnIsValid = True
            Next
            If blnIsValid = True Then CommandEnable(-1)

			' Each new item whose serial column text equals any saved serial is selected again.
			' The GoTo leaves the inner search at the first match and moves on to the next item.
			For Each itmCurrent In lvwDevice.Items
				For i = 1 To selectedSerialNos.Count
					If selectedSerialNos(i - 1) = itmCurrent.SubItems(chdSerialNo.Index).Text Then
						itmCurrent.Selected = True
						GoTo loop_exit
					End If
				Next
loop_exit:
			Next
            selectedSerialNos = Nothing
            lvwFitHidden()
			' The cursor is reset to the default only on the success path. The Catch block below
			' does not touch the cursor.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(strMessage, System.Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

End Class
