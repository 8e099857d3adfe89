' Drives the editable sensor grid (dgvSensor) on the GX device form. When a text cell starts
' editing, EditingControlShowing saves the cell's original value and attaches dgvSensor_Validating
' to the editing TextBox. That handler checks and reformats the typed value, then either writes it
' back or restores the saved original. CurrentCellChanged lays one of three combo boxes over
' columns 0, 6, 12 and 13. Any cell whose back colour matches the row-header colour is treated as
' locked. After each edit, AlarmCheck recolours rows whose values fail CheckWarnAlarm.
Option Strict Off
Option Explicit On
Imports System.Management
Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form
#Region " Windows フォーム デザイナーで生成されたコード "

#End Region

    '-----------------------------------------------------------------
    'dgvSensor Validation
    'add 2016-08-17
    '-----------------------------------------------------------------
    Private Sub dgvSensor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Edits that arrive before the form has finished loading are ignored.
        If m_DoneFormLoad = False Then
            Exit Sub
        End If
        ' m_DoNotExec is raised around every write this handler makes to the grid, so a nested
        ' call caused by those writes returns here at once.
        If m_DoNotExec = True Then
            Exit Sub
        End If

        ' The current cell address is narrowed to Short, so column and row indexes must stay
        ' within the Short range.
        Dim iCol As Short = dgvSensor.CurrentCellAddress.X
        Dim iRow As Short = dgvSensor.CurrentCellAddress.Y

        ' A row whose column 0 shows "---(---)" has no sensor assigned. Any edit in that row is
        ' overwritten with "*****" and the Cancel flag is left alone.
        If dgvSensor.Item(0, iRow).Value = "---(---)" Then
            m_DoNotExec = True
            dgvSensor.Item(iCol, iRow).Value = "*****"
            m_DoNotExec = False

            Exit Sub
        End If

        m_DoNotExec = True

        ' sender is the editing TextBox that EditingControlShowing wired up, so its text is the
        ' uncommitted input rather than the cell value.
        Dim NewValue As String = sender.text
        Dim SendValue As Single
        If Len(Trim(NewValue)) > 0 Then
            If IsNumericComma(NewValue) = True Then
                ' The Select works on iCol - 1, so cases 0 to 2 are grid columns 1 to 3, case 3 is
                ' column 4, case 4 is column 5, case 6 is column 7, and cases 9 and 10 are columns
                ' 10 and 11. A numeric entry in any other column passes through unchanged.
                Select Case iCol - 1
                    Case 0, 1, 2
                        ' Input must lie between 0 and the row's FULL_SCALE value, inclusive. For
                        ' example, with a FULL_SCALE of 100, an entry of 120 is cancelled before
                        ' any conversion happens.
                        If CSngComma(NewValue) >= 0 And CSngComma(NewValue) <= dgvSensor.Item("FULL_SCALE", iRow).Value Then
                            SendValue = g_ClsOther.CreateDenstSend(CSngComma(NewValue), dgvSensor.Item("DIGIT", iRow).Value)
                            ' The value is converted with the row's DIGIT setting and then passed
                            ' to CheckMaxMin with its column. If that check fails, the edit is
                            ' cancelled.
                            If CheckMaxMin(iRow, SendValue, iCol) = False Then
                                e.Cancel = True
                            Else
                                ' When the value is accepted, the editor text is replaced by the
                                ' value formatted to the row's POINT setting, so the cell always
                                ' shows the normalised form.
                                sender.Text = g_ClsOther.GasValueAtFormat(SendValue, dgvSensor.Item("POINT", iRow).Value, -101, -101, -101, -101, "", False)
                            End If
                        Else
                            e.Cancel = True
                        End If
                    ' Unlike columns 1 to 3 and 7, columns 4 and 5 have no check against 0 and
                    ' FULL_SCALE. CheckMaxMin is their only limit.
                    Case 3
                        SendValue = g_ClsOther.CreateDenstSend(CSngComma(NewValue), dgvSensor.Item("DIGIT", iRow).Value)
                        If CheckMaxMin(iRow, SendValue, iCol) = True Then
                            sender.Text = g_ClsOther.GasValueAtFormat(SendValue, dgvSensor.Item("POINT", iRow).Value, -101, -101, -101, -101, "", False)
                        Else
                            e.Cancel = True
                        End If
                    Case 4
                        SendValue = g_ClsOther.CreateDenstSend(CSngComma(NewValue), dgvSensor.Item("DIGIT", iRow).Value)
                        If CheckMaxMin(iRow, SendValue, iCol) = True Then
                            sender.Text = g_ClsOther.GasValueAtFormat(SendValue, dgvSensor.Item("POINT", iRow).Value, -101, -101, -101, -101, "", False)
                        Else
                            e.Cancel = True
                        End If
                    Case 6
                        If CSngComma(NewValue) >= 0 And CSngComma(NewValue) <= dgvSensor.Item("FULL_SCALE", iRow).Value Then
                            SendValue = g_ClsOther.CreateDenstSend(CSngComma(NewValue), dgvSensor.Item("DIGIT", iRow).Value)
                            If CheckMaxMin(iRow, SendValue, iCol) = True Then
                                sender.Text = g_ClsOther.GasValueAtFormat(SendValue, dgvSensor.Item("POINT", iRow).Value, -101, -101, -101, -101, "", False)
                            Else
                                e.Cancel = True
                            End If
                        Else
                            e.Cancel = True
                        End If
                    ' Date entries must be exactly six characters, read as two-digit year, month
                    ' and day.
                    Case 9, 10  ' 校正完了日の入力で発生
                        Dim DtNew As Date = "2018/01/01"
                        If (NewValue.Length <> 6) Then
                            e.Cancel = True
                        Else
                            Try
                                ' The digits are rebuilt as a "20yy/MM/dd" string and implicitly
                                ' converted to Date. A conversion failure, such as month 13, is
                                ' caught here and cancels the edit.
                                DtNew = "20" & Mid(NewValue, 1, 2) & "/" & Mid(NewValue, 3, 2) & "/" & Mid(NewValue, 5, 2)
                            Catch ex As Exception
                                e.Cancel = True
                            End Try

                            ' The date is written back in the same six-digit form. On a failed
                            ' conversion this shows the default date, but the cancel path below
                            ' then restores the original value.
                            sender.Text = Format(DtNew, "yyMMdd")
                        End If
                End Select
            Else
                ' Non-numeric text containing "*****" is accepted only in grid column 7.
                If InStr(NewValue, "*****") <> 0 Then
                    If Not iCol = 7 Then
                        e.Cancel = True
                    Else
                        sender.Text = "*****"
                    End If
                ElseIf iCol = 6 Then
                    ' Column 6 accepts a single letter from A to E, the same set offered by
                    ' cmbCalGrp.
                    If Len(NewValue) = 1 AndAlso InStr("ABCDE", NewValue) <> 0 Then
                        sender.Text = NewValue
                    Else
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = True
                End If
            End If
        Else
            ' Blank input is allowed only in column 7, where it becomes "*****". In every other
            ' column it is rejected.
            If Not iCol = 7 Then
                e.Cancel = True
            Else
                sender.Text = "*****"
            End If
        End If

        ' On success the text is committed to the cell and the form is flagged as modified. On
        ' failure the value saved in EditingControlShowing is restored, and the cancelled
        ' Validating keeps focus in the editor.
        If e.Cancel = False Then
            dgvSensor.Item(iCol, iRow).Value = sender.text
            m_IsModify = True
        Else
            dgvSensor.Item(iCol, iRow).Value = m_dgvSensorOrgStr
        End If
        m_DoNotExec = False
    End Sub

    '-----------------------------------------------------------
    'dgvSensor Cell Begin Edit
    'アラーム表示の行は編集無効にする
    '				add 2006.10.28
    '-----------------------------------------------------------
    Private Sub dgvSensor_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvSensor.CellBeginEdit
        ' A cell painted in the row-header colour is locked, so editing never starts there.
        If dgvSensor.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
            e.Cancel = True
        End If
    End Sub
    Private Sub dgvSensor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSensor.CellEndEdit
        ' After every committed edit the alarm colouring is recomputed, and the form is marked
        ' modified even if the value did not change.
        AlarmCheck()
        m_IsModify = True
    End Sub

    '-----------------------------------------------------------
    'dgvSensor のセンサーリストが選択された場合
    '-----------------------------------------------------------
    Private Sub dgvSensor_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSensor.CurrentCellChanged
        ' Nothing is overlaid while the grid is read-only or has no current cell.
        If dgvSensor.ReadOnly = True Then Exit Sub
        If sender.CurrentCell Is Nothing = True Then Exit Sub

        If sender.CurrentCell.ColumnIndex = 0 Then
            Dim h As GXForce
            ' The device is looked up from the serial number and model shown in the header text
            ' boxes. Without a match, no sensor list can be built.
            h = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
            If h Is Nothing = True Then Exit Sub

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            ' The display rectangle is relative to the grid. Adding the grid's Left and Top below
            ' places the combo exactly over the cell in form coordinates.
            Dim myRectangle As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)

            '-----------------------------------------
            cmbCalGrp.Visible = False
            cmbSensorOnOff.Visible = False

            ' The combo stays hidden while it is resized, refilled and positioned, and is shown
            ' only at the end, if the cell is not locked.
            With cmbSensor
                .Visible = False
                .Width = myRectangle.Width
                .Height = myRectangle.Height
                .Left = sender.left + myRectangle.Left
                .Top = sender.top + myRectangle.Top

                .Items.Clear()
                Dim i As Integer = mRow
                Dim j As Integer
                Dim SenserStr As String = ""
                ' Each row offers exactly 30 choices, taken from h.LIData for that row index at
                ' positions 0 to 29.
                For j = 0 To 29
                    If h.LIData(i, j).Name <> "**********" Then
                        SenserStr = g_ClsOther.GasNameAndUnitStr(h.LIData(i, j).Name, h.LIData(i, j).Unit, h.LIData(i, j).FullScale, h.LIData(i, j).Point)
                    Else
                        ' Unused entries, named "**********", are shown as "---(---)", the same
                        ' marker the validator and AlarmCheck treat as "no sensor".
                        SenserStr = "---(---)"
                    End If
                    .Items.Add(SenserStr)
                Next
                .ResetText()

                ' The combo starts on the cell's current text, so an unchanged selection keeps the
                ' existing sensor.
                .Text = sender.CurrentCell.Value
                .BringToFront()

                If dgvSensor.Rows(mRow).Cells(0).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                Else
                    .Visible = True
                End If
            End With

        ElseIf sender.CurrentCell.ColumnIndex = 6 Then
            'A,B,C,D,E
            '-----------------------------------------
            cmbSensor.Visible = False
            ' Column 6 gets the calibration group combo, and the other two overlays are hidden
            ' first so only one covers the grid.
            cmbSensorOnOff.Visible = False

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            Dim myRectangle As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)

            With cmbCalGrp
                .Visible = False
                .Width = myRectangle.Width
                .Height = myRectangle.Height
                .Left = sender.left + myRectangle.Left
                .Top = sender.top + myRectangle.Top

                .Items.Clear()
                .Items.Add("A")
                .Items.Add("B")
                .Items.Add("C")
                .Items.Add("D")
                .Items.Add("E")
                .ResetText()

                .Text = sender.CurrentCell.Value
                .BringToFront()

                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                Else
                    .Visible = True
                End If
            End With

        ElseIf sender.CurrentCell.ColumnIndex = 12 Or sender.CurrentCell.ColumnIndex = 13 Then
            'センサー濃度カットON/OFF
            'add 2016-08-16
            '-----------------------------------------
            cmbSensor.Visible = False
            cmbCalGrp.Visible = False

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            Dim myRectangle As Rectangle = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)

            With cmbSensorOnOff
                .Visible = False
                .Width = myRectangle.Width
                .Height = myRectangle.Height
                .Left = sender.left + myRectangle.Left
                .Top = sender.top + myRectangle.Top

                .Items.Clear()
                ' Columns 12 and 13 offer only "Off" and "On".
                .Items.Add("Off")
                .Items.Add("On")
                .ResetText()

                .Text = sender.CurrentCell.Value
                .BringToFront()

                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                Else
                    .Visible = True
                End If
            End With
        Else
            ' Moving to any other column hides whichever overlay is visible, checking cmbSensor
            ' first, then cmbSensorOnOff, then cmbCalGrp.
            If cmbSensor.Visible = True Then
                cmbSensor.Visible = False
            ElseIf cmbSensorOnOff.Visible = True Then
                cmbSensorOnOff.Visible = False
            ElseIf cmbCalGrp.Visible = True Then
                cmbCalGrp.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the position, 0 to 29, of the LIData entry for row Gas whose formatted name string
    ''' matches that row's column 0 text, compared case-insensitively.
    ''' </summary>
    Private Function CheckGasSelect(ByVal Gas As Integer) As Integer
        Dim h As GXForce
        h = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

        Dim i As Integer
        For i = 0 To 29
            If UCase(g_ClsOther.GasNameAndUnitStr(h.LIData(Gas, i).Name, h.LIData(Gas, i).Unit, h.LIData(Gas, i).FullScale, h.LIData(Gas, i).Point)) = UCase(dgvSensor.Item(0, Gas).Value) Then
                Exit For
            End If
        Next

        ' When the loop ends without a match, i is 30, and the function returns 0. A caller cannot
        ' tell this from a real match at position 0.
        If i > 29 Then
            Return 0
        End If

        Return i
    End Function

    Private Sub dgvSensor_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvSensor.EditingControlShowing
        If e.Control Is Nothing = False Then
            Dim iCol As Short = dgvSensor.CurrentCellAddress.X
            Dim iRow As Short = dgvSensor.CurrentCellAddress.Y
            ' The original value is saved before editing so dgvSensor_Validating can restore it
            ' when input is rejected.
            m_dgvSensorOrgStr = dgvSensor.Item(iCol, iRow).Value
            '------------------------------------------------------
            Dim d As TextBox
            d = e.Control
            ' The grid reuses its editing control, so the handler is removed before it is added
            ' again. Without this, each edit would stack another Validating subscription.
            RemoveHandler d.Validating, AddressOf dgvSensor_Validating
            AddHandler d.Validating, AddressOf dgvSensor_Validating
        End If
    End Sub

    '----------------------------------------------------------
    'オートキャリブレーション範囲チェック（機種、ガスにより濃度を確認）
    'add start 2007.01.25
    '			modify 2008.09.02
    'Return True:OK  False:Error
    '----------------------------------------------------------
    Private Function CheckAutoCalRange(ByVal GasNo As Integer, ByVal Values As Single) As Boolean
        ' Returns True when Values fits the automatic calibration range of grid row GasNo.
        ' Negative values, and any exception inside the check, leave the result True.
        Dim max As Single   'MAX濃度
        Dim Ret As Boolean

        Ret = True

        If Values >= 0 Then
            '機種ごとのオートキャル上限ガス濃度を求める
            Select Case GasNo
                ' Only rows 0 to 3 get an upper limit. Any other GasNo leaves max at 0.
                Case 0  'CO
                    max = 10
                Case 1  'H2S
                    max = 19.5
                Case 2  'SO2
                    max = 10
                Case 3  'O3
                    max = 25
            End Select

            Try
                ' For an oxygen-type sensor, Values passes when it is at or below the row's
                ' Warning value, or at or below max if Warning is not numeric.
                If dgvSensor.Item("SENSOR_TYPE", GasNo).Value = SensorTypeEnum.enumSensorOXY Then
                    If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) = True Then
                        If Values <= dgvSensor.Item("Warning", GasNo).Value Then
                            Ret = True
                        Else
                            Ret = False 'オーバーの場合NG
                        End If
                    Else
                        If Values <= max Then   'アラーム値に設定した値がオートキャリブレーション範囲を超過する場合
                            Ret = True
                        Else
                            Ret = False 'オーバーの場合NG
                        End If
                    End If
                Else
                    'add start 2009.04.09 GXは全てここ
                    If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) = True Then
                        ' For every other sensor type the comparison is reversed: Values passes
                        ' when it is at or above Warning.
                        If Values >= dgvSensor.Item("Warning", GasNo).Value Then
                            Ret = True
                        Else
                            Ret = False 'オーバーの場合NG
                        End If
                    Else
                        ' For example, row 1 with a non-numeric Warning and Values 20 gives 20 >=
                        ' 19.5, so the result is True.
                        If Values >= max Then   'アラーム値に設定した値がオートキャリブレーション範囲を超過する場合
                            Ret = True
                        Else
                            Ret = False 'オーバーの場合NG
                        End If
                    End If
                    'add end 2009.04.09
                End If
            Catch ex As Exception
                ' A failed lookup or comparison is only printed to the debug output, and Ret keeps
                ' its last value.
                Debug.Print("CheckAutoCalRange err")
            End Try
        End If
        Return Ret
    End Function

    '----------------------------------------------------------
    '警報値と超えているセンサがあるか
    'modify 2008.08.29
    'modify 2009.03.18 -1で初期化
    '----------------------------------------------------------
    Private Function AlarmCheck() As Integer
        ' Checks rows 0 to 3. Returns the index of the first row that fails CheckWarnAlarm, or -1
        ' when every checked row passes.
        Dim ret As Boolean = False
        Dim ErrPos As Integer = -1
        Dim Pos As Integer
        Try
            For Pos = 0 To 3
                ' Rows without a sensor are skipped and their colours left untouched.
                If dgvSensor.Rows(Pos).Cells(0).Value <> "---(---)" Then
                    ' Rows where cell 1 or cell 2 carries the locked row-header colour are also
                    ' skipped, so locked colouring is never overwritten.
                    If dgvSensor.Rows(Pos).Cells(1).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor And dgvSensor.Rows(Pos).Cells(2).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                        If CheckWarnAlarm(Pos) = False Then
                            ' Only the first failing row is recorded, but every failing row has
                            ' cells 1 to 3 turned red. Passing rows are reset to white.
                            If ErrPos = -1 Then ErrPos = Pos
                            dgvSensor.Rows(Pos).Cells(1).Style.BackColor = Color.Red
                            dgvSensor.Rows(Pos).Cells(2).Style.BackColor = Color.Red
                            dgvSensor.Rows(Pos).Cells(3).Style.BackColor = Color.Red
                        Else
                            dgvSensor.Rows(Pos).Cells(1).Style.BackColor = Color.White
                            dgvSensor.Rows(Pos).Cells(2).Style.BackColor = Color.White
                            dgvSensor.Rows(Pos).Cells(3).Style.BackColor = Color.White
                        End If
                    End If
                End If
            Next
            Return ErrPos
        Catch ex As Exception
            Debug.Print(" AlarmCheck err ")
            ' On an exception the function returns the Integer default, 0.
            Exit Function
        End Try
    End Function
End Class
