' Fills the Welretro device form from the database and copies gas-table data into the form's own
' arrays. RefreshDevice calls SensorSetup first, then opens one OleDb connection and reads the
' IDS/WELRETRO row for m_ID into the header fields and setting controls. It then reads the newest
' IDS row with the same serial number and model to refresh the memo and operator, and clears the
' modify flags at the end. csv2IsobutaneNOTable and csv2LITable take newline-separated,
' tab-delimited text. Each starts from the values held by the Welretro object in m_dev and
' overwrites them with fields parsed from that text.
Imports System.Data.OleDb
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.Welretro
Imports DockingE2.FormCommon
Imports DockingE2.General

Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    '*******************************************************************************
    '　機能：デバイスをDBから更新する
    '　引数：なし
    '　戻値：なし
    '*******************************************************************************
    Private Sub RefreshDevice()

        Dim dataReader As OleDbDataReader
        Dim oledbCon As OleDbCon = Nothing
        Dim strMsg As String
        Dim sSql As String
        Dim tempStr2 As Array
        Dim selectcnt As Integer
        Dim model As String
        Try
            ' SensorSetup runs before any query, so sensor setup is done even when the load below
            ' fails.
            Call SensorSetup()
            oledbCon = New OleDbCon(g_Setting.DataLocation, "<database password>", 1000, 10)

            ' Ordinals 0 to 17 are read by position, so the order of that part of the list must
            ' not change. Ordinals 18 and 19 are literal '-' placeholders. Every column after them
            ' is read through GetOrdinal by name, so their order does not matter.
            sSql = "SELECT "
            sSql += " MODEL, SERIALNO, STATIONID, USERID, DATE_TIME,"        '0,1,2,3,4
            sSql += " LOAD_DATE, OPERATOR, [NOTE], TREND_CYCLE, ROMNO,"         '5,6,7,8,9
            sSql += " [SUM], CRADLE_ROMNO, CRADLE_SUM, CRADLE_SERIALNO, SUB_ROMNO,"   '10,11,12,13,14
            sSql += " BLE_ROMNO, GAS_TABLE_VER, GAS_TABLE_SUM, '-', '-', "     '15,16,17,18,19
            sSql += "US ,"            '20の続き
            sSql += "UZ ,"
            sSql += "W9 ,"
            sSql += "BS ,"
            sSql += "UJ ,"
            sSql += "XT ,"
            sSql += "PN ,"
            sSql += "AP ,"
            sSql += "AM ,"
            sSql += "AF ,"
            sSql += "B0 ,"
            sSql += "AB ,"
            sSql += "XB ,"
            sSql += "SC ,"
            sSql += "SD ,"
            sSql += "SM ,"
            sSql += "BK ,"
            sSql += "BJ ,"
            sSql += "BL ,"
            sSql += "MR ,"
            sSql += "BU ,"
            sSql += "U0 ,"
            sSql += "U7 ,"
            sSql += "O7 ,"
            sSql += "O4 ,"
            sSql += "OP ,"
            sSql += "XI ,"
            sSql += "XL ,"
            sSql += "JZ ,"
            sSql += "U8 ,"
            sSql += "SJ ,"
            sSql += "SG ,"
            sSql += "OI ,"
            sSql += "JW ,"
            sSql += "LW ,"
            sSql += "MO ,"
            sSql += "MP ,"
            sSql += "PG ,"
            sSql += "XP ,"
            sSql += "XW ,"
            sSql += "EN ,"
            sSql += "JH ,"
            sSql += "SE "
            sSql += " FROM IDS,"
            sSql += " WELRETRO"
            sSql += "  WHERE "
            ' m_ID is concatenated into the SQL as it stands, so it must be a numeric ID.
            sSql += "      IDS.ID = " & m_ID
            sSql += "  AND IDS.ID = WELRETRO.ID"

            '機種判断
            dataReader = oledbCon.SelectSql(sSql)
            ' The result of Read is not checked. If no IDS/WELRETRO row matches m_ID, the first
            ' GetValue throws, and the Catch logs it and shows Message000.
            Call dataReader.Read()
            ' The model string decides later steps: SensorCount gives m_sensorCnt, and only
            ' "CX-04BT" and "CO-04BT(C-)" get the BLE and BT controls read below.
            model = CStr(dataReader.GetValue(0))
            Me.txtHeaderModel.Text = model
            m_sensorCnt = mdlCalibrationStation.SensorCount(model)

            Me.txtHeaderSerialNo.Text = CStr(dataReader.GetValue(1))
            Me.cmbStationID.SelectedItem = dataReader.GetValue(2)
            Me.cmbUserID.SelectedItem = dataReader.GetValue(3)
            Me.txtHeaderStationID.Text = CStr(dataReader.GetValue(2))
            Me.txtHeaderUserID.Text = CStr(dataReader.GetValue(3))
            ' Format "G" shows the stored value as a general date and time.
            Me.txtHeaderDateTime.Text = Format(dataReader.GetValue(4), "G")
            Me.txtHeaderLoadDate.Text = Format(dataReader.GetValue(5), "G")
            ' Ordinal 13 is CRADLE_SERIALNO; DBNull2NullStr keeps a null cell from throwing here.
            Me.txtHeaderSNO.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(13))

            Me.txtSerialNo.Text = CStr(dataReader.GetValue(1))
            Me.txtStationID.Text = CStr(dataReader.GetValue(2))
            Me.txtUserID.Text = CStr(dataReader.GetValue(3))
            Me.nudSamInterval.Value = CType(g_ClsStringHandler.DBNull2Zero(dataReader.GetValue(8)), Decimal)

            Me.txtRomNo.Text = CStr(dataReader.GetValue(9))
            Me.txtSUM.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(10))
            Me.txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(7))
            Me.txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(6))
            ' CRADLE_ROMNO is re-spaced: characters 1-5 and 7-11 are joined with a space, so
            ' "12345x67890" shows as "12345 67890". CRADLE_SUM uses characters 1-4 and 6-9 in the
            ' same way.
            Me.txtCradleRomNo.Text = Mid(CStr(dataReader.GetValue(11)), 1, 5) & _
                " " & Mid(CStr(dataReader.GetValue(11)), 7, 5)
            Me.txtCradleSUM.Text = Mid(CStr(dataReader.GetValue(12)), 1, 4) & _
                " " & Mid(CStr(dataReader.GetValue(12)), 6, 4)
            ' SC goes through DBNull2Zero, so a null interval shows 0. XT on the next line has no
            ' such guard, so a null there throws into the Catch.
            Me.nudCalInterval.Value = CType(g_ClsStringHandler.DBNull2Zero(dataReader.GetValue(dataReader.GetOrdinal("SC"))), Decimal)
            Me.nudBacklight.Value = CDec(dataReader.GetValue(dataReader.GetOrdinal("XT")))
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("XB")))

            ' XB is tab-separated: field 0 is the beep-mode index into the five items added below,
            ' and field 1 is the beep time. The items are re-added before SelectedIndex is set, so
            ' index 0 is "OFF" and 4 is "BUMP/CAL". An index outside 0-4 throws.
            tempStr2 = strMsg.Split(New Char() {ControlChars.Tab})
            Me.cmbBeep.Items.Clear()
            Me.cmbBeep.Items.Add("OFF")
            Me.cmbBeep.Items.Add("LED")
            Me.cmbBeep.Items.Add("BUZZER")
            Me.cmbBeep.Items.Add("LED+BUZZER")
            Me.cmbBeep.Items.Add("BUMP/CAL")
            Me.cmbBeep.SelectedIndex = CInt(tempStr2(0))
            Me.nudBeepTime.Value = CInt(tempStr2(1))
            ' A stored beep time of 0 is shown as 0.5. m_nudBeepTime keeps the adjusted value as a
            ' Single.
            If nudBeepTime.Value = 0 Then
                nudBeepTime.Value = 0.5D
            End If
            m_nudBeepTime = Convert.ToSingle(nudBeepTime.Value)

            '初期化不良対策用に追加
            Me.chkCalLimitDisp.Checked = _
                CBool(g_ClsStringHandler.DBNull2Zero(dataReader.GetValue(dataReader.GetOrdinal("SD"))))

            ' SM maps 0, 1 and 2 to enable, disable and none. Any other value falls back to
            ' enable. BL and the third field of MR are mapped the same way below.
            Select Case CInt(dataReader.GetValue(dataReader.GetOrdinal("SM")))
                Case 0
                    Me.rdoCalLimitTypeEnable.Checked = True
                Case 1
                    Me.rdoCalLimitTypeDisable.Checked = True
                Case 2
                    Me.rdoCalLimitTypeNone.Checked = True
                Case Else
                    Me.rdoCalLimitTypeEnable.Checked = True
            End Select

            ' For other models the BLE controls are hidden and O4 and BLE_ROMNO (ordinal 15) are
            ' not read at all.
            If model <> "CX-04BT" And model <> "CO-04BT(C-)" Then
                Me.chkBLEsuspendON.Visible = False
                Me.lblBLEPno.Visible = False
                Me.txtBLEPno.Visible = False
            Else
                Me.chkBLEsuspendON.Visible = True
                Me.chkBLEsuspendON.Checked = CBool(g_ClsStringHandler.DBNull2Zero(dataReader.GetValue(dataReader.GetOrdinal("O4"))))
                Me.txtBLEPno.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(15))
            End If

            Me.chkLunchBreak.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("XL")))
            Me.chkKeyTone.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("JZ")))

            Me.chkDModeSetting.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("U8")))
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("OI")))

            ' OI holds two flags at characters 1 and 3. Each is converted with CDbl, so "1" checks
            ' the box, "0" clears it, and a non-numeric character throws.
            Me.chkBumpInitialGo.Checked = CBool(IIf(CDbl(Mid(strMsg, 1, 1)) = 1, True, False))
            Me.chkCalInitialGo.Checked = CBool(IIf(CDbl(Mid(strMsg, 3, 1)) = 1, True, False))
            ' MO holds the enable flag at character 1 and a four-character password at characters
            ' 3 to 6. For example "1 0000" enables the password and shows "0000".
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("MO")))

            Me.chkUserPassword.Checked = CBool(IIf(Mid(strMsg, 1, 1) = "1", True, False))

            Me.txtUserPassword.Text = Mid(strMsg, 3, 4)

            Me.chkLogOverwirte.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("XW")))
            Me.nudOneTouch.Value = CDec(CInt(dataReader.GetValue(dataReader.GetOrdinal("SE"))))
            Me.nudBumpInterval.Value = CDec(CInt(dataReader.GetValue(dataReader.GetOrdinal("BK"))))
            Me.chkBumpRemainder.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("BJ"))))

            Select Case CInt(dataReader.GetValue(dataReader.GetOrdinal("BL")))
                Case 0
                    Me.rdoBumpLimitTypeEnable.Checked = True
                Case 1
                    Me.rdoBumpLimitTypeDisable.Checked = True
                Case 2
                    Me.rdoBumpLimitTypeNone.Checked = True
                Case Else
                    Me.rdoBumpLimitTypeEnable.Checked = True
            End Select

            ' BU has four tab fields: bump time, bump threshold, cal-after-bump value and the
            ' cal-after-bump flag. Fewer than four fields throws.
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("BU")))
            tempStr2 = strMsg.Split(New Char() {ControlChars.Tab})
            Me.nudBumpTime.Value = CDec(CInt(tempStr2(0)))

            Me.nudBumpThreshold.Value = CDec(CInt(tempStr2(1)))
            Me.nudCalAfterBump.Value = CDec(CInt(tempStr2(2)))
            Me.chkCalAfterBump.Checked = CBool(CInt(tempStr2(3)))

            Me.chkDispSuppress.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("US")))
            Me.chkDispFollower.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("UZ")))
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("W9")))
            ' W9 is six characters read as two-digit year, month and day, so "aabbcc" is parsed as
            ' the date "20aa/bb/cc".
            Me.dtpBattery.Value = CDate("20" & Mid(strMsg, 1, 2) & "/" & Mid(strMsg, 3, 2) & "/" & Mid(strMsg, 5, 2))
            Me.chkAlarmLatching.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("AP")))

            ' MR has three tab fields: notice interval, notice flag (as an integer) and the limit
            ' type mapped below.
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("MR")))
            tempStr2 = strMsg.Split(New Char() {ControlChars.Tab})
            Me.nudNoticeInterval.Value = CInt(tempStr2(0))
            Me.chkNotice.Checked = CBool(CInt(tempStr2(1)))

            Select Case CInt(tempStr2(2))
                Case 0
                    Me.rdoNoticeLimitTypeEnable.Checked = True
                Case 1
                    Me.rdoNoticeLimitTypeDisable.Checked = True
                Case 2
                    Me.rdoNoticeLimitTypeNone.Checked = True
                Case Else
                    Me.rdoNoticeLimitTypeEnable.Checked = True
            End Select

            Me.chkIDDisp.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("XI")))
            Me.chkAutoZero.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("SJ")))
            Me.chkDemanZero.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("SG")))
            Me.chkCalgroup.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("LW")))

            ' This check repeats the model test through the header text, which holds the same
            ' value set from model above. Only non-BT models read MP, which has the same
            ' flag-and-password layout as MO.
            If Me.txtHeaderModel.Text <> "CX-04BT" And Me.txtHeaderModel.Text <> "CO-04BT(C-)" Then
                strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("MP")))
                Me.chkMaintePassword.Checked = CBool(IIf(Mid(strMsg, 1, 1) = "1", True, False))
                Me.txtMaintePassword.Text = Mid(strMsg, 3, 4)
            Else
                Me.chkMaintePassword.Visible = False
                Me.txtMaintePassword.Visible = False
            End If

            Me.chkPasswordProtection.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("PG")))

            ' UJ is used twice: as the destination index for cmbDestination and to pick panels.
            ' For 0 ("Domestic") and 3 ("JG license") the notice panel and grid column 11 are
            ' shown, and the calibration interval panels are hidden. Any other value does the
            ' reverse.
            selectcnt = CInt(dataReader.GetValue(dataReader.GetOrdinal("UJ")))

            If selectcnt = 0 Or selectcnt = 3 Then
                pnlCalInterval.Visible = False
                pnlCalRemainder.Visible = False
                pnlNotice.Visible = True
                dgvSensor.Columns.Item(11).Visible = True
            Else
                pnlNotice.Visible = False
                pnlCalInterval.Visible = True
                pnlCalRemainder.Visible = True
                dgvSensor.Columns.Item(11).Visible = False
            End If

            Me.txtSPENo.Text = CStr(dataReader.GetValue(dataReader.GetOrdinal("BS")))
            Me.cmbDestination.Items.Clear()
            Me.cmbDestination.Items.Add("Domestic")
            Me.cmbDestination.Items.Add("Foreign")
            Me.cmbDestination.Items.Add("OEM")
            Me.cmbDestination.Items.Add("JG license")
            Me.cmbDestination.SelectedIndex = selectcnt
            ' AM equal to 1 selects A1H, and any other value selects TWA. AB is handled the same
            ' way for buzzer high and low.
            If CInt(dataReader.GetValue(dataReader.GetOrdinal("AM"))) = 1 Then
                Me.rdoA1H.Checked = True
            Else
                Me.rdoTWA.Checked = True
            End If
            Me.chkAlarmFunction.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("AF"))))
            ' grpBT is hidden for other models, and U0, U7, O7 and OP are read only for the two BT
            ' models.
            If model <> "CX-04BT" And model <> "CO-04BT(C-)" Then
                Me.grpBT.Visible = False
            Else
                Me.chkBTFunction.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("U0")))
                Me.chkIrDAAnytime.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("U7"))))
                Me.chkAdvertise.Checked = CBool(dataReader.GetValue(dataReader.GetOrdinal("O7")))
                ' OP field 0 is the priority flag compared as the text "1", and field 1 is the
                ' value for nudOP.
                strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("OP")))
                tempStr2 = strMsg.Split(New Char() {ControlChars.Tab})
                Me.chkPriority.Checked = CBool(IIf(tempStr2(0) = "1", True, False))
                Me.nudOP.Value = CInt(tempStr2(1))
            End If

            Me.chkWakeuop.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("JW"))))
            Me.chkEN.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("EN"))))
            Me.txtWakeup.Text = CStr(dataReader.GetValue(dataReader.GetOrdinal("JH")))

            If CInt(dataReader.GetValue(dataReader.GetOrdinal("AB"))) = 1 Then
                Me.rdoBuzzerHigh.Checked = True
            Else
                Me.rdoBuzzerLow.Checked = True
            End If

            Me.chkDispCalMax.Checked = CBool(CInt(dataReader.GetValue(dataReader.GetOrdinal("PN"))))

            ' B0 holds two integer flags at characters 1 and 3, for stealth and vibration.
            strMsg = CStr(dataReader.GetValue(dataReader.GetOrdinal("B0")))
            Me.chkStealth.Checked = CBool(CInt(Mid(strMsg, 1, 1)))
            Me.chkVibration.Checked = CBool(CInt(Mid(strMsg, 3, 1)))

            ' The first reader is closed before the second query on the same connection.
            dataReader.Close()

            'コメント更新
            sSql = "SELECT ID, [NOTE], OPERATOR"
            sSql += " FROM IDS "
            sSql += " WHERE SERIALNO = " & _
                    oledbCon.Val2SqlStr(Me.txtHeaderSerialNo.Text)
            sSql += "  AND MODEL = " & oledbCon.Val2SqlStr(Me.txtHeaderModel.Text)
            sSql += " ORDER BY LOAD_DATE DESC "

            dataReader = oledbCon.SelectSql(sSql)

            If dataReader.Read = True Then
                ' The newest row's memo and operator replace the values from the first query only
                ' when they are not null. Otherwise the m_ID row's values stay.
                If dataReader.GetValue(1) IsNot DBNull.Value Then
                    Me.txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(1))
                End If
                If dataReader.GetValue(2) IsNot DBNull.Value Then
                    Me.txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(dataReader.GetValue(2))
                End If
            End If

            dataReader.Close()

            ' m_OrgMemo keeps the memo as finally shown, as the base for later comparison.
            m_OrgMemo = txtMemo.Text
        Catch ex As Exception
            ' Any failure is logged with its stack trace and reported with Message000. The
            ' controls filled before the failure keep their new values.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The connection is closed on success and failure alike.
            If oledbCon IsNot Nothing Then
                oledbCon.Disconnect()
            End If
        End Try

        ' Both flags are cleared after the whole load, including the failure path, so the form
        ' starts out as unmodified.
        m_IsModify = False
        m_IsModifyComment = False
    End Sub

    Private Sub csv2IsobutaneNOTable(ByVal Sstr As String)
        Dim eachStr() As String
        Dim posInt As Integer
        Dim selectcnt As Integer = 1
        Dim sdellimiter As String = ControlChars.Tab
        Dim eachString As String
        Dim dev As Welretro
        dev = CType(m_dev, Welretro)

        ' Every entry is first copied from the device, so entries not covered by a text line keep
        ' the device's value.
        For selectcnt = 0 To LP_IsobutaneNo.Length - 1
            LP_IsobutaneNo(selectcnt) = dev.LP_IsobutaneNO(selectcnt)
        Next

        selectcnt = 0
        Do
            ' Only text ending in NewLine is consumed, so a last line with no line break is
            ' ignored and empty input leaves the copied values unchanged.
            posInt = InStr(Sstr, ControlChars.NewLine)
            If posInt = 0 Then Exit Do
            eachString = Mid(Sstr, 1, posInt - 1)
            eachStr = eachString.Split(sdellimiter)
            ' Line k sets entry k from its second tab field. That field must convert to Integer.
            ' More lines than the array length throws an out-of-range error.
            LP_IsobutaneNo(selectcnt) = CType(eachStr(1), Integer)
            selectcnt += 1
            Sstr = Mid(Sstr, posInt + 1)
        Loop
    End Sub

    Private Sub csv2LITable(ByVal Sstr As String)
        Dim eachStr() As String
        Dim posInt As Integer
        Dim selectcnt As Integer = 1
        Dim selectcnt2 As Integer = 0

        Dim sdellimiter As String = ControlChars.Tab
        Dim eachString As String
        Dim dev As Welretro
        dev = CType(m_dev, Welretro)
        Do
            posInt = InStr(Sstr, ControlChars.NewLine)
            If posInt = 0 Then Exit Do
            eachString = Mid(Sstr, 1, posInt - 1)
            eachStr = eachString.Split(sdellimiter)
            ' The names, full scale, digits, decimal point and unit always come from the device.
            ' Only the alarm levels and limits are taken from the text.
            LIData(selectcnt2, selectcnt).Name3 = dev.LIData(selectcnt2, selectcnt).Name3
            LIData(selectcnt2, selectcnt).Name = dev.LIData(selectcnt2, selectcnt).Name
            LIData(selectcnt2, selectcnt).FullScale = dev.LIData(selectcnt2, selectcnt).FullScale
            LIData(selectcnt2, selectcnt).Digit = dev.LIData(selectcnt2, selectcnt).Digit
            LIData(selectcnt2, selectcnt).Point = dev.LIData(selectcnt2, selectcnt).Point
            LIData(selectcnt2, selectcnt).Unit = dev.LIData(selectcnt2, selectcnt).Unit
            ' Fields 7 to 20 hold the alarm levels and limits, in GasTable2Csv's column order.
            LIData(selectcnt2, selectcnt).Warn = CSngComma(eachStr(7))
            LIData(selectcnt2, selectcnt).Alarm = CSngComma(eachStr(8))
            LIData(selectcnt2, selectcnt).AlarmH = CSngComma(eachStr(9))
            LIData(selectcnt2, selectcnt).Stel = CSngComma(eachStr(10))
            LIData(selectcnt2, selectcnt).Twa = CSngComma(eachStr(11))
            LIData(selectcnt2, selectcnt).AutoCal = CSngComma(eachStr(12))
            LIData(selectcnt2, selectcnt).AlarmLoLimit = CSngComma(eachStr(13))
            LIData(selectcnt2, selectcnt).AlarmHiLimit = CSngComma(eachStr(14))
            LIData(selectcnt2, selectcnt).StelLoLimit = CSngComma(eachStr(15))
            LIData(selectcnt2, selectcnt).StelHiLimit = CSngComma(eachStr(16))
            LIData(selectcnt2, selectcnt).TWALoLimit = CSngComma(eachStr(17))
            LIData(selectcnt2, selectcnt).TWAHiLimit = CSngComma(eachStr(18))
            LIData(selectcnt2, selectcnt).CalLoLimit = CSngComma(eachStr(19))
            LIData(selectcnt2, selectcnt).CalHiLimit = CSngComma(eachStr(20))

            ' Index 0 of the second dimension is never written here. Rows fill indexes 1 to 29 of
            ' the first gas group. When the count reaches 30 it resets to 1 and the group index
            ' moves on, so the 30th line lands at (1, 1).
            selectcnt += 1
            If selectcnt = 30 Then
                selectcnt2 += 1
                selectcnt = 1
            End If
            Sstr = Mid(Sstr, posInt + 1)
        Loop
    End Sub

End Class
