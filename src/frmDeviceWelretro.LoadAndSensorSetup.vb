' Sets up a form for one device's settings: on load it fixes the tab order, fills the sensor grid
' for the PORT row keyed by m_ID, and shows option tabs according to the password level.
' initSensor reads both sensors' fields in one SELECT, 19 fields per sensor, and writes one grid
' row per sensor. It sizes its row array from the grid's column count and looks cells up by the
' column names that SensorSetup gives, so SensorSetup must run before it. m_DoneFormLoad is False
' for the whole of the load and set True only at its end. On closing with unsaved changes, the
' user confirms, and the form then turns polling back on for the device's cradle.
Option Strict Off
Option Explicit On

Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

#Region "Property"
    ''' <summary>
    ''' The same key that initSensor uses in its WHERE clause on the PORT table.
    ''' </summary>
    ReadOnly Property Id() As Integer
        Get
            Id = m_ID
        End Get
    End Property

#End Region

    Private Sub frmDevice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays False until the last line of the load handler, so anything that checks it can tell
        ' the load is still in progress.
        m_DoneFormLoad = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Sets the minimum size to the size the form opens at, so the user can enlarge the form
        ' but not shrink it below that.
        Dim pSize As Size
        pSize.Width = Me.Width
        pSize.Height = Me.Height
        Me.MinimumSize = pSize
        Me.Font = g_Setting.Font

        Me.btnViewLogs.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\MainLog.gif"))

        ' Fixes the order of the instrument tabs whatever the designer order was.
        ' Mono throws when the page being removed holds the focus.
        tabInstrument.Focus()
        tabInstrument.TabPages.Clear()
        tabInstrument.TabPages.Add(tpgParameterSetting)
        tabInstrument.TabPages.Add(tpgSensorSetting)
        tabInstrument.TabPages.Add(tpgStationUser)

        Call RefreshDevice()
        Call initSensor()
        ' The grid is empty when the sensor read failed. Column 1 is Warning, the first value column.
        If dgvSensor.Rows.Count > 0 Then
            dgvSensor.CurrentCell = dgvSensor.Item(1, 0)
        End If
        Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\04.ico")
        ' The title comes from the serial number text box, so that box must already be filled when
        ' this line runs.
        Me.Text = Me.txtHeaderSerialNo.Text
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' The option tabs are rebuilt from nothing for each password level; a level that matches
        ' no Case gets no option tabs at all.
        tabOption.TabPages.Clear()
        Select Case Me.m_PasswordType
            Case PasswordTypeEnum.enumUser
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                Me.chkAsAlarmDefault.Checked = False
                ' At user level, columns 10 and 11 (SENSOR_DATE, MAINTE_DATE) are hidden. This
                ' overrides the destination-based visibility that SensorSetup sets for column 11.
                For i As Integer = 10 To 11
                    Me.dgvSensor.Columns(i).Visible = False
                Next i
                ' Zero suppress (12) and zero follower (13) stay visible only when their matching
                ' display checkbox is already checked.
                If Me.chkDispSuppress.Checked = False Then
                    Me.dgvSensor.Columns(12).Visible = False
                End If
                If Me.chkDispFollower.Checked = False Then
                    Me.dgvSensor.Columns(13).Visible = False
                End If

            Case PasswordTypeEnum.enumMaintenance
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                tabOption.TabPages.Add(Mainte)
                Me.chkAsAlarmDefault.Checked = False
            ' Adjust level gets only the gas selection tab and none of the display or user tabs.
            Case PasswordTypeEnum.enumAdjust
                tabOption.TabPages.Add(GasSelect)
                Me.chkAsAlarmDefault.Checked = False
            Case PasswordTypeEnum.enumFactory
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                tabOption.TabPages.Add(Mainte)
                tabOption.TabPages.Add(GasSelect)
                tabOption.TabPages.Add(Factory)
                ' Factory is the only level that checks the alarm default box, makes it visible
                ' and shows the hidden panel.
                Me.chkAsAlarmDefault.Checked = True
                Me.chkAsAlarmDefault.Visible = True
                Me.pnlHidden.Visible = True
        End Select
        m_DoneFormLoad = True
    End Sub

    Private Sub frmDevice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Uses Or, not OrElse, but both sides are plain flags. When nothing was modified the form
        ' closes without prompting, and polling is not touched.
        If m_IsModify Or m_IsModifyComment Then
            Dim pMsg As String = g_ClsAppMessage.GetMessage("Message056")
            Dim ans As System.Windows.Forms.DialogResult = MessageBox.Show(pMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If ans = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            Else
                ' Finds the device by serial number plus model from the header boxes. OK
                ' re-enables polling on its cradle; Cancel keeps the form open.
                Dim Dev As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
                If Not Dev Is Nothing Then
                    Dev.Cradle.EnablePolling = True
                End If
            End If
        End If
    End Sub

    Private Sub initSensor()
        Dim DBCon As General.OleDbCon = Nothing
        Try
            DBCon = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            ' Builds the column list for sensors 1 and 2, e.g.
            ' GASNAME1,FULL_SCALE1,…,BUMP_DATE1,GASNAME2,…,BUMP_DATE2. The IIf leaves the comma
            ' off the last field so " FROM PORT" follows cleanly.
            Dim maxSensor As Integer = 2
            Dim strSQL As String = "SELECT "
            Dim iSensor As Integer
            For iSensor = 1 To maxSensor
                strSQL &= "GASNAME" & iSensor & ","
                strSQL &= "FULL_SCALE" & iSensor & ","
                strSQL &= "POINT" & iSensor & ","
                strSQL &= "DIGIT" & iSensor & ","
                strSQL &= "UNIT" & iSensor & ","
                strSQL &= "WARNING" & iSensor & ","
                strSQL &= "ALARM" & iSensor & ","
                strSQL &= "ALARM_H" & iSensor & ","
                strSQL &= "STEL" & iSensor & ","
                strSQL &= "TWA" & iSensor & ","
                strSQL &= "AUTO_CAL" & iSensor & ","
                strSQL &= "CAL_DATE" & iSensor & ","
                strSQL &= "SENSOR_TYPE" & iSensor & ","
                strSQL &= "CAL_GROUP" & iSensor & ","
                strSQL &= "SENSOR_DATE" & iSensor & ","
                strSQL &= "MAINTE_DATE" & iSensor & ","
                strSQL &= "ZERO_SUPPRESS" & iSensor & ","
                strSQL &= "ZERO_FOLLOWER" & iSensor & ","
                strSQL &= "BUMP_DATE" & iSensor & IIf(iSensor = maxSensor, "", ",")
            Next iSensor
            strSQL &= " FROM PORT"
            strSQL &= "  WHERE ID = " & m_ID
            Dim iSel As System.Data.OleDb.OleDbDataReader = DBCon.SelectSql(strSQL)
            ' The result of Read is not checked. If no row matches, the first GetValue throws, and
            ' the Catch logs and reports it after the grid has already been cleared.
            iSel.Read()
            dgvSensor.Rows.Clear()
            ' The number of fields selected per sensor. A field's ordinal is iSensor * 19 plus its
            ' position in the SELECT order; for example, ALARM of the second sensor is 1 * 19 + 6
            ' = 25.
            Dim iCount As Integer = 19
            Dim data(dgvSensor.Columns.Count - 1) As String
            For iSensor = 0 To maxSensor - 1
                ' A gas name of "---" marks an empty sensor slot. That row's name cell becomes
                ' "---(---)" instead of name(full scale and unit).
                If iSel.GetValue(iSensor * iCount) = "---" Then
                    data(0) = "---(---)"
                Else
                    data(0) = iSel.GetValue(iSensor * iCount) & "(" & g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 1), iSel.GetValue(iSensor * iCount + 2)) & g_ClsOther.CodeUnitStr(iSel.GetValue(iSensor * iCount + 4)) & ")"
                End If
                ' Warning, Alarm, AlarmH, STEL and TWA are all formatted with the sensor's POINT
                ' field, the same one used for the full scale.
                data(1) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 5), iSel.GetValue(iSensor * iCount + 2))
                data(2) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 6), iSel.GetValue(iSensor * iCount + 2))
                data(3) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 7), iSel.GetValue(iSensor * iCount + 2))
                data(4) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 8), iSel.GetValue(iSensor * iCount + 2))
                data(5) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 9), iSel.GetValue(iSensor * iCount + 2))
                ' Turns the numeric CAL_GROUP into a letter: 0 gives "A" and 2 gives "C".
                data(6) = Chr(AscW("A") + iSel.GetValue(iSensor * iCount + 13))
                If iSel.GetValue(iSensor * iCount) = "---" Then
                    ' For an empty slot, both calibration columns show -121 formatted like a gas
                    ' value instead of the stored AUTO_CAL and CAL_DATE.
                    data(7) = g_ClsOther.GasValueAtFormat(-121, iSel.GetValue(iSensor * iCount + 2))
                    data(8) = g_ClsOther.GasValueAtFormat(-121, iSel.GetValue(iSensor * iCount + 2))
                Else
                    data(7) = g_ClsOther.GasValueAtFormat(iSel.GetValue(iSensor * iCount + 10), iSel.GetValue(iSensor * iCount + 2))
                    data(8) = Format(iSel.GetValue(iSensor * iCount + 11), "G")
                End If
                data(9) = Format(iSel.GetValue(iSensor * iCount + 18), "G")
                data(10) = iSel.GetValue(iSensor * iCount + 14)
                data(11) = iSel.GetValue(iSensor * iCount + 15)
                ' Only a stored value of 1 shows "On"; any other value shows "Off".
                data(12) = IIf(iSel.GetValue(iSensor * iCount + 16) = 1, "On", "Off")
                data(13) = IIf(iSel.GetValue(iSensor * iCount + 17) = 1, "On", "Off")
                ' The hidden limit columns 14 to 21 (ALARM_LO through CAL_HI) start at 0 for every
                ' sensor.
                data(14) = 0
                data(15) = 0
                data(16) = 0
                data(17) = 0
                data(18) = 0
                data(19) = 0
                data(20) = 0
                data(21) = 0
                ' Hidden columns 22 to 27 keep the raw FULL_SCALE, POINT, DIGIT, UNIT, SENSOR_TYPE
                ' and GASNAME values. The later checks by name, such as SENSOR_TYPE and GASNAME,
                ' read these unformatted values.
                data(22) = iSel.GetValue(iSensor * iCount + 1)
                data(23) = iSel.GetValue(iSensor * iCount + 2)
                data(24) = iSel.GetValue(iSensor * iCount + 3)
                data(25) = iSel.GetValue(iSensor * iCount + 4)
                data(26) = iSel.GetValue(iSensor * iCount + 12)
                data(27) = iSel.GetValue(iSensor * iCount + 0)
                dgvSensor.Rows.Add(data)
            Next iSensor
            iSel.Close()
            cmbSensor.Visible = False

            For i As Integer = 0 To dgvSensor.Rows.Count - 1
                ' Cells that are shaded with the row header colour are read as not editable. The
                ' name column always gets this shading, and its column is read-only from
                ' SensorSetup.
                dgvSensor.Rows(i).Cells(0).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                dgvSensor.Rows(i).Cells(8).ReadOnly = True
                dgvSensor.Rows(i).Cells(8).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                ' With maxSensor at 2, this test holds for every row, so STEL and TWA are
                ' read-only on both sensors.
                If i < 2 Then
                    dgvSensor.Rows(i).Cells(4).ReadOnly = True
                    dgvSensor.Rows(i).Cells(4).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    dgvSensor.Rows(i).Cells(5).ReadOnly = True
                    dgvSensor.Rows(i).Cells(5).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                End If
                dgvSensor.Rows(i).Cells(9).ReadOnly = True
                dgvSensor.Rows(i).Cells(9).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            Next i

            'Grayed out 'Zero-follower' for oxygen sensor
            If dgvSensor.Item("SENSOR_TYPE", 0).Value = SensorTypeEnum.enumSensorOXY Then
                ' Only the colour changes here; the zero follower cell does not get its ReadOnly
                ' flag set in this method.
                dgvSensor.Rows(0).Cells(13).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            ElseIf dgvSensor.Item("SENSOR_TYPE", 1).Value = SensorTypeEnum.enumSensorOXY Then
                dgvSensor.Rows(1).Cells(13).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            End If

            'Grayed out alarm settings for H2-CO sensor
            If dgvSensor.Item("GASNAME", 1).Value = "H2_CO-H2" Then
                ' Shades columns 1 to 4 (Warning, Alarm, AlarmH, STEL) of the second sensor row
                ' only.
                For i As Integer = 1 To 4
                    dgvSensor.Rows(1).Cells(i).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next i
            End If

        Catch ex As Exception
            ' Any failure, including a missing row or a bad value, is logged with its stack trace
            ' and shown as a generic error. The grid may be left partly filled.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim pMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(pMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on failure, so the connection is always released once it has
            ' been opened.
            If Not DBCon Is Nothing Then
                DBCon.Disconnect()
                DBCon = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Defines the grid layout that initSensor fills. initSensor's data array follows these 28
    ''' column positions one for one, and its lookups by name depend on the names set here.
    ''' </summary>
    Private Sub SensorSetup()

        With dgvSensor
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = False

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False

            .ColumnHeadersVisible = True
            .RowHeadersVisible = False

            .ReadOnly = True

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            ' Row height follows the auto-sized header height plus 8 pixels.
            .RowTemplate.Height = .ColumnHeadersHeight + 8
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            .ColumnCount = 28
            .Columns(0).Name = "SensorFullName"
            .Columns(0).HeaderText = g_ClsAppMessage.GetMessage("String536")
            .Columns(0).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(0).ReadOnly = True
            .Columns(1).Name = "Warning"
            .Columns(2).Name = "Alarm"
            .Columns(3).Name = "AlarmH"
            .Columns(4).Name = "STEL"
            .Columns(5).Name = "TWA"
            .Columns(6).Name = "CAL_GROUP"
            .Columns(6).HeaderText = g_ClsAppMessage.GetMessage("String528")
            .Columns(7).Name = "AUTO_CAL"
            .Columns(7).HeaderText = g_ClsAppMessage.GetMessage("String529")
            .Columns(8).Name = "CAL_DATE"
            .Columns(8).HeaderText = g_ClsAppMessage.GetMessage("String530")
            .Columns(9).Name = "BUMP_DATE"
            .Columns(9).HeaderText = g_ClsAppMessage.GetMessage("String531")
            .Columns(10).Name = "SENSOR_DATE"
            .Columns(10).HeaderText = g_ClsAppMessage.GetMessage("String532")
            .Columns(11).Name = "MAINTE_DATE"
            .Columns(11).HeaderText = g_ClsAppMessage.GetMessage("String533")
            .Columns(12).Name = "ZERO_SUPPRESS"
            .Columns(12).HeaderText = g_ClsAppMessage.GetMessage("String534")
            .Columns(13).Name = "ZERO_FOLLOWER"
            .Columns(13).HeaderText = g_ClsAppMessage.GetMessage("String535")

            .Columns(14).Name = "ALARM_LO"
            .Columns(15).Name = "ALARM_HI"
            .Columns(16).Name = "STEL_LO"
            .Columns(17).Name = "STEL_HI"
            .Columns(18).Name = "TWA_LO"
            .Columns(19).Name = "TWA_HI"
            .Columns(20).Name = "CAL_LO"
            .Columns(21).Name = "CAL_HI"

            .Columns(22).Name = "FULL_SCALE"
            .Columns(23).Name = "POINT"
            .Columns(24).Name = "DIGIT"
            .Columns(25).Name = "UNIT"
            .Columns(26).Name = "SENSOR_TYPE"
            .Columns(27).Name = "GASNAME"
            ' Columns 14 to 27 hold limits and raw values that are kept only for the code to use,
            ' so they are never shown.
            For i As Integer = 14 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next
            ' MAINTE_DATE is shown only for destination index 0 or 3. The user-level branch in the
            ' load handler hides it again in any case.
            If (cmbDestination.SelectedIndex = 0) Or (cmbDestination.SelectedIndex = 3) Then
                .Columns(11).Visible = True
            Else
                .Columns(11).Visible = False
            End If

            ' Turning off sorting keeps row 0 as sensor 1 and row 1 as sensor 2. initSensor's
            ' row-by-index styling depends on that order.
            For i As Integer = 0 To .ColumnCount - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End With
    End Sub

End Class
