' Edits twelve gas cylinder records, up to six gas entries for each, and four inlet assignments
' inside a user control, loading them either from the cradle found by Port or from the common
' settings. initial copies the data into private arrays and fills dgvCylinder, the inlet combo
' boxes and, on selection, dgvGas. Grid edits then pass through EditingControlShowing (saving the
' old value and hooking key filters), the key filters, Validating and finally CellValueChanged,
' which writes back into the arrays and sets IsModify. A combo box and a date picker are laid over
' name, unit and date cells, sharing mCol and mRow with the handlers that read them back.
' m_DoNotExec keeps handlers from treating programmatic fills as edits, and Port must be set
' before initial because initial picks its source from it.
Option Strict Off
Option Explicit On

Public Class ctrlCylinder
    ''' <summary>
    ''' Empty means the common settings from g_Setting are edited; otherwise the port selects the
    ''' cradle in initial and InletSetting.
    ''' </summary>
    Dim m_port As String = ""
    Dim m_ReadOnlySelect As Boolean = False     '設定是否為唯讀選取

    Dim m_IsModify As Boolean = False           '設定是否有被修改
    ''' <summary>
    ''' Starts True, so every handler that checks it does nothing until initial has loaded the
    ''' grids; CylinderSetting raises it again while rows are added, and SelectionChanged and
    ''' dtpick_Leave raise it briefly around their own writes.
    ''' </summary>
    Dim m_DoNotExec As Boolean = True           '不執行而離開

    Dim m_fmWaiting As frmWaiting

    ''' <summary>
    ''' Cell value captured in dgvCylinder_EditingControlShowing before editing starts; Validating,
    ''' CellEndEdit and CellValueChanged write it back when input is blank or out of range.
    ''' </summary>
    Dim m_dgvCylinderOrgStr                      'Old Cell value
    ''' <summary>
    ''' Same role for dgvGas, captured in dgvGas_EditingControlShowing and written back by the gas
    ''' Validating and CellValueChanged handlers.
    ''' </summary>
    Dim m_dgvGasOrgStr                           'Old Cell value
    ''' <summary>
    ''' Column and row of the cell under the current overlay control, set by the CurrentCellChanged
    ''' handlers of both grids and read by cmbUnit_Leave, dtpick_Leave,
    ''' cmbCylinder_SelectedIndexChanged and InletUpdate; the value is whatever the most recent of
    ''' those setters stored.
    ''' </summary>
    Dim mCol As Integer
    Dim mRow As Integer


    '========== Cylinder Control Property  ================
    Dim m_Cylinder(11) As SDMBASE.StructureCylinder     '12 Cylinder
    ''' <summary>
    ''' Row i belongs to m_Cylinder(i); column j is the gas shown in row j of dgvGas while cylinder
    ''' row i is selected.
    ''' </summary>
    Dim m_CylinderGas(11, 5) As SDMBASE.strCylinderGas  '12 Cylinder :每個最多6種混和氣體
    ''' <summary>
    ''' Slots 0 to 2 follow cmbICgas1 to cmbICgas3 and slot 3 follows cmbICbase; each holds a combo
    ''' index where 0 is OFF and n is cylinder row n, so 3 means the cylinder in grid row index 2.
    ''' </summary>
    Dim m_Inlet(3) As Integer '1234


    ''' <summary>
    ''' Editable mode allows one cell at a time so the overlay controls can sit over a single cell;
    ''' read-only mode allows selecting several whole rows and disables inlet selection.
    ''' </summary>
    Public Property ReadOnlySelect() As Boolean
        Get
            ReadOnlySelect = m_ReadOnlySelect
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnlySelect = Value

            If m_ReadOnlySelect = False Then
                dgvCylinder.ReadOnly = False
                dgvCylinder.MultiSelect = False '只能單行
                dgvCylinder.SelectionMode = DataGridViewSelectionMode.CellSelect '只能單行

                dgvGas.ReadOnly = False

                grpInlet.Enabled = True

            Else
                dgvCylinder.ReadOnly = True
                dgvCylinder.MultiSelect = True '可多行
                dgvCylinder.SelectionMode = DataGridViewSelectionMode.FullRowSelect '可多行

                dgvGas.ReadOnly = True

                grpInlet.Enabled = False
            End If

        End Set
    End Property

    Public Property IsModify() As Boolean
        Get
            IsModify = m_IsModify
        End Get
        Set(ByVal Value As Boolean)
            m_IsModify = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property over the twelve records, indices 0 to 11; any index outside that
    ''' range makes the array access throw.
    ''' </summary>
    Default Public Property Cylinder(ByVal idx As Integer) As SDMBASE.StructureCylinder
        Get
            Return m_Cylinder(idx)
        End Get
        Set(ByVal Value As SDMBASE.StructureCylinder)
            m_Cylinder(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Cylinder index 0 to 11 and gas index 0 to 5; the values read here are those that
    ''' CellValueChanged and the name handlers last wrote.
    ''' </summary>
    Public Property CylinderGas(ByVal cidx As Integer, ByVal gidx As Integer) As SDMBASE.strCylinderGas
        Get
            CylinderGas = m_CylinderGas(cidx, gidx)
        End Get
        Set(ByVal Value As SDMBASE.strCylinderGas)
            m_CylinderGas(cidx, gidx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Index 0 to 3; the value is a combo box index as described at m_Inlet.
    ''' </summary>
    Public Property Inlet(ByVal idx As Integer) As Integer
        Get
            Inlet = m_Inlet(idx)
        End Get
        Set(ByVal Value As Integer)
            m_Inlet(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; initial reads it, so it has to be set before initial is called.
    ''' </summary>
    Public Property Port() As String
        Get
            Port = m_port
        End Get
        Set(ByVal Value As String)
            m_port = Value

        End Set
    End Property

    'Init Data
    Friend Sub initial()
        ' Copies the twelve cylinders and their 12 by 6 gas entries into the private arrays, from
        ' the cradle when a port is set and from the common settings otherwise, then fills the
        ' grid and inlet combos. CylinderSetting must run before InletSetting because the inlet
        ' labels are read from dgvCylinder column 1. Handlers only start reacting once m_DoNotExec
        ' is cleared at the end.
        Dim sdm As SDMBASE
        Dim i As Integer, j As Integer

        If m_port <> "" Then
            sdm = g_Cradles.CradleByPort(m_port)
            For i = 0 To 11
                With sdm
                    m_Cylinder(i) = .Cylinder(i)
                End With
                For j = 0 To 5
                    m_CylinderGas(i, j) = sdm.CylinderGas(i, j)
                Next
            Next
        Else    'Common 
            For i = 0 To 11
                With g_Setting
                    m_Cylinder(i) = .CommonCylinder(i)
                End With
                For j = 0 To 5
                    m_CylinderGas(i, j) = g_Setting.CommonCylinderGas(i, j)
                Next
            Next
        End If

        CylinderSetting()
        InletSetting()

        ' From here on, grid and combo events count as user edits.
        m_DoNotExec = False
    End Sub

    ''' <summary>
    ''' Rebuilds the name suggestion list and the twelve dgvCylinder rows from m_Cylinder with
    ''' m_DoNotExec raised, so adding rows is not treated as editing; it is left raised for
    ''' InletSetting and cleared by initial.
    ''' </summary>
    Private Sub CylinderSetting()
        Dim i As Integer, j As Integer
        Dim aCylinder(15 + 1) As Object
        Dim rowLabel As String
        Dim strPartNo As String = "", strSerialno As String = "", strYYYMMDD As String = "", strAirFlush As String = "", strAirPurge As String = "", strBumpGasSuction As String = "", strCalGasSuction As String = "", strGasResidenceTime As String = ""
        Dim ms As String = ""
        Dim ReadOnlySelect As Boolean

        m_DoNotExec = True

        'Drum 列表======================================
        cmbCylinder.MaxLength = 128
        ' The suggestion list comes from g_Setting's default indexer for indices 0 to
        ' CylinderCount - 1; cmbCylinder_SelectedIndexChanged uses the same index into
        ' g_Setting.PartNo.
        cmbCylinder.Items.Clear()
        For i = 0 To g_Setting.CylinderCount - 1
            cmbCylinder.Items.Add(g_Setting(i))
        Next

        '載入Drum data==============================
        dgvCylinder.Rows.Clear()

        '使用一筆接著載入資料
        rowLabel = ""

        ' A zero air flush, purge or suction time is shown as this message text instead of 0;
        ' CellValueChanged maps the text back to "0" for columns 7 to 10.
        ms = g_ClsAppMessage.GetMessage("String544")
        For i = 0 To 11
            ' Row numbers are padded to two characters, so row index 0 gives " 1" and index 11
            ' gives "12".
            rowLabel = CStr(i + 1).PadLeft(2, " ")


            With m_Cylinder(i)
                strAirFlush = IIf(.AirFlush = 0, ms, .AirFlush)
                strAirPurge = IIf(.AirPurge = 0, ms, .AirPurge)
                strBumpGasSuction = IIf(.BumpGasSuction = 0, ms, .BumpGasSuction)
                strCalGasSuction = IIf(.CalGasSuction = 0, ms, .CalGasSuction)

                ' Element order must match the grid columns: 0 number, 1 name, 2 part no, 3 serial
                ' no, 4 date, 5 usable, 6 real gas, 7 to 12 timings, 13 SH, 14 and 15 the SH upper
                ' and lower limits. The handlers rely on these column numbers. The check box columns
                ' get Booleans (Mono ticks no text "True"), the others text.
                aCylinder = New Object() {rowLabel, .CylinderName, .PNo, .SNo, CStr(.YYYMMDD), .valid, .RealGas, strAirFlush, strAirPurge, strBumpGasSuction, strCalGasSuction, CStr(.GasRetentionSuction), CStr(.GasResidenceTime), .SH, .SHupperlimit, .SHunderlimit}

                ' Column 4 of the new row is then coloured by isExpiration against today's date.
                dgvCylinder.Rows.Add(aCylinder)

                'Cylinder Expire Check
                isExpiration(4, i)
            End With

        Next

    End Sub

    ''' <summary>
    ''' Fills the four inlet combos with OFF at index 0 and one entry per cylinder row, then selects
    ''' the stored inlets. m_DoNotExec is still raised from CylinderSetting, so the
    ''' SelectedIndexChanged handler ignores these selections, and m_Inlet is therefore filled here
    ''' directly.
    ''' </summary>
    Private Sub InletSetting()
        cmbICgas1.Items.Clear()
        cmbICgas2.Items.Clear()
        cmbICgas3.Items.Clear()
        cmbICbase.Items.Clear()
        cmbICgas1.Items.Add("  OFF")
        cmbICgas2.Items.Add("  OFF")
        cmbICgas3.Items.Add("  OFF")
        cmbICbase.Items.Add("  OFF")

        Dim sdm As SDMBASE
        Dim rowLabel As String = ""
        Dim a As Integer, i As Integer, j As Integer
        For i = 0 To 11
            ' The label is the padded row number and a colon, for example " 5:" for index 4,
            ' followed by the cylinder name from grid column 1.
            rowLabel = CStr(i + 1).PadLeft(2, " ") + ":"

            If dgvCylinder.Item(1, i).Value Is Nothing Then
                cmbICgas1.Items.Add(rowLabel + "")
                cmbICgas2.Items.Add(rowLabel + "")
                cmbICgas3.Items.Add(rowLabel + "")
                cmbICbase.Items.Add(rowLabel + "")
            Else
                cmbICgas1.Items.Add(rowLabel & dgvCylinder.Item(1, i).Value)
                cmbICgas2.Items.Add(rowLabel & dgvCylinder.Item(1, i).Value)
                cmbICgas3.Items.Add(rowLabel & dgvCylinder.Item(1, i).Value)
                cmbICbase.Items.Add(rowLabel & dgvCylinder.Item(1, i).Value)
            End If

        Next

        ' With a cradle, each gas inlet whose solenoid reads False is forced to OFF and disabled,
        ' whatever the cradle stores for it; the base inlet is always taken from the cradle.
        If m_port <> "" Then
            sdm = g_Cradles.CradleByPort(m_port)

            '是否顯示
            If sdm(SDMBASE.solenoid_sts.Solenoid1) = False Then
                cmbICgas1.SelectedIndex = 0
                cmbICgas1.Enabled = False
            Else
                cmbICgas1.SelectedIndex = sdm.Inlet(0)
                cmbICgas1.Enabled = True
            End If

            If sdm(SDMBASE.solenoid_sts.Solenoid2) = False Then
                cmbICgas2.SelectedIndex = 0
                cmbICgas2.Enabled = False
            Else
                cmbICgas2.SelectedIndex = sdm.Inlet(1)
                cmbICgas2.Enabled = True
            End If

            If sdm(SDMBASE.solenoid_sts.Solenoid3) = False Then
                cmbICgas3.SelectedIndex = 0
                cmbICgas3.Enabled = False
            Else
                cmbICgas3.SelectedIndex = sdm.Inlet(2)
                cmbICgas3.Enabled = True
            End If

            cmbICbase.SelectedIndex = sdm.Inlet(3)
            ' m_Inlet is read back from the combos so that disabled inlets store 0.
            m_Inlet(0) = cmbICgas1.SelectedIndex
            m_Inlet(1) = cmbICgas2.SelectedIndex
            m_Inlet(2) = cmbICgas3.SelectedIndex
            m_Inlet(3) = cmbICbase.SelectedIndex
        Else
            ' Common settings: all four inlets come from g_Setting, with no solenoid check.
            For a = 0 To 3
                m_Inlet(a) = g_Setting.CommonInlet(a)
            Next

            cmbICgas1.SelectedIndex = m_Inlet(0)
            cmbICgas2.SelectedIndex = m_Inlet(1)
            cmbICgas3.SelectedIndex = m_Inlet(2)
            cmbICbase.SelectedIndex = m_Inlet(3)
        End If


    End Sub

    ''' <summary>
    ''' After an edit ends, an emptied name clears the row and its inlet references and resets all
    ''' six gas slots. A non-empty name only refreshes the inlet labels, because InletUpdate with 99
    ''' skips its clearing loop. The gas grid is then reloaded. Blank timing or SH limit cells get
    ''' back the value saved when editing began.
    ''' </summary>
    Private Sub dgvCylinder_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCylinder.CellEndEdit
        Dim lColumn As Short
        Dim lRow As Short
        Dim lCylinderTemp As SDMBASE.StructureCylinder
        Dim lRowIndex As Integer

        Try
            lColumn = dgvCylinder.CurrentCellAddress.X
            lRow = dgvCylinder.CurrentCellAddress.Y

            lRowIndex = dgvCylinder.CurrentRow.Index

            Select Case lColumn
                Case 1  '序號
                    If Trim(dgvCylinder.Item(lColumn, lRow).Value) = "" Then
                        ClearCylinderName(lColumn, lRow)
                        ' InletUpdate labels row mRow from column mCol, as set by
                        ' dgvCylinder_CurrentCellChanged for this cell; gc 0 clears gas slots 0 to
                        ' 5 of the row.
                        InletUpdate(0, lRowIndex)
                    Else
                        InletUpdate(99, 99)
                    End If
                    dgvCylinder_SelectionChanged(sender, e)
                Case 7 To 12, 14 To 15

                    If Trim(dgvCylinder.Item(lColumn, lRow).Value) = "" Then
                        dgvCylinder.Item(lColumn, lRow).Value = m_dgvCylinderOrgStr
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the new cell value into a copy of the selected cylinder record and stores the copy
    ''' back. Timing columns accept 0 (unset) or a range: columns 7 and 8 take 15 to 180, columns 9
    ''' and 10 take 20 to 120, and columns 11 and 12 take 10 to 120 with no zero. Out-of-range input
    ''' puts the saved original back into the cell instead; that write raises this handler again
    ''' with the original value.
    ''' </summary>
    Private Sub dgvCylinder_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCylinder.CellValueChanged
        Dim ValueInt As Integer
        Dim ValueTar As SDMBASE.StructureCylinder
        Dim Index As Integer

        If m_DoNotExec Then Exit Sub

        Index = dgvCylinder.CurrentRow.Index
        ' DBNull cells are read as empty text; any other value is converted to String under Option
        ' Strict Off.
        Dim ValueString As String = IIf(dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value Is DBNull.Value, "", dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value)

        ' Turns the zero placeholder text back into "0" so CInt can parse it in columns 7 to 10.
        If e.ColumnIndex >= 7 AndAlso e.ColumnIndex <= 10 AndAlso ValueString = g_ClsAppMessage.GetMessage("String544") Then ValueString = "0"

        ValueTar = m_Cylinder(Index)

        ' Any conversion failure, such as CInt on an empty string, goes
        ' to the catch and leaves m_Cylinder(Index) unchanged, yet m_IsModify below is still set.
        Try
            Select Case e.ColumnIndex
                Case 1  '序號
                    ValueTar.CylinderName = IIf(ValueString Is Nothing, "", ValueString)
                Case 2  'Part No

                    ValueTar.PNo = IIf(ValueString Is Nothing, "", ValueString)

                Case 3  'Serial No

                    ValueTar.SNo = IIf(ValueString Is Nothing, "", ValueString)

                Case 4  'YYYMMDD
                    ValueTar.YYYMMDD = CDateFinland(ValueString, False)

                Case 5  '可用
                    ValueTar.valid = ValueString


                Case 6  '實際氣體
                    ValueTar.RealGas = ValueString
                Case 7  'Air Flush Time

                    ValueInt = CInt(ValueString)
                    ' 0 passes as unset. 10 is neither 0 nor within 15 to 180, so the original
                    ' text is restored and the record keeps its old AirFlush.
                    If ValueInt <> 0 And Not (ValueInt >= 15 AndAlso ValueInt <= 180) Then '超過範圍
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.AirFlush = ValueString
                    End If

                Case 8  'Air Purge Time
                    ValueInt = CInt(ValueString)
                    If ValueInt <> 0 And Not (ValueInt >= 15 AndAlso ValueInt <= 180) Then '超過範圍
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.AirPurge = ValueString
                    End If

                Case 9  'Bump Gas Suction

                    ValueInt = CInt(ValueString)
                    If ValueInt <> 0 And Not (ValueInt >= 20 AndAlso ValueInt <= 120) Then '超過範圍
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.BumpGasSuction = ValueString
                    End If

                Case 10  'Cal Gas Suction

                    ValueInt = CInt(ValueString)
                    If ValueInt <> 0 And Not (ValueInt >= 20 AndAlso ValueInt <= 120) Then '超過範圍
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.CalGasSuction = ValueString
                    End If

                Case 11  'Gas Retention

                    ValueInt = CInt(ValueString)
                    ' Unlike columns 7 to 10 there is no zero exception here, so 0 is rejected as
                    ' well.
                    If Not (ValueInt >= 10 AndAlso ValueInt <= 120) Then '未輸入'超過範圍
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.GasRetentionSuction = ValueString
                    End If


                Case 12  'Time out +2
                    ValueInt = CInt(ValueString)

                    If Not (ValueInt >= 10 AndAlso ValueInt <= 120) Then
                        '回復原值
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ValueTar.GasResidenceTime = ValueString
                    End If
                Case 13  'SH

                    ' SH and its two limits are stored without range checks.
                    ValueTar.SH = ValueString
                Case 14  'SH上限
                    ValueTar.SHupperlimit = ValueString
                Case 15  'SH下限
                    ValueTar.SHunderlimit = ValueString

            End Select
            m_Cylinder(Index) = ValueTar

        Catch ex As Exception

        End Try
        ' Set even when no column case matched.
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Reloads dgvGas with the six gas entries of the current cylinder row, numbered 1 to 6, and
    ''' shows a zero allowance as the placeholder text. The name handlers also call it directly, so
    ''' the gas grid shows gases they have just rewritten.
    ''' </summary>
    Private Sub dgvCylinder_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCylinder.SelectionChanged
        Dim cylinderIndex As Integer = dgvCylinder.CurrentRow.Index
        Dim strAllowance As String
        Dim aGasinfo(4) As String
        Dim gasNo As Integer
        Dim ms As String

        ms = g_ClsAppMessage.GetMessage("String544")

        ' Filling the gas rows is not an edit (Mono raises CellValueChanged for the rows added).
        Dim doNotExec As Boolean = m_DoNotExec
        m_DoNotExec = True
        dgvGas.Rows.Clear()
        For gasNo = 1 To 6

            With m_CylinderGas(cylinderIndex, gasNo - 1)
                strAllowance = IIf(.allowance = 0, ms, .allowance)

                aGasinfo = New String() {gasNo, .GasName, .concentration, .unit, strAllowance}
            End With

            dgvGas.Rows.Add(aGasinfo)
        Next
        ' Restores the caller's state rather than clearing it, so a call made during loading keeps
        ' handlers suppressed.
        m_DoNotExec = doNotExec
        dgvGas.Columns(3).Width = 60
    End Sub

    ''' <summary>
    ''' Stores an edited gas cell into the entry at the selected cylinder row and gas row. Blank
    ''' input outside the name column puts the saved original back and stops. A blank name resets
    ''' the entry to empty, zero concentration, unit vol% and zero allowance. A concentration above
    ''' 99999.99 or an allowance other than 0 or 10 to 50 is refused by restoring the original; for
    ''' example, an allowance of 60 reverts.
    ''' </summary>
    Private Sub dgvGas_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGas.CellValueChanged
        Dim ValueInt As Integer
        Dim ValueSng As Double
        Dim ValueTar As SDMBASE.strCylinderGas
        Dim CIdx As Integer, GIdx As Integer
        Dim ValueString As String

        If m_DoNotExec Then Exit Sub

        CIdx = dgvCylinder.CurrentRow.Index
        GIdx = dgvGas.CurrentRow.Index
        ' Assigning the cell value to a String converts it under Option Strict Off.
        ValueString = dgvGas.Item(e.ColumnIndex, e.RowIndex).Value

        If e.ColumnIndex <> 1 And (Trim(ValueString) = "" Or ValueString Is Nothing) Then
            dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
            Exit Sub
        End If

        ValueTar = m_CylinderGas(CIdx, GIdx)
        Try
            Select Case e.ColumnIndex
                Case 1  '氣體名
                    If Trim(ValueString) = "" Or ValueString Is Nothing Then
                        ValueTar.GasName = ""
                        ValueTar.concentration = 0
                        ValueTar.unit = "vol%"
                        ValueTar.allowance = 0
                    Else
                        ValueTar.GasName = ValueString

                    End If

                Case 2
                    '濃度 100%
                    ValueSng = CSngComma(ValueString)
                    If ValueSng > 99999.99 Then
                        dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
                    Else
                        ValueTar.concentration = CSngComma(ValueString)
                    End If

                Case 3
                    ValueTar.unit = dgvGas.Item(e.ColumnIndex, e.RowIndex).Value

                Case 4  '允差
                    If ValueString = g_ClsAppMessage.GetMessage("String544") Then ValueString = "0"
                    ValueInt = CInt(ValueString)
                    If ValueInt <> 0 And Not (ValueInt >= 10 AndAlso ValueInt <= 50) Then
                        '回復原值
                        dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
                    Else
                        ValueTar.allowance = ValueString
                    End If

            End Select

            ' Reached only when no conversion threw; otherwise the entry is left unchanged, but
            ' m_IsModify is still set below.
            m_CylinderGas(CIdx, GIdx) = ValueTar

        Catch ex As Exception

        End Try
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Shows cmbUnit over the unit cell (column 3) of dgvGas, at the cell rectangle offset by the
    ''' grid's own position, and records the cell in mCol and mRow for cmbUnit_Leave; any other
    ''' column hides it.
    ''' </summary>
    Private Sub dgvGas_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGas.CurrentCellChanged

        If m_ReadOnlySelect Then Exit Sub

        If sender.CurrentCell Is Nothing Then
            Exit Sub
        End If


        If sender.CurrentCell.ColumnIndex = 3 Then
            mCol = dgvGas.CurrentCell.ColumnIndex
            mRow = dgvGas.CurrentCell.RowIndex

            Dim Rect As Rectangle
            Dim cUnit As ComboBox
            ' Get the bounds for the specified cell.
            Rect = dgvGas.GetCellDisplayRectangle(mCol, mRow, True)
            cUnit = Me.cmbUnit
            cUnit.Visible = False
            cUnit.Width = Rect.Width
            cUnit.Height = Rect.Height
            cUnit.Left = sender.left + Rect.Left
            cUnit.Top = sender.top + Rect.Top
            cUnit.ResetText()
            cUnit.Text = Trim(dgvGas.Item(mCol, mRow).Value)
            cUnit.BringToFront()
            cUnit.Visible = True
            cUnit = Nothing
        Else
            cmbUnit.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the cell's current value, shows "0" instead of the placeholder when an allowance cell
    ''' opens, and attaches the key filter and Validating handler to the text box editor.
    ''' </summary>
    Private Sub dgvGas_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvGas.EditingControlShowing
        Dim iColumn As Short
        Dim iRow As Short

        Dim strCheck As String
        Dim editControl As TextBox

        If m_ReadOnlySelect Then Exit Sub

        iColumn = dgvGas.CurrentCellAddress.X
        iRow = dgvGas.CurrentCellAddress.Y

        '暫存目前值
        m_dgvGasOrgStr = dgvGas.Item(iColumn, iRow).Value
        If sender.CurrentCell.ColumnIndex > 0 And Not e.Control Is Nothing Then
            strCheck = g_ClsAppMessage.GetMessage("String544")          '未輸入

            editControl = e.Control

            Select Case iColumn
                Case 4 '允差
                    If dgvGas.Item(iColumn, iRow).Value = strCheck Then
                        editControl.Text = "0"

                    End If
                Case Else

            End Select
            ' Removing before adding keeps a single subscription when the grid reuses the same
            ' editor for later cells.
            RemoveHandler editControl.KeyPress, AddressOf Me.GasCheckKey
            RemoveHandler editControl.Validating, AddressOf Me.dgvGas_Validating
            AddHandler editControl.KeyPress, AddressOf Me.GasCheckKey
            AddHandler editControl.Validating, AddressOf Me.dgvGas_Validating
        End If


    End Sub
    ''' <summary>
    ''' Copies the editor text into the current dgvGas cell when the editor validates. "0" in the
    ''' allowance column is stored as the placeholder text, so a zero allowance displays the same
    ''' way SelectionChanged shows it.
    ''' </summary>
    Private Sub dgvGas_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim iColumn As Short
        Dim iRow As Short
        Dim strCheck As String

        If m_DoNotExec Then Exit Sub

        iColumn = dgvGas.CurrentCellAddress.X
        iRow = dgvGas.CurrentCellAddress.Y
        strCheck = g_ClsAppMessage.GetMessage("String544")          '未輸入

        '不可空白
        If Not e.Cancel Then
            m_IsModify = True
            Select Case iColumn

                Case 4 '允差
                    If sender.text = "0" Then
                        dgvGas.Item(iColumn, iRow).Value = strCheck

                    Else
                        dgvGas.Item(iColumn, iRow).Value = sender.text
                    End If
                Case Else
                    dgvGas.Item(iColumn, iRow).Value = sender.text
            End Select
        Else
            '回復原值
            dgvGas.Item(iColumn, iRow).Value = m_dgvGasOrgStr
        End If
    End Sub

    ''' <summary>
    ''' Filters keys typed into a dgvGas editor by column, and backspace (code 8) always gets
    ''' through. Names take letters, digits, space and hyphen up to 10 characters. Concentrations
    ''' take digits and the local decimal point up to 10 characters. Allowances take digits up to 3
    ''' characters, and unit keys pass unfiltered.
    ''' </summary>
    Private Sub GasCheckKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim aColumn As Integer
        Dim KeyAsc As Integer

        aColumn = dgvGas.CurrentCell.ColumnIndex
        KeyAsc = Asc(e.KeyChar)

        Select Case aColumn
            Case 1 '氣體名(正規Drum 12 characters 為準)
                If CheckSDMChr(KeyAsc) Then
                    e.KeyChar = Chr(KeyAsc)
                    ' The length is checked before the key is added, so text of 10 characters
                    ' blocks an eleventh.
                    If Len(sender.text) > 9 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If

            Case 2 '濃度
                Dim strSingle As String = "0123456789" + getDecimalPoint()
                Dim strKey As String
                strKey = e.KeyChar
                ' Regex.IsMatch treats strKey as the pattern and the bracketed string as input, so
                ' a "." key is escaped to match only a literal dot.
                If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")

                If (InStr(strSingle, e.KeyChar) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey)) Or KeyAsc = 8 Then
                    If Len(sender.text) > 9 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If

            Case 3 '種類(因應高濃度)

            Case 4 '允差
                Dim strSingle As String = "0123456789"
                Dim strKey As String
                strKey = e.KeyChar
                If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")

                If (InStr(strSingle, e.KeyChar) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey)) Or KeyAsc = 8 Then
                    If Len(sender.text) > 2 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Lays cmbCylinder over the name cell (column 1) or dtpick over the date cell (column 4),
    ''' recording the cell in mCol and mRow, and hides both elsewhere. For the date, m_dtpickOrg
    ''' keeps the value the picker opened with.
    ''' </summary>
    Private Sub dgvCylinder_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCylinder.CurrentCellChanged
        Dim Rect As Rectangle
        Dim cCylinder As ComboBox

        If m_ReadOnlySelect Then Exit Sub

        If m_DoNotExec Then Exit Sub

        If sender.CurrentCell.ColumnIndex = 1 Then
            dtpick.Visible = False

            mCol = dgvCylinder.CurrentCell.ColumnIndex
            mRow = dgvCylinder.CurrentCell.RowIndex

            ' Get the bounds for the specified cell.
            Rect = dgvCylinder.GetCellDisplayRectangle(mCol, mRow, True)
            cCylinder = Me.cmbCylinder
            cCylinder.Visible = False
            cCylinder.Width = Rect.Width
            cCylinder.Height = Rect.Height
            cCylinder.Left = sender.left + Rect.Left
            cCylinder.Top = sender.top + Rect.Top
            cCylinder.ResetText()
            If sender.CurrentCell.Value Is DBNull.Value Then
                cCylinder.Text = ""
            Else
                cCylinder.Text = sender.CurrentCell.Value
            End If
            cCylinder.BringToFront()
            cCylinder.Visible = True
            cCylinder = Nothing
        Else
            If cmbCylinder.Visible Then cmbCylinder.Visible = False

            If sender.CurrentCell.ColumnIndex = 4 Then
                'Locate in datagridview Cell 
                mCol = dgvCylinder.CurrentCell.ColumnIndex
                mRow = dgvCylinder.CurrentCell.RowIndex

                Dim cDrumY As DateTimePicker

                Rect = dgvCylinder.GetCellDisplayRectangle(mCol, mRow, True)
                cDrumY = Me.dtpick
                cDrumY.Visible = False
                cDrumY.Width = Rect.Width
                cDrumY.Height = Rect.Height
                cDrumY.Left = sender.left + Rect.Left
                cDrumY.Top = sender.top + Rect.Top
                cDrumY.Format = DateTimePickerFormat.Short  'Date

                If sender.CurrentCell.Value Is DBNull.Value Then
                    cDrumY.Text = ""
                Else
                    cDrumY.Value = CDateFinland(sender.CurrentCell.Value, False)
                End If
                m_dtpickOrg = cDrumY.Value

                cDrumY.BringToFront()
                cDrumY.Visible = True
                cDrumY = Nothing
            Else
                If dtpick.Visible Then dtpick.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the cell value before editing and puts the full stored name into a name editor. It
    ''' shows "0" instead of the placeholder for timing columns 7 to 10, and hooks CylinderCheckKey
    ''' and dgvCylinder_Validating with the same remove-then-add pattern as the gas grid.
    ''' </summary>
    Private Sub dgvCylinder_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvCylinder.EditingControlShowing
        Dim iColumn As Short
        Dim iRow As Short
        Dim strCheck As String
        Dim editControl As TextBox

        If m_ReadOnlySelect Then Exit Sub


        iColumn = dgvCylinder.CurrentCellAddress.X
        iRow = dgvCylinder.CurrentCellAddress.Y

        '暫存目前值
        m_dgvCylinderOrgStr = dgvCylinder.Item(iColumn, iRow).Value

        strCheck = g_ClsAppMessage.GetMessage("String544")          '未輸入


        If sender.CurrentCell.ColumnIndex > 0 And Not e.Control Is Nothing Then

            editControl = e.Control

            Select Case iColumn
                Case 1 '序號

                    editControl.Text = m_dgvCylinderOrgStr

                Case 7 To 10 '各項時間
                    If dgvCylinder.Item(iColumn, iRow).Value = strCheck Then
                        editControl.Text = "0"
                    End If

                Case Else
            End Select
            RemoveHandler editControl.KeyPress, AddressOf CylinderCheckKey
            RemoveHandler editControl.Validating, AddressOf dgvCylinder_Validating
            AddHandler editControl.KeyPress, AddressOf CylinderCheckKey
            AddHandler editControl.Validating, AddressOf dgvCylinder_Validating
        End If

    End Sub
    ''' <summary>
    ''' Copies the editor text into the current cell. Timing columns 7 to 10 store "0" as the
    ''' placeholder and fall back to the saved original when blank. Other columns take the text as
    ''' typed, including blank, which CellEndEdit then handles.
    ''' </summary>
    Private Sub dgvCylinder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim iColumn As Short
        Dim iRow As Short
        Dim strCheck As String

        If m_DoNotExec Then Exit Sub

        iColumn = dgvCylinder.CurrentCellAddress.X
        iRow = dgvCylinder.CurrentCellAddress.Y
        strCheck = g_ClsAppMessage.GetMessage("String544")          '未輸入

        '不可空白
        If Not e.Cancel Then
            m_IsModify = True

            Select Case iColumn
                Case 7 To 10 '各項時間
                    If sender.text = "0" Then
                        dgvCylinder.Item(iColumn, iRow).Value = strCheck

                    ElseIf Trim(sender.Text) <> "" Then
                        dgvCylinder.Item(iColumn, iRow).Value = sender.text
                    Else
                        '回復原值
                        dgvCylinder.Item(iColumn, iRow).Value = m_dgvCylinderOrgStr
                    End If


                Case Else
                    dgvCylinder.Item(iColumn, iRow).Value = sender.text

            End Select
        Else
            '回復原值
            dgvCylinder.Item(iColumn, iRow).Value = m_dgvCylinderOrgStr
        End If
    End Sub

    ''' <summary>
    ''' Key filter for dgvCylinder editors by column, with backspace always allowed. Names allow 10
    ''' characters, part and serial numbers 20, and the date column seven digits. Columns 5, 6 and
    ''' 13 accept only 0 or 1, timings three digits and the SH limits nine digits.
    ''' </summary>
    Private Sub CylinderCheckKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim aColumn As Integer
        Dim KeyAsc As Integer

        aColumn = dgvCylinder.CurrentCell.ColumnIndex
        KeyAsc = Asc(e.KeyChar)
        Select Case aColumn
            Case 1 '氣體名(正規Drum 12 characters 為準)
                If CheckSDMChr(KeyAsc) Then
                    e.KeyChar = Chr(KeyAsc)
                    If Len(sender.text) > 9 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If
            Case 2 To 3 'Header/feedline 數字
                If CheckSDMChr(KeyAsc) Then
                    e.KeyChar = Chr(KeyAsc)
                    If Len(sender.text) > 19 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If
            Case 4 '數字
                Dim strSingle As String = "0123456789"
                Dim strKey As String
                strKey = e.KeyChar
                If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")

                If (InStr(strSingle, strKey) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey)) Or KeyAsc = 8 Then
                    If Len(sender.text) > 6 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If
            Case 5 To 6, 13

                Dim strSingle As String = "01"
                Dim strKey As String
                strKey = e.KeyChar
                If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")


                If Not (InStr(strSingle, strKey) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey)) AndAlso KeyAsc <> 8 Then
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If
            Case 7 To 12
                Dim strSingle As String = "0123456789"
                Dim strKey As String
                strKey = e.KeyChar
                If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")

                If (InStr(strSingle, strKey) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey)) Or KeyAsc = 8 Then
                    If Len(sender.text) > 2 And KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = ""
                    e.Handled = True
                    Beep()
                End If
            Case 14 To 15
                Dim strSingle As String = "0123456789"
                Dim strKey As String

                strKey = e.KeyChar
                ' Non-digit keys go to the Else branch, where only backspace passes.
                If InStr(strSingle, strKey) > 0 Then
                    If strKey = "." Then strKey = System.Text.RegularExpressions.Regex.Escape(".")
                    If System.Text.RegularExpressions.Regex.IsMatch("[" & strSingle & "]", strKey) Or KeyAsc = 8 Then
                        If Len(sender.text) > 8 And KeyAsc <> 8 Then
                            e.KeyChar = ""
                            e.Handled = True
                            Beep()
                        End If
                    Else
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                Else
                    '允許刪除
                    If KeyAsc <> 8 Then
                        e.KeyChar = ""
                        e.Handled = True
                        Beep()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' True for space, hyphen, ASCII digits and letters, and backspace; every other code, including
    ''' other punctuation, gives False. Used for cylinder and gas names and for part and serial
    ''' numbers.
    ''' </summary>
    Private Function CheckSDMChr(ByRef KeyCode As Integer) As Boolean
        CheckSDMChr = False

        Select Case KeyCode
            Case 32 To 126
                If KeyCode = 32 Then CheckSDMChr = True
                If KeyCode = 45 Then CheckSDMChr = True
                If KeyCode >= 48 And KeyCode <= 57 Then CheckSDMChr = True
                If KeyCode >= 65 And KeyCode <= 90 Then CheckSDMChr = True
                If KeyCode >= 97 And KeyCode <= 122 Then CheckSDMChr = True
            Case 8 '正確

                CheckSDMChr = True
        End Select

    End Function

    ''' <summary>
    ''' Writes the chosen unit back into the dgvGas cell at mCol and mRow only when it differs. That
    ''' write raises dgvGas_CellValueChanged for column 3, which stores the unit in m_CylinderGas.
    ''' </summary>
    Private Sub cmbUnit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.Leave
        Try
            If m_DoNotExec Then Exit Sub

            If dgvGas.Item(mCol, mRow).Value <> cmbUnit.Text Then
                dgvGas.Item(mCol, mRow).Value = cmbUnit.Text
                m_IsModify = True
            End If
            cmbUnit.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' The date the picker opened with. Leaving it on that date writes nothing and marks nothing
    ' changed, so an empty cell does not get the date the picker shows.
    Private m_dtpickOrg As Date

    ''' <summary>
    ''' Writes the date back in short date form, recolours it through isExpiration and renumbers the
    ''' row label. Nothing is written when the picker is left on the date it opened with.
    ''' </summary>
    Private Sub dtpick_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpick.Leave
        If dtpick.Value = m_dtpickOrg Then Exit Sub

        m_IsModify = True

        '設定時及檢查Cylinder log Date
        dgvCylinder.Item(mCol, mRow).Value = Format(dtpick.Value, "Short Date")
        isExpiration(mCol, mRow)
        ' Writes the one-based row number back into column 0 of the edited row.
        dgvCylinder.Item(0, mRow).Value = mRow + 1

        ' A last-row date cell that is Nothing is set to DBNull with handlers suppressed, so the
        ' write is not taken as an edit.
        If dgvCylinder.Item(4, dgvCylinder.RowCount - 1).Value Is Nothing Then
            m_DoNotExec = True
            dgvCylinder.Item(4, dgvCylinder.RowCount - 1).Value = DBNull.Value
            m_DoNotExec = False
        End If
    End Sub

    ''' <summary>
    ''' Colours a date cell red when today is after the date, orange when today is within
    ''' g_Setting.ReCalibrationNotice days before it, and white otherwise or when the cell holds no
    ''' date. For example, with a notice of 30 days, a date ten days ahead gives orange, because the
    ''' date minus 30 days already lies twenty days in the past.
    ''' </summary>
    Private Sub isExpiration(ByVal Col As Integer, ByVal Row As Integer)
        If isDateFinland(dgvCylinder.Item(Col, Row).Value) AndAlso Today() > CDateFinland(dgvCylinder.Item(Col, Row).Value, False) Then
            dgvCylinder.Item(Col, Row).Style.BackColor = Color.Red
        Else

            If isDateFinland(dgvCylinder.Item(Col, Row).Value) AndAlso Today() > CDateFinland(dgvCylinder.Item(Col, Row).Value, False).AddDays(-g_Setting.ReCalibrationNotice) Then
                dgvCylinder.Item(Col, Row).Style.BackColor = Color.Orange
            Else
                dgvCylinder.Item(Col, Row).Style.BackColor = Color.White
            End If

        End If
    End Sub

    ''' <summary>
    ''' One handler for all four inlet combos; it matches the sender by control name and stores the
    ''' new index in that combo's m_Inlet slot. m_DoNotExec blocks it during loading.
    ''' </summary>
    Private Sub cmbICgas1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbICgas1.SelectedIndexChanged, cmbICgas2.SelectedIndexChanged, cmbICgas3.SelectedIndexChanged, cmbICbase.SelectedIndexChanged
        If m_DoNotExec Then Exit Sub

        m_IsModify = True

        With sender
            '排除讀取資料時觸發
            If .name = cmbICgas1.Name Then
                m_Inlet(0) = cmbICgas1.SelectedIndex
            ElseIf .name = cmbICgas2.Name Then
                m_Inlet(1) = cmbICgas2.SelectedIndex
            ElseIf .name = cmbICgas3.Name Then
                m_Inlet(2) = cmbICgas3.SelectedIndex
            ElseIf .name = cmbICbase.Name Then
                m_Inlet(3) = cmbICbase.SelectedIndex
            End If
        End With
    End Sub

    ''' <summary>
    ''' Applies the same rule to the overlay combo as CylinderCheckKey uses for column 1: allowed
    ''' characters only, and at most 10.
    ''' </summary>
    Private Sub cmbCylinder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbCylinder.KeyPress
        Dim KeyAsc As Integer

        KeyAsc = Asc(e.KeyChar)

        If CheckSDMChr(KeyAsc) Then
            e.KeyChar = Chr(KeyAsc)
            If Len(sender.text) > 9 And KeyAsc <> 8 Then
                e.KeyChar = ""
                e.Handled = True
                Beep()
            End If
        Else
            e.KeyChar = ""
            e.Handled = True
            Beep()
        End If
    End Sub
    
    ''' <summary>
    ''' On leaving the name overlay, writes its text, trimmed and cut to 10 characters, into the
    ''' current dgvCylinder cell. An empty result clears the row and all six gases; anything else
    ''' only refreshes the inlet labels. The gas grid is then reloaded and both overlays are hidden.
    ''' </summary>
    Private Sub cmbCylinder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCylinder.Leave
        Dim aColumn As Short
        Dim rowIndex As Short
        Dim Index As Integer
        Dim Value As String

        aColumn = dgvCylinder.CurrentCellAddress.X
        rowIndex = dgvCylinder.CurrentCellAddress.Y
        Index = dgvCylinder.CurrentRow.Index

        Value = cmbCylinder.Text
        Value = Trim(Strings.Left(Value, 10))

        dgvCylinder.Item(aColumn, rowIndex).Value = Value
        If dgvCylinder.Item(aColumn, rowIndex).Value = "" Then
            ClearCylinderName(aColumn, rowIndex)
            InletUpdate(0, Index)
        Else
            InletUpdate(99, 99)
        End If
        dgvCylinder_SelectionChanged(sender, e)

        cmbCylinder.Visible = False
        dtpick.Visible = False

    End Sub
    ''' <summary>
    ''' Handles a name picked or typed in the overlay when it differs from the cell. A name from the
    ''' suggestion list brings its part number, marks the row usable and is split at "/" into up to
    ''' six gases. g_ClsOther.PickupNumeric fills the chemical, concentration and unit text for each
    ''' part. The shown name then becomes the chemicals joined by spaces, cut to 10 characters. An
    ''' empty name clears the row and every gas.
    ''' </summary>
    Private Sub cmbCylinder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCylinder.SelectedIndexChanged
        Dim gc As Integer = 0
        Dim cIndex As Integer
        Dim CylinderName As String

        CylinderName = Trim(cmbCylinder.Text)

        cIndex = dgvCylinder.CurrentRow.Index

        If IIf(dgvCylinder.Item(mCol, mRow).Value Is DBNull.Value, "", dgvCylinder.Item(mCol, mRow).Value) <> CylinderName Then
            m_IsModify = True
            dgvCylinder.Item(mCol, mRow).Value = Mid(CylinderName, 1, 10)

            If CylinderName <> "" Then

                ' A new non-empty name on a row without a date gets today's date in short date
                ' form.
                If dgvCylinder.Item(4, mRow).Value Is DBNull.Value OrElse Trim(dgvCylinder.Item(4, mRow).Value & "") = "" Then
                    '設定使用日Cylinder log Date
                    dgvCylinder.Item(4, mRow).Value = Format(Today(), "Short Date")
                End If

                If cmbCylinder.SelectedIndex <> -1 AndAlso cmbCylinder.Items(cmbCylinder.SelectedIndex) = CylinderName Then
                    dgvCylinder.Item(2, mRow).Value = g_Setting.PartNo(cmbCylinder.SelectedIndex)

                    dgvCylinder.Item(5, mRow).Value = True

                    Dim unitText As String = "need"
                    Dim concentrationText As String = "", Chemicals As String = ""
                    Dim aSline() As String, i As Integer
                    Dim a As String = ""
                    ' For example, "CH4/O2" splits into two parts, so gas slots 0 and 1 are
                    ' filled, gc ends at 2, and InletUpdate then resets slots 2 to 5.
                    aSline = Split(CylinderName, "/")
                    For i = 0 To aSline.Length - 1
                        g_ClsOther.PickupNumeric(aSline(i), Chemicals, concentrationText, unitText)
                        a &= Chemicals + " "

                        m_CylinderGas(cIndex, i).GasName = g_ClsOther.ChemicalFormula(Trim(Chemicals))
                        m_CylinderGas(cIndex, i).concentration = CSng(Trim(concentrationText))
                        m_CylinderGas(cIndex, i).unit = Trim(unitText)
                        m_CylinderGas(cIndex, i).allowance = 0

                        gc += 1
                        ' After the sixth part the loop stops with gc at 6, so no slot beyond
                        ' index 5 is written.
                        If gc > 5 Then Exit For
                    Next i

                    If gc < 5 Then gc = aSline.Length
                    cmbCylinder.Text = Strings.Left(a, 10)
                    dgvCylinder.Item(mCol, mRow).Value = cmbCylinder.Text

                Else
                    ' A typed name that is not an exact suggestion keeps all six existing gases,
                    ' since InletUpdate with 6 clears none.
                    gc = 6
                End If
            Else
                ClearCylinderName(mCol, mRow)

                gc = 0
            End If

            '設定使用日Cylinder log Date
            isExpiration(4, mRow)

            ' Relabels the inlet entries for the row and resets gas slots gc to 5 of this
            ' cylinder.
            InletUpdate(gc, cIndex)
        End If

        cmbCylinder.Visible = False
        dgvCylinder_SelectionChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Blanks the name cell and columns 2 and 3 and unticks column 5. Any inlet combo that pointed
    ''' at this row (index row + 1) goes back to OFF, which also updates m_Inlet through the inlet
    ''' handler when handlers are active.
    ''' </summary>
    Private Sub ClearCylinderName(ByVal mCol As Integer, ByVal mRow As Integer)
        dgvCylinder.Item(mCol, mRow).Value = ""
        dgvCylinder.Item(2, mRow).Value = ""
        dgvCylinder.Item(3, mRow).Value = ""

        dgvCylinder.Item(5, mRow).Value = False

        If cmbICgas1.SelectedIndex = mRow + 1 Then cmbICgas1.SelectedIndex = 0
        If cmbICgas2.SelectedIndex = mRow + 1 Then cmbICgas2.SelectedIndex = 0
        If cmbICgas3.SelectedIndex = mRow + 1 Then cmbICgas3.SelectedIndex = 0
        If cmbICbase.SelectedIndex = mRow + 1 Then cmbICbase.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Replaces entry mRow + 1 of each inlet combo with the row label and the name now in cell
    ''' mCol, mRow. It then resets gas slots gc to 5 of the given cylinder to an empty gas with unit
    ''' vol%. gc 0 clears all six and 6 or more clears none, so 99 only relabels.
    ''' </summary>
    Private Sub InletUpdate(ByVal gc As Integer, ByVal cylinder As Integer)
        Dim rowLabel As String = CStr(mRow + 1).PadLeft(2, " ") + ":"
        Dim a As Integer

        cmbICgas1.Items.Item(mRow + 1) = rowLabel & dgvCylinder.Item(mCol, mRow).Value
        cmbICgas2.Items.Item(mRow + 1) = rowLabel & dgvCylinder.Item(mCol, mRow).Value
        cmbICgas3.Items.Item(mRow + 1) = rowLabel & dgvCylinder.Item(mCol, mRow).Value
        cmbICbase.Items.Item(mRow + 1) = rowLabel & dgvCylinder.Item(mCol, mRow).Value

        ' The same CGas value is assigned to each slot in the loop.
        Dim CGas As SDMBASE.strCylinderGas
        For a = gc To 5
            CGas.GasName = ""
            CGas.concentration = CSng("0")
            CGas.unit = "vol%"
            CGas.allowance = 0

            m_CylinderGas(cylinder, a) = CGas
        Next
    End Sub

End Class
