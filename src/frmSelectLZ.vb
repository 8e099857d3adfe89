''' <summary>
''' Lets the operator choose which sensor channels of each cradle device take part in a calibration
''' or bump run, then shows how the cylinder gases map onto those devices. On load the form picks
''' the mode from the first cradle device found in calibration or bump standby, and builds one row
''' of sensor check boxes per matching device; every later step filters cradles by that same mode.
''' The first OK press writes the chosen channels to each cradle, waits for each to report its
''' prepare result, and asks the main form to set solenoids and gas. It then fills a hidden list
''' view, which initGrid reads back to build the gas-group grid with per-column check boxes. The
''' button then reads "OK", so a second press closes with OK, while Cancel at that point calls
''' ReadCradle3 on the same cradles; column check box positions follow the grid's column widths
''' through the resize handlers.
''' </summary>
Public Class frmSelectLZ

    ''' <summary>
    ''' Mode chosen in Load: 0 for calibration standby, 1 for bump standby. Every cradle filter in
    ''' this form compares device status against it, and it is passed on to setSolenoidAndGas and
    ''' the display routines.
    ''' </summary>
    Dim m_type As Short
    Dim m_doNot As Boolean
    ''' <summary>
    ''' Always True, so a successful first OK press always swaps the base panel for the gas-group
    ''' panel and builds its grid and check boxes.
    ''' </summary>
    Const Style3R As Boolean = True

    ''' <summary>
    ''' Mirrors DialogResult as set by the OK and Cancel handlers just before closing, so callers
    ''' can read the outcome after the form is gone.
    ''' </summary>
    Public Property Result() As System.Windows.Forms.DialogResult
        Get
            Return m_Result
        End Get
        Set(ByVal value As System.Windows.Forms.DialogResult)
            m_Result = value
        End Set
    End Property
    ''' <summary>
    ''' Stays None if the form is closed by any route other than the two buttons.
    ''' </summary>
    Private m_Result As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.None

    ''' <summary>
    ''' Developer-only panel switch, active only when g_DevEnv is set: F1 shows the gas-group panel,
    ''' F2 returns to the sensor check boxes and list view, and other keys do nothing.
    ''' </summary>
    Private Sub frmSelectLZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If g_DevEnv Then
            If e.KeyCode = Keys.F1 Then
                Me.pnlBase.Visible = False
                Me.pnlStyle3R.Visible = True
                Me.lblCaution.Visible = False

            ElseIf e.KeyCode = Keys.F2 Then
                Me.pnlStyle3R.Visible = False
                Me.pnlBase.Visible = True
                ' lblCaution.Tag holds the critical flag stored by showCylinderGas, so the caution
                ' label reappears only when an inlet mismatch was found.
                Me.lblCaution.Visible = lblCaution.Tag
                Me.lvwList.Visible = True
            Else

            End If

        End If
    End Sub

    Private Sub frmSelectLZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim CurCradle As BaseCradle
        Dim dev As BaseDevice
        ' Takes the mode from the first cradle whose device is in bump or calibration standby. If
        ' none is, m_type keeps its default 0, so the form treats the run as calibration.
        For Each CurCradle In g_Cradles
            dev = CurCradle.Device
            If Not dev Is Nothing Then
                If dev.Status = BaseDevice.EnumStatus.BumpStandby Then
                    m_type = 1
                    Exit For
                ElseIf dev.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                    m_type = 0
                    Exit For
                End If
            End If
        Next
        Me.Text = g_ClsAppMessage.GetMessage("String542")
        ' Builds the check box rows for the chosen mode; btnOK_Click later looks these controls up
        ' by the names assigned here.
        SensorCheckBox(m_type)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim dev As BaseDevice
        Dim cradle As Object

        ' Text reads OK only after the first OK press succeeded, so ReadCradle3 is called only
        ' once solenoids and gas have been set; before that, Cancel just closes.
        If btnOK.Text = "OK" Then
            For Each cradle In g_Cradles
                dev = cradle.Device
                If dev IsNot Nothing Then
                    ' Same mode filter used throughout: the device must be in the standby state
                    ' that matches m_type.
                    If (m_type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                        Or (m_type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                        CType(cradle, SDMBASE).ReadCradle3()
                    End If
                End If
            Next cradle
        End If
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Result = Me.DialogResult
        Me.Close()
    End Sub

    ''' <summary>
    ''' Two-phase handler. While the button text is not OK, it sends sensor selections and prepares
    ''' the cradles; after that succeeds the text becomes OK, and the next press closes the dialog
    ''' with OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim i As Integer = 0
        Dim dev As BaseDevice
        Dim x As Integer
        Dim msg As String
        Dim chk As CheckBox
        Dim solenoidsSet As Boolean
        Dim udtDateTime As Date
        Dim cradle As SDMBASE
        Dim y As Integer
        Dim SensorCommand(11) As Byte
        Dim j As Integer

        If btnOK.Text = "OK" Then
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Result = Me.DialogResult
            Me.Close()
        Else
            ' Disabled during the blocking send-and-wait so the step cannot be started twice; it
            ' is re-enabled on failure or when the button turns into OK.
            btnOK.Enabled = False

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            udtDateTime = Now()

            ' First pass: clear every cradle's pending flag, then send a sensor command to each
            ' cradle whose device matches the mode and still has its row label on the panel. i
            ' counts the cradles now waiting.
            For x = 0 To g_Cradles.Count - 1
                dev = g_Cradles.Item(x).Device
                g_Cradles.Item(x).booleanTmp = False

                If dev IsNot Nothing Then
                    ' The label lookup requires the device to be the same object that
                    ' SensorCheckBox tagged on row lbl{x}, so a device that arrived or changed
                    ' after Load is not sent a command.
                    If ((m_type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                        Or (m_type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby)) _
                        AndAlso TypeOf Me.pnlBase.Controls("lbl" & x) Is Label _
                        AndAlso Me.pnlBase.Controls("lbl" & x).Tag Is dev Then
                        ' SensorCommand holds twelve channel bytes and is zeroed for each cradle,
                        ' so channels beyond this device's sensor count are sent as 0.
                        For y = 0 To 11
                            SensorCommand(y) = 0
                        Next y
                        For j = 0 To dev.GasCombination.Read.Sensor.Length - 1
                            ' SensorCheckBox names the check boxes "chk{x}_{j}" by cradle index,
                            ' and the row label tagged with this device confirms they belong to it.
                            chk = DirectCast(Me.pnlBase.Controls("chk" & x & "_" & j), CheckBox)

                            ' Solenoid Power :1=ON, 0:OFF
                            SensorCommand(j) = IIf(chk.Checked, 1, 0)
                        Next
                        ' UseItWrite sends the command. Setting EnablePrepare and booleanTmp to
                        ' True marks the cradle as waiting for prepare, which the loop below
                        ' watches.
                        cradle = g_Cradles.Item(x)
                        cradle.UseItWrite(SensorCommand)

                        cradle.EnablePrepare = True
                        cradle.booleanTmp = True


                        i += 1

                    End If
                End If

            Next
            ' Busy-waits until the pending count i drops to 0. A cradle stops pending when its
            ' device is gone or has left the mode's standby state, or when EnablePrepare reads
            ' False again. At that point PrepareResult decides whether a failure (Message694) is
            ' logged, or, unless applyAll is set, a per-serial success (Message049).
            While (True)
                For x = 0 To g_Cradles.Count - 1
                    dev = g_Cradles.Item(x).Device
                    If g_Cradles.Item(x).booleanTmp = True AndAlso (dev Is Nothing OrElse Not ((m_type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                        Or (m_type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby))) Then
                        ' Drops a cradle whose device vanished or changed state, so the wait no
                        ' longer counts it.
                        i -= 1
                        g_Cradles.Item(x).booleanTmp = False
                    End If
                    If Not dev Is Nothing Then
                        If g_Cradles.Item(x).booleanTmp = True AndAlso ((m_type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                        Or (m_type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby)) Then
                            If g_Cradles.Item(x).EnablePrepare = False Then
                                i -= 1
                                g_Cradles.Item(x).booleanTmp = False
                                If g_Cradles.Item(x).PrepareResult = False Then
                                    msg = g_ClsAppMessage.GetMessage("Message694")
                                    g_MainForm.WriteLogList(1, msg)
                                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, msg)
                                Else
                                    If g_Cradles.Item(x).applyAll = False Then
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message049"), Trim(dev.SerialNo), "", "")
                                        g_MainForm.WriteLogList(1, msg)
                                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, msg)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Checked inside the For loop so the wait can end as soon as the last pending
                    ' cradle resolves, without finishing the pass.
                    If i = 0 Then
                        Exit While
                    End If
                Next
            End While
            ' Reached only after every pending cradle resolved. On failure the user sees
            ' Message694 and OK is re-enabled with its text unchanged, so pressing it repeats the
            ' whole send step.
            solenoidsSet = g_MainForm.setSolenoidAndGas(m_type)
            If solenoidsSet = False Then
                msg = g_ClsAppMessage.GetMessage("Message694")
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, msg)
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                btnOK.Enabled = True
            Else
                ' Fills lvwList first, because initGrid and initCheckBox read their data from it.
                showCylinderGas(m_type)
                If Style3R Then
                    Me.pnlBase.Visible = False
                    Me.pnlStyle3R.Visible = True
                    Me.lblCaution.Visible = False
                    initGrid(m_type)
                    initCheckBox()
                End If
                ' Switches the button into its closing role; the next press takes the first branch
                ' of this handler.
                btnOK.Text = "OK"
                btnOK.Enabled = True

                Me.Text = g_ClsAppMessage.GetMessage("String543")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lvwList as a four-row block per matching device. Row 0 has the serial number and,
    ''' per order, "cylinder-name" or "-"; row 1 has [model] and "GASn"; row 2 has (solenoid count)
    ''' and the device's gas bit string. Row 3 is blank. Column 0 is the label and column 1 a
    ''' caption; the remaining columns are added once per dtbSolenoidAndGas row and filled per order
    ''' index.
    ''' </summary>
    Private Sub showCylinderGas(ByVal Type As Integer)
        Dim cradle As SDMBASE
        Dim cylinderNo As Integer
        Dim x As Integer
        Dim lvwItem As ListViewItem
        Dim cnt As Integer
        Dim lblHeight As Integer = 30
        Dim lblWidth As Integer = 30
        Dim i As Integer = 0
        Dim strGasName As String
        Dim j As Integer
        Dim GasCmd As String
        Dim col As Integer
        Dim row As Integer
        Dim InletCylinder As Integer
        Dim InletDevice As Integer
        Dim critical As Boolean
        Dim row2 As Integer
        Dim col2 As Integer
        Dim row3 As Integer
        Dim col3 As Integer
        Dim i2 As Short
        Dim order As SDMBASE.StructureOrder
        Dim Cylinder As SDMBASE.StructureCylinder
        Dim dev As BaseDevice
        Dim col_idx As Integer
        Dim cyl_idx As Integer
        Dim ListGas As String
        Dim idx As Integer

        ' Hides every control on the base panel, including the sensor check boxes built in Load.
        For i = 0 To pnlBase.Controls.Count - 1
            pnlBase.Controls(i).Hide()
        Next

        lvwList.Columns.Clear()
        lvwList.Columns.Add(g_ClsAppMessage.GetMessage("String537"))
        lvwList.Columns.Add("")

        For x = 0 To dtbSolenoidAndGas.Rows.Count - 1
            lvwList.Columns.Add(g_ClsAppMessage.GetMessage("String538") & " " & x + 1)
        Next

        lvwList.Items.Clear()
        For x = 0 To g_Cradles.Count - 1
            dev = g_Cradles.Item(x).Device
            If dev IsNot Nothing Then
                If (Type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                Or (Type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                    cradle = g_Cradles.Item(x)
                    lvwItem = lvwList.Items.Add(cradle.Device.SerialNo)
                    lvwItem.SubItems.Add(g_ClsAppMessage.GetMessage("String539"))
                    For cnt = 0 To cradle.OrderCnt - 1
                        order = cradle.Order(cnt)
                        cylinderNo = order.CylinderNo
                        If cylinderNo = 0 Then
                            lvwItem.SubItems.Add("-")
                        Else
                            ' CylinderNo is 1-based, so cylinder 2 shows as "2-" plus
                            ' CommonCylinder(1).CylinderName.
                            lvwItem.SubItems.Add(cylinderNo & "-" & g_Setting.CommonCylinder(cylinderNo - 1).CylinderName)
                        End If
                    Next
                    lvwItem = lvwList.Items.Add("[" & cradle.Device.Model & "]")
                    lvwItem.SubItems.Add(g_ClsAppMessage.GetMessage("String540"))
                    lvwItem.UseItemStyleForSubItems = False
                    For cnt = 0 To cradle.OrderCnt - 1
                        order = cradle.Order(cnt)
                        If order.CylinderNo = 0 Then
                            lvwItem.SubItems.Add("-")
                        Else
                            lvwItem.SubItems.Add("GAS" & order.GASsolenoid)
                        End If
                    Next

                    lvwItem = lvwList.Items.Add("(" & cradle.SolenoidCount & ")")
                    lvwItem.SubItems.Add(g_ClsAppMessage.GetMessage("String541"))
                    For cnt = 0 To cradle.OrderCnt - 1
                        order = cradle.Order(cnt)
                        If order.CylinderNo = 0 Then
                            lvwItem.SubItems.Add("-")
                        Else
                            ' Only the first SensorCmdCount characters of the map are kept;
                            ' initGrid later treats a "1" at position k as sensor k being supplied
                            ' from this cylinder.
                            ListGas = cradle.Device.CylinderGasMap(cnt)
                            lvwItem.SubItems.Add(Mid(ListGas, 1, cradle.Device.SensorCmdCount))
                        End If
                    Next
                    lvwList.Items.Add("")
                End If
            End If
        Next
        critical = False

        ' Flags inlet mismatches by comparing, for each column and device block, the cylinder in
        ' the serial row with the configured inlet of the solenoid in the model row. Example:
        ' "2-X" with "GAS3" compares 2 with CommonInlet(2). If that is 2 the cell stays plain; if
        ' it is 0 or another number, the GAS3 cell turns orange and critical is set.
        For col_idx = 2 To lvwList.Columns.Count - 1
            For row = 1 To lvwList.Items.Count - 1 Step 4

                ListGas = lvwList.Items.Item(row - 1).SubItems(col_idx).Text
                If ListGas <> "-" Then
                    ' Position 4 of "GASn" is taken as the whole solenoid number, so only
                    ' single-digit solenoid numbers are read correctly.
                    cyl_idx = Mid(lvwList.Items.Item(row).SubItems(col_idx).Text, 4, 1)

                    InletCylinder = Mid(ListGas, 1, InStr(ListGas, "-") - 1)

                    If g_Setting.CommonInlet(cyl_idx - 1) <> 0 Then
                        If InletCylinder = g_Setting.CommonInlet(cyl_idx - 1) Then
                            GoTo Nonbug
                        End If
                    End If

                    lvwList.Items(row).SubItems(col_idx).BackColor = Drawing.Color.Orange
                    critical = True
Nonbug:
                End If

            Next
        Next
        ' Tag keeps the flag so the F2 key handler can restore the caution label's visibility.
        If critical = True Then
            lblCaution.Visible = True
            lblCaution.Tag = True
        Else
            lblCaution.Tag = False
        End If

        lvwList.EndUpdate()

        ' Width -2 makes the ListView auto-size each column; columns of width 0 stay hidden.
        For col = 0 To lvwList.Columns.Count - 1
            lvwList.Columns.Item(col).TextAlign = HorizontalAlignment.Left
            If lvwList.Columns.Item(col).Width <> 0 Then
                lvwList.Columns.Item(col).Width = -2
            End If
        Next col

        lvwList.Refresh()
        lvwList.View = View.Details
        If g_DevEnv Then
            lvwList.Visible = True
        End If

        ' Every column is then set to the widest width found among all but the last column, giving
        ' uniform columns.
        Dim Larger As Integer
        Larger = 0
        For col = 0 To lvwList.Columns.Count - 2
            If lvwList.Columns.Item(col).Width > Larger Then
                Larger = lvwList.Columns.Item(col).Width
            End If
        Next col

        For col = 0 To lvwList.Columns.Count - 1
            lvwList.Columns.Item(col).Width = Larger
        Next col

        lvwList.Refresh()
        lvwList.View = View.Details
        If g_DevEnv Then
            lvwList.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Lays out one row per matching device on pnlBase: a label named lbl{cradle index} tagged with
    ''' the device, then one check box per sensor named chk{cradle index}_{sensor index}. Rows are
    ''' 25 pixels apart starting at y 30, and i counts shown rows, not cradles. Check box x is 30 +
    ''' label width + j times (box width + 5). For row i 1, sensor 2, width 150 and label width 200,
    ''' this gives x 540, y 55.
    ''' </summary>
    Private Sub SensorCheckBox(ByVal Type As Integer)
        Dim i As Integer = 0
        Dim dev As BaseDevice
        Dim j As Integer
        Dim lblHeight As Integer = 30
        Dim lblWidth As Integer = 30
        Dim ActLabelWidth As Integer
        Dim CheckBoxSize As Size
        Dim cnt As Short
        Dim Location As Point
        Dim lbl As Label
        Dim chk As CheckBox

        CheckBoxSize.Width = 150
        CheckBoxSize.Height = 20
        Try

            ActLabelWidth = 200
            For cnt = 0 To g_Cradles.Count - 1
                dev = g_Cradles.Item(cnt).Device
                If Not dev Is Nothing Then
                    If (Type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) _
                        Or (Type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                        lbl = New System.Windows.Forms.Label

                        lbl.Text = dev.SerialNo
                        lbl.AutoSize = True

                        ' The label column is at least 200 wide and only grows, so a wider label
                        ' shifts the boxes of its own row and the rows after it, not earlier rows.
                        If lbl.Width > ActLabelWidth Then
                            ActLabelWidth = lbl.Width
                        End If

                        Location.X = lblWidth
                        Location.Y = lblHeight + (i * (CheckBoxSize.Height + 5))
                        lbl.Location = Location
                        lbl.TextAlign = ContentAlignment.MiddleLeft
                        lbl.Name = "lbl" & cnt
                        lbl.Tag = dev
                        Me.pnlBase.Controls.Add(lbl)

                        For j = 0 To dev.GasCombination.Read.Sensor.Length - 1
                            chk = New System.Windows.Forms.CheckBox

                            chk.Text = g_ClsOther.GasNameAndUnitStr(Trim(dev.Name.Read.Data(j)), g_ClsOther.CodeUnitStr(dev.Unit.Read.Data(j)), dev.FullScale.Read.Data(j), dev.Point.Read.Point(j))
                            chk.Checked = True
                            chk.AutoSize = True
                            Location.X = lblWidth + ActLabelWidth + (j * (CheckBoxSize.Width + 5))
                            Location.Y = lblHeight + (i * (CheckBoxSize.Height + 5))
                            chk.Location = Location
                            chk.TextAlign = ContentAlignment.MiddleLeft
                            chk.Name = "chk" & cnt & "_" & j
                            Me.pnlBase.Controls.Add(chk)
                            ' A sensor with a GasCombination entry above 0 is selectable; the
                            ' others are shown unchecked and disabled, and btnOK_Click sends them
                            ' as 0.
                            If dev.GasCombination.Read.Sensor(j) > 0 Then
                                chk.Enabled = True

                                ' The H2_CO-H2 channel is always left out in bump mode, and in
                                ' calibration mode unless the DispH2_COminusH2 setting is on.
                                If dev.Name.Read.Data(j) = "H2_CO-H2" Then
                                    If Type = 1 Then
                                        chk.Checked = False
                                        chk.Enabled = False
                                        GoTo nextJ
                                    Else
                                        If g_Setting.DispH2_COminusH2 = False Then
                                            chk.Checked = False
                                            chk.Enabled = False
                                            GoTo nextJ
                                        End If
                                    End If
                                End If

                                ' Once any selectable sensor is seen, the spacing widens to 170
                                ' and stays wider for all following boxes and rows.
                                CheckBoxSize.Width = 170
                            Else
                                chk.Checked = False
                                chk.Enabled = False
                            End If
nextJ:
                        Next

                        i += 1

                    End If
                End If
            Next
        Catch ex As Exception
            ' Any layout error is logged, and the rows built so far are kept.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds dgvGasGroup from lvwList. Column 0 describes each device, and one column is added per
    ''' distinct "cylinder-name-GASn" combination. Rows 0 to 5 list the six gas slots configured for
    ''' that cylinder, and the rows from 6 onward hold one row per device block, in list order.
    ''' NewRow holds a column index, since DataGridView.Item takes the column first.
    ''' </summary>
    Private Sub initGrid(ByVal Type As Object)
        Dim NewRow As Integer
        Dim i As Integer
        Dim dev As BaseDevice = Nothing
        Dim err As Integer
        err = 0
        Dim inletNo As Integer
        Dim serialNo As String
        Dim modelText As String
        Dim SName As String
        Dim GasCmd As String
        Try
            With Me.dgvGasGroup
                .AllowUserToResizeRows = False
                .AllowUserToResizeColumns = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ColumnHeadersVisible = True
                .RowHeadersVisible = False
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns.Clear()
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Dim y As Integer
                Dim row As Integer
                Dim col_check As Boolean
                Dim SensorList() As Integer
                Dim CmdCnt As Integer
                Dim column As Integer
                Dim col As Integer
                Dim cyl_idx As Integer
                Dim solenoid As String
                Dim InletCylinder As Integer
                Dim model As String
                Dim ActualConc As String
                Dim Mantissa As String
                Dim ColorProperty As Drawing.Color
                Dim sensors As Integer
                Dim gas As SDMBASE.strCylinderGas
                Dim gasIdx As Integer
                Dim cylGasName As String
                Dim cylUnit As String
                Dim concentration As Single
                ' Column 0 is created here; the six gas-slot rows come first so that device rows
                ' start at index 6.
                .ColumnCount = 1
                .Columns(0).Name = "Unit SerialNo"
                .Columns(0).HeaderText = "Unit SerialNo [Model] (Inlet Count)"
                .Columns(0).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(0).ReadOnly = True
                .Columns(0).DefaultCellStyle.BackColor = .RowHeadersDefaultCellStyle.BackColor
                .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                .Rows.Clear()
                For i = 0 To 5
                    .Rows.Add()
                Next

                For col = 2 To lvwList.Columns.Count - 1          '' for each column

                    ' y starts at 6 and is incremented before use, so list block k (counting from
                    ' 0) writes to grid row 6 + k, the row added for it during the pass over
                    ' column 2.
                    y = 6
                    For row = 0 To lvwList.Items.Count - 1 Step 4

                        y = y + 1
                        serialNo = lvwList.Items.Item(row).SubItems(0).Text
                        modelText = lvwList.Items.Item(row + 1).SubItems(0).Text
                        SName = lvwList.Items.Item(row + 2).SubItems(0).Text

                        ' Device rows are added only during the pass over column 2, so each device
                        ' block gets one row.
                        If col = 2 Then
                            .Rows.Add()
                            .Rows(.Rows.Count - 1).DefaultCellStyle.BackColor = .DefaultCellStyle.BackColor
                            .Item(0, .Rows.Count - 1).Value = serialNo & modelText & SName
                        End If

                        GasCmd = lvwList.Items.Item(row).SubItems(col).Text

                        If GasCmd <> "-" Then

                            ' The cylinder number is the text before the first "-", for example 2
                            ' from "2-X"; column headers then read like "2-X-GAS3".
                            inletNo = Mid(GasCmd, 1, InStr(GasCmd, "-") - 1)

                            solenoid = lvwList.Items.Item(row + 1).SubItems(col).Text

                            ColorProperty = lvwList.Items.Item(row + 1).SubItems(col).BackColor

                            col_check = True

                            ' An existing column with the same header is reused, so devices fed
                            ' from the same cylinder through the same solenoid share a column.
                            For column = 1 To .Columns.Count - 1
                                If .Columns(column).HeaderText = GasCmd & "-" & solenoid Then              '' Check for duplicate column header
                                    col_check = False
                                    NewRow = column                            '' if duplicate column then cross match 
                                    Exit For
                                End If
                            Next

                            InletCylinder = 0
                            ' SensorList maps each of the six cylinder gas slots to the decimal
                            ' point of the device sensor that measures that gas, or -1 when the
                            ' device has none.
                            ReDim SensorList(5)
                            SensorList(0) = -1 'default vale if gas not available in device
                            SensorList(1) = -1 'default vale if gas not available in device
                            SensorList(2) = -1 'default vale if gas not available in device
                            SensorList(3) = -1 'default vale if gas not available in device
                            SensorList(4) = -1 'default vale if gas not available in device
                            SensorList(5) = -1 'default vale if gas not available in device
                            ActualConc = ""
                            Mantissa = ""
                            CmdCnt = 0
                            model = Replace(modelText, "[", "")
                            model = Replace(model, "]", "")

                            dev = g_Cradles.DeviceBySerialNo(serialNo, model)

                            If dev Is Nothing = False Then            ' get device info 
                                InletCylinder = dev.SensorCmdCount

                                ' For each sensor k (1-based), the cylinder slot with the same gas
                                ' name gets its decimal point, and a "1" at position k of the bit
                                ' string adds that sensor's gas name. For example, bits "101" with
                                ' gases A, B and C give CmdCnt 2 and "A+C", shown as "2=A+C".
                                For sensors = 1 To dev.SensorCmdCount
                                    cyl_idx = cylinderGasIndex(dev, sensors - 1, inletNo - 1)
                                    If cyl_idx <> -1 Then
                                        SensorList(cyl_idx) = dev.Point.Read.Point(sensors - 1)
                                    End If
                                    ' slice the command position to get sensor list
                                    If Mid(lvwList.Items.Item(row + 2).SubItems(col).Text, sensors, 1) = "1" Then
                                        ActualConc = ActualConc & Mantissa & dev.AllGasData.Read.GasName(sensors - 1)              ''''' get gas requirement
                                        Mantissa = "+"
                                        CmdCnt = CmdCnt + 1
                                    End If
                                Next
                            End If

                            ' Gas slot rows are filled only when the column is created, so they
                            ' use the decimal points of the first device in that column; a blank
                            ' slot name leaves its cell empty.
                            If col_check = True Then
                                .Columns.Add(GasCmd & "-" & solenoid, GasCmd & "-" & solenoid)           ' create outlet size column base on inlet-sensor command
                                NewRow = .ColumnCount - 1
                                .Columns(NewRow).ReadOnly = True
                                .Columns(NewRow).DefaultCellStyle.BackColor = .RowHeadersDefaultCellStyle.BackColor
                                .Columns(NewRow).SortMode = DataGridViewColumnSortMode.NotSortable
                                '''' get gas requirement

                                For gasIdx = 0 To 5
                                    gas = g_Setting.CommonCylinderGas(inletNo - 1, gasIdx)
                                    cylGasName = gas.GasName
                                    If Trim(cylGasName) = "" Then
                                    Else
                                        gas = g_Setting.CommonCylinderGas(inletNo - 1, gasIdx)
                                        cylUnit = gas.unit
                                        gas = g_Setting.CommonCylinderGas(inletNo - 1, gasIdx)
                                        concentration = gas.concentration
                                        If SensorList(gasIdx) = -1 Then
                                            .Item(NewRow, gasIdx).Value = Trim(cylGasName) & "(" & concentration & " " & cylUnit & ")"
                                        Else
                                            .Item(NewRow, gasIdx).Value = g_ClsOther.GasNameAndUnitStr(Trim(cylGasName), cylUnit, concentration, SensorList(gasIdx))
                                        End If
                                    End If
                                Next
                            End If
                            ' Each device with a cylinder in this column gets its count and gas
                            ' list in its own row; a device with "-" leaves the cell empty.
                            .Item(NewRow, y - 1).Value = CmdCnt & "=" & ActualConc
                        End If
                    Next
                Next

                .Visible = True
            End With
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first gas slot, 0 to 5, of zero-based cylinder cyno whose configured gas name
    ''' equals the device's sensor name at devGasIndex, compared without trimming; returns -1 when
    ''' no slot matches.
    ''' </summary>
    Private Function cylinderGasIndex(ByVal dev As BaseDevice, ByVal devGasIndex As Integer, ByVal cyno As Integer) As Integer
        Dim index As Integer
        Dim iRtn As Integer = -1
        Dim gas As SDMBASE.strCylinderGas
        For index = 0 To 5
            gas = g_Setting.CommonCylinderGas(cyno, index)
            If dev.Name.Read.Data(devGasIndex) = gas.GasName Then
                iRtn = index
                Exit For
            End If
        Next

        Return iRtn
    End Function

    ''' <summary>
    ''' Puts a check box above each grid column from 1 on, named chk{column} and titled with the
    ''' solenoid part of the header, then clears the header so the box stands in for it. Each box
    ''' sits at the column's centre minus 20 and 30 pixels above the grid, the same formula
    ''' frmSelectLZ_Resize reapplies.
    ''' </summary>
    Private Sub initCheckBox()
        Dim Location As Point
        Dim CheckBoxSize As Size
        Dim lbl As Label
        Dim chk As CheckBox
        Dim i As Short
        Dim j As Short
        Dim db As General.OleDbCon = Nothing
        Dim Gas As String
        Dim InletNo As Integer
        Dim GasText As System.Windows.Forms.Label
        CheckBoxSize.Width = 50
        CheckBoxSize.Height = 15
        Try
            For i = 1 To Me.dgvGasGroup.Columns.Count - 1
                chk = New System.Windows.Forms.CheckBox
                GasText = New System.Windows.Forms.Label
                Location.X = Me.dgvGasGroup.Left
                ' The sum of the widths of all columns to the left gives this column's left edge.
                For j = 0 To i - 1
                    Location.X = Location.X + Me.dgvGasGroup.Columns.Item(j).Width
                Next
                chk.AutoSize = True
                Gas = Me.dgvGasGroup.Columns.Item(i).HeaderText
                ' For the header "2-X-GAS3", InletNo is 2 from before the first "-", and Gas is
                ' "GAS3" from after the last "-".
                InletNo = Mid(Gas, 1, InStr(Gas, "-") - 1)
                Gas = Mid(Gas, InStrRev(Gas, "-") + 1)
                chk.Text = Gas


                Me.dgvGasGroup.Columns.Item(i).HeaderText = ""

                chk.Checked = True
                Location.X = CInt(Location.X + (1 / 2 * Me.dgvGasGroup.Columns.Item(i).Width) - 20)
                Location.Y = Me.dgvGasGroup.Top - 30
                chk.Location = Location
                chk.TextAlign = ContentAlignment.MiddleCenter
                chk.Name = "chk" & CType(i, String)
                chk.Checked = True
                AddHandler chk.CheckedChanged, AddressOf chk_CheckedChanged
                Me.pnlStyle3R.Controls.Add(chk)

                Dim change As Boolean = False
                ' Same inlet check as showCylinderGas: solenoid 3 must be configured with inlet 2
                ' (CommonInlet(2) = 2); otherwise the column is marked "Change" in red.
                Dim o As Integer = Mid(Gas, 4, 1)

                If g_Setting.CommonInlet(o - 1) <> 0 Then
                    If InletNo = g_Setting.CommonInlet(o - 1) Then
                        GoTo Nonbug
                    End If
                End If
                change = True
Nonbug:
                lbl = New System.Windows.Forms.Label
                If change = True Then
                    lbl.Size = CheckBoxSize
                    ' Moved left by half a column width and up by one label height from the check
                    ' box.
                    Location.X = Location.X - (1 / 2 * Me.dgvGasGroup.Columns.Item(i).Width)
                    Location.Y = Location.Y - lbl.Height
                    lbl.Location = Location
                    lbl.AutoSize = True
                    lbl.TextAlign = ContentAlignment.MiddleCenter
                    lbl.Name = "chg" & CType(i, String)
                    lbl.Text = "Change"
                    lbl.ForeColor = Drawing.Color.Red
                Else
                    ' Matching columns after the first get a red "->" label. The first column,
                    ' when matching, gets an unnamed empty label, which the resize handler skips
                    ' because its name is shorter than four characters.
                    If i > 1 Then
                        lbl.Size = CheckBoxSize
                        Location.X = Location.X - (1 / 2 * Me.dgvGasGroup.Columns.Item(i).Width)
                        Location.Y = Location.Y - lbl.Height
                        lbl.Location = Location
                        lbl.AutoSize = True
                        lbl.TextAlign = ContentAlignment.MiddleCenter
                        lbl.Name = "chg" & CType(i, String)
                        lbl.Text = "->"
                        lbl.ForeColor = Drawing.Color.Red
                        lbl.Visible = chk.Visible
                    End If
                End If
                Me.pnlStyle3R.Controls.Add(lbl)

            Next
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Maps check box chk{i} to row i-1 of dtbSolenoidAndGas, so grid column i is taken to match
    ''' that row, and stores 1 or 0 in its Application field.
    ''' </summary>
    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim chk As System.Windows.Forms.CheckBox = CType(sender, System.Windows.Forms.CheckBox)
        Dim index As Integer = Mid(chk.Name, 4)
        Dim row As DataRow = dtbSolenoidAndGas.Rows(index - 1)
        row("Application") = IIf(sender.checked, 1, 0)
        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "------- " & index)
        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SolenoidNo=" & row("SolenoidNo"))
        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "CylinderName=" & row("CylinderName"))
        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "Application=" & row("Application"))
        ' OK stays enabled while at least one row has Application above 0, and is disabled when
        ' all are cleared.
        For Each irow As Object In dtbSolenoidAndGas.Rows
            If irow("Application") > 0 Then
                btnOK.Enabled = True
                Exit Sub
            End If
        Next
        btnOK.Enabled = False
    End Sub

    ''' <summary>
    ''' Repositions the column check boxes and labels when the form or a column width changes,
    ''' reading the column number from the fourth character of each control name ("chk3", "chg3").
    ''' The grid and names shorter than four characters are skipped, and only X changes.
    ''' </summary>
    Private Sub frmSelectLZ_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        For i As Integer = 0 To Me.pnlStyle3R.Controls.Count - 1
            If pnlStyle3R.Controls(i).Name = "dgvGasGroup" Then Continue For
            If Len(pnlStyle3R.Controls(i).Name) < 4 Then Continue For
            Dim no As Integer = Mid(pnlStyle3R.Controls(i).Name, 4)
            Dim point As Drawing.Point = pnlStyle3R.Controls(i).Location
            point.X = dgvGasGroup.Left
            ' Sums columns 0 through no, giving the right edge of column no. For left 10 and
            ' widths 200, 100 and 100, chk2 lands at 410 - 50 - 20 = 340, and chg2 at 410 - 100 -
            ' 20 = 290.
            For j As Integer = 0 To no
                point.X = point.X + dgvGasGroup.Columns(j).Width
            Next
            If InStr(pnlStyle3R.Controls(i).Name, "chg") <> 0 Then
                point.X = point.X - dgvGasGroup.Columns(no).Width - 20
            Else
                point.X = CInt(point.X - (1 / 2 * dgvGasGroup.Columns(no).Width) - 20)
            End If

            pnlStyle3R.Controls(i).Location = point
        Next
    End Sub

    ''' <summary>
    ''' Column resizing reuses the form resize logic so the check boxes stay above their columns.
    ''' </summary>
    Private Sub dgvGasGroup_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvGasGroup.ColumnWidthChanged
        Me.frmSelectLZ_Resize(sender, e)
    End Sub

End Class
