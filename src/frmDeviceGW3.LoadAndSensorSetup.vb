' Loads the device settings form: on load it rebuilds the tab order, refreshes the device, fills a
' two-row sensor grid from the PORT table and then adds option tabs according to the password
' level. initSensor writes cells by index and looks some up by column name, so it relies on the
' 28-column layout that SensorSetup builds. Hidden columns 14 to 27 hold raw or fixed values
' beside the formatted visible ones. On closing with unsaved changes the user must confirm, and
' confirming turns polling back on for the device's cradle.
Imports DockingE2.General
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The same m_ID value selects the PORT row in initSensor's query.
    ''' </summary>
    Public ReadOnly Property Id() As Integer
        Get
            Return m_ID
        End Get
    End Property

    Private Sub frmDevice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iColumnIndx As Integer

        ' Held False for the whole load and set True only after the option tabs are built.
        m_DoneFormLoad = False
        Cursor.Current = Cursors.WaitCursor

        ' Using the form's current size as the minimum keeps the user from shrinking it below its
        ' starting layout.
        Dim FormSize As Size
        FormSize.Width = Width
        FormSize.Height = Height
        Me.MinimumSize = FormSize

        Me.Font = g_Setting.Font
        btnViewLogs.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\MainLog.gif"))

        ' Clearing and re-adding fixes the tab order as parameters, sensors, station user.
        ' Mono throws when the page being removed holds the focus.
        tabInstrument.Focus()
        tabInstrument.TabPages.Clear()
        tabInstrument.TabPages.Add(tpgParameterSetting)
        tabInstrument.TabPages.Add(tpgSensorSetting)
        tabInstrument.TabPages.Add(tpgStationUser)

        ' RefreshDevice runs before initSensor and before the header text is copied to the title,
        ' so header fields such as txtHeaderSerialNo are read after it has run.
        RefreshDevice()

        initSensor()
        ' Needs row 0 and column 1 to exist. If initSensor left the grid empty, no cell is
        ' selected.
        If dgvSensor.Rows.Count > 0 Then dgvSensor.CurrentCell = dgvSensor(1, 0)

        Me.Icon = New Icon(Application.StartupPath + "\bmp\GW3.ico")

        '''''''' Header Setting
        Me.Text = txtHeaderSerialNo.Text

        Cursor.Current = Cursors.Default

        ' Add Tabpage
        tabOption.TabPages.Clear()

        ' The password level decides which option tabs appear; any value other than 2 to 5 leaves
        ' tabOption empty. Only level 5 checks chkAsAlarmDefault and shows it along with
        ' pnlHidden.
        Select Case m_PasswordType
            Case 2
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                chkAsAlarmDefault.Checked = False
                ' Level 2 hides SENSOR_DATE and MAINTE_DATE. It also hides the zero-suppress and
                ' zero-follower columns unless their display checkboxes are checked.
                For iColumnIndx = 10 To 11
                    dgvSensor.Columns(iColumnIndx).Visible = False
                Next
                If (chkDispSuppress.Checked = False) Then dgvSensor.Columns(12).Visible = False
                If (chkDispFollower.Checked = False) Then dgvSensor.Columns(13).Visible = False

            Case 3
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                tabOption.TabPages.Add(Mainte)
                chkAsAlarmDefault.Checked = False

            Case 4
                tabOption.TabPages.Add(GasSelect)
                chkAsAlarmDefault.Checked = False

            Case 5
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                tabOption.TabPages.Add(Mainte)
                tabOption.TabPages.Add(GasSelect)
                tabOption.TabPages.Add(Factory)
                chkAsAlarmDefault.Checked = True
                chkAsAlarmDefault.Visible = True
                pnlHidden.Visible = True
        End Select

        m_DoneFormLoad = True
    End Sub

    Private Sub frmDevice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Either pending-change flag triggers the prompt; with neither set the form closes
        ' silently.
        If m_IsModify Or m_IsModifyComment Then

            Dim _Msg = g_ClsAppMessage.GetMessage("Message056")
            Dim btn = MessageBox.Show(_Msg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            If btn = DialogResult.Cancel Then

                ' Cancelling keeps the form open and leaves polling unchanged.
                e.Cancel = True

            Else

                ' The live device is looked up by the serial number and model shown in the header.
                ' If none is found, the form still closes without re-enabling polling.
                Dim _Dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

                If _Dev IsNot Nothing Then
                    _Dev.Cradle.EnablePolling = True
                End If

            End If

        End If

    End Sub

    Private Sub initSensor()

        Dim _Rdr As OleDbDataReader
        Dim _Con As OleDbCon = Nothing
        Dim ErrMsg As String

        ' Two channels, each read as 19 fields. Every offset below is channel index × 19 + field
        ' position, in the order the SELECT lists them.
        Dim iNumChannel As Integer = 2
        Dim ChannelNo As Integer
        Dim sSQL As String

        Dim iColumnIndx As Integer
        Dim iRowIndx As Integer

        Try
            _Con = New OleDbCon(g_Setting.DataLocation)
            sSQL = "SELECT "

            For ChannelNo = 1 To iNumChannel
                sSQL &= "GASNAME" & ChannelNo & ","
                sSQL &= "FULL_SCALE" & ChannelNo & ","
                sSQL &= "POINT" & ChannelNo & ","
                sSQL &= "DIGIT" & ChannelNo & ","
                sSQL &= "UNIT" & ChannelNo & ","

                sSQL &= "WARNING" & ChannelNo & ","
                sSQL &= "ALARM" & ChannelNo & ","
                sSQL &= "ALARM_H" & ChannelNo & ","

                sSQL &= "STEL" & ChannelNo & ","
                sSQL &= "TWA" & ChannelNo & ","
                sSQL &= "AUTO_CAL" & ChannelNo & ","
                sSQL &= "CAL_DATE" & ChannelNo & ","
                sSQL &= "SENSOR_TYPE" & ChannelNo & ","
                sSQL &= "CAL_GROUP" & ChannelNo & ","
                sSQL &= "SENSOR_DATE" & ChannelNo & ","
                sSQL &= "MAINTE_DATE" & ChannelNo & ","
                sSQL &= "ZERO_SUPPRESS" & ChannelNo & ","
                sSQL &= "ZERO_FOLLOWER" & ChannelNo & ","

                ' The final field of the last channel gets no trailing comma, so the column list
                ' ends cleanly before FROM.
                sSQL &= "BUMP_DATE" & ChannelNo & IIf(ChannelNo = iNumChannel, "", ",")
            Next
            sSQL &= " FROM PORT"
            sSQL &= "  WHERE ID = " & m_ID

            _Rdr = _Con.SelectSql(sSQL)
            ' Only the first matching row is used. If no row matches, the GetValue calls below
            ' throw, and the catch shows the generic error.
            _Rdr.Read()

            dgvSensor.Rows.Clear()

            Dim iNumField As Integer
            iNumField = 19
            ' Sized from the grid's column count, so SensorSetup must already have created its 28
            ' columns. Otherwise the writes up to index 27 fail and end in the catch.
            Dim RowData(dgvSensor.Columns.Count - 1) As String
            For iRowIndx = 0 To iNumChannel - 1

                ' A gas name of "---" skips the full-scale and unit formatting that would
                ' otherwise parse those fields as numbers.
                If (_Rdr.GetValue(iRowIndx * iNumField) = "---") Then
                    RowData(0) = "---(---)"
                Else
                    ' Builds "name(full scale unit)". The full scale is formatted to POINT
                    ' decimals; for example, field 1 of channel 2 is read at offset 20.
                    RowData(0) = _Rdr.GetValue(iRowIndx * iNumField) & "(" & _
                    g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 1)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2))) & _
                    g_ClsOther.CodeUnitStr(CInt(_Rdr.GetValue(iRowIndx * iNumField + 4))) & ")"
                End If

                ' Warning, alarm, high alarm, STEL and TWA all use the channel's POINT field for
                ' their decimal places.
                RowData(1) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 5)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                RowData(2) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 6)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                RowData(3) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 7)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                RowData(4) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 8)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                RowData(5) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 9)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))

                ' CAL_GROUP is turned into a letter: 0 gives "A", 1 gives "B".
                RowData(6) = Chr(65 + _Rdr.GetValue(iRowIndx * iNumField + 13))

                If _Rdr.GetValue(iRowIndx * iNumField) = "---" Then
                    ' For a "---" channel, the fixed value -121 is formatted into both AUTO_CAL
                    ' and CAL_DATE instead of the stored fields.
                    RowData(7) = g_ClsOther.GasValueAtFormat(-121.0F, CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                    RowData(8) = g_ClsOther.GasValueAtFormat(-121.0F, CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                Else
                    RowData(7) = g_ClsOther.GasValueAtFormat(CSng(_Rdr.GetValue(iRowIndx * iNumField + 10)), CInt(_Rdr.GetValue(iRowIndx * iNumField + 2)))
                    RowData(8) = Format$((_Rdr.GetValue(iRowIndx * iNumField + 11)), "G")
                End If
                ' BUMP_DATE is the last field of each channel, so channel 2 reads it at offset 1 ×
                ' 19 + 18 = 37.
                RowData(9) = Format$((_Rdr.GetValue(iRowIndx * iNumField + 18)), "G")
                RowData(10) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 14))
                RowData(11) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 15))
                ' Only a stored value of exactly 1 shows "On"; any other value shows "Off".
                RowData(12) = IIf(_Rdr.GetValue(iRowIndx * iNumField + 16) = 1, "On", "Off")
                RowData(13) = IIf(_Rdr.GetValue(iRowIndx * iNumField + 17) = 1, "On", "Off")

                ' Columns 14 to 21 are always filled with "0" here rather than with database
                ' values.
                RowData(14) = CStr(0) 'Alarm_Lo
                RowData(15) = CStr(0) 'Alarm_Hi
                RowData(16) = CStr(0) 'STEL_Lo
                RowData(17) = CStr(0) 'STEL_Hi
                RowData(18) = CStr(0) 'TWA_Lo
                RowData(19) = CStr(0) 'TWAt_Hi
                RowData(20) = CStr(0) 'Cal_Lo
                RowData(21) = CStr(0) 'Cal_Hi

                ' Raw values are kept in hidden columns so later code can read them by name
                ' without parsing the formatted cells.
                RowData(22) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 1)) 'FSD
                RowData(23) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 2)) 'Point
                RowData(24) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 3)) 'LSD
                RowData(25) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 4)) 'Unit
                RowData(26) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 12)) 'Sensor Type
                RowData(27) = CStr(_Rdr.GetValue(iRowIndx * iNumField + 0)) 'GasName

                dgvSensor.Rows.Add(RowData)
            Next

            'Close reader
            _Rdr.Close()

            'Init dgvSensor column 
            cmbSensor.Visible = False

            ' Name, calibration date and bump date are greyed and read-only on every row. With two
            ' rows, the row < 2 test also greys STEL and TWA on both.
            For iRowIndx = 0 To dgvSensor.Rows.Count - 1

                dgvSensor.Rows(iRowIndx).Cells(0).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                dgvSensor.Rows(iRowIndx).Cells(8).ReadOnly = True
                dgvSensor.Rows(iRowIndx).Cells(8).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                If (iRowIndx < 2) Then
                    dgvSensor.Rows(iRowIndx).Cells(4).ReadOnly = True
                    dgvSensor.Rows(iRowIndx).Cells(4).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    dgvSensor.Rows(iRowIndx).Cells(5).ReadOnly = True
                    dgvSensor.Rows(iRowIndx).Cells(5).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                End If
                dgvSensor.Rows(iRowIndx).Cells(9).ReadOnly = True
                dgvSensor.Rows(iRowIndx).Cells(9).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor

            Next

            ' ElseIf means that when both channels are oxygen sensors, only row 0's zero-follower
            ' cell is greyed. The cell text is compared to the enum through VB's implicit
            ' conversion.
            If (dgvSensor.Item("SENSOR_TYPE", 0).Value = SensorTypeEnum.enumSensorOXY) Then
                dgvSensor.Rows(0).Cells(13).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            ElseIf (dgvSensor.Item("SENSOR_TYPE", 1).Value = SensorTypeEnum.enumSensorOXY) Then
                dgvSensor.Rows(1).Cells(13).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            End If

            ' For this gas name, the second channel's warning through STEL cells are greyed.
            If (dgvSensor.Item("GASNAME", 1).Value = "H2_CO-H2") Then
                For iColumnIndx = 1 To 4
                    dgvSensor.Rows(1).Cells(iColumnIndx).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next
            End If


        Catch ex As Exception
            ' Any failure while reading or formatting is logged with its stack trace and reported
            ' with one generic message, which leaves the grid partly filled.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The connection is closed whether or not loading succeeded.
            If Not _Con Is Nothing Then
                _Con.Disconnect()
                _Con = Nothing
            End If
        End Try

    End Sub

    Private Sub SensorSetup()

        Dim iColumnIndx As Integer

        With dgvSensor

            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            ' The whole grid is read-only, so the per-cell ReadOnly flags in initSensor only add
            ' the grey styling.
            .ReadOnly = True

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowTemplate.Height = .ColumnHeadersHeight + 8
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Column positions are fixed here. frmDevice_Load and initSensor address them both by
            ' index and by the names set below, so reordering breaks both.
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

            ' Columns 14 to 27 carry only hidden data and are never shown.
            For iColumnIndx = 14 To dgvSensor.Columns.Count - 1
                dgvSensor.Columns(iColumnIndx).Visible = False
            Next

            ' MAINTE_DATE is shown only for destination indexes 0 and 3. frmDevice_Load may still
            ' hide it at password level 2.
            If (cmbDestination.SelectedIndex <> 0) And (cmbDestination.SelectedIndex <> 3) Then
                dgvSensor.Columns(11).Visible = False
            Else
                dgvSensor.Columns(11).Visible = True
            End If

            ' Disabling sorting keeps row 0 as channel 1 and row 1 as channel 2, which
            ' initSensor's row-based styling depends on.
            For iColumnIndx = 0 To .ColumnCount - 1
                dgvSensor.Columns(iColumnIndx).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

        End With
    End Sub

End Class
