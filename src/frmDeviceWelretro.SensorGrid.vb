' Validates and edits a grid of per-sensor settings on a device form. When a text cell starts
' editing, EditingControlShowing saves the cell's old value and hooks dgvSensor_Validating onto
' the editing TextBox. That handler parses, range-checks and reformats the typed text, then either
' commits it or puts the saved value back; CellEndEdit then runs AlarmCheck to recolor the warning
' and alarm cells. Columns 0, 6, 12 and 13 are edited through combo boxes that CurrentCellChanged
' lays over the current cell. A cell whose back color equals the row header color counts as
' disabled: it cannot be edited, gets no combo box and is skipped by AlarmCheck.
Imports System.ComponentModel
Imports DockingE2.mdlCalibrationStation
Imports System.Windows.Forms
Imports JRO
Imports Microsoft.VisualBasic
Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

#Region " Declare variables "

#End Region
    ''' <summary>
    ''' Runs when the editing TextBox loses focus, not when the grid cell does, because
    ''' EditingControlShowing attaches it to that TextBox. Setting e.Cancel keeps focus in the
    ''' editor, and the cell is reset to the value saved when editing began.
    ''' </summary>
    Private Sub dgvSensor_Validating(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs)

        ' The grid is written to further down while this flag is set, so any nested call returns
        ' at once instead of validating again.
        If m_DoNotExec Then Exit Sub

        Dim mCol As Short, mRow As Short, mValue As Single, Wstr As String
        Dim DT As Date

        mCol = dgvSensor.CurrentCellAddress.X
        mRow = dgvSensor.CurrentCellAddress.Y

        ' A row whose gas cell shows the "---(---)" placeholder holds no gas, so whatever was
        ' typed is overwritten with "*****" and nothing else is checked.
        If dgvSensor(0, mRow).Value = "---(---)" Then

            m_DoNotExec = True

            dgvSensor(mCol, mRow).Value = "*****"

            m_DoNotExec = False

        Else

            m_DoNotExec = True

            Wstr = sender.Text

            ' Text that is blank or only spaces skips parsing and goes to the column-7 rule at the
            ' end of this If.
            If Len(Trim(Wstr)) > 0 Then
                ' Numeric text goes through the column rules below. Any numeric text in a column
                ' not listed here is accepted unchanged and committed.
                If IsNumericComma(Wstr) Then
                    Select Case mCol
                        Case 1
                            ' Columns 1, 2, 3 and 7 take a value from 0 up to the row's FULL_SCALE
                            ' cell. With FULL_SCALE 100, typing 120 or -1 is refused before any
                            ' conversion.
                            If (CSngComma(Wstr) >= 0 And CSngComma(Wstr) <= dgvSensor("FULL_SCALE", mRow).Value) Then
                                ' The typed value is converted with the row's DIGIT setting.
                                ' CheckMaxMin then judges the converted value, not the raw text,
                                ' and the accepted text is rebuilt with the row's POINT setting,
                                ' so the cell shows the formatted number rather than what was
                                ' typed.
                                mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                                If CheckMaxMin(mRow, mValue, mCol) = False Then
                                    e.Cancel = True
                                Else
                                    sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                                End If
                            Else
                                e.Cancel = True
                            End If
                        Case 2
                            If (CSngComma(Wstr) >= 0 And CSngComma(Wstr) <= dgvSensor("FULL_SCALE", mRow).Value) Then
                                mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                                If CheckMaxMin(mRow, mValue, mCol) = False Then
                                    e.Cancel = True
                                Else
                                    sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                                End If
                            Else
                                e.Cancel = True
                            End If
                        Case 3
                            If (CSngComma(Wstr) >= 0 And CSngComma(Wstr) <= dgvSensor("FULL_SCALE", mRow).Value) Then
                                mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                                If CheckMaxMin(mRow, mValue, mCol) = False Then
                                    e.Cancel = True
                                Else
                                    sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                                End If
                            Else
                                e.Cancel = True
                            End If
                        ' Columns 4 and 5 have no 0..FULL_SCALE bound here. Only CheckMaxMin
                        ' limits them.
                        Case 4
                            mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                            If CheckMaxMin(mRow, mValue, mCol) = False Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                            End If
                        Case 5
                            mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                            If CheckMaxMin(mRow, mValue, mCol) = False Then
                                e.Cancel = True
                            Else
                                sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                            End If
                        Case 7
                            If (CSngComma(Wstr) >= 0 And CSngComma(Wstr) <= dgvSensor("FULL_SCALE", mRow).Value) Then
                                mValue = g_ClsOther.CreateDenstSend(CSngComma(Wstr), dgvSensor("DIGIT", mRow).Value)
                                If CheckMaxMin(mRow, mValue, mCol) = False Then
                                    e.Cancel = True
                                Else
                                    sender.text = g_ClsOther.GasValueAtFormat(mValue, dgvSensor("POINT", mRow).Value, -101, -101, -101, -101, "", False)
                                End If
                            Else
                                e.Cancel = True
                            End If
                        ' Columns 10 and 11 hold six-digit dates in yyMMdd order. These reach this
                        ' branch only because six digits pass the numeric test, so text with
                        ' separators is refused further down.
                        Case 10, 11
                            DT = CDate("2018/01/01")
                            If Wstr.Length <> 6 Then
                                e.Cancel = True
                            Else
                                Try
                                    ' The six digits are split 2+2+2 and "20" is put in front of
                                    ' the year. Digits that make no real date make CDate throw,
                                    ' which is caught and turned into a cancel.
                                    DT = CDate("20" & Mid(Wstr, 1, 2) & "/" & Mid(Wstr, 3, 2) & "/" & Mid(Wstr, 5, 2))
                                Catch ex As Exception
                                    e.Cancel = True
                                End Try
                                ' The parsed date is written back in the same yyMMdd form. If
                                ' parsing failed, the cancel set above makes the code below
                                ' restore the saved value, so this text is never committed.
                                sender.text = Format(DT, "yyMMdd")
                            End If
                    End Select
                ElseIf InStr(Wstr, "*****") <> 0 Then
                    If mCol <> 7 Then
                        e.Cancel = True
                    Else
                        sender.text = "*****"
                    End If
                Else
                    If mCol = 6 Then
                        ' Column 6 accepts a single letter found inside "ABCDE", matched
                        ' case-sensitively, so "B" passes and "F", "b" or "AB" is refused.
                        If Len(Wstr) = 1 AndAlso InStr("ABCDE", Wstr) <> 0 Then
                            sender.text = Wstr
                        Else
                            e.Cancel = True
                        End If
                    Else
                        e.Cancel = True
                    End If
                End If
            Else
                If mCol <> 7 Then
                    e.Cancel = True
                Else
                    sender.text = "*****"
                End If
            End If

            ' On success the edited text goes into the cell and the form is marked modified. On
            ' failure the value captured in EditingControlShowing is put back.
            If e.Cancel = False Then
                dgvSensor(mCol, mRow).Value = sender.text
                m_IsModify = True
            Else
                dgvSensor(mCol, mRow).Value = m_dgvSensorOrgStr
            End If
            ' The guard is released only after the grid write, so that write cannot start a second
            ' validation.
            m_DoNotExec = False

        End If

    End Sub
    ''' <summary>
    ''' Cells painted with the row header color are the disabled ones, and refusing the edit here
    ''' keeps any editor from opening on them.
    ''' </summary>
    Private Sub dgvSensor_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvSensor.CellBeginEdit
        If dgvSensor(e.ColumnIndex, e.RowIndex).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Every finished edit recolors the whole grid and marks the form modified, even when the value
    ''' was restored.
    ''' </summary>
    Private Sub dgvSensor_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSensor.CellEndEdit
        'セルの値を変更したらアラームチェック
        AlarmCheck()
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Lays one of three combo boxes over the current cell so the value can be picked rather than
    ''' typed: gas names in column 0, calibration groups A to E in column 6, and Off/On in columns
    ''' 12 and 13. Each branch first hides the other two combo boxes.
    ''' </summary>
    Private Sub dgvSensor_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvSensor.CurrentCellChanged
        Dim dcDev As Welretro
        Dim rect As Rectangle

        If dgvSensor.ReadOnly Then
            Exit Sub
        End If

        ' There is no current cell while rows are being cleared or rebuilt, so nothing is placed.
        If sender.CurrentCell Is Nothing Then
            Exit Sub
        End If

        'ガス選択
        If sender.CurrentCell.ColumnIndex = 0 Then
            ' The gas list comes from the device that matches the serial number and model shown in
            ' the header. With no matching device, no combo box is shown.
            dcDev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
            If dcDev Is Nothing Then
                Exit Sub
            End If
            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            ' The rectangle is relative to the grid, so the grid's own Left and Top are added to
            ' place the combo box in the grid's parent.
            rect = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            cmbCalGrp.Visible = False
            cmbSensorOnOff.Visible = False
            With cmbSensor
                ' The combo box stays hidden while it is moved and refilled, and it is shown at
                ' the end only if the row is enabled.
                .Visible = False
                .Width = rect.Width
                .Height = rect.Height
                .Left = sender.left + rect.Left
                .Top = sender.top + rect.Top

                'ガス選択リスト作成
                .Items.Clear()
                Dim str As String = ""
                ' One entry is added for each of the 30 LIData slots of this row, so an item's
                ' index in the list equals its slot number. That is the index CheckGasSelect
                ' recovers from the chosen text.
                For i As Integer = 0 To 29
                    ' Slots named "**********" are listed as "---(---)", the same placeholder that
                    ' Validating and AlarmCheck treat as no gas.
                    If (dcDev.LIData(mRow, i).Name <> "**********") Then
                        str = g_ClsOther.GasNameAndUnitStr(dcDev.LIData(mRow, i).Name, dcDev.LIData(mRow, i).Unit, dcDev.LIData(mRow, i).FullScale, dcDev.LIData(mRow, i).Point)
                    Else
                        str = "---(---)"
                    End If
                    .Items.Add(str)
                Next
                'latest cell value set!!
                .ResetText()        'Text はそのまま!
                ' The cell's current text is copied in so the combo box opens on the value the
                ' cell already holds.
                .Text = sender.CurrentCell.Value
                .BringToFront()     'latest value update
                'disable mode is invisible
                If dgvSensor.Rows(mRow).Cells(0).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                    .Visible = True
                End If
            End With
        ElseIf sender.CurrentCell.ColumnIndex = 6 Then
            Dim cmbTestResult As ComboBox
            Dim rectTestResult As Rectangle

            ' combo box opacity
            cmbSensor.Visible = False
            cmbSensorOnOff.Visible = False

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            rectTestResult = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            cmbTestResult = cmbCalGrp

            With cmbTestResult
                .Visible = False
                .Width = rectTestResult.Width
                .Height = rectTestResult.Height
                .Left = sender.left + rectTestResult.Left
                .Top = sender.top + rectTestResult.Top

                .Items.Clear()
                ' These five letters are the only single letters that Validating accepts for
                ' column 6.
                .Items.Add("A")
                .Items.Add("B")
                .Items.Add("C")
                .Items.Add("D")
                .Items.Add("E")
                'latest cell value set!!
                .ResetText()        'Text はそのまま!
                .Text = sender.CurrentCell.Value
                .BringToFront()
                'disable mode is invisible
                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                    cmbCalGrp.Visible = True
                End If
            End With
        ElseIf sender.CurrentCell.ColumnIndex = 12 Or sender.CurrentCell.ColumnIndex = 13 Then
            Dim cmbDriftOrAutoCal As ComboBox
            Dim rectDriftOrAutoCal As Rectangle

            ' combo box opacity
            cmbSensor.Visible = False
            cmbCalGrp.Visible = False

            mCol = dgvSensor.CurrentCell.ColumnIndex
            mRow = dgvSensor.CurrentCell.RowIndex
            rectDriftOrAutoCal = dgvSensor.GetCellDisplayRectangle(mCol, mRow, True)
            cmbDriftOrAutoCal = cmbSensorOnOff

            With cmbDriftOrAutoCal
                .Visible = False
                .Width = rectDriftOrAutoCal.Width
                .Height = rectDriftOrAutoCal.Height
                .Left = sender.left + rectDriftOrAutoCal.Left
                .Top = sender.top + rectDriftOrAutoCal.Top

                'On/Off選択
                .Items.Clear()
                .Items.Add("Off")
                .Items.Add("On")
                'latest cell value set!!
                .ResetText()        'Text はそのまま!
                .Text = sender.CurrentCell.Value
                .BringToFront()
                'disable mode is invisible
                If dgvSensor.Rows(mRow).Cells(mCol).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor Then
                    cmbSensorOnOff.Visible = True
                End If
            End With

        Else
            'if another cells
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
    ''' Returns the LIData slot (0 to 29) whose gas label, upper-cased, equals the upper-cased text
    ''' of the row's gas cell, so the match ignores case. If no slot matches, the loop runs past 29
    ''' and 0 is returned.
    ''' </summary>
    Private Function CheckGasSelect(ByVal Gas As Integer) As Integer
        Dim GS As Integer, Wstr As String
        Dim dcDev As Welretro

        'ガス選択チェック
        dcDev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        GS = 0
        Do
            Wstr = UCase(g_ClsOther.GasNameAndUnitStr(dcDev.LIData(Gas, GS).Name, dcDev.LIData(Gas, GS).Unit, dcDev.LIData(Gas, GS).FullScale, dcDev.LIData(Gas, GS).Point))
            If UCase(dgvSensor.Rows(Gas).Cells(0).Value) = Wstr Then
                Exit Do
            End If
            GS = GS + 1
        Loop Until GS > 29
        If GS > 29 Then
            Return 0
        Else
            Return GS
        End If
    End Function

    Private Sub dgvSensor_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvSensor.EditingControlShowing
        Dim mCol As Short, mRow As Short

        If Not e.Control Is Nothing Then
            mCol = dgvSensor.CurrentCellAddress.X
            mRow = dgvSensor.CurrentCellAddress.Y

            m_dgvSensorOrgStr = dgvSensor(mCol, mRow).Value

            ' Enable validation events on the text box cell.
            Dim tb As TextBox = CType(e.Control, TextBox)
            ' Add an event handler to validate the text changes on the  
            ' text box cell.  
            RemoveHandler tb.Validating, AddressOf dgvSensor_Validating
            AddHandler tb.Validating, AddressOf dgvSensor_Validating

        End If

    End Sub
    ''' <summary>
    ''' Checks a value against the row's Warning cell: oxygen rows pass at or below it and other
    ''' rows pass at or above it. If the Warning cell is not numeric, a default chosen by row number
    ''' is used instead.
    ''' </summary>
    Private Function CheckAutoCalRange(ByVal GasNo As Integer, ByVal Values As Single) As Boolean
        Dim defWarning As Single
        ' Starts as True, so a negative value passes and an exception inside the Try leaves the
        ' last result assigned.
        CheckAutoCalRange = True
        If Values >= 0 Then
            '初期値設定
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
                ' Worked example with a non-numeric Warning cell: on row 1 as an oxygen sensor the
                ' default is 19.5, so 18 passes and 20 fails. On row 3 as another type the default
                ' is 25, so 30 passes and 20 fails.
                If dgvSensor("SENSOR_TYPE", GasNo).Value = SensorTypeEnum.enumSensorOXY Then
                    If IsNumericComma(dgvSensor("Warning", GasNo).Value) Then
                        '設定値
                        If Values <= dgvSensor("Warning", GasNo).Value Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    Else
                        '初期値
                        If Values <= defWarning Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    End If
                Else
                    If IsNumericComma(dgvSensor("Warning", GasNo).Value) Then
                        If Values >= dgvSensor("Warning", GasNo).Value Then
                            CheckAutoCalRange = True
                        Else
                            CheckAutoCalRange = False
                        End If
                    Else
                        '初期値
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
    ''' Returns the index of the first row that fails CheckWarnAlarm, or -1 when every checked row
    ''' passes. Every failing row is painted red in cells 1 to 3, and every passing row is painted
    ''' white.
    ''' </summary>
    Private Function AlarmCheck() As Integer
        Dim I As Integer, ErrCnt As Integer
        ErrCnt = -1
        Try
            For I = 0 To m_sensorCnt - 1
                ' Placeholder rows with no gas are neither checked nor recolored.
                If dgvSensor.Rows(I).Cells(0).Value <> "---(---)" Then
                    'disable mode check
                    If (dgvSensor.Rows(I).Cells(1).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor) And (dgvSensor.Rows(I).Cells(2).Style.BackColor <> dgvSensor.RowHeadersDefaultCellStyle.BackColor) Then
                        If Not CheckWarnAlarm(I) Then
                            ' Only the first failure is kept. If rows 1 and 3 fail, both turn red
                            ' and 1 is returned.
                            If ErrCnt = -1 Then
                                ErrCnt = I
                            End If
                            dgvSensor.Rows(I).Cells(1).Style.BackColor = Color.Red
                            dgvSensor.Rows(I).Cells(2).Style.BackColor = Color.Red
                            dgvSensor.Rows(I).Cells(3).Style.BackColor = Color.Red 'Alarm
                        Else
                            dgvSensor.Rows(I).Cells(1).Style.BackColor = Color.White
                            dgvSensor.Rows(I).Cells(2).Style.BackColor = Color.White
                            dgvSensor.Rows(I).Cells(3).Style.BackColor = Color.White 'Alarm
                        End If
                    End If
                End If
            Next I
            AlarmCheck = ErrCnt
        Catch ex As Exception
            Debug.Print(" AlarmCheck err ")
        End Try
    End Function

End Class
