' Loads and shows one stored device record in a form: the Id property exposes m_ID, which is also
' the key of the PORT row that initSensor reads to fill the dgvSensor grid with up to four sensor
' slots. The load handler rebuilds the tab pages, calls RefreshDevice, initSensor and HCAlias in
' that order, and then picks the option tabs and grid columns to show from the login level in
' m_PasswordType. SensorSetup defines the 28 grid columns that initSensor fills by index, so it
' has to run before initSensor. On close, unsaved edits prompt the user, and confirming re-enables
' polling on the device's cradle.
#Region "Import"
Imports System.Data.OleDb
Imports System.ComponentModel
Imports DockingE2.General
#End Region

Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

#Region "Member Variables"
#End Region

#Region "Controls"
#End Region

#Region "Property"

    ''' <summary>
    ''' Returns the record key that initSensor puts in its WHERE ID clause.
    ''' </summary>
    Public ReadOnly Property Id() As Integer
        Get
            Id = m_ID
        End Get
    End Property

#End Region

#Region "Form control (from Load to Close)"

#Region "Form control (Load)"

    ''' <summary>
    ''' Handles Load. m_DoneFormLoad stays False for the whole handler, so code that checks it can
    ''' tell load-time changes to controls apart from user edits.
    ''' </summary>
    Private Sub frmDevice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frmSize As New Size

        m_DoneFormLoad = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The designer size becomes the minimum, so the user can enlarge the form but never shrink
        ' it below its layout.
        frmSize.Width = Me.Width           'Minimum Form Size
        frmSize.Height = Me.Height         'Minimum Form Size
        Me.MinimumSize = frmSize           'Minimum Form Size
        Me.Font = g_Setting.Font

        '---------------------------------------------------------------------------
        '       Form Control
        '---------------------------------------------------------------------------
        btnViewLogs.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\MainLog.gif"))
        ' The tab pages are rebuilt so they always appear in this order. Mono's TabControl throws when
        ' the page holding the focus (Restore's button on a reload) is removed, so the focus moves first.
        tabInstrument.Focus()
        tabInstrument.TabPages.Clear()
        tabInstrument.TabPages.Add(tpgParameterSetting)
        tabInstrument.TabPages.Add(tpgSensorSetting)
        tabInstrument.TabPages.Add(tpgStationUser)
        Call RefreshDevice()

        '---------------------------------------------------------------------------
        '       Parameter
        '---------------------------------------------------------------------------
        Call initSensor()
        ' Runs after initSensor, so HCAlias sees the grid already filled for this record.
        Call HCAlias(m_HcIndex)
        ' Needs at least one grid row from initSensor, so it is skipped when the grid is empty.
        If dgvSensor.Rows.Count > 0 Then dgvSensor.CurrentCell = dgvSensor(1, 0)

        Me.Icon = New Icon(Application.StartupPath & "\bmp\GX-Force.ico")
        ' The window title is the serial number that RefreshDevice is expected to have put in
        ' txtHeaderSerialNo.
        Me.Text = txtHeaderSerialNo.Text
        System.Windows.Forms.Cursor.Current = Cursors.Default

        '-------------------------------------------------------------------------------
        'Tab Change by Login Level
        '-------------------------------------------------------------------------------
        tabOption.TabPages.Clear()
        ' Each level builds its own set of option tabs. Levels 3 and 5 add Mainte, only 4 and 5
        ' add GasSelect, and only 5 adds Factory. Any other value of m_PasswordType leaves
        ' tabOption with no pages and changes no grid columns.
        Select Case m_PasswordType
            Case 2
                '------------------------------------------------------------
                'User Level
                '------------------------------------------------------------
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                chkAsAlarmDefault.Checked = False
                ' At user level, columns 10 and 11 (SENSOR_DATE, MAINTE_DATE) are hidden. Column
                ' 11 stays hidden even when SensorSetup showed it for destinations 0 and 3.
                For ii As Integer = 10 To 11
                    dgvSensor.Columns(ii).Visible = False
                Next
                ' Columns 12 and 13 (ZERO_SUPPRESS, ZERO_FOLLOWER) are hidden unless the matching
                ' display checkbox is ticked. That state must already be set when Load runs.
                If chkDispSuppress.Checked = False Then dgvSensor.Columns(12).Visible = False
                If chkDispFollower.Checked = False Then dgvSensor.Columns(13).Visible = False

            Case 3
                '------------------------------------------------------------
                'Maintenance
                '------------------------------------------------------------
                tabOption.TabPages.Add(DispMode)
                tabOption.TabPages.Add(User1)
                tabOption.TabPages.Add(User2)
                tabOption.TabPages.Add(Mainte)
                chkAsAlarmDefault.Checked = False

            Case 4
                '------------------------------------------------------------
                ' Special Condition Level
                '------------------------------------------------------------
                tabOption.TabPages.Add(GasSelect)
                chkAsAlarmDefault.Checked = False

            ' Factory level is the only case that leaves chkAsAlarmDefault checked and makes it
            ' and pnlHidden visible.
            Case 5
                '------------------------------------------------------------
                'Factory
                '------------------------------------------------------------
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
        ' Set last, so the flag is True only when the whole load sequence has finished.
        m_DoneFormLoad = True
    End Sub

#End Region

#Region "Form control (Close)"

    ''' <summary>
    ''' Handles Closing. With no pending edits the form closes without asking and without touching
    ''' polling.
    ''' </summary>
    Private Sub frmDevice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Or evaluates both flags, and either one alone is enough to prompt.
        If m_IsModify = True Or m_IsModifyComment = True Then
            Dim Msg As String = g_ClsAppMessage.GetMessage("Message056")

            Dim Results As DialogResult = MessageBox.Show(Msg, Application.ProductName, _
                MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            ' Setting e.Cancel keeps the form open with its edits, and polling is not re-enabled
            ' in that case.
            If Results = DialogResult.Cancel Then
                e.Cancel = True
            Else
                ' The device is looked up by both serial number and model from the header fields.
                ' If no match comes back (Nothing), the form still closes but no cradle has
                ' polling re-enabled.
                Dim clsDev As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
                If clsDev Is Nothing = False Then
                    clsDev.Cradle.EnablePolling = True
                End If

            End If
        End If
    End Sub

#End Region

#End Region

#Region "Initialize"

#Region "Sensor"

    ''' <summary>
    ''' Reads one PORT row holding four sensor slots and turns each slot into one grid row. Row r
    ''' always stands for slot r. Any failure, such as a missing row or too few grid columns, is
    ''' logged and shown as message Message000 instead of being thrown. The connection is closed in
    ''' Finally either way.
    ''' </summary>
    Private Sub initSensor()
        Dim dr As OleDb.OleDbDataReader

        Dim dbCon As OleDbCon = Nothing
        Dim ErrorMsg As String

        ' The query and the row loop both use this value, so the column count of PORT and the
        ' number of grid rows grow together.
        Const MaxSensor As Integer = 4
        Try
            dbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10) 'DB location is same as settings.
            '-----------------------------------------------------------------------------------
            Dim sqlStr As String = "SELECT "
            ' Each slot adds the same 19 fields in a fixed order, for example GASNAME1 …
            ' BUMP_DATE1, then GASNAME2. The offsets used below depend on this order: GASNAME 0,
            ' FULL_SCALE 1, POINT 2, DIGIT 3, UNIT 4, WARNING 5, ALARM 6, ALARM_H 7, STEL 8, TWA
            ' 9, AUTO_CAL 10, CAL_DATE 11, SENSOR_TYPE 12, CAL_GROUP 13, SENSOR_DATE 14,
            ' MAINTE_DATE 15, ZERO_SUPPRESS 16, ZERO_FOLLOWER 17, BUMP_DATE 18.
            For ii As Integer = 1 To MaxSensor
                sqlStr += "GASNAME" & ii & ","
                sqlStr += "FULL_SCALE" & ii & ","
                sqlStr += "POINT" & ii & ","
                sqlStr += "DIGIT" & ii & ","
                sqlStr += "UNIT" & ii & ","
                sqlStr += "WARNING" & ii & ","
                sqlStr += "ALARM" & ii & ","
                sqlStr += "ALARM_H" & ii & ","
                sqlStr += "STEL" & ii & ","
                sqlStr += "TWA" & ii & ","
                sqlStr += "AUTO_CAL" & ii & ","
                sqlStr += "CAL_DATE" & ii & ","
                sqlStr += "SENSOR_TYPE" & ii & ","
                sqlStr += "CAL_GROUP" & ii & ","
                sqlStr += "SENSOR_DATE" & ii & ","
                sqlStr += "MAINTE_DATE" & ii & ","
                sqlStr += "ZERO_SUPPRESS" & ii & ","
                sqlStr += "ZERO_FOLLOWER" & ii & ","
                ' The last field of the last slot gets no comma, so the list ends cleanly before
                ' FROM.
                sqlStr += "BUMP_DATE" & ii & IIf(ii = MaxSensor, "", ",")
            Next ii
            sqlStr += " FROM PORT"
            ' m_ID is joined straight into the SQL text as a number. Only the first row returned
            ' is read.
            sqlStr += "  WHERE ID = " & m_ID
            dr = dbCon.SelectSql(sqlStr)
            '-----------------------------------------------------------------------------------
            dr.Read()
            Call dgvSensor.Rows.Clear()
            ' A field sits at iSensor * 19 + offset. For example, slot index 2's ALARM is field 2
            ' * 19 + 6 = 44.
            Const DR_COLUMN_COUNT As Integer = 19   '0 to 18
            '-----------------------------------------------------------------------------------
            Dim values(dgvSensor.Columns.Count - 1) As String
            ' values is sized from the grid's column count and is reused for every row. values(27)
            ' needs at least 28 columns, which SensorSetup creates.
            For iSensor As Integer = 0 To MaxSensor - 1
                ' A gas name of "---" marks an empty slot. Its name cell gets a placeholder
                ' instead of a formatted full scale and unit.
                If dr.GetValue(iSensor * DR_COLUMN_COUNT) = "---" Then
                    values(0) = "---(---)"
                Else
                    '----- Sensor full name ex):CO(20 . 000ppm) -------------------------------
                    values(0) = dr.GetValue(iSensor * DR_COLUMN_COUNT) & "(" & _
                                g_ClsOther.GasValueAtFormat( _
                                    CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 1), Single), _
                                    CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), _
                                    -101.0F, -101.0F, -101, -101.0F, "", False) & _
                                g_ClsOther.CodeUnitStr(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 4), Integer)) & ")"
                End If
                '-------------------------------------------------------------------------------
                values(1) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 5), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False) 'Warning
                ' Columns 1 to 5 format WARNING, ALARM, ALARM_H, STEL and TWA (offsets 5 to 9),
                ' each using the slot's POINT value (offset 2) as the decimal places argument.
                values(2) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 6), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False) 'Alarm
                values(3) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 7), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False) 'Alarm_H
                values(4) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 8), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False) 'STEL
                values(5) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 9), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False) 'TWA
                ' CAL_GROUP is shown as a letter counted from "A". A stored 0 gives "A" and a
                ' stored 2 gives "C".
                values(6) = Chr(65 + dr.GetValue(iSensor * DR_COLUMN_COUNT + 13))
                '-------------------------------------------------------------------------------
                If dr.GetValue(iSensor * DR_COLUMN_COUNT) = "---" Then
                    ' For an empty slot, AUTO_CAL and CAL_DATE are both formatted from the
                    ' constant -121.0F instead of the stored fields.
                    values(7) = g_ClsOther.GasValueAtFormat(-121.0F, CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False)
                    values(8) = g_ClsOther.GasValueAtFormat(-121.0F, CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False)
                Else
                    values(7) = g_ClsOther.GasValueAtFormat(CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 10), Single), CType(dr.GetValue(iSensor * DR_COLUMN_COUNT + 2), Integer), -101.0F, -101.0F, -101, -101.0F, "", False)
                    values(8) = Format(dr.GetValue(iSensor * DR_COLUMN_COUNT + 11), "G")
                End If
                '-------------------------------------------------------------------------------
                values(9) = Format(dr.GetValue(iSensor * DR_COLUMN_COUNT + 18), "G")
                ' Offset 14 is SENSOR_DATE and offset 15 is MAINTE_DATE in the SELECT order. Each
                ' lands in the grid column of the same name.
                values(10) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 14)  'Sensor type
                values(11) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 15)  'Cal group
                ' Only a stored 1 shows as "On". Every other value, zero included, shows "Off".
                values(12) = IIf(dr.GetValue(iSensor * DR_COLUMN_COUNT + 16) = 1, "On", "Off")  'Zero Suppress
                values(13) = IIf(dr.GetValue(iSensor * DR_COLUMN_COUNT + 17) = 1, "On", "Off")  'Zero Follower
                'Following data is related of OBS, so default value is "0(ZERO)" only for view.
                values(14) = 0
                values(15) = 0
                values(16) = 0
                values(17) = 0
                values(18) = 0
                values(19) = 0
                values(20) = 0
                values(21) = 0
                '-------------------------------------------------------------------------------
                values(22) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 1)   'Full Scale
                ' Columns 22 to 27 keep the raw stored values unformatted. SensorSetup hides them,
                ' and the GASNAME column (27) is what the O2 and H2_CO-H2 checks below compare
                ' against.
                values(23) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 2)   'Point
                values(24) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 3)   'Digit
                values(25) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 4)   'Unit
                values(26) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 12)   'Sensor Type
                values(27) = dr.GetValue(iSensor * DR_COLUMN_COUNT + 0)   'Gas Name
                Call dgvSensor.Rows.Add(values)
            Next
            Call dr.Close()
            '-------------------------------------------------------------------------------
            cmbSensor.Visible = False
            ' Every row gets a shaded name cell and locked CAL_DATE (8) and BUMP_DATE (9) cells.
            For iSensor As Integer = 0 To dgvSensor.Rows.Count - 1
                dgvSensor.Rows(iSensor).Cells(0).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                dgvSensor.Rows(iSensor).Cells(8).ReadOnly = True
                dgvSensor.Rows(iSensor).Cells(8).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                ' The first two slots (rows 0 and 1) also get locked, shaded STEL and TWA cells.
                If iSensor < 2 Then
                    dgvSensor.Rows(iSensor).Cells(4).ReadOnly = True
                    dgvSensor.Rows(iSensor).Cells(4).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    dgvSensor.Rows(iSensor).Cells(5).ReadOnly = True
                    dgvSensor.Rows(iSensor).Cells(5).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                End If
                dgvSensor.Rows(iSensor).Cells(9).ReadOnly = True
                dgvSensor.Rows(iSensor).Cells(9).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
            Next iSensor
            '-------------------------------------------------------------------------------
            If dgvSensor("GASNAME", 1).Value = "O2" Then
                For ii As Integer = 13 To 13
                    dgvSensor.Rows(1).Cells(ii).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next
            End If
            ' When slot 2 holds H2_CO-H2, its Warning through TWA cells (columns 1 to 5) are
            ' shaded. These lookups assume at least three rows, which the four-slot loop gives
            ' once it completes.
            If dgvSensor("GASNAME", 2).Value = "H2_CO-H2" Then
                For ii As Integer = 1 To 5
                    dgvSensor.Rows(2).Cells(ii).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next
            End If
            '-------------------------------------------------------------------------------
            '       Exception Close
            '-------------------------------------------------------------------------------
        Catch ex As Exception
            ' Logs the message and stack trace, then shows a general error. The grid keeps
            ' whatever rows were added before the failure.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ErrorMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrorMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' dbCon is still Nothing if the constructor itself failed, so Disconnect is called
            ' only when a connection object exists.
            If dbCon Is Nothing = False Then
                Call dbCon.Disconnect()
                dbCon = Nothing
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "Sub Routine"

#Region "SensorSetup"
    ''' <summary>
    ''' Prepares dgvSensor's fixed 28-column layout. initSensor and the load handler address columns
    ''' and rows by position, so the indexes here have to match theirs.
    ''' </summary>
    Private Sub SensorSetup()
        With dgvSensor
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            ' The whole grid is read-only here, on top of the per-cell ReadOnly flags that
            ' initSensor sets.
            .ReadOnly = True
            '------------------------------------------------------------------------------------------------
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            ' Rows are sized from the header height. For example, a 20-pixel header gives 28-pixel
            ' rows.
            .RowTemplate.Height = .ColumnHeadersHeight + 8
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            '------------------------------------------------------------------------------------------------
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
            ' Hides every column from 14 onward, including the raw copies that initSensor keeps in
            ' 22 to 27.
            For ii As Integer = 14 To .Columns.Count - 1
                .Columns(ii).Visible = False
            Next
            ' MAINTE_DATE (column 11) is visible only for destination index 0 or 3. The user-level
            ' branch of the load handler can hide it again.
            If cmbDestination.SelectedIndex <> 0 And cmbDestination.SelectedIndex <> 3 Then
                .Columns(11).Visible = False
            Else
                .Columns(11).Visible = True
            End If
            ' Sorting is turned off so row r keeps matching sensor slot r, which the row-index
            ' checks in initSensor rely on.
            For ii As Integer = 0 To .ColumnCount - 1
                .Columns(ii).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            '------------------------------------------------------------------------------------------------
        End With
    End Sub
#End Region

#End Region

End Class
