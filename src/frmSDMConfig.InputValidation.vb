' Filters and validates user input in the gas and cylinder grids of the configuration form, and in
' the overlay controls placed over cylinder cells. Key-press handlers reject keys column by
' column, by allowed character set and by the length the text already has. A key is rejected by
' clearing it, marking it handled and beeping. Validating handlers then write the edited text
' back, storing the String544 message in place of "0" in uncertainty columns, and restoring a
' recorded original value when an edit is cancelled. Entering cylinder column 1 or 4 moves a combo
' box or date picker over that cell. The picker's and the unit combo box's Leave handlers write to
' the cell at the shared mCol/mRow, while cmbCylinder_Leave writes to the grid's current cell.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Text.RegularExpressions

Partial Public Class frmSDMConfig
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    ' Gas
    '-------------------------------------------------------------------------------

    Private Sub dgvGas_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Dim COL As Short
        Dim ROW As Short
        Dim msgStr As String

        If m_DoNotExec Then Exit Sub

        ' Column and row come from the grid's current cell, not from sender; sender is the editing
        ' text box, and its text is read late-bound under Option Strict Off.
        COL = CType(dgvGas.CurrentCellAddress.X, Short)
        ROW = CType(dgvGas.CurrentCellAddress.Y, Short)

        ' String544 is the text stored in place of a zero; dgvCylinder_EditingControlShowing turns
        ' the same text back into "0" when cylinder columns 7 to 10 are edited.
        msgStr = g_ClsAppMessage.GetMessage("String544")

        If e.Cancel = False Then

            m_IsModify = True

            Select Case COL
                Case 4  'Uncertainty
                    ' Example: typing 0 in column 4 stores the String544 text, while 0.5 is stored
                    ' as typed.
                    If sender.text = "0" Then
                        dgvGas(COL, ROW).Value = msgStr
                    Else
                        dgvGas(COL, ROW).Value = sender.text
                    End If

                Case Else    'Name, Figures, Unit, UncertaintyUnit
                    dgvGas(COL, ROW).Value = sender.text

            End Select
        Else
            ' When validation was cancelled, m_dgvGasOrgStr is written back instead of the edited
            ' text.
            dgvGas(COL, ROW).Value = m_dgvGasOrgStr
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    'dgvGas　キー入力チェック
    '----------------------------------------------------------------------------------------
    Private Sub GasCheckKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim ColNum As Integer
        Dim mChar As String
        Dim c As String
        Dim nChar As String
        Dim u As String
        Dim KeyCode As Integer
        Dim bResult As Boolean

        ColNum = dgvGas.CurrentCell.ColumnIndex
        ' KeyCode is the value Asc returns for the key; 8 is backspace, which every column lets
        ' through.
        KeyCode = Asc(e.KeyChar)

        Select Case ColNum
            Case 1  'Name
                ' Names accept only characters that CheckSDMChr allows; the length test uses the
                ' text before this key, so once it has 10 characters any further key except
                ' backspace is refused.
                bResult = CheckSDMChr(KeyCode)
                If (bResult) Then
                    e.KeyChar = Chr(KeyCode)
                    bResult = Len(sender.text) > 9 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If

            Case 2  'Cylinder
                ' Column 2 accepts digits plus the decimal separator returned by getDecimalPoint,
                ' up to 10 characters.
                mChar = "0123456789" & getDecimalPoint()              '数字
                c = e.KeyChar
                ' The key is used as the regex pattern and the bracketed set text as the input, so
                ' a period is escaped first; unescaped it would match any character.
                If c = "." Then          '入力許可コード
                    c = System.Text.RegularExpressions.Regex.Escape(".")
                End If
                If (InStr(mChar, e.KeyChar) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & mChar & "]", c)) Or KeyCode = 8 Then
                    bResult = Len(sender.text) > 9 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else                             '入力制限
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If

            ' Column 3 has no key filtering.
            Case 3
            Case 4  'Cylinder
                ' Column 4 takes digits only, at most 3 characters: a key is refused once the text
                ' already has 3.
                nChar = "0123456789"                                  '数字
                u = e.KeyChar
                If u = "." Then          '入力許可コード
                    u = System.Text.RegularExpressions.Regex.Escape(".")
                End If
                If (InStr(nChar, e.KeyChar) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & nChar & "]", u)) Or KeyCode = 8 Then
                    bResult = Len(sender.text) > 2 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else                             '入力制限
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If

        End Select

    End Sub

    '-----------------------------------------------------------------------------------------
    Private Sub dgvCylinder_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvCylinder.CurrentCellChanged

        If m_DoNotExec Then Exit Sub

        ' Column 1 gets the cmbCylinder overlay; the date picker is hidden so only one overlay
        ' shows.
        If sender.CurrentCell.ColumnIndex = 1 Then
            dtpick.Visible = False
            ' mCol and mRow are shared with dtpick_Leave and cmbUnit_Leave, which write back to
            ' the cell they address.
            mCol = dgvCylinder.CurrentCell.ColumnIndex
            mRow = dgvCylinder.CurrentCell.RowIndex

            ' The cell rectangle is relative to the grid, so the grid's Left and Top are added to
            ' place the overlay over the cell.
            Dim r As Rectangle = dgvCylinder.GetCellDisplayRectangle(mCol, mRow, True)
            With cmbCylinder
                .Visible = False
                .Width = r.Width
                .Height = r.Height
                .Left = sender.left + r.Left
                .Top = sender.top + r.Top

                .ResetText()

                ' A DBNull cell opens the combo box with empty text.
                If sender.CurrentCell.Value Is DBNull.Value Then
                    .Text = ""
                Else
                    .Text = sender.CurrentCell.Value
                End If
                .BringToFront()

                .Visible = True
            End With
        Else
            If cmbCylinder.Visible Then
                cmbCylinder.Visible = False
            End If

            ' Column 4 holds a date and gets the date picker instead.
            If sender.CurrentCell.ColumnIndex = 4 Then
                mCol = dgvCylinder.CurrentCell.ColumnIndex
                mRow = dgvCylinder.CurrentCell.RowIndex

                Dim r As Rectangle = dgvCylinder.GetCellDisplayRectangle(mCol, mRow, True)
                With dtpick
                    .Visible = False
                    .Width = r.Width
                    .Height = r.Height
                    .Left = sender.left + r.Left
                    .Top = sender.top + r.Top

                    .Format = DateTimePickerFormat.Short

                    If sender.CurrentCell.Value Is DBNull.Value Then
                        .Text = ""
                    Else
                        .Value = CDateFinland(sender.CurrentCell.Value, False)
                    End If
                    ' m_dtpickOrg is read after the value is set, so dtpick_Leave compares against
                    ' what the picker actually opened with.
                    m_dtpickOrg = .Value
                    .BringToFront()

                    .Visible = True
                End With
            Else
                If dtpick.Visible Then
                    dtpick.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub dgvCylinder_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvCylinder.EditingControlShowing

        Dim Col As Short
        Dim Row As Short
        Dim tb As TextBox
        Dim msgStr As String

        ' The cell value recorded next as m_dgvCylinderOrgStr is what dgvCylinder_Validating
        ' writes back for a cancelled edit, an empty text or a column below 7.
        Col = CType(dgvCylinder.CurrentCellAddress.X, Short)
        Row = CType(dgvCylinder.CurrentCellAddress.Y, Short)

        '変更前を記録
        m_dgvCylinderOrgStr = dgvCylinder(Col, Row).Value

        msgStr = g_ClsAppMessage.GetMessage("String544")

        ' Only editors for columns after 0 are hooked, and the editor is cast to TextBox.
        If sender.CurrentCell.ColumnIndex > 0 And e.Control IsNot Nothing Then

            tb = CType(e.Control, TextBox)

            Select Case Col
                Case 7 To 10    'Cylinder, Total, Impuri, Balance
                    ' A cell showing the String544 text is edited as "0", reversing what
                    ' dgvCylinder_Validating stores; the DBNull test runs first, so null cells are
                    ' not compared with the string.
                    If Not dgvCylinder(Col, Row).Value Is DBNull.Value AndAlso dgvCylinder(Col, Row).Value = msgStr Then
                        tb.Text = "0"
                    End If

            End Select

            ' DataGridView reuses its editing control between cells, so each handler is removed
            ' before being added; this keeps it from being attached more than once.
            RemoveHandler tb.KeyPress, AddressOf CylinderCheckKey
            AddHandler tb.KeyPress, AddressOf CylinderCheckKey

            RemoveHandler tb.Validating, AddressOf Me.dgvCylinder_Validating
            AddHandler tb.Validating, AddressOf Me.dgvCylinder_Validating

        End If
    End Sub

    ''' <summary>
    ''' Writes the edited text back to the current cylinder cell when the editing text box is
    ''' validated.
    ''' </summary>
    Private Sub dgvCylinder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim COL As Short
        Dim ROW As Short
        Dim msgStr As String

        If m_DoNotExec Then Exit Sub

        COL = CType(dgvCylinder.CurrentCellAddress.X, Short)
        ROW = CType(dgvCylinder.CurrentCellAddress.Y, Short)

        msgStr = g_ClsAppMessage.GetMessage("String544")

        ' Only columns 7 and up with non-empty text are taken from the editor; a cancelled edit,
        ' an empty text or any column below 7 gets m_dgvCylinderOrgStr back, without setting
        ' m_IsModify.
        If Not e.Cancel And (COL >= 7 And sender.text <> "") Then
            m_IsModify = True

            Select Case COL
                Case 7 To 10    'Cylinder, Total, Impuri, Balance
                    ' Example in column 8: "0" becomes the String544 text, "12" is stored as
                    ' typed, and "  " (blank but not empty) restores the original value.
                    If sender.text = "0" Then
                        dgvCylinder(COL, ROW).Value = msgStr
                    Else
                        If Not Trim(sender.Text) = "" Then
                            dgvCylinder(COL, ROW).Value = sender.text
                        Else
                            dgvCylinder(COL, ROW).Value = m_dgvCylinderOrgStr
                        End If
                    End If
                ' Columns 11 and up are stored exactly as typed.
                Case Else
                    dgvCylinder(COL, ROW).Value = sender.text
            End Select
        Else
            dgvCylinder(COL, ROW).Value = m_dgvCylinderOrgStr
        End If

    End Sub

    '----------------------------------------------------------------------------------------
    'Cylinder　キー入力チェック
    '----------------------------------------------------------------------------------------
    Private Sub CylinderCheckKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim ColNum As Integer
        Dim lChar As String
        Dim c As String
        Dim hChar As String
        Dim h As String
        Dim sChar As String
        Dim s As String
        Dim uChar As String
        Dim u As String
        Dim KeyCode As Integer
        Dim bResult As Boolean

        ColNum = dgvCylinder.CurrentCell.ColumnIndex
        KeyCode = Asc(e.KeyChar)

        Select Case ColNum
            ' Column 1 accepts characters that CheckSDMChr allows, up to 10.
            Case 1
                bResult = CheckSDMChr(KeyCode)
                If (bResult) Then
                    e.KeyChar = Chr(KeyCode)
                    bResult = Len(sender.text) > 9 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If
            Case 2, 3
                bResult = CheckSDMChr(KeyCode)
                If (bResult) Then
                    e.KeyChar = Chr(KeyCode)
                    ' Columns 2 and 3 accept the same characters up to 20: a key is refused once
                    ' the text exceeds 9 + 10 = 19 characters.
                    bResult = Len(sender.text) > 9 + 10 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If
            ' Column 4 accepts digits only, up to 7 characters.
            Case 4  'Cylinder
                lChar = "0123456789"                                  '数字
                c = e.KeyChar
                If c = "." Then          '入力許可コード
                    c = System.Text.RegularExpressions.Regex.Escape(".")
                End If
                If (InStr(lChar, c) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & lChar & "]", c)) Or KeyCode = 8 Then
                    bResult = Len(sender.text) > 6 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else                             '入力制限
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If

            ' Columns 5, 6 and 13 accept only 0, 1 and backspace, with no length limit.
            Case 5, 6, 13  'inuse empty defect  0 or 1
                hChar = "01"
                h = e.KeyChar
                If h = "." Then          '入力許可コード
                    h = System.Text.RegularExpressions.Regex.Escape(".")
                End If
                If Not (InStr(hChar, h) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & hChar & "]", h)) And Not KeyCode = 8 Then
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If
            ' Columns 7 to 12 accept digits only, up to 3 characters.
            Case 7, 8, 9, 10, 11, 12  'cylinder uncertainty  figures
                sChar = "0123456789"                                  '数字
                s = e.KeyChar
                If s = "." Then          '入力許可コード
                    s = System.Text.RegularExpressions.Regex.Escape(".")
                End If
                If (InStr(sChar, s) > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch("[" & sChar & "]", s)) Or KeyCode = 8 Then
                    bResult = Len(sender.text) > 2 And Not KeyCode = 8
                    If bResult Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else                             '入力制限
                    e.KeyChar = Chr(0)
                    e.Handled = True
                    Beep()
                End If
            ' Columns 14 and 15 accept digits up to 9 characters; any other key except backspace
            ' is rejected in the outer Else.
            Case 14, 15  'totalflow  uncertain
                uChar = "0123456789"                                  '数字
                u = e.KeyChar
                If InStr(uChar, u) > 0 Then
                    If u = "." Then          '入力許可コード
                        u = System.Text.RegularExpressions.Regex.Escape(".")
                    End If
                    If System.Text.RegularExpressions.Regex.IsMatch("[" & uChar & "]", u) Or KeyCode = 8 Then
                        bResult = Len(sender.text) > 8 And Not KeyCode = 8
                        If bResult Then
                            e.KeyChar = Chr(0)
                            e.Handled = True
                            Beep()
                        End If
                    Else                             '入力制限
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                Else
                    If Not KeyCode = 8 Then
                        e.KeyChar = Chr(0)
                        e.Handled = True
                        Beep()
                    End If
                End If

        End Select

    End Sub

    '----------------------------------------------------------------------------------------
    '使用不能文字及び制御文字チェック(半角英数、記号、十字キー、Del,backspace)
    '----------------------------------------------------------------------------------------
    Private Function CheckSDMChr(ByRef KeyCode As Integer) As Boolean

        ' Returns True only for hyphen, underscore, ASCII digits and letters, and backspace (8).
        ' Every other code gives False, including space (32), other punctuation, and anything
        ' outside 32–126 such as non-ASCII characters.
        CheckSDMChr = False

        If KeyCode >= 32 And KeyCode <= 126 Then
            If KeyCode = 45 Then        ' "-" ハイフン
                CheckSDMChr = True
            End If
            If KeyCode = 95 Then        ' "_" アンダーバー
                CheckSDMChr = True
            End If
            If KeyCode >= 48 And KeyCode <= 57 Then ' "0"から"9"
                CheckSDMChr = True
            End If
            If KeyCode >= 65 And KeyCode <= 90 Then ' "A"から"Z"
                CheckSDMChr = True
            End If
            If KeyCode >= 97 And KeyCode <= 122 Then ' "a"から"z"
                CheckSDMChr = True
            End If
        Else
            If KeyCode = 8 Then ' Backspece
                CheckSDMChr = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the unit combo box text into the gas cell at mCol/mRow and hides the combo box; an
    ''' exception is shown in a message box instead of propagating.
    ''' </summary>
    Private Sub cmbUnit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUnit.Leave

        Try
            If m_DoNotExec Then Exit Sub

            ' Comparing first means that leaving without a change does not set m_IsModify.
            If dgvGas(mCol, mRow).Value <> cmbUnit.Text Then
                dgvGas(mCol, mRow).Value = cmbUnit.Text
                m_IsModify = True
            End If

            cmbUnit.Visible = False

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ' The date the picker opened with. Leaving it on that date writes nothing and marks nothing
    ' changed, so an empty cell does not get the date the reset picker shows.
    Private m_dtpickOrg As Date

    Private Sub dtpick_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpick.Leave

        ' Leaving on the date the picker opened with returns here, before the cell or m_IsModify
        ' is touched.
        If dtpick.Value = m_dtpickOrg Then Exit Sub

        m_IsModify = True

        ' Format with "Short Date" gives the current culture's short date pattern, matching the
        ' picker's Short format.
        dgvCylinder(mCol, mRow).Value = Format(dtpick.Value, "Short Date")

        ' The cell is recoloured straight after the write, so the colour reflects the new date.
        isExpiration(mCol, mRow)

        ' Column 0 holds the one-based row number: picking a date in row index 2 writes 3.
        dgvCylinder(0, mRow).Value = mRow + 1

        If dgvCylinder(4, dgvCylinder.RowCount - 1).Value Is Nothing Then
            dgvCylinder(4, dgvCylinder.RowCount - 1).Value = False
        End If
    End Sub

    '----------------------------------------------------------------------------------------
    '有効期限(有効期限)
    '----------------------------------------------------------------------------------------
    Private Sub isExpiration(ByVal Col As Integer, ByVal Row As Integer)

        '元セルのフォーマットが日付かどうかのチェックを追加し、テキストでも設定できるようにする。 
        If isDateFinland(dgvCylinder(Col, Row).Value) AndAlso Today > CDateFinland(dgvCylinder(Col, Row).Value, False) Then
            ' Red means today is after the date; AndAlso keeps CDateFinland from running on
            ' non-date text, which falls through to white.
            dgvCylinder(Col, Row).Style.BackColor = System.Drawing.Color.Red
        Else
            '元セルのフォーマットが日付かどうかのチェックを追加し、テキストでも設定できるようにする。
            If isDateFinland(dgvCylinder(Col, Row).Value) AndAlso Today > CDateFinland(dgvCylinder(Col, Row).Value, False).AddDays(-g_Setting.ReCalibrationNotice) Then
                ' Orange covers the ReCalibrationNotice days before the date, including the date
                ' itself, since the red test is strict. With a notice of 30, a date 10 days ahead
                ' is orange and one 40 days ahead is white.
                dgvCylinder(Col, Row).Style.BackColor = System.Drawing.Color.Orange

            Else
                ' White is used for dates outside the notice window and for values that
                ' isDateFinland rejects.
                dgvCylinder(Col, Row).Style.BackColor = System.Drawing.Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' A selection change in any of the four IC combo boxes marks the form modified unless
    ''' m_DoNotExec is set.
    ''' </summary>
    Private Sub cmbICgas1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmbICbase.SelectedIndexChanged, cmbICgas3.SelectedIndexChanged, _
        cmbICgas2.SelectedIndexChanged, cmbICgas1.SelectedIndexChanged

        If m_DoNotExec Then Exit Sub

        m_IsModify = True
    End Sub


    Private Sub cmbCylinder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles cmbCylinder.KeyPress
        Dim KeyCode As Integer
        Dim bResult As Boolean

        KeyCode = Asc(e.KeyChar)

        ' Applies the cylinder name rule of CheckSDMChr characters, at most 10; cmbCylinder_Leave
        ' also cuts to 10 for text that arrives without key presses, such as a list selection.
        bResult = CheckSDMChr(KeyCode)

        If (bResult) Then
            e.KeyChar = Chr(KeyCode)
            bResult = Len(sender.text) > 9 And Not KeyCode = 8
            If bResult Then
                e.KeyChar = Chr(0)
                e.Handled = True
                Beep()
            End If
        Else
            e.KeyChar = Chr(0)
            e.Handled = True
            Beep()
        End If
    End Sub

    Private Sub cmbCylinder_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCylinder.Leave
        Dim Col As Short
        Dim Row As Short
        Dim wText As String
        Dim Rowindex As Integer

        ' Uses the grid's current cell rather than mCol/mRow.
        Col = CType(dgvCylinder.CurrentCellAddress.X, Short)
        Row = CType(dgvCylinder.CurrentCellAddress.Y, Short)

        Rowindex = dgvCylinder.CurrentRow.Index
        wText = cmbCylinder.Text
        ' Cuts to 10 characters before trimming: "  AB-12345678XYZ" keeps "  AB-12345" and stores
        ' "AB-12345", and whitespace-only text becomes empty.
        wText = Trim(Microsoft.VisualBasic.Left(wText, 10))

        dgvCylinder(Col, Row).Value = wText

        ' An empty name clears the cylinder data for the cell and calls InletUpdate with 0 and the
        ' row index; any other name calls InletUpdate with 99, 99.
        If dgvCylinder(Col, Row).Value = "" Then
            'cylinderデータを削除
            ClearCylinderName(Col, Row)
            InletUpdate(0, Rowindex)
        Else
            InletUpdate(99, 99)     'CO sign
        End If

        ' dgvCylinder_SelectionChanged runs directly after the cell is written, then both overlays
        ' are hidden.
        dgvCylinder_SelectionChanged(sender, e)

        cmbCylinder.Visible = False
        dtpick.Visible = False

    End Sub

End Class
