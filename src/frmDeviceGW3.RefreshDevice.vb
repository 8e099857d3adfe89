' Loads one device record into this editing form and parses tab-separated tables passed in as
' text. ReloadDevice stores the record ID in m_ID and calls RefreshDevice, which reads a joined
' IDS/GW3 row for that ID into the header fields and setting controls. RefreshDevice then takes
' memo and operator text from the newest IDS record with the same serial number and model.
' initStationUser prepares the station and user grids and hands non-empty TSV text to setStation
' or setUser, which fill each grid and its combo box. csv2IsobutaneNOTable and csv2LITable start
' from the tables of the device object in m_dev and overwrite parts of them from CRLF-terminated,
' tab-separated lines.
Imports DockingE2.General

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form


#Region "Method Definition"




    ''' <summary>
    ''' Any exception inside the Try is logged with its stack trace and reported with message
    ''' Message000, and controls filled before the failure keep their new values. Examples are a
    ''' missing row, a DBNull in a column read without a DBNull helper, or a short tab field. The
    ''' connection is closed in Finally. Both modify flags are cleared after the Try whether loading
    ''' succeeded or not, so the form starts out treating the shown values as unchanged.
    ''' </summary>
    Private Sub RefreshDevice()

        Dim errMSg As String
        Dim myConn As General.OleDbCon = Nothing
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim SqlCmd As String
        Dim ary As Array
        Dim beepLevel As Integer
        Dim backlightandbuzzer As String
        Dim st As String
        Try
            SensorSetup()

            myConn = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

            ' The first fourteen columns are read by ordinal below (0 to 13), so their order here
            ' must not change. The setting columns after the two '-' literals are looked up by
            ' name through GetOrdinal, so their position in this list does not matter.
            SqlCmd = "SELECT "
            SqlCmd &= " MODEL, SERIALNO, STATIONID, USERID, DATE_TIME,"
            SqlCmd &= " LOAD_DATE, OPERATOR, [NOTE], TREND_CYCLE, ROMNO,"
            SqlCmd &= " [SUM], CRADLE_ROMNO, CRADLE_SUM, CRADLE_SERIALNO, SUB_ROMNO,"
            SqlCmd &= " BLE_ROMNO, GAS_TABLE_VER, GAS_TABLE_SUM, '-', '-', "
            SqlCmd &= "US ,"
            SqlCmd &= "UZ ,"
            SqlCmd &= "W9 ,"
            SqlCmd &= "HN ,"
            SqlCmd &= "BS ,"
            SqlCmd &= "UJ ,"
            SqlCmd &= "U2 ,"
            SqlCmd &= "XT ,"
            SqlCmd &= "PN ,"
            SqlCmd &= "AP ,"
            SqlCmd &= "AM ,"
            SqlCmd &= "AF ,"
            SqlCmd &= "B0 ,"
            SqlCmd &= "AB ,"
            SqlCmd &= "XB ,"
            SqlCmd &= "SC ,"
            SqlCmd &= "SD ,"
            SqlCmd &= "SM ,"
            SqlCmd &= "BK ,"
            SqlCmd &= "BJ ,"
            SqlCmd &= "BL ,"
            SqlCmd &= "MR ,"
            SqlCmd &= "BU ,"
            SqlCmd &= "U7 ,"
            SqlCmd &= "XI ,"
            SqlCmd &= "XL ,"
            SqlCmd &= "JZ ,"
            SqlCmd &= "U8 ,"
            SqlCmd &= "SJ ,"
            SqlCmd &= "SG ,"
            SqlCmd &= "OI ,"
            SqlCmd &= "JW ,"
            SqlCmd &= "LW ,"
            SqlCmd &= "MO ,"
            SqlCmd &= "MP ,"
            SqlCmd &= "PG ,"
            SqlCmd &= "XP ,"
            SqlCmd &= "XW ,"
            SqlCmd &= "JH ,"
            SqlCmd &= "SE  "
            SqlCmd &= " FROM IDS,"
            SqlCmd &= " GW3"
            SqlCmd &= "  WHERE "
            ' m_ID is concatenated straight into the text as a number, so it has to be assigned
            ' before this method runs.
            SqlCmd &= "      IDS.ID = " & m_ID
            SqlCmd &= "  AND IDS.ID = GW3.ID"

            reader = myConn.SelectSql(SqlCmd)

            ' The return value of Read is not tested; when no row matches, the next GetValue
            ' throws and control moves to the Catch.
            reader.Read()

            st = reader.GetValue(0)

            txtHeaderModel.Text = st
            ' m_sensorCnt is derived from the model string through SensorCount.
            m_sensorCnt = SensorCount(st)

            txtHeaderSerialNo.Text = reader.GetValue(1)
            cmbStationID.SelectedItem = reader.GetValue(2)
            cmbUserID.SelectedItem = reader.GetValue(3)
            txtHeaderStationID.Text = reader.GetValue(2)
            txtHeaderUserID.Text = reader.GetValue(3)
            ' Both timestamps are shown with the general date/time format "G".
            txtHeaderDateTime.Text = Format(reader.GetValue(4), "G")
            txtHeaderLoadDate.Text = Format(reader.GetValue(5), "G")
            txtHeaderSNO.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(13))
            txtSerialNo.Text = reader.GetValue(1)
            txtStationID.Text = reader.GetValue(2)
            txtUserID.Text = reader.GetValue(3)
            nudSamInterval.Value = g_ClsStringHandler.DBNull2Zero(reader.GetValue(8))
            txtRomNo.Text = reader.GetValue(9)
            txtSUM.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(10))
            txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(7))
            txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(6))
            ' Characters 1–5 and 7–11 are kept and joined with a space, dropping character 6, so
            ' "ABCDE-FGHIJ" shows as "ABCDE FGHIJ". The SUM line below does the same with
            ' characters 1–4 and 6–9.
            txtCradleRomNo.Text = Mid(reader.GetValue(11), 1, 5) & " " & Mid(reader.GetValue(11), 7, 5)
            txtCradleSUM.Text = Mid(reader.GetValue(12), 1, 4) & " " & Mid(reader.GetValue(12), 6, 4)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Setting data
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            nudCalInterval.Value = g_ClsStringHandler.DBNull2Zero(reader.GetValue(reader.GetOrdinal("SC")))
            nudBacklight.Value = CDec((reader.GetValue(reader.GetOrdinal("XT"))))
            backlightandbuzzer = reader.GetValue(reader.GetOrdinal("XB"))
            ' The first tab field of XB is the cmbBeep index into the five items added below (0 to
            ' 4), and the second is the beep time. For example "3<tab>0" selects LED+BUZZER and,
            ' because a zero time is replaced, sets the time to 0.5.
            ary = backlightandbuzzer.Split(CChar(vbTab))
            cmbBeep.Items.Clear()
            cmbBeep.Items.Add("OFF")
            cmbBeep.Items.Add("LED")
            cmbBeep.Items.Add("BUZZER")
            cmbBeep.Items.Add("LED+BUZZER")
            cmbBeep.Items.Add("BUMP/CAL")
            cmbBeep.SelectedIndex = ary(0)
            nudBeepTime.Value = CInt(ary(1))
            If nudBeepTime.Value = 0 Then
                nudBeepTime.Value = 0.5D
            End If
            ' m_nudBeepTime takes the value after the zero substitution, stored as a Single.
            m_nudBeepTime = CSng(nudBeepTime.Value)

            chkCalLimitDisp.Checked = Not (g_ClsStringHandler.DBNull2Zero(reader.GetValue(reader.GetOrdinal("SD"))) = 0)
            ' SM, BL and the third MR field share one mapping: 0 is Enable, 1 is Disable and 2 is
            ' None. Any other value falls back to Enable.
            Select Case CInt(reader.GetValue(reader.GetOrdinal("SM")))
                Case 0
                    rdoCalLimitTypeEnable.Checked = True
                Case 1
                    rdoCalLimitTypeDisable.Checked = True
                Case 2
                    rdoCalLimitTypeNone.Checked = True
                Case Else
                    rdoCalLimitTypeEnable.Checked = True
            End Select
            chkLunchBreak.Checked = CBool((reader.GetValue(reader.GetOrdinal("XL"))))
            chkKeyTone.Checked = CBool(reader.GetValue(reader.GetOrdinal("JZ")))
            chkDModeSetting.Checked = CBool(reader.GetValue(reader.GetOrdinal("U8")))
            ' OI is read by position: character 1 drives the bump check box, character 3 the
            ' calibration check box, and character 2 is skipped.
            st = reader.GetValue(reader.GetOrdinal("OI"))
            chkBumpInitialGo.Checked = IIf(Mid(st, 1, 1) = 1, True, False)
            chkCalInitialGo.Checked = IIf(Mid(st, 3, 1) = 1, True, False)

            ' MO and MP share one layout. Character 1 is "1" when the password is on, character 2
            ' is skipped, and characters 3 to 6 are the four-character password text.
            st = reader.GetValue(reader.GetOrdinal("MO"))
            chkUserPassword.Checked = IIf(Mid(st, 1, 1) = "1", True, False)
            txtUserPassword.Text = Mid(st, 3, 4)
            chkLogOverwirte.Checked = CBool( _
                reader.GetValue(reader.GetOrdinal("XW")))
            nudOneTouch.Value = CInt(reader.GetValue(reader.GetOrdinal("SE")))
            nudBumpInterval.Value = CInt(reader.GetValue(reader.GetOrdinal("BK")))
            chkBumpRemainder.Checked = CInt(reader.GetValue(reader.GetOrdinal("BJ"))) <> 0

            Select Case CInt(reader.GetValue(reader.GetOrdinal("BL")))
                Case 0
                    rdoBumpLimitTypeEnable.Checked = True
                Case 1
                    rdoBumpLimitTypeDisable.Checked = True
                Case 2
                    rdoBumpLimitTypeNone.Checked = True
                Case Else
                    rdoBumpLimitTypeEnable.Checked = True
            End Select
            ' BU holds four tab-separated integers in this order: bump time, bump threshold, the
            ' cal-after-bump value and a flag where nonzero checks chkCalAfterBump. Fewer than
            ' four fields make an index throw.
            st = reader.GetValue(reader.GetOrdinal("BU"))
            ary = st.Split(CChar(vbTab))
            nudBumpTime.Value = CInt(ary(0))
            nudBumpThreshold.Value = CInt(ary(1))
            nudCalAfterBump.Value = CInt(ary(2))
            chkCalAfterBump.Checked = CInt(ary(3)) <> 0
            chkDispSuppress.Checked = CBool(reader.GetValue(reader.GetOrdinal("US")))
            chkDispFollower.Checked = CBool(reader.GetValue(reader.GetOrdinal("UZ")))

            st = reader.GetValue(reader.GetOrdinal("W9"))
            ' W9 is read as six digits in YYMMDD order. "20" is put before the two-digit year and
            ' slashes between the parts, and CDate then parses the result.
            dtpBattery.Value = CDate("20" & Mid(st, 1, 2) & "/" & Mid(st, 3, 2) & "/" & Mid(st, 5, 2))

            chkAlarmLatching.Checked = CBool(reader.GetValue(reader.GetOrdinal("AP")))


            st = reader.GetValue(reader.GetOrdinal("MR"))
            ' MR holds three tab-separated values: the notice interval, an enable flag where
            ' nonzero means on, and the limit type using the mapping above.
            ary = st.Split(CChar(vbTab))
            nudNoticeInterval.Value = CInt(ary(0))
            chkNotice.Checked = CInt(ary(1)) <> 0

            Select Case CInt(ary(2))
                Case 0
                    rdoNoticeLimitTypeEnable.Checked = True
                Case 1
                    rdoNoticeLimitTypeDisable.Checked = True
                Case 2
                    rdoNoticeLimitTypeNone.Checked = True
                Case Else
                    rdoNoticeLimitTypeEnable.Checked = True
            End Select
            chkIDDisp.Checked = CBool(reader.GetValue(reader.GetOrdinal("XI")))
            chkAutoZero.Checked = CBool(reader.GetValue(reader.GetOrdinal("SJ")))
            chkDemanZero.Checked = CBool(reader.GetValue(reader.GetOrdinal("SG")))
            chkCalgroup.Checked = CBool(reader.GetValue(reader.GetOrdinal("LW")))
            st = reader.GetValue(reader.GetOrdinal("MP"))
            chkMaintePassword.Checked = IIf(Mid(st, 1, 1) = "1", True, False)
            txtMaintePassword.Text = Mid(st, 3, 4)
            chkPasswordProtection.Checked = CBool(reader.GetValue(reader.GetOrdinal("PG")))

            ' A UJ value of 0 or 3 shows the notice panel and grid column 11 and hides the
            ' calibration interval and remainder panels. Any other value does the reverse. The
            ' same value is later used as the cmbDestination index, so it has to be one of the
            ' four items added there.
            beepLevel = reader.GetValue(reader.GetOrdinal("UJ"))
            If beepLevel = 0 Or beepLevel = 3 Then
                pnlCalInterval.Visible = False
                pnlCalRemainder.Visible = False
                pnlNotice.Visible = True
                dgvSensor.Columns(11).Visible = True
            Else
                pnlNotice.Visible = False
                pnlCalInterval.Visible = True
                pnlCalRemainder.Visible = True
                dgvSensor.Columns(11).Visible = False
            End If
            txtSPENo.Text = reader.GetValue(reader.GetOrdinal("BS"))

            cmbDestination.Items.Clear()
            cmbDestination.Items.Add("Domestic")
            cmbDestination.Items.Add("Foreign")
            cmbDestination.Items.Add("OEM")
            cmbDestination.Items.Add("JG license")
            cmbDestination.SelectedIndex = beepLevel
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' ALARM 
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If CInt(reader.GetValue(reader.GetOrdinal("AM"))) = 1 Then
                ' Reached only when AM is exactly 1; every other AM value selects TWA. AB below
                ' uses the same pattern for buzzer high and low.
                rdoA1H.Checked = True
            Else
                rdoTWA.Checked = True
            End If
            chkAlarmFunction.Checked = (CInt(reader.GetValue(reader.GetOrdinal("AF"))) <> 0)
            chkIrDAAnytime.Checked = (CInt(reader.GetValue(reader.GetOrdinal("U7"))) <> 0)

            chkWakeuop.Checked = CInt(reader.GetValue(reader.GetOrdinal("JW"))) <> 0
            txtWakeup.Text = reader.GetValue(reader.GetOrdinal("JH"))

            If CInt(reader.GetValue(reader.GetOrdinal("AB"))) = 1 Then
                rdoBuzzerHigh.Checked = True
            Else
                rdoBuzzerLow.Checked = True
            End If

            chkDispCalMax.Checked = CInt(reader.GetValue(reader.GetOrdinal("PN"))) <> 0

            ' B0 is positional like OI: character 1 gives the stealth flag and character 3 the
            ' vibration flag. Each goes through CInt, so a non-digit in either place throws.
            st = reader.GetValue(reader.GetOrdinal("B0"))
            chkStealth.Checked = CInt(Mid(st, 1, 1)) <> 0
            chkVibration.Checked = CInt(Mid(st, 3, 1)) <> 0

            ' The first reader is closed before the second query runs on the same connection.
            reader.Close()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Get memo, operator field
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            SqlCmd = "SELECT ID, [NOTE], OPERATOR"
            ' Every IDS record with the shown serial number and model is selected, newest
            ' LOAD_DATE first, and only the first row is used. Its NOTE and OPERATOR replace the
            ' text from the joined row only when they are not DBNull, so a null in the newest
            ' record keeps the earlier text.
            SqlCmd &= " FROM IDS "

            SqlCmd &= " WHERE SERIALNO = " & myConn.Val2SqlStr(txtHeaderSerialNo.Text)
            SqlCmd &= "  AND MODEL = " & myConn.Val2SqlStr(txtHeaderModel.Text)

            SqlCmd &= " ORDER BY LOAD_DATE DESC "
            reader = myConn.SelectSql(SqlCmd)
            If reader.Read() Then
                If reader.GetValue(1) IsNot System.DBNull.Value Then
                    txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(1))
                End If

                If reader.GetValue(2) IsNot System.DBNull.Value Then
                    txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(2))
                End If

            End If
            reader.Close()
            ' m_OrgMemo is taken after the second query, so it holds the memo text the user
            ' actually sees.
            m_OrgMemo = txtMemo.Text
        Catch er As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, er.Message & vbNewLine & er.StackTrace)
            errMSg = g_ClsAppMessage.GetMessage("Message000")

            MessageBox.Show(errMSg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If myConn Is Nothing = False Then
                myConn.Disconnect()
            End If

        End Try
        m_IsModify = False
        m_IsModifyComment = False

    End Sub
    ''' <summary>
    ''' Starts from a full copy of the device's LP_IsobutaneNO array, then reads Sstr one
    ''' CRLF-terminated line at a time. The integer in each line's second tab field is stored at
    ''' indexes 1, 2, 3 and onward. Index 0, indexes past the last line and any text after the final
    ''' CRLF keep or leave the copied values. For example, the lines "a&lt;tab&gt;5" and
    ''' "b&lt;tab&gt;7" set indexes 1 and 2 to 5 and 7.
    ''' </summary>
    Private Sub csv2IsobutaneNOTable(ByVal Sstr As String)
        Dim DataCnt As Integer = 1
        Dim p As Integer
        Dim TabChr As String = vbTab
        Dim sd() As String
        Dim GW3 As GW3

        GW3 = DirectCast(m_dev, GW3)

        For i As Integer = 0 To LP_IsobutaneNo.Length - 1
            LP_IsobutaneNo(i) = GW3.LP_IsobutaneNO(i)
        Next
        Do
            p = InStr(Sstr, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            Dim ss As String
            ss = Mid(Sstr, 1, p - 1)
            sd = ss.Split(CChar(TabChr))
            LP_IsobutaneNo(DataCnt) = CInt(sd(1))
            DataCnt += 1
            Sstr = Mid(Sstr, p + 1)
        Loop
    End Sub
    ''' <summary>
    ''' Fills LIData from CRLF-terminated, tab-separated lines, one cell per line. The column
    ''' counter DataCnt runs from 1 to 29 and then wraps to 1 on the next row, so the 30th line
    ''' lands at row 1, column 1. Name3, name, full scale, digit, point and unit always come from
    ''' the matching cell of the device's LIData. Only the alarm levels and limits come from the
    ''' text, so each line needs at least 21 fields.
    ''' </summary>
    Private Sub csv2LITable(ByVal Sstr As String)
        Dim DataCnt As Integer = 1
        Dim p As Integer
        Dim row As Integer
        Dim TabChr As String = vbTab
        Dim sd() As String
        Dim GW3 As GW3

        row = 0
        GW3 = DirectCast(m_dev, GW3)

        Do
            p = InStr(Sstr, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            Dim ss As String
            ss = Mid(Sstr, 1, p - 1)
            sd = ss.Split(CChar(TabChr))
            LIData(row, DataCnt).Name3 = GW3.LIData(row, DataCnt).Name3
            LIData(row, DataCnt).Name = GW3.LIData(row, DataCnt).Name
            LIData(row, DataCnt).FullScale = GW3.LIData(row, DataCnt).FullScale
            LIData(row, DataCnt).Digit = GW3.LIData(row, DataCnt).Digit
            LIData(row, DataCnt).Point = GW3.LIData(row, DataCnt).Point
            LIData(row, DataCnt).Unit = GW3.LIData(row, DataCnt).Unit

            ' Fields 7 to 20 hold the alarm levels and limits, in GasTable2Csv's column order.
            LIData(row, DataCnt).Warn = CSngComma(sd(7))
            LIData(row, DataCnt).Alarm = CSngComma(sd(8))
            LIData(row, DataCnt).AlarmH = CSngComma(sd(9))
            LIData(row, DataCnt).Stel = CSngComma(sd(10))
            LIData(row, DataCnt).Twa = CSngComma(sd(11))
            LIData(row, DataCnt).AutoCal = CSngComma(sd(12))
            LIData(row, DataCnt).AlarmLoLimit = CSngComma(sd(13))
            LIData(row, DataCnt).AlarmHiLimit = CSngComma(sd(14))
            LIData(row, DataCnt).StelLoLimit = CSngComma(sd(15))
            LIData(row, DataCnt).StelHiLimit = CSngComma(sd(16))
            LIData(row, DataCnt).TWALoLimit = CSngComma(sd(17))
            LIData(row, DataCnt).TWAHiLimit = CSngComma(sd(18))
            LIData(row, DataCnt).CalLoLimit = CSngComma(sd(19))
            LIData(row, DataCnt).CalHiLimit = CSngComma(sd(20))
            DataCnt += 1
            ' Because of this wrap, column 0 of each row is never written by this method.
            If DataCnt = 30 Then
                row += 1
                DataCnt = 1
            End If
            Sstr = Mid(Sstr, p + 1)
        Loop
    End Sub

#End Region

#Region " sub(init) "


    ''' <summary>
    ''' Initialize station and user id
    ''' </summary>
    Private Sub initStationUser(ByVal StationTsv As String, _
                                ByVal UserTsv As String)


        ''''''''''''''''''''''''''''''''''''''''''''
        ' Station
        ''''''''''''''''''''''''''''''''''''''''''''
        dgvStation.AllowUserToResizeRows = False
        ' Both grids get the same setup: two non-sortable columns, and a right-aligned read-only
        ' "No" column coloured like the row headers next to a left-aligned text column.
        dgvStation.AllowUserToResizeColumns = False
        dgvStation.ReadOnly = True

        dgvStation.ColumnCount = 2
        For i As Integer = 0 To dgvStation.ColumnCount - 1
            dgvStation.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        dgvStation.Columns(0).Name = "No"
        dgvStation.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvStation.Columns(0).ReadOnly = True
        dgvStation.Columns(0).DefaultCellStyle.BackColor = dgvStation.RowHeadersDefaultCellStyle.BackColor

        dgvStation.Columns(1).Name = "Station"
        dgvStation.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgvStation.Columns(1).ReadOnly = False

        dgvStation.Rows.Clear()
        cmbStationID.Items.Clear()

        ' Empty TSV text clears the read flag and hides the combo. Otherwise setStation fills the
        ' grid and combo and makes the combo visible. The user block below repeats this with
        ' m_UserIDRead, cmbUserID and setUser.
        If StationTsv = "" Then
            m_StationIDRead = False
            cmbStationID.Visible = False
        Else
            m_StationIDRead = True
            setStation(StationTsv)
        End If
        ''''''''''''''''''''''''''''''''''''''''''''
        ' User
        ''''''''''''''''''''''''''''''''''''''''''''
        dgvUser.AllowUserToResizeRows = False
        dgvUser.AllowUserToResizeColumns = False
        dgvUser.ReadOnly = True

        dgvUser.ColumnCount = 2
        For i As Integer = 0 To dgvUser.ColumnCount - 1
            dgvUser.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        dgvUser.Columns(0).Name = "No"
        dgvUser.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvUser.Columns(0).ReadOnly = True
        dgvUser.Columns(0).DefaultCellStyle.BackColor = dgvUser.RowHeadersDefaultCellStyle.BackColor

        dgvUser.Columns(1).Name = "User"
        dgvUser.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgvUser.Columns(1).ReadOnly = False
        cmbUserID.Items.Clear()

        dgvUser.Rows.Clear()

        If UserTsv = "" Then
            m_UserIDRead = False
            cmbUserID.Visible = False
        Else
            m_UserIDRead = True
            setUser(UserTsv)
        End If


    End Sub
    ''' <summary>
    ''' Set Station ID to Grid
    ''' </summary>
    Private Sub setStation(ByVal StationTsv As String)
        ' Each CRLF-terminated line adds one grid row numbered from 1 and one combo item, both
        ' taken from the second tab field. For example, "1<tab>A" CRLF "2<tab>B" CRLF gives rows
        ' (1, A) and (2, B). Text after the last CRLF is skipped. The combo is shown and export
        ' enabled even when no line was found.
        Dim row(1) As String
        Dim ary() As String
        Dim i, p As Integer
        Dim TabChr As String = vbTab
        dgvStation.Rows.Clear()
        i = 0
        Do
            p = InStr(StationTsv, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            Dim ss As String
            ss = Mid(StationTsv, 1, p - 1)
            ary = ss.Split(CChar(TabChr))
            row(0) = CStr((i + 1))
            row(1) = ary(1)
            dgvStation.Rows.Add(row)
            cmbStationID.Items.Add(ary(1))

            i += 1
            StationTsv = Mid(StationTsv, p + 1)
        Loop
        cmbStationID.Visible = True
        btnStationExport.Enabled = True
    End Sub
    ''' <summary>
    ''' set User Id to grid
    ''' </summary>
    Private Sub setUser(ByVal UserTsv As String)
        ' Works the same way as setStation, using dgvUser, cmbUserID and btnUserExport.
        Dim row(1) As String
        Dim ary() As String
        Dim i, p As Integer
        Dim TabChr As String = vbTab
        dgvUser.Rows.Clear()
        i = 0
        Do
            p = InStr(UserTsv, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            Dim ss As String
            ss = Mid(UserTsv, 1, p - 1)
            ary = ss.Split(CChar(TabChr))
            row(0) = CStr((i + 1))
            row(1) = ary(1)
            dgvUser.Rows.Add(row)
            cmbUserID.Items.Add(ary(1))

            i += 1
            UserTsv = Mid(UserTsv, p + 1)
        Loop
        cmbUserID.Visible = True
        btnUserExport.Enabled = True

    End Sub

#End Region

#Region " sub(public) "

    ''' <summary>
    ''' m_ID is assigned first because RefreshDevice's first query selects the record by that value.
    ''' </summary>
    Public Sub ReloadDevice(ByVal id As Integer)


        m_ID = id

        RefreshDevice()

    End Sub

#End Region

End Class
