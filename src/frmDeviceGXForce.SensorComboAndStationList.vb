' Edits the sensor table and the station and user lists on a device settings form. Drop-down
' editors sit over dgvSensor cells and, on Leave, write their text back into the cell at mCol/mRow
' and set m_IsModify. Choosing a sensor copies that device entry's limits into the row through
' setLIdata; row 0 then updates the HC alias, rows 2 and 3 are kept paired by COH2, and "---(---)"
' blanks the row through UnsetGas. CheckWarnAlarm and CheckMaxMin test entered values against the
' copied limits. Station and user lists are read from the device or moved through text files, and
' m_DoneFormLoad and m_DoNotExec stop change handlers from marking programmatic edits as user
' changes.
Imports System.IO

Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False when a row's thresholds are out of order. For non-oxygen rows Warning must not
    ''' exceed Alarm, and for oxygen rows Warning must not be below Alarm; in both cases Alarm must
    ''' not exceed AlarmH. A pair is compared only when both cells pass IsNumericComma. Example: on
    ''' a non-oxygen row, Warning 50 with Alarm 25 gives False. Any exception is logged to Debug and
    ''' the result so far is returned.
    ''' </summary>
    Private Function CheckWarnAlarm(ByVal GasNo As Integer) As Boolean
        Dim i As Boolean = True
        Dim IsOXY As Boolean = False

        ' IsOXY decides which direction the Warning/Alarm comparison below uses.
        If dgvSensor.Item("SENSOR_TYPE", GasNo).Value = mdlCalibrationStation.SensorTypeEnum.enumSensorOXY Then IsOXY = True

        Try
            If mdlCalibrationStation.IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) And mdlCalibrationStation.IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) Then        'Sep27,2011
                If Not IsOXY Then
                    If (mdlCalibrationStation.CSngComma(dgvSensor.Item("Warning", GasNo).Value) > mdlCalibrationStation.CSngComma(dgvSensor.Item("Alarm", GasNo).Value)) Then i = False
                Else
                    If (mdlCalibrationStation.CSngComma(dgvSensor.Item("Warning", GasNo).Value) < mdlCalibrationStation.CSngComma(dgvSensor.Item("Alarm", GasNo).Value)) Then i = False
                End If
            End If

            If mdlCalibrationStation.IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) And mdlCalibrationStation.IsNumericComma(dgvSensor.Item("AlarmH", GasNo).Value) Then       'Sep27,2011
                If Not IsOXY Then
                    If (mdlCalibrationStation.CSngComma(dgvSensor.Item("Alarm", GasNo).Value) > mdlCalibrationStation.CSngComma(dgvSensor.Item("AlarmH", GasNo).Value)) Then i = False
                Else
                    If (mdlCalibrationStation.CSngComma(dgvSensor.Item("Alarm", GasNo).Value) > mdlCalibrationStation.CSngComma(dgvSensor.Item("AlarmH", GasNo).Value)) Then i = False
                End If
            End If
        Catch ex As Exception
            Debug.Print(" CheckWarnAlarm err ")
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Snaps the bump time to accepted values: 35 becomes 30, 40 or 50 becomes 45, 55 or 80 becomes
    ''' 60, and 70 becomes 90. Setting sender.Value raises ValueChanged again. For example, 40 is
    ''' changed to 45, and on the second pass 45 matches no case, so that pass only sets m_IsModify.
    ''' </summary>
    Private Sub nudBumpTime_ValueChanged(sender As Object, e As EventArgs) Handles nudBumpTime.ValueChanged
        ' Values set while the form loads, or while m_DoNotExec is raised, are not counted as user
        ' edits.
        If m_DoneFormLoad = False Then Exit Sub
        If m_DoNotExec = True Then Exit Sub        'Nov22,2016
        Dim i As Integer = sender.Value
        Select Case i
            Case 40, 50
                sender.Value = 45
            Case 55, 80
                sender.Value = 60
            Case 70
                sender.Value = 90
            Case 35
                sender.Value = 30
        End Select
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Checks that dat lies within the limit pair chosen by Typ. The comparison is made in whole
    ''' DIGIT steps, not in raw Singles. A dat of -101 is accepted at once. Example: DIGIT 0.5, dat
    ''' 3.2, ALARM_LO 1, ALARM_HI 10 and Typ 1 give 6 within 2..20, so the result is True. Any Typ
    ''' without a case is accepted.
    ''' </summary>
    Private Function CheckMaxMin(Gas As Integer, dat As Single, Typ As Integer) As Boolean
        If dat = -101 Then Return True
        Dim dig As Single = dgvSensor.Rows(Gas).Cells("DIGIT").Value
        ' Assigning the quotient to an Integer rounds to the nearest whole number, with ties going
        ' to even, so 2.5 steps becomes 2. DIGIT must be non-zero, or the conversion overflows.
        Dim DiscreteData As Integer = dat / dig
        Dim LowLim As Integer, HiLim As Integer
        Dim Result As Boolean = False
        ' For non-oxygen rows, types 1 to 3 share the ALARM_LO..ALARM_HI range, type 4 uses STEL,
        ' type 5 uses TWA and type 7 uses CAL.
        If dgvSensor.Rows(Gas).Cells("SENSOR_TYPE").Value <> mdlCalibrationStation.SensorTypeEnum.enumSensorOXY Then
            Select Case Typ
                Case 1, 2, 3
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 4
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("STEL_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("STEL_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 5
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("TWA_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("TWA_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 7
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("CAL_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("CAL_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case Else
                    Result = True
            End Select

        Else
            ' Oxygen ranges are tied to neighbouring values. Type 1 runs from the row's Alarm up
            ' to 20, type 2 from ALARM_LO up to Warning, and type 3 from 21.8 up to ALARM_HI.
            ' Example: DIGIT 0.1 and Alarm 18 give type 1 a step range of 180..200.
            Select Case Typ
                Case 1              'oxy dAlarm %
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("Alarm").Value / dig)
                    HiLim = CInt(20 / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 2              'oxy Warning %
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("Warning").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 3              'oxy Alarm %
                    LowLim = CInt(21.8 / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case 7              'oxy CAL_RANGE%
                    LowLim = CInt(dgvSensor.Rows(Gas).Cells("CAL_LO").Value / dig)
                    HiLim = CInt(dgvSensor.Rows(Gas).Cells("CAL_HI").Value / dig)
                    If DiscreteData >= LowLim And DiscreteData <= HiLim Then Result = True
                Case Else
                    Result = True
            End Select
        End If
        Return Result
    End Function

    '-----------------------------------------------------------------------------
    ' Procedure   : cmbSensor_GotFocus
    ' DateTime    : 2004/01/26 11:28
    ' Description : cmbSensor がフォーカスを受けたらそのセンサー名を記録
    '-----------------------------------------------------------------------------
    Private Sub cmbSensor_GotFocus(ByVal sender As Object, e As EventArgs) Handles cmbSensor.GotFocus
        ' Records the combo's index, not its text, when it gains focus. cmbSensor_Leave compares
        ' this value with CheckGasSelect's result to decide whether the row's limits need
        ' reloading.
        m_dgvSensorOrgStr = cmbSensor.SelectedIndex
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : cmbCalGrp_Leave
    ' DateTime    : 2004/01/26 11:37
    ' Description : カレグループ選択時に、変更があればドキュメントを修正済み扱いに
    '-----------------------------------------------------------------------------
    Private Sub cmbCalGrp_Leave(ByVal sender As Object, e As EventArgs) Handles cmbCalGrp.Leave
        ' mCol/mRow name the cell the combo was placed over. The cell is written, and m_IsModify
        ' set, only when the text actually differs; the combo is hidden either way.
        If dgvSensor.Item(mCol, mRow).Value <> cmbCalGrp.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbCalGrp.Text
        End If
        cmbCalGrp.Visible = False
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : cmbSensorOnOff_Leave
    ' DateTime    : 2004/01/26 11:38
    ' Description : マニュアルOnOff選択時に、変更があればドキュメントを修正済み扱いに
    '-----------------------------------------------------------------------------
    Private Sub cmbSensorOnOff_Leave(ByVal sender As Object, e As EventArgs) Handles cmbSensorOnOff.Leave
        ' Follows the same write-back-if-changed pattern as cmbCalGrp_Leave, for the manual on/off
        ' column.
        If dgvSensor.Item(mCol, mRow).Value <> cmbSensorOnOff.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbSensorOnOff.Text
        End If
        cmbSensorOnOff.Visible = False
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : cmbSensor_Leave
    ' DateTime    : 2004/01/26 11:39
    ' Description : センサー選択時に、変更があればドキュメントを修正済み扱いに
    '-----------------------------------------------------------------------------
    Private Sub cmbSensor_Leave(ByVal sender As Object, e As EventArgs) Handles cmbSensor.Leave
        Dim s As String = dgvSensor.Item(mCol, mRow).Value
        ' Nothing is reloaded when the text matches the cell, so leaving the combo without a
        ' change keeps any hand-edited values.
        If dgvSensor.Item(mCol, mRow).Value <> cmbSensor.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbSensor.Text

            Dim GasNo As Integer

            ' "---(---)" is also the name setLIdata produces for an empty device entry.
            ' m_DoNotExec is raised around UnsetGas and COH2 so that handlers which check it
            ' ignore the edits those calls make.
            If cmbSensor.Text = "---(---)" Then     'Jun-04-2009
                m_DoNotExec = True                  'Nov22,2016
                UnsetGas(mRow)
                COH2(mRow, 0)                       'Sep/10/2014
                m_DoNotExec = False                 'Nov22,2016
            Else
                ' The limits are reloaded only when the chosen index differs from the one recorded
                ' at focus time. After that, row 0 refreshes its HC alias, and rows 2 and 3
                ' re-sync their partner row through COH2 with the same index.
                GasNo = CheckGasSelect(mRow)

                If GasNo <> m_dgvSensorOrgStr Then
                    setLIdata(mRow, GasNo)
                    If mRow = 0 Then
                        HCAlias(GasNo)
                    ElseIf mRow = 2 Or mRow = 3 Then        'CO or H2 selected Sep/04-2014
                        COH2(mRow, GasNo)
                    End If
                End If
            End If
        End If
        cmbSensor.Visible = False
    End Sub

    ''' <summary>
    ''' Blanks a row. It sets the full name to "---(---)" and fills every column from 1 upward with
    ''' "*****", except columns 6 and 8 to 13, which keep their values. Column 0 is never touched.
    ''' </summary>
    Private Sub UnsetGas(gas As Integer)

        dgvSensor.Item("SensorFullName", gas).Value = "---(---)"
        Dim c As Integer
        For c = 1 To dgvSensor.ColumnCount - 1
            Select Case c
                Case 6, 8, 9, 10, 11, 12, 13           'Don't set spn,hcalt & sensor type'Mar/13,2014
                Case Else
                    dgvSensor.Item(c, gas).Value = "*****"
            End Select
        Next c

        ' The HC alternative combo is reset to its first entry only for row 0, but it is disabled
        ' whichever row is unset.
        If gas = 0 Then  'HCAlt combo box set in Idle in the case HC in UK        'Apr04,2023
            cmbHcAlt.SelectedIndex = 0
        End If
        cmbHcAlt.Enabled = False

        Return
    End Sub

    ''' <summary>
    ''' Keeps rows 2 and 3 consistent for paired sensors, where row 2 holds "H2_CO-H2" and row 3
    ''' holds "CO_CO-H2". When one row gets its half of the pair, the other row is loaded with the
    ''' same idx unless it already has its half, and row 2's cells 1 to 5 take the row-header
    ''' colour. When a non-paired gas is chosen, the partner row is unset if it still holds its half
    ''' or if the chosen name contains "SINGLE", and row 2's colours return to the default. Rows
    ''' other than 2 and 3 are ignored.
    ''' </summary>
    Private Sub COH2(ByVal gas As Integer, idx As Integer)
        If gas = 2 Then                                             'CO selected   'Sep/04-2014
            If dgvSensor.Item("GASNAME", gas).Value = "H2_CO-H2" Then           'Sep/04-2014
                For c = 1 To 5
                    dgvSensor.Rows(gas).Cells(c).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next c
                ' The partner row is loaded only when it does not already hold its half, so values
                ' already edited there survive.
                If dgvSensor.Item("GASNAME", gas + 1).Value <> "CO_CO-H2" Then  'if opposite gas in manual setting, update
                    setLIdata(gas + 1, idx)
                End If
            Else                                                    'CO selected; Generic CO selected             'Sep/04-2014
                For c = 1 To 5
                    dgvSensor.Rows(gas).Cells(c).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                Next c
                If (dgvSensor.Item("GASNAME", gas + 1).Value = "CO_CO-H2") Or _
                   (InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") <> 0) Then    'if opposite gas in manual setting, unset       'Aug/26/2016
                    UnsetGas(gas + 1)
                End If
            End If
        ElseIf gas = 3 Then
            ' Row 3 holding its half of the pair mirrors row 2's case, but the colour change is
            ' applied to row 2, and only when row 2 is reloaded.
            If dgvSensor.Item("GASNAME", gas).Value = "CO_CO-H2" Then 'H2 selected                ''Sep/04-2014
                If dgvSensor.Item("GASNAME", gas - 1).Value <> "H2_CO-H2" Then  'if opposite gas in manual setting, update
                    setLIdata(gas - 1, idx)
                    For c = 1 To 5
                        dgvSensor.Rows(gas - 1).Cells(c).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    Next c
                End If
            Else                                                                                        'H2 selected'Sep/04-2014
                ' Unsetting row 2 also restores row 2's default colours, so the row-header colour
                ' cannot outlive the pair.
                If (dgvSensor.Item("GASNAME", gas - 1).Value = "H2_CO-H2") Or _
                   (InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") <> 0) Then    'if opposite gas in manual setting, unset       'Aug/26/2016
                    UnsetGas(gas - 1)
                    For c = 1 To 5
                        dgvSensor.Rows(gas - 1).Cells(c).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                    Next c
                End If
            End If
        End If
    End Sub


    '-----------------------------------------------------------------------------
    ' Procedure   : setLIdata
    ' DateTime    : 2004/01/13 16:08
    ' Description : GasNoにindexのLIデータをセット
    '-----------------------------------------------------------------------------
    Private Sub setLIdata(ByVal gas As Integer, ByVal idx As Integer)
        ' Copies device entry LIData(gas, idx) into row gas. Display columns are formatted by
        ' GasValueAtFormat using the entry's Point. The raw limit pairs, scale, point, digit and
        ' name are copied as they are, and these raw limits are what CheckMaxMin reads. m_dev must
        ' be a GXForce, or the cast throws.
        Dim dev As GXForce = CType(m_dev, GXForce)

        Dim sSensorName As String

        ' A name made of asterisks marks an empty entry, and it is shown as "---(---)". Otherwise
        ' the name is built as Name(formatted FullScale followed by the Unit value as stored),
        ' while the UNIT column gets StrUnitCode's conversion of that value.
        If dev.LIData(gas, idx).Name = "**********" Then
            sSensorName = "---(---)"
        Else
            sSensorName = dev.LIData(gas, idx).Name & "(" & _
                          mdlCalibrationStation.g_ClsOther.GasValueAtFormat( _
                          dev.LIData(gas, idx).FullScale, _
                          dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False) & _
                          dev.LIData(gas, idx).Unit & ")"
        End If
        dgvSensor.Item("SensorFullName", gas).Value = sSensorName
        dgvSensor.Item("Warning", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat( _
            dev.LIData(gas, idx).Warn, _
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)        'Sep27,2011
        dgvSensor.Item("Alarm", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat( _
            dev.LIData(gas, idx).Alarm, _
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
        dgvSensor.Item("AlarmH", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat(
            dev.LIData(gas, idx).AlarmH,
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
        dgvSensor.Item("STEL", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat(
            dev.LIData(gas, idx).Stel,
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
        dgvSensor.Item("TWA", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat( _
            dev.LIData(gas, idx).Twa, _
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)       'Sep27,2011
        dgvSensor.Item("AUTO_CAL", gas).Value = mdlCalibrationStation.g_ClsOther.GasValueAtFormat(
            dev.LIData(gas, idx).AutoCal,
            dev.LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
        dgvSensor.Item("ALARM_LO", gas).Value = dev.LIData(gas, idx).AlarmLoLimit
        dgvSensor.Item("ALARM_HI", gas).Value = dev.LIData(gas, idx).AlarmHiLimit
        dgvSensor.Item("STEL_LO", gas).Value = dev.LIData(gas, idx).StelLoLimit
        dgvSensor.Item("STEL_HI", gas).Value = dev.LIData(gas, idx).StelHiLimit
        dgvSensor.Item("TWA_LO", gas).Value = dev.LIData(gas, idx).TWALoLimit
        dgvSensor.Item("TWA_HI", gas).Value = dev.LIData(gas, idx).TWAHiLimit
        dgvSensor.Item("CAL_LO", gas).Value = dev.LIData(gas, idx).CalLoLimit
        dgvSensor.Item("CAL_HI", gas).Value = dev.LIData(gas, idx).CalHiLimit
        dgvSensor.Item("FULL_SCALE", gas).Value = dev.LIData(gas, idx).FullScale
        dgvSensor.Item("POINT", gas).Value = dev.LIData(gas, idx).Point
        dgvSensor.Item("DIGIT", gas).Value = dev.LIData(gas, idx).Digit
        dgvSensor.Item("UNIT", gas).Value = mdlCalibrationStation.g_ClsOther.StrUnitCode(dev.LIData(gas, idx).Unit)
        dgvSensor.Item("GASNAME", gas).Value = dev.LIData(gas, idx).Name
        ' The sensor type comes from the row's position, not from the entry: row 0 is IR, row 1 is
        ' MBF, and every other row is EC.
        Select Case gas
            Case 0
                dgvSensor.Item("SENSOR_TYPE", gas).Value = mdlCalibrationStation.SensorTypeEnum.enumSensorIR
            Case 1
                dgvSensor.Item("SENSOR_TYPE", gas).Value = mdlCalibrationStation.SensorTypeEnum.enumSensorMBF
            Case Else
                dgvSensor.Item("SENSOR_TYPE", gas).Value = mdlCalibrationStation.SensorTypeEnum.enumSensorEC
        End Select
        dgvSensor.Refresh()
    End Sub

    ''' <summary>
    ''' Any edit to the password or SPE number boxes after loading marks the settings as modified.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles _
        txtUserPassword.TextChanged, txtMaintePassword.TextChanged, txtSPENo.TextChanged

        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec = True Then Exit Sub        'Nov22,2016
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Changes to the battery or pump dates after loading mark the settings as modified.
    ''' </summary>
    Private Sub dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpBattery.ValueChanged, dtpPump.ValueChanged
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec = True Then Exit Sub        'Nov22,2016
        m_IsModify = True
    End Sub

#Region "User & Station"

    '-----------------------------------------------------------------------------
    ' Procedure   : btnReadStation_Click
    ' DateTime    : 2004/01/09 10:59
    ' Description : Stationを読み込み
    '-----------------------------------------------------------------------------
    Private Sub btnReadStation_Click(sender As Object, e As EventArgs) Handles btnReadStation.Click

        ' Reads station IDs from the device matched by the header serial number and model. A
        ' non-zero return shows Message061 and stops; Finally still runs, but Db is still Nothing
        ' at that point. On success, the list is converted to tab-separated text, passed to
        ' setStation, and m_StationIDRead is set. Any exception is logged, an open transaction is
        ' rolled back, and the connection is always closed.
        Dim Db As DockingE2.General.OleDbCon = Nothing
        Dim sMsg As String
        Try
            Cursor = Cursors.WaitCursor
            ' If no device matches, dev is Nothing, and the next call throws an exception that the
            ' Catch logs.
            Dim dev As GXForce = CType(mdlCalibrationStation.g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GXForce)
            Dim ret As Integer = dev.StationIDRead
            If ret <> 0 Then
                sMsg = g_ClsAppMessage.GetMessage("Message061") 'Apr05-2016
                MsgBox(sMsg)
                Return
            End If
            Dim s As String
            Db = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            Db.BeginTrans()
            s = dev.StationList2Csv(vbTab)
            Db.CommitTrans()
            setStation(s)
            ' SelectedItem only takes effect when the current station ID text equals one of the
            ' loaded items.
            cmbStationID.SelectedItem = txtStationID.Text
            m_StationIDRead = True
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            If Db IsNot Nothing Then Db.RollbackTrans()
        Finally

            If Db IsNot Nothing Then
                Db.Disconnect()
                Db = Nothing
            End If
            Cursor = Cursors.Default
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : btnReadUser_Click
    ' DateTime    : 2004/01/09 14:04
    ' Description : データベースuserテーブルを読み込み
    '-----------------------------------------------------------------------------
    Private Sub btnReadUser_Click(sender As Object, e As EventArgs) Handles btnReadUser.Click

        ' Follows the same read pattern as btnReadStation_Click but for user IDs, filling the list
        ' through setUser and setting m_UserIDRead.
        Dim Db As DockingE2.General.OleDbCon = Nothing
        Dim sMsg As String

        Try
            Cursor = Cursors.WaitCursor
            Dim dev As GXForce = CType(mdlCalibrationStation.g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GXForce)
            Dim ret As Integer = dev.UserIDRead
            If ret <> 0 Then
                sMsg = g_ClsAppMessage.GetMessage("Message061") 'Apr05-2016
                MsgBox(sMsg)
                Return
            End If
            Dim s As String
            Db = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            Db.BeginTrans()
            s = dev.UserList2Csv(vbTab)
            Db.CommitTrans()
            setUser(s)
            cmbUserID.SelectedItem = txtUserID.Text
            m_UserIDRead = True

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            If Db IsNot Nothing Then Db.RollbackTrans()
        Finally

            If Db IsNot Nothing Then
                Db.Disconnect()
                Db = Nothing
            End If
            Cursor = Cursors.Default
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : btnStationExport_Click
    ' DateTime    : 2004/01/09 10:59
    ' Description : ステーションの内容をCSVに書式を変えて出力
    '-----------------------------------------------------------------------------
    Private Sub btnStationExport_Click(sender As Object, e As EventArgs) Handles btnStationExport.Click
        ' Writes each station row as number, separator, name and newline, using the system default
        ' encoding. The import handler drops the first field and rejoins the rest, so an exported
        ' file reads back with the names unchanged.
        Dim sDate As String
        Using dlg = New SaveFileDialog
        dlg.InitialDirectory = StartupDirectory
        dlg.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        dlg.FilterIndex = 2
        dlg.RestoreDirectory = True
        dlg.FileName = "Station.csv"

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim fs As New FileStream(dlg.FileName, FileMode.Create)
            Dim w As New StreamWriter(fs, System.Text.Encoding.Default)
            For i As Integer = 0 To dgvStation.Rows.Count - 1
                sDate = dgvStation.Rows(i).Cells(0).Value & separator() & dgvStation.Rows(i).Cells(1).Value & vbNewLine
                w.Write(sDate)
            Next
            w.Close()
            MsgBox("Export Complete")
        End If

        End Using
    End Sub

    '-----------------------------------------------------------------------------
    ' Procedure   : btnStationImport_Click
    ' DateTime    : 2004/01/09 10:59
    ' Description : ステーションの内容をCSVから書式を変えて入力
    '-----------------------------------------------------------------------------
    Private Sub btnStationImport_Click(sender As Object, e As EventArgs) Handles btnStationImport.Click
        ' Replaces the station grid and combo with the contents of a chosen file. It reads at most
        ' 128 stations, then flags each name in red if checkE2string rejects it or it is longer
        ' than 16 characters, and otherwise in white.
        Dim sDate As String
        Dim sVal() As String

        Using dlg = New OpenFileDialog
        dlg.InitialDirectory = StartupDirectory
        dlg.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        dlg.FilterIndex = 2
        dlg.RestoreDirectory = True

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim fs As StreamReader = _
            New StreamReader(dlg.FileName, System.Text.Encoding.Default)
            Try
            ' The grid and combo are cleared before reading, so a failure while reading leaves
            ' them empty. The Finally only closes the reader and does not catch the error.
            dgvStation.Rows.Clear()
            cmbStationID.Items.Clear()

            Dim i As Integer = 0
            Do While True
                sDate = fs.ReadLine
                If sDate Is Nothing Then Exit Do
                ' Field 0 of each line is dropped and rows are renumbered from 1. A line without
                ' a separator is skipped. Fields after the second are joined
                ' back with the separator, so a name that contains it survives a round trip. With
                ' a comma separator, a first line "7,AB,C" becomes row 1 named "AB,C".
                sVal = sDate.Split(separator())
                If sVal.Length < 2 Then Continue Do
                dgvStation.Rows.Add()
                dgvStation.Item(0, i).Value = i + 1
                dgvStation.Item(1, i).Value = sVal(1)             'Aug/24,2021

                For j As Integer = 2 To sVal.Length - 1
                    dgvStation.Item(1, i).Value = dgvStation.Item(1, i).Value & separator() & sVal(j)
                Next
                cmbStationID.Items.Add(dgvStation.Item(1, i).Value)
                i += 1
                ' The check runs after the increment, so reading stops once 128 rows have been
                ' added.
                If i > 127 Then Exit Do
            Loop
            Finally
            fs.Close()
            End Try

            ' i is reused here to validate every row that was added.
            For i = 0 To dgvStation.Rows.Count - 1
                Const OnlyDisplay As Boolean = True
                Const Quotes As Boolean = True
                ' Or evaluates both conditions for every row. Len of an empty cell is 0, so an
                ' empty cell can fail only through checkE2string.
                If Not checkE2string(dgvStation.Item(1, i).Value, OnlyDisplay, Quotes) Or _
                    Len(dgvStation.Item(1, i).Value) > 16 Then   'Nov12,2019
                    dgvStation.Item(1, i).Style.BackColor = Color.Red
                Else
                    dgvStation.Item(1, i).Style.BackColor = Color.White
                End If
            Next
            ' Export is enabled and m_StationIDRead is set after any file is chosen, even one that
            ' produced no rows.
            btnStationExport.Enabled = True
            cmbStationID.Visible = True
            cmbStationID.SelectedItem = txtStationID.Text
            m_IsModify = True
            m_StationIDRead = True
        End If

        End Using
    End Sub

#End Region


End Class
