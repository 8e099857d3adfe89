' Handles in-place editing of the GW3 sensor grid: it checks and reformats typed cell values, lays
' pick-list combo boxes over some columns, and recolours threshold cells by alarm state. When an
' edit box opens, EditingControlShowing saves the cell's current value in m_dgvSensorOrgStr and
' attaches dgvSensor_Validating to the text box. Validating then either writes the cleaned text
' back and sets m_IsModify, or puts the saved value back. m_DoNotExec is raised while Validating
' writes cells itself, so nested grid events return at once. Throughout, a cell whose back colour
' equals the row-header colour counts as locked.
Option Explicit On
Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' No Handles clause: EditingControlShowing wires this to each editing text box, so sender is
    ''' that TextBox and sender.text is the typed string.
    ''' </summary>
    Private Sub dgvSensor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Writing a cell Value below can raise grid events again, and the flag makes those nested
        ' calls return at once.
        If m_DoNotExec Then Exit Sub
        Dim colmn As Int16 = CType(dgvSensor.CurrentCellAddress.X, Int16)
        Dim rowno As Int16 = CType(dgvSensor.CurrentCellAddress.Y, Int16)

        ' A row whose gas column shows the "---(---)" marker has no gas, so any edit is
        ' overwritten with "*****" and the handler leaves without validating or marking the form
        ' modified.
        If dgvSensor(0, rowno).Value = "---(---)" Then
            m_DoNotExec = True
            dgvSensor(colmn, rowno).Value = "*****"
            m_DoNotExec = False
            Exit Sub
        End If
        ' The flag stays raised until the final commit or restore at the bottom.
        m_DoNotExec = True

        Dim strData As String = sender.text

        ' Text that is only spaces is treated as empty and goes to the empty-input branch at the
        ' end.
        If Len(Trim(strData)) > 0 Then
            '※文字列
            If IsNumericComma(strData) Then
                '※数値
                Select Case colmn
                    ' Columns 1–3 and 7 must lie between 0 and the row's FULL_SCALE, for example
                    ' 0..100. The value is then passed through CreateDenstSend with the row's
                    ' DIGIT, checked against the other limits by CheckMaxMin, and shown with the
                    ' row's POINT. Typing 150 with a full scale of 100 cancels the edit, and the
                    ' original value is restored.
                    Case 1
                        If CSngComma(strData) >= 0 And CSngComma(strData) <= dgvSensor.Item("FULL_SCALE", rowno).Value Then
                            Dim f As Single = g_ClsOther.CreateDenstSend(CSngComma(strData), CType(dgvSensor.Item("DIGIT", rowno).Value, Single))
                            If Not CheckMaxMin(rowno, f, colmn) Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(f, dgvSensor.Item("POINT", rowno).Value, -101, -101, -101, -101, "", False)
                            End If
                        Else
                            e.Cancel = True
                        End If
                    Case 2
                        If CSngComma(strData) >= 0 And CSngComma(strData) <= dgvSensor.Item("FULL_SCALE", rowno).Value Then
                            Dim f As Single = g_ClsOther.CreateDenstSend(CSngComma(strData), CType(dgvSensor.Item("DIGIT", rowno).Value, Single))
                            If Not CheckMaxMin(rowno, f, colmn) Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(f, dgvSensor.Item("POINT", rowno).Value, -101, -101, -101, -101, "", False)
                            End If
                        Else
                            e.Cancel = True
                        End If
                    Case 3
                        If CSngComma(strData) >= 0 And CSngComma(strData) <= dgvSensor.Item("FULL_SCALE", rowno).Value Then
                            Dim f As Single = g_ClsOther.CreateDenstSend(CSngComma(strData), CType(dgvSensor.Item("DIGIT", rowno).Value, Single))
                            If Not CheckMaxMin(rowno, f, colmn) Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(f, dgvSensor.Item("POINT", rowno).Value, -101, -101, -101, -101, "", False)
                            End If
                        Else
                            e.Cancel = True
                        End If
                    ' Columns 4 and 5 skip the 0..FULL_SCALE range test, so only CheckMaxMin
                    ' limits them.
                    Case 4, 5
                        Dim f As Single = g_ClsOther.CreateDenstSend(CSngComma(strData), CType(dgvSensor.Item("DIGIT", rowno).Value, Single))
                        If Not CheckMaxMin(rowno, f, colmn) Then
                            e.Cancel = True
                        Else
                            sender.text = g_ClsOther.GasValueAtFormat(f, dgvSensor.Item("POINT", rowno).Value, -101, -101, -101, -101, "", False)
                        End If
                    ' Same rule as columns 1–3; column 7 also accepts "*****" and empty text
                    ' below.
                    Case 7
                        If CSngComma(strData) >= 0 And CSngComma(strData) <= dgvSensor.Item("FULL_SCALE", rowno).Value Then
                            Dim f As Single = g_ClsOther.CreateDenstSend(CSngComma(strData), CType(dgvSensor.Item("DIGIT", rowno).Value, Single))
                            Dim rr As Boolean = CheckMaxMin(rowno, f, colmn)
                            If rr = False Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(f, dgvSensor.Item("POINT", rowno).Value, -101, -101, -101, -101, "", False)
                            End If
                        Else
                            e.Cancel = True
                        End If
                    ' Dates are typed as six characters yyMMdd and rebuilt as "20yy/MM/dd" for
                    ' CDate, so only years 2000–2099 can be entered. Text of any other length is
                    ' refused.
                    Case 10, 11
                        Dim dtValue As Date = CDate("2018/01/01")
                        If strData.Length <> 6 Then
                            e.Cancel = True
                        Else
                            Try
                                dtValue = CDate("20" & Mid(strData, 1, 2) & "/" & Mid(strData, 3, 2) & "/" & Mid(strData, 5, 2))
                            Catch ex As Exception
                                ' On a parse failure the text is still reformatted from the
                                ' default, but because Cancel is set, the cell gets its saved
                                ' original value anyway.
                                e.Cancel = True
                            End Try
                            sender.text = Format(dtValue, "yyMMdd")
                        End If
                End Select
            ElseIf (InStr(strData, "*****") <> 0) Then
                If colmn <> 7 Then
                    e.Cancel = True
                Else
                    sender.text = "*****"
                End If
            Else
                ' Other non-numeric text is accepted only in column 6, and only as a single letter
                ' from A to E, the same set the cmbCalGrp overlay offers.
                Select Case colmn
                    Case 6
                        If Len(strData) = 1 AndAlso InStr("ABCDE", strData) > 0 Then
                            sender.text = strData
                        Else
                            e.Cancel = True
                        End If
                    Case Else
                        e.Cancel = True
                End Select
            End If
        Else
            ' Empty text clears column 7 to "*****"; every other column refuses empty input.
            If (colmn <> 7) Then
                e.Cancel = True
            Else
                sender.text = "*****"
            End If
        End If
        ' Commit or roll back: accepted text is stored in the cell, and a cancelled edit puts back
        ' the value saved in EditingControlShowing.
        If Not e.Cancel Then
            dgvSensor(colmn, rowno).Value = sender.text
            m_IsModify = True
        Else
            dgvSensor(colmn, rowno).Value = m_dgvSensorOrgStr
        End If
        m_DoNotExec = False

    End Sub

    ''' <summary>
    ''' Locked cells share the row-header back colour, and editing them is refused.
    ''' </summary>
    Private Sub dgvSensor_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvSensor.CellBeginEdit
        If (dgvSensor(e.ColumnIndex, e.RowIndex).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor) Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The returned row index is ignored here; the call only refreshes the red and white threshold
    ''' colouring after each edit.
    ''' </summary>
    Private Sub dgvSensor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSensor.CellEndEdit
        AlarmCheck()
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Lays a combo box over the current cell: the gas list for column 0, calibration group for
    ''' column 6, and Off/On for columns 12 and 13. Other columns hide the overlays. The selected
    ''' cell is recorded in mCol and mRow.
    ''' </summary>
    Private Sub dgvSensor_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSensor.CurrentCellChanged
        If dgvSensor.ReadOnly = True Then Exit Sub
        If sender.CurrentCell Is Nothing Then Exit Sub
        If sender.CurrentCell.ColumnIndex = 0 Then
            ' No list is built when no device matches the header serial number and model.
            Dim device As GW3 = CType(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GW3)
            If device Is Nothing Then Exit Sub
            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex

            ' The rectangle is relative to the grid, so adding the grid's Left and Top places the
            ' combo, a sibling in the same container, exactly over the cell.
            Dim r As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            ' Only one overlay is visible at a time, so the other two are hidden first.
            cmbCalGrp.Visible = False
            cmbSensorOnOff.Visible = False
            With cmbSensor
                .Visible = False
                .Width = r.Width
                .Height = r.Height
                .Left = sender.left + r.Left
                .Top = sender.top + r.Top
                .Items.Clear()
                Dim yy As Integer = mRow
                Dim str As String = ""
                ' Each row offers 30 entries from device.LIData(row, 0..29), so a combo index
                ' equals the LIData column. A "**********" name is listed as "---(---)", the
                ' no-gas marker that Validating and AlarmCheck test for.
                For xx As Integer = 0 To 29
                    If StrComp(device.LIData(yy, xx).Name, "**********") <> 0 Then
                        str = g_ClsOther.GasNameAndUnitStr(device.LIData(yy, xx).Name, device.LIData(yy, xx).Unit, device.LIData(yy, xx).FullScale, device.LIData(yy, xx).Point)
                    Else
                        str = "---(---)"
                    End If
                    .Items.Add(str)
                Next
                ' Clearing and then setting Text preselects the entry matching the cell's current
                ' value.
                .ResetText()
                .Text = sender.CurrentCell.Value
                .BringToFront()
                ' The gas combo is shown only when the row's column 0 cell is not locked.
                If dgvSensor.Rows(mRow).Cells(0).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then .Visible = True
            End With
        ElseIf sender.CurrentCell.ColumnIndex = 6 Then
            cmbSensor.Visible = False
            cmbSensorOnOff.Visible = False
            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex

            Dim r As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            With cmbCalGrp
                .Visible = False
                .Width = r.Width
                .Height = r.Height
                .Left = sender.left + r.Left
                .Top = sender.top + r.Top
                .Items.Clear()
                .Items.Add("A")
                .Items.Add("B")
                .Items.Add("C")
                .Items.Add("D")
                .Items.Add("E")
                .ResetText()
                .Text = sender.CurrentCell.Value
                .BringToFront()
                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then .Visible = True
            End With

        ElseIf sender.CurrentCell.ColumnIndex = 12 Or sender.CurrentCell.ColumnIndex = 13 Then
            cmbSensor.Visible = False
            cmbCalGrp.Visible = False

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex

            Dim r As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            With cmbSensorOnOff
                .Visible = False
                .Width = r.Width
                .Height = r.Height
                .Left = sender.left + r.Left
                .Top = sender.top + r.Top
                .Items.Clear()
                .Items.Add("Off")
                .Items.Add("On")
                .ResetText()
                .Text = sender.CurrentCell.Value
                .BringToFront()
                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then .Visible = True
            End With


        Else
            ' Only one overlay is shown at a time, so hiding the first visible one is enough.
            If cmbSensor.Visible Then
                cmbSensor.Visible = False
            ElseIf cmbSensorOnOff.Visible Then
                cmbSensorOnOff.Visible = False
            ElseIf cmbCalGrp.Visible Then
                cmbCalGrp.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds which of the 30 LIData entries for grid row Gas has a formatted name string equal to
    ''' the grid's column 0 text, ignoring case. Returns that index, or 0 when nothing matches, so
    ''' no match looks the same as a match at index 0.
    ''' </summary>
    Private Function CheckGasSelect(ByVal Gas As Int32) As Int32
        Dim device As GW3 = CType(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GW3)
        CheckGasSelect = 0
        For i As Int32 = 0 To 29
            If UCase(g_ClsOther.GasNameAndUnitStr(device.LIData(Gas, i).Name, device.LIData(Gas, i).Unit, device.LIData(Gas, i).FullScale, device.LIData(Gas, i).Point)) = UCase(dgvSensor.Item(0, Gas).Value) Then
                CheckGasSelect = i
                Exit For
            End If
        Next
        If CheckGasSelect > 29 Then
            CheckGasSelect = 0
        End If
    End Function

    ''' <summary>
    ''' Keeps the cell's value before editing so Validating can restore it on cancel.
    ''' </summary>
    Private Sub dgvSensor_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvSensor.EditingControlShowing
        If e.Control Is Nothing Then
            Return
        End If
        Dim colmn As Int16 = CType(dgvSensor.CurrentCellAddress.X, Int16)
        Dim rowno As Int16 = CType(dgvSensor.CurrentCellAddress.Y, Int16)
        m_dgvSensorOrgStr = dgvSensor(colmn, rowno).Value
        ' 編集のために表示されているコントロールを取得
        Dim tb As TextBox = CType(e.Control, TextBox)
        ' Validatingイベントのハンドラを追加
        RemoveHandler tb.Validating, AddressOf dgvSensor_Validating
        AddHandler tb.Validating, AddressOf dgvSensor_Validating
    End Sub

    ''' <summary>
    ''' Negative values always pass. An oxygen sensor passes when the value is at or below the row's
    ''' Warning cell; other types pass at or above it. If Warning is not numeric, the per-row
    ''' default is used: for a non-oxygen row 0 with limit 10, a value of 12 passes and 8 fails. An
    ''' exception leaves the result as True.
    ''' </summary>
    Private Function CheckAutoCalRange(ByVal GasNo As Int32, ByVal Values As Single) As Boolean
        Dim defWarning As Single
        CheckAutoCalRange = True

        If Values >= 0 Then
            ' These limits are used only when the Warning cell is not numeric. Rows above 3 get no
            ' limit here, so defWarning stays 0.
            Select Case GasNo
                Case 0
                    defWarning = 10
                Case 1
                    defWarning = 19.5
                Case 2
                    defWarning = 10
                Case 3
                    defWarning = 25
            End Select
            Try
                If dgvSensor.Item("SENSOR_TYPE", GasNo).Value = SensorTypeEnum.enumSensorOXY Then
                    If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) Then
                        If (Values <= dgvSensor.Item("Warning", GasNo).Value) Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    Else
                        If (Values <= defWarning) Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    End If
                Else
                    If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) Then
                        If (Values >= dgvSensor.Item("Warning", GasNo).Value) Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    Else
                        If Values >= defWarning Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    End If

                End If
            Catch ex As Exception
                Debug.Print("CheckAutoCalRange err")
            End Try

        End If
    End Function
    ''' <summary>
    ''' For every used row (m_sensorCnt) that has a gas and unlocked cells 1 and 2, CheckWarnAlarm
    ''' decides whether cells 1–3 are painted red or white. It returns the first failing row index,
    ''' or -1 when every checked row passes.
    ''' </summary>
    Private Function AlarmCheck() As Int32
        Dim i As Integer
        Dim rr As Int32 = -1
        Try
            For i = 0 To m_sensorCnt - 1
                If dgvSensor.Rows(i).Cells(0).Value <> "---(---)" Then
                    If dgvSensor.Rows(i).Cells(1).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor And dgvSensor.Rows(i).Cells(2).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then

                        If (Not CheckWarnAlarm(i)) Then
                            ' Only the first failing row is kept, so callers can move to it.
                            If rr = -1 Then rr = i
                            dgvSensor.Rows(i).Cells(1).Style.BackColor = Color.Red
                            dgvSensor.Rows(i).Cells(2).Style.BackColor = Color.Red
                            dgvSensor.Rows(i).Cells(3).Style.BackColor = Color.Red
                        Else
                            dgvSensor.Rows(i).Cells(1).Style.BackColor = Color.White
                            dgvSensor.Rows(i).Cells(2).Style.BackColor = Color.White
                            dgvSensor.Rows(i).Cells(3).Style.BackColor = Color.White

                        End If
                    End If
                End If
            Next
            Return rr
        Catch ex As Exception
            Debug.Print(" AlarmCheck err ")
        End Try
    End Function
End Class
