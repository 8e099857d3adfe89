' Event handlers for the SDM configuration form: exporting the settings file, flagging edits,
' normalizing IP address entry, the mail and network-time dialogs, and the cylinder and gas grids.
' Handlers check m_DoNotExec first, so filling controls from code is not counted as a user edit,
' and they set m_IsModify when something really changed. CylinderSetting fills dgvCylinder from
' m_EditCylinder, and InletSetting then builds the inlet dropdowns from the names in that grid, so
' it needs those twelve rows first. Choosing a cylinder row refills dgvGas from m_EditCylinderGas.
' Cell edits are written back into those arrays, and blank or out-of-range input is replaced by
' the value saved before the edit.
Partial Public Class frmSDMConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Value put back into a dgvCylinder cell when an edit leaves it blank or out of range; typed
    ''' Object so it can hold whatever the cell held.
    ''' </summary>
    Private m_dgvCylinderOrgStr As Object
    ''' <summary>
    ''' Set in dgvGas_EditingControlShowing before a gas cell is edited, and put back by
    ''' dgvGas_CellValueChanged when the new text is rejected.
    ''' </summary>
    Private m_dgvGasOrgStr As Object

    Friend WithEvents chkBump2cal As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAutoDownload As System.Windows.Forms.ComboBox


#Region "메뉴 이벤트"


    ''' <summary>
    ''' A cancelled dialog writes nothing. Any exception from SDMfileWrite is logged with its stack
    ''' trace, and the user sees a generic message. The Return inside Using still disposes the
    ''' dialog.
    ''' </summary>
    Private Sub btnExportSDMFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportSDMFile.Click
        Try
            Using SaveFileDialog1 As New SaveFileDialog()
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.Filter = "SDM files (*.sdm)|*.sdm"
            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            SDMfileWrite(SaveFileDialog1.FileName)
            End Using

        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim msg As String = mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

#End Region

#Region "SDM 공용 메뉴 이벤트"

#Region "CO2 ZERO"


    Private Sub cmbCO2Zero_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCO2Zero.SelectedIndexChanged
        ' While m_DoNotExec is set, the selection is being changed from code, so it must not count
        ' as an edit.
        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True
    End Sub

#End Region

#Region "IP ADDRESS"
    ''' <summary>
    ''' Digits, backspace (8) and period (&amp;H2E) pass through. Any other key is replaced by
    ''' Chr(0), so the box ignores it.
    ''' </summary>
    Private Sub txtIP_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtIP.KeyPress, txtDGateway.KeyPress, txtSubnet.KeyPress
        Select Case e.KeyChar
            Case "0" To "9", Chr(8), Chr(&H2E)
            Case Else
                e.KeyChar = Chr(0)
        End Select


    End Sub
    Private Sub txtIP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIP.Validated, txtDGateway.Validated, txtSubnet.Validated

        If sender.text = "" Then
            sender.Text = "0.0.0.0"
            Exit Sub
        End If

        Dim ip As String = sender.text
        Dim txtip As String
        Dim arrn As Array
        Dim n(3) As Integer

        txtip = ip
        arrn = Split(txtip, ".")
        n(0) = 0
        n(1) = 0
        n(2) = 0
        n(3) = 0

        ' Each octet is parsed in its own Try. A missing part, such as the third in "10.1", raises
        ' an index error that is swallowed, and that octet keeps its 0 instead of the whole
        ' rebuild stopping.
        Try
            n(0) = Val(arrn(0))
        Catch ex As Exception
        End Try
        Try
            n(1) = Val(arrn(1))
        Catch ex As Exception
        End Try

        Try
            n(2) = Val(arrn(2))
        Catch ex As Exception
        End Try
        Try
            n(3) = Val(arrn(3))
        Catch ex As Exception
        End Try

        If sender Is txtSubnet Then
            If n(0) > 255 Then n(0) = 255
        Else
            If n(0) = 0 Then
                n(0) = 1
            Else
                If n(0) > 223 Then '223=&hDF 
                    n(0) = 223
                End If
            End If
        End If


        If n(1) > 255 Then n(1) = 255
        If n(2) > 255 Then n(2) = 255
        If n(3) > 255 Then n(3) = 255

        sender.Text = n(0) & "." & n(1) & "." & n(2) & "." & n(3)

    End Sub
#End Region

#Region "SDM 자동저장"

#End Region

#Region " SDM Auto Download"

    Private Sub cmbAutoDownload_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAutoDownload.SelectedIndexChanged

        ' The interval panel follows the combo before the m_DoNotExec check, so it is also set
        ' correctly while the form loads values from code.
        If cmbAutoDownload.SelectedIndex = 2 Then
            pnlDownloadInterval.Enabled = True
        Else
            pnlDownloadInterval.Enabled = False
        End If

        If m_DoNotExec Then
            Exit Sub
        End If

        m_IsModify = True
    End Sub

#End Region

#Region "Automatic Calibration"

    Private Sub cmbAutomatic_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAutomatic.SelectedIndexChanged
        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True
    End Sub
#End Region

#Region "Mail Send Setting"

    ''' <summary>
    ''' MailDispSetting runs before the dialog opens, and MailEditSetting runs only after OK.
    ''' Cancelling leaves both the settings and m_IsModify unchanged.
    ''' </summary>
    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMail.Click
        MailDispSetting()

        Dim rValue As DialogResult
        rValue = m_mailForm.ShowDialog()

        If rValue = DialogResult.OK Then

            MailEditSetting()

            m_IsModify = True
        End If
    End Sub

    ''' <summary>
    ''' Maps "Off" to 0 and "On" to 1. Any other text, including an empty string, also returns 0.
    ''' </summary>
    Function AutoTypeValue(ByVal typ As String) As Integer
        Dim n As Integer = 0
        Select Case typ
            Case "Off"
                n = 0
            Case "On"
                n = 1
        End Select

        Return n
    End Function

#End Region

#Region "Network TimeServer"
    ''' <summary>
    ''' Same pattern as the mail dialog: values are copied back and the form is marked modified only
    ''' on OK.
    ''' </summary>
    Private Sub btnNetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNetTime.Click
        NetTimeDispSetting()

        Dim rValue As DialogResult
        rValue = m_NetTimeForm.ShowDialog()

        If rValue = DialogResult.OK Then

            NetTimeEditSetting()

            m_IsModify = True
        End If
    End Sub
#End Region

#Region "Manual Calibration"
    ''' <summary>
    ''' Bump-to-cal is only offered with manual calibration. Unchecking manual calibration clears
    ''' the option before disabling it, so a hidden checked state cannot remain. This handler
    ''' neither checks m_DoNotExec nor sets m_IsModify.
    ''' </summary>
    Private Sub chkManualCal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkManualCal.CheckedChanged
        If chkManualCal.Checked Then
            chkBump2cal.Enabled = True
        Else
            chkBump2cal.Checked = False
            chkBump2cal.Enabled = False
        End If
    End Sub
#End Region

#Region "Language"

    ''' <summary>
    ''' Shared by the language and date-format combos. Either change marks the form modified.
    ''' </summary>
    Private Sub cmbLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged, cmbDateFormat.SelectedIndexChanged
        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True

    End Sub

#End Region

#End Region

#Region "SDM 사각박스"

    ''' <summary>
    ''' Sets m_DoNotExec so the CellValueChanged events raised by Rows.Add are not taken as edits.
    ''' Always adds exactly twelve rows, so m_EditCylinder must hold at least twelve entries.
    ''' </summary>
    Private Sub CylinderSetting()

        Dim AirFlush As String
        Dim AirPurge As String
        Dim BumpGasSuction As String
        Dim CalGasSuction As String
        Dim msAuto As String

        m_DoNotExec = True

        ''SDM 속성
        cmbCylinder.MaxLength = 128
        cmbCylinder.Items.Clear()
        Dim nI As Integer
        ' The combo lists g_Setting entries 0 to CylinderCount-1. A count of 0 leaves it empty.
        For nI = 0 To mdlCalibrationStation.g_Setting.CylinderCount - 1
            cmbCylinder.Items.Add(mdlCalibrationStation.g_Setting(nI))
        Next

        ''사각박스 설명
        dgvCylinder.Rows.Clear()

        Dim tmpNo As String = ""
        Dim ModifyTime As String = ""
        Dim ModifyDate As String = ""
        Dim tmpDate As String = ""
        Dim strValue As String = ""

        msAuto = mdlCalibrationStation.g_ClsAppMessage.GetMessage("String544") 'Caption_Auto
        Dim n As Integer
        For n = 0 To 11

            ' Row label right-aligned to two characters: 3 becomes " 3", 12 stays "12".
            tmpNo = (n + 1).ToString.PadLeft(2, " "c)


            ' A 0 in these four timing fields is shown as the localized Auto caption rather than a
            ' number. dgvCylinder_CellValueChanged accepts 0 for the same four fields.
            AirFlush = IIf(m_EditCylinder(n).AirFlush = 0, msAuto, m_EditCylinder(n).AirFlush)
            AirPurge = IIf(m_EditCylinder(n).AirPurge = 0, msAuto, m_EditCylinder(n).AirPurge)
            BumpGasSuction = IIf(m_EditCylinder(n).BumpGasSuction = 0, msAuto, m_EditCylinder(n).BumpGasSuction)
            CalGasSuction = IIf(m_EditCylinder(n).CalGasSuction = 0, msAuto, m_EditCylinder(n).CalGasSuction)

            ' The column order here must match the Case values in dgvCylinder_CellValueChanged,
            ' where column = Case + 1 because column 0 is the row label. For example, AirFlush is
            ' column 7, handled by Case 6.
            Dim buffer() As String = _
                {tmpNo, m_EditCylinder(n).CylinderName, _
                m_EditCylinder(n).PNo, _
                m_EditCylinder(n).SNo, _
                CStr(m_EditCylinder(n).YYYMMDD), _
                CStr(m_EditCylinder(n).valid), _
                CStr(m_EditCylinder(n).RealGas), _
                AirFlush, _
                AirPurge, _
                BumpGasSuction, _
                CalGasSuction, _
                CStr(m_EditCylinder(n).GasRetentionSuction), _
                CStr(m_EditCylinder(n).GasResidenceTime), _
                CStr(m_EditCylinder(n).SH), _
                m_EditCylinder(n).SHupperlimit, _
                m_EditCylinder(n).SHunderlimit _
                }

            dgvCylinder.Rows.Add(buffer)

            ' Column 4 passed here is the date column filled from YYYMMDD.
            isExpiration(4, n)
        Next


    End Sub

    ''' <summary>
    ''' Each inlet list has "  OFF" at index 0 and cylinder k at index k (1 to 12), labelled with
    ''' its name from grid column 1. The m_EDITInlet values are used directly as indexes into these
    ''' lists. Reads twelve grid rows, so CylinderSetting must have run first.
    ''' </summary>
    Private Sub InletSetting()
        Dim sdm As SDMBASE = mdlCalibrationStation.g_Cradles.CradleByPort(m_port)
        Dim cmbItem As String = ""
        Dim n As Integer
        ''사각박스 비입력 처리 드랍다운 설정
        cmbICgas1.Items.Clear()
        cmbICgas2.Items.Clear()
        cmbICgas3.Items.Clear()
        cmbICbase.Items.Clear()

        cmbICgas1.Items.Add("  OFF")
        cmbICgas2.Items.Add("  OFF")
        cmbICgas3.Items.Add("  OFF")
        cmbICbase.Items.Add("  OFF")

        For n = 0 To 11
            ' Row n = 0 gives the prefix " 1:", followed by the cylinder name or nothing.
            cmbItem = (n + 1).ToString.PadLeft(2, " "c) & ":"

            If dgvCylinder.Item(1, n).Value Is Nothing Then
                cmbICgas1.Items.Add(cmbItem & "")
                cmbICgas2.Items.Add(cmbItem & "")
                cmbICgas3.Items.Add(cmbItem & "")
                cmbICbase.Items.Add(cmbItem & "")
            Else
                cmbICgas1.Items.Add(cmbItem & dgvCylinder.Item(1, n).Value)
                cmbICgas2.Items.Add(cmbItem & dgvCylinder.Item(1, n).Value)
                cmbICgas3.Items.Add(cmbItem & dgvCylinder.Item(1, n).Value)
                cmbICbase.Items.Add(cmbItem & dgvCylinder.Item(1, n).Value)
            End If
        Next


        ' An inlet whose solenoid is off on the cradle at m_port is forced to OFF and locked. The
        ' base inlet has no solenoid check and always takes m_EDITInlet(3).
        If sdm(SDMBASE.solenoid_sts.Solenoid1) = False Then
            cmbICgas1.SelectedIndex = 0
            cmbICgas1.Enabled = False
        Else
            cmbICgas1.SelectedIndex = m_EDITInlet(0)
            cmbICgas1.Enabled = True
        End If

        If sdm(SDMBASE.solenoid_sts.Solenoid2) = False Then
            cmbICgas2.SelectedIndex = 0
            cmbICgas2.Enabled = False
        Else
            cmbICgas2.SelectedIndex = m_EDITInlet(1)
            cmbICgas2.Enabled = True
        End If

        If sdm(SDMBASE.solenoid_sts.Solenoid3) = False Then
            cmbICgas3.SelectedIndex = 0
            cmbICgas3.Enabled = False
        Else
            cmbICgas3.SelectedIndex = m_EDITInlet(2)
            cmbICgas3.Enabled = True
        End If

        cmbICbase.SelectedIndex = m_EDITInlet(3)

    End Sub

    ''' <summary>
    ''' Works from the current cell address rather than e. Column 1 is the name: a blank name clears
    ''' the cylinder and calls InletUpdate(0, crow), while any other name calls InletUpdate(99, 99).
    ''' The gas grid is then refreshed by calling the selection handler directly.
    ''' </summary>
    Private Sub dgvCylinder_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCylinder.CellEndEdit
        Dim col As Int16
        Dim row As Int16
        col = dgvCylinder.CurrentCellAddress.X
        row = dgvCylinder.CurrentCellAddress.Y
        Dim crow As Integer
        crow = dgvCylinder.CurrentRow.Index

        Select Case (col - 1)
            Case 0 : If Trim(dgvCylinder(col, row).Value) = "" Then

                    ClearCylinderName(col, row)

                    InletUpdate(0, crow)

                Else

                    InletUpdate(99, 99)

                End If

                dgvCylinder_SelectionChanged(sender, e)

            ' Cases 6 to 11, 13 and 14 are grid columns 7 to 12 (timing fields) and 14 to 15 (SH
            ' limits). A blank value there is restored rather than stored.
            Case 6, 7, 8, 9, 10, 11, 13, 14
                If Trim(dgvCylinder(col, row).Value) = "" Then dgvCylinder.Item(col, row).Value = m_dgvCylinderOrgStr

        End Select
    End Sub

    ''' <summary>
    ''' Edits a copy ct and stores it into m_EditCylinder(crow) only if the whole Select completes.
    ''' A conversion failure, such as "abc" in a numeric column making CInt throw, is swallowed and
    ''' leaves the array unchanged. m_IsModify is still set afterwards.
    ''' </summary>
    Private Sub dgvCylinder_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCylinder.CellValueChanged
        If m_DoNotExec Then
            Exit Sub
        End If

        Dim crow As Integer = dgvCylinder.CurrentRow.Index
        Dim CallvalueString As String

        ' A DBNull cell is treated as empty text.
        CallvalueString = IIf(dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value Is System.DBNull.Value, "", dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value)

        Dim ct As SDMBASE.StructureCylinder = m_EditCylinder(crow)

        Try
            Dim nBuffer As Integer
            Select Case e.ColumnIndex - 1
                Case 0 : ct.CylinderName = CallvalueString
                Case 1 : ct.PNo = CallvalueString
                Case 2 : ct.SNo = CallvalueString
                Case 3 : ct.YYYMMDD = CDateFinland(CallvalueString, False)
                Case 4 : ct.valid = CType(CallvalueString, Boolean)
                Case 5 : ct.RealGas = CType(CallvalueString, Boolean)
                ' AirFlush and AirPurge accept 0 (Auto) or 15 to 180. Typing 200 reverts the cell
                ' to m_dgvCylinderOrgStr, which raises this handler again for the restored value.
                ' If the restored text is the Auto caption, CInt throws and the catch keeps the
                ' stored value.
                Case 6
                    nBuffer = CInt(CallvalueString)
                    If nBuffer <> 0 AndAlso (nBuffer < 15 OrElse nBuffer > 180) Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.AirFlush = CType(CallvalueString, Byte)
                    End If
                Case 7
                    nBuffer = CInt(CallvalueString)
                    If nBuffer <> 0 AndAlso (nBuffer < 15 OrElse nBuffer > 180) Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.AirPurge = CType(CallvalueString, Byte)
                    End If
                ' The suction times accept 0 (Auto) or 20 to 120. For example, 10 is rejected and
                ' 20 is kept.
                Case 8
                    nBuffer = CInt(CallvalueString)
                    If nBuffer <> 0 AndAlso (nBuffer < 20 OrElse nBuffer > 120) Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.BumpGasSuction = CType(CallvalueString, Byte)
                    End If
                Case 9
                    nBuffer = CInt(CallvalueString)
                    If nBuffer <> 0 AndAlso (nBuffer < 20 OrElse nBuffer > 120) Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.CalGasSuction = CType(CallvalueString, Byte)
                    End If
                ' Retention and residence times have no Auto value: only 10 to 120 is stored, so 0
                ' is reverted.
                Case 10
                    nBuffer = CInt(CallvalueString)
                    If nBuffer < 10 OrElse nBuffer > 120 Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.GasRetentionSuction = CType(CallvalueString, Byte)
                    End If
                Case 11
                    nBuffer = CInt(CallvalueString)
                    If nBuffer < 10 OrElse nBuffer > 120 Then
                        dgvCylinder.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvCylinderOrgStr
                    Else
                        ct.GasResidenceTime = CType(CallvalueString, Byte)
                    End If

                Case 12 : ct.SH = CType(CallvalueString, Boolean)
                Case 13 : ct.SHupperlimit = CallvalueString
                Case 14 : ct.SHunderlimit = CallvalueString
            End Select

            m_EditCylinder(crow) = ct
        Catch ex As Exception
        End Try

        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Shows the six gas entries m_EditCylinderGas(crow, 0 to 5) of the selected cylinder. An
    ''' allowance of 0 is shown as the Auto caption. The earlier m_DoNotExec value is saved and
    ''' restored, so the method works both while the form is loading and after a user click.
    ''' </summary>
    Private Sub dgvCylinder_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCylinder.SelectionChanged

        Dim crow As Integer = dgvCylinder.CurrentRow.Index

        Dim TmpString As String
        TmpString = mdlCalibrationStation.g_ClsAppMessage.GetMessage("String544") 'Caption_Auto
        ' Filling the gas rows is not an edit (Mono raises CellValueChanged for the rows added).
        Dim doNotExec As Boolean = m_DoNotExec
        m_DoNotExec = True
        dgvGas.Rows.Clear()
        Dim tmpData As String

        Dim m As Integer
        For m = 1 To 6
            tmpData = IIf(m_EditCylinderGas(crow, m - 1).allowance = 0, TmpString, m_EditCylinderGas(crow, m - 1).allowance)

            Dim buffer() As String =
                {CStr(m), _
                m_EditCylinderGas(crow, m - 1).GasName, _
                CStr(m_EditCylinderGas(crow, m - 1).concentration), _
                m_EditCylinderGas(crow, m - 1).unit, _
                tmpData _
                }
            dgvGas.Rows.Add(buffer)


        Next

        m_DoNotExec = doNotExec
        ' The width is set after the rows are rebuilt.
        dgvGas.Columns(3).Width = 60

    End Sub

    ''' <summary>
    ''' The cylinder row and gas row are both taken from the grids' current rows. A blank value in
    ''' any column except the name (column 1) is reverted to m_dgvGasOrgStr and not saved.
    ''' </summary>
    Private Sub dgvGas_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGas.CellValueChanged
        If m_DoNotExec Then
            Exit Sub
        End If

        Dim crow As Integer = dgvCylinder.CurrentRow.Index
        Dim grow As Integer = dgvGas.CurrentRow.Index
        Dim CallvalueString As String
        CallvalueString = dgvGas.Item(e.ColumnIndex, e.RowIndex).Value

        If e.ColumnIndex <> 1 AndAlso (Trim(CallvalueString) = "" Or CallvalueString Is Nothing) Then
            dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
            Exit Sub
        End If

        Dim ct As SDMBASE.strCylinderGas = m_EditCylinderGas(crow, grow)

        Try
            Select Case e.ColumnIndex - 1
                ' A blank name resets the gas to its empty defaults: concentration 0, unit "vol%"
                ' and allowance 0 (Auto).
                Case 0

                    If Trim(CallvalueString) = "" Or CallvalueString Is Nothing Then
                        ct.GasName = ""
                        ct.concentration = 0
                        ct.unit = "vol%"
                        ct.allowance = 0
                    Else
                        ct.GasName = CallvalueString
                    End If


                Case 1

                    Dim dvalue As Double
                    ' Values above 99999.99 revert: 100000 is rejected, 99999 is stored.
                    dvalue = CSngComma(CallvalueString)
                    If dvalue > 99999.99 Then
                        dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
                    Else
                        ct.concentration = CSngComma(CallvalueString)
                    End If

                ' The unit is read straight from the cell and is not range checked.
                Case 2 : ct.unit = CStr(dgvGas.Item(e.ColumnIndex, e.RowIndex).Value)
                ' Allowance accepts 0 (Auto) or 10 to 50. A value of 5 reverts, and text that CInt
                ' cannot parse is swallowed by the catch.
                Case 3
                    Dim Err As Integer
                    Err = CInt(CallvalueString)
                    If Err <> 0 AndAlso (Err < 10 OrElse Err > 50) Then
                        dgvGas.Item(e.ColumnIndex, e.RowIndex).Value = m_dgvGasOrgStr
                    Else
                        ct.allowance = CInt(CallvalueString)
                    End If
            End Select

            m_EditCylinderGas(crow, grow) = ct
        Catch ex As Exception
        End Try

        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Grid cell currently covered by the cmbUnit overlay.
    ''' </summary>
    Dim mCol As Integer
    Dim mRow As Integer
    ''' <summary>
    ''' Exits when there is no current cell. In the unit column (3) cmbUnit is laid over the cell:
    ''' its position is the cell rectangle offset by the grid's Left and Top, so the combo must sit
    ''' in the grid's parent. It is hidden while moved and loaded with the trimmed cell text. Moving
    ''' to any other column hides it.
    ''' </summary>
    Private Sub dgvGas_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGas.CurrentCellChanged
        If sender.CurrentCell Is Nothing Then Exit Sub
        If sender.CurrentCell.ColumnIndex = 3 Then
            mCol = dgvGas.CurrentCell.ColumnIndex
            mRow = dgvGas.CurrentCell.RowIndex
            Dim oRectangle As Rectangle = dgvGas.GetCellDisplayRectangle(mCol, mRow, True)

            With cmbUnit
                .Visible = False
                .Width = oRectangle.Width
                .Height = oRectangle.Height
                .Left = sender.left + oRectangle.Left
                .Top = sender.top + oRectangle.Top
                .ResetText()
                .Text = Trim(dgvGas.Item(mCol, mRow).Value)
                .BringToFront()
                .Visible = True
            End With

        Else
            cmbUnit.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Saves the cell's pre-edit value for restoring later. For every column after 0, the editing
    ''' control is treated as a TextBox. An allowance cell showing the Auto caption starts editing
    ''' as "0", which the value-changed handler accepts as Auto. Handlers are removed before being
    ''' added because the grid reuses its editing control, and this keeps each handler attached only
    ''' once.
    ''' </summary>
    Private Sub dgvGas_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvGas.EditingControlShowing
        Dim col As Int16
        Dim row As Int16
        col = dgvGas.CurrentCellAddress.X
        row = dgvGas.CurrentCellAddress.Y
        m_dgvGasOrgStr = dgvGas.Item(col, row).Value

        If sender.CurrentCell.ColumnIndex > 0 And Not e.Control Is Nothing Then
            Dim Auto As String = mdlCalibrationStation.g_ClsAppMessage.GetMessage("String544") '"자동"
            Dim tb As TextBox = e.Control
            Select Case col
                Case 4
                    If Not dgvGas.Item(col, row).Value Is DBNull.Value AndAlso dgvGas.Item(col, row).Value = Auto Then
                        tb.Text = "0"
                    End If
                Case Else
            End Select
            RemoveHandler tb.KeyPress, AddressOf GasCheckKey
            RemoveHandler tb.Validating, AddressOf dgvGas_Validating
            AddHandler tb.KeyPress, AddressOf GasCheckKey
            AddHandler tb.Validating, AddressOf dgvGas_Validating
        End If

    End Sub
#End Region


End Class
