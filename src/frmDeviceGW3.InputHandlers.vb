' Handles input on a device settings form. Most handlers set m_IsModify, and the memo and operator
' boxes set m_IsModifyComment, to record unsaved edits. The settings handlers first check
' m_DoneFormLoad and m_DoNotExec, so values written by code are not counted as edits. Validating
' handlers reject bad text and snap typed numbers to allowed steps, and KeyPress handlers filter
' characters and length. InsertCommentLog saves the memo and operator to the database.
' CloseByDeviceEject shows a timed notice and clears both flags before closing, and the Closed
' handler then detaches the form, may resume polling and disposes it.
Imports DockingE2.General

Partial Public Class frmDeviceGW3
    Inherits Form

    ''' <summary>
    ''' Writes txtMemo and txtOperator into the NOTE and OPERATOR columns of the IDS row whose ID is
    ''' m_ID. Returns 0 on success and -1 on failure, after logging and rolling back. A failure
    ''' while opening the connection is not caught here and reaches the caller. Only failures after
    ''' BeginTrans give -1.
    ''' </summary>
    Private Function InsertCommentLog() As Integer
        Dim conn As OleDbCon = Nothing

        Try
            conn = New OleDbCon(g_Setting.DataLocation, mdlCalibrationStation.PASSWD_DB, 1000, 10)
            ' The update and the commit sit inside the inner Try, so any failure between
            ' BeginTrans and CommitTrans is rolled back.
            conn.BeginTrans()
            Try

                Dim SQL As String
                SQL = "UPDATE IDS "
                SQL &= " SET "
                ' Both text values and the ID pass through conn.Val2SqlStr before they are joined
                ' into the statement text.
                SQL &= " [NOTE] = " & conn.Val2SqlStr(txtMemo.Text) & " , " & _
                       "OPERATOR = " & conn.Val2SqlStr(txtOperator.Text)
                SQL &= " WHERE ID = " & conn.Val2SqlStr(m_ID)
                conn.ExecuteSql(SQL)
                conn.CommitTrans()


                Dim cradle As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)


                Return (0)
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                conn.RollbackTrans()
                Return (-1)
            End Try
        Finally
            ' The connection is opened on each call and always disconnected here, whether the call
            ' succeeds, fails or throws.
            If conn IsNot Nothing Then conn.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' For each sensor row, copies the 1st, 2nd, TWA and STEL alarm values and the concentration
    ''' from g_Setting.DefaultAlarmSetting, matched by sensor ID. Rows whose SensorFullName is
    ''' "---(---)" are left alone.
    ''' </summary>
    Private Sub btnRestoreAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim dv As New DataView()
            dv.Table = g_Setting.DefaultAlarmSetting
            For Each row As DataRow In dgvSensor.Rows
                If row("SensorFullName") <> "---(---)" Then
                    ' The filter is rebuilt for each row and only the first match is used. A
                    ' sensor ID with no default row keeps its current values.
                    dv.RowFilter = "ID = '" & row("Sensor ID") & "'"
                    If dv.Count > 0 Then
                        row("1st Alarm") = dv(0)("1stAlarm")
                        row("2nd Alarm") = dv(0)("2ndAlarm")
                        row("TWA Alarm") = dv(0)("TWAAlarm")
                        row("STEL Alarm") = dv(0)("STELAlarm")
                        row("Concentration") = dv(0)("Concentration")
                    End If
                End If
            Next

            dv = Nothing

        Catch ex As Exception
            ' Any exception ends the loop, so rows already processed keep their restored values.
            ' The rest stay unchanged.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmDevice_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Me.Owner.RemoveOwnedForm(Me)

        ' Main form polling is turned back on only if btnOK is still enabled when the form closes.
        If btnOK.Enabled Then g_MainForm.PollingEnable(True)

        '自身を開放する
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Brings the form to the front and blocks input, then shows a dialog that closes itself. It
    ''' then drops pending edits and closes the form.
    ''' </summary>
    Public Sub CloseByDeviceEject()

        Me.Visible = True
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Activate()
        End If
        '入力を禁止（無効にする）
        Me.Enabled = False
        ' The "10" put into Message042 should match CloseSecond below, so change both together.
        Dim message As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message042"), "10", "", "")
        Dim dlg As New frmTimingDialog
        dlg.Message1 = g_ClsAppMessage.GetMessage("Message041")
        dlg.Message2 = message
        dlg.CloseSecond = 10
        dlg.ShowDialog(Me)
        dlg.Dispose()
        ' Both modification flags are cleared before Close, so edits made on the form are treated
        ' as unmodified when it closes.
        m_IsModify = False
        m_IsModifyComment = False
        Me.Close()

    End Sub

    Private Sub rdoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoBumpLimitTypeNone.Click, rdoBumpLimitTypeEnable.Click, rdoBumpLimitTypeDisable.Click, rdoCalLimitTypeNone.Click, rdoCalLimitTypeEnable.Click, rdoCalLimitTypeDisable.Click

        ' m_DoneFormLoad stays False while the form fills its controls, and m_DoNotExec is set
        ' while code changes them. In either case the change is not counted as a user edit. The
        ' other handlers use the same guard.
        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        Else

            m_IsModify = True
        End If

    End Sub

    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDemanZero.CheckedChanged, chkDispFollower.CheckedChanged, chkAutoZero.CheckedChanged, chkAlarmLatching.CheckedChanged, chkIDDisp.CheckedChanged, chkCalLimitDisp.CheckedChanged, chkKeyTone.CheckedChanged, chkLunchBreak.CheckedChanged, chkUserPassword.CheckedChanged, chkMaintePassword.CheckedChanged, chkPasswordProtection.CheckedChanged, chkDModeSetting.CheckedChanged, chkBumpRemainder.CheckedChanged, chkCalAfterBump.CheckedChanged, chkCalgroup.CheckedChanged, chkWakeuop.CheckedChanged

        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        Else

            m_IsModify = True

        End If

    End Sub

    ''' <summary>
    ''' Maps the value reached by one spin step from an allowed sampling interval onto the next
    ''' allowed one in 10, 20, 30, 60, 180, 300, 600. For example, 60 stepped to 70 becomes 180, 180
    ''' stepped to 170 becomes 60, and 300 stepped to 310 becomes 600.
    ''' </summary>
    Private Sub nudSamInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSamInterval.ValueChanged

        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        End If

        Dim minVal As Integer = CInt(sender.Value)

        ' Writing sender.Value raises ValueChanged again, but the new value (10, 30, 60, 180, 300
        ' or 600) matches no branch that changes it, so the recursion stops after one pass. Values
        ' not listed, such as 20 or 100, are kept as they are.
        If minVal = 10 Then
        ElseIf minVal = 15 Then
            sender.Value = 10
        ElseIf minVal = 20 Then
        ElseIf minVal = 50 Then
            sender.Value = 30
        ElseIf 40 = minVal OrElse 170 = minVal Then
            sender.Value = 60
        ElseIf 70 = minVal OrElse 290 = minVal Then
            sender.Value = 180
        ElseIf 190 = minVal OrElse 590 = minVal Then
            sender.Value = 300
        ElseIf minVal = 310 Then
            sender.Value = 600
        End If

            m_IsModify = True

    End Sub

    ''' <summary>
    ''' When the check fails, this shows Message073, resets the box to Minimum and cancels, which
    ''' keeps focus in the box. Otherwise typed values are clamped to Minimum..Maximum.
    ''' </summary>
    Private Sub nudBumpInterval_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpInterval.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudBumpInterval.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpInterval.Text = nudBumpInterval.Minimum
            e.Cancel = True
        Else
            If CInt(nudBumpInterval.Text) < nudBumpInterval.Minimum Then
                nudBumpInterval.Text = nudBumpInterval.Minimum
            ElseIf CInt(nudBumpInterval.Text) > nudBumpInterval.Maximum Then
                nudBumpInterval.Text = nudBumpInterval.Maximum
            End If
        End If

    End Sub

    Private Sub nudBumpTime_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpTime.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudBumpTime.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpTime.Text = nudBumpTime.Minimum
            e.Cancel = True
            Return
        End If

        ' Snaps the value to the nearest of 30, 45, 60 or 90, with breaks at 37, 52 and 75. For
        ' example, 50 gives 45, 53 gives 60 and 80 gives 90. Any value of 37 or less, including 0,
        ' gives 30.
        Dim minVal As Integer = CInt(nudBumpTime.Text)
        If minVal <= 37 Then
            minVal = 30
        ElseIf minVal <= 52 Then
            minVal = 45
        ElseIf minVal <= 75 Then
            minVal = 60
        Else
            minVal = 90
        End If

        nudBumpTime.Text = minVal

    End Sub

    Private Sub nudBumpThreshold_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpThreshold.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudBumpThreshold.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpThreshold.Text = nudBumpThreshold.Minimum
            e.Cancel = True
            Return
        End If

        ' Rounds to the nearest of 10, 20, 30, 40 or 50, with halves going up. For example, 14
        ' gives 10, 15 gives 20, and anything from 45 up gives 50.
        Dim minVal As Integer = CInt(nudBumpThreshold.Text)
        If minVal < 15 Then
            minVal = 10
        ElseIf minVal < 25 Then
            minVal = 20
        ElseIf minVal < 35 Then
            minVal = 30
        ElseIf minVal < 45 Then
            minVal = 40
        Else
            minVal = 50
        End If

        nudBumpThreshold.Text = minVal

    End Sub

    Private Sub nudCalAfterBump_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalAfterBump.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudCalAfterBump.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudCalAfterBump.Text = nudCalAfterBump.Minimum
            e.Cancel = True
            Return
        End If

        ' Only 90 and 120 are kept. Values below 105 give 90, so 104 becomes 90 and 105 becomes
        ' 120.
        Dim minVal As Integer = CInt(nudCalAfterBump.Text)
        If 105 > minVal Then
            minVal = 90
        Else
            minVal = 120
        End If

        nudCalAfterBump.Text = minVal

    End Sub

    ''' <summary>
    ''' Marks a settings edit for any of the listed spinners. For the beep time, it also rounds the
    ''' value in the direction of the change, using m_nudBeepTime as the previous value.
    ''' </summary>
    Private Sub NumericUDModify_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudOneTouch.ValueChanged, nudSamInterval.ValueChanged, nudCalInterval.ValueChanged, nudCalAfterBump.ValueChanged, nudBumpThreshold.ValueChanged, nudBumpTime.ValueChanged, nudBumpInterval.ValueChanged, nudBeepTime.ValueChanged, nudBacklight.ValueChanged

        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        End If

        m_IsModify = True

        If sender Is nudBeepTime Then
            ' With m_nudBeepTime at 0.5, a step up to 0.6 gives CInt(0.7) = 1. A step down that
            ' rounds to 0 is replaced by 0.5. Setting Value raises this event again, and a whole
            ' number n then gives CInt(n ± 0.1) = n, so no further change follows.
            If Convert.ToDouble(nudBeepTime.Value) <> 0.5 Then

                If Convert.ToSingle(nudBeepTime.Value) > m_nudBeepTime Then
                    nudBeepTime.Value = CInt(Convert.ToDouble(nudBeepTime.Value) + 0.1)
                Else
                    nudBeepTime.Value = CInt(Convert.ToDouble(nudBeepTime.Value) - 0.1)
                End If
                If nudBeepTime.Value = 0 Then
                    nudBeepTime.Value = 0.5D
                End If
                ' m_nudBeepTime is stored after rounding, so the next change is compared against
                ' the rounded value.
                m_nudBeepTime = Convert.ToSingle(nudBeepTime.Value)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows the leading-space count for the focused box. LostFocus clears it again.
    ''' </summary>
    Private Sub txtSerialNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNo.GotFocus, txtStationID.GotFocus, txtUserID.GotFocus

        lblSpaceCountUpdate(sender, e)

    End Sub

    Private Sub txtSerialNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerialNo.KeyPress

        ' Characters rejected by CheckE2Chr are dropped with a beep. Accepted characters are also
        ' refused once the text is longer than 19 characters, which limits typing to 20. Backspace
        ' (code 8) is still let through.
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), False, False) Then

            If Len(sender.text) > 19 And Not (Asc(e.KeyChar) = 8) Then
                ' Setting KeyChar to Chr(0) and Handled keeps the character out of the text box.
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

    Private Sub txtStationUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStationID.KeyPress, txtUserID.KeyPress

        'ステーションIDとユーザーIDは、アルファベット文字と半角ピリオドとバーと数字のみ入力可能
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True) Then

            ' Same rule as the serial number, with a limit of 16 characters instead of 20.
            If Len(sender.text) > 15 And Not (Asc(e.KeyChar) = 8) Then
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

    Private Sub txtSerialNo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNo.LostFocus, txtStationID.LostFocus, txtUserID.LostFocus

        lblSpaceCountClear(sender, e)

    End Sub

    ''' <summary>
    ''' Refreshes the leading-space count while the user types and marks a settings edit.
    ''' </summary>
    Private Sub TextBoxModify3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSerialNo.TextChanged, txtStationID.TextChanged, txtUserID.TextChanged

        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        Else

            lblSpaceCountUpdate(sender, e)
            m_IsModify = True

        End If

    End Sub

    ''' <summary>
    ''' Unlike the settings handlers, this one has no load or m_DoNotExec guard. The comment flag is
    ''' therefore also set when code fills these boxes.
    ''' </summary>
    Private Sub TextBoxModify2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMemo.TextChanged, txtOperator.TextChanged

        m_IsModifyComment = True

    End Sub

    ''' <summary>
    ''' Same checks as the bump interval: on failure it shows Message073, resets to Minimum and
    ''' cancels. Otherwise it clamps to the spinner's range.
    ''' </summary>
    Private Sub nudCalInterval_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalInterval.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudCalInterval.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudCalInterval.Text = nudCalInterval.Minimum
            e.Cancel = True
        Else
            If CInt(nudCalInterval.Text) < nudCalInterval.Minimum Then
                nudCalInterval.Text = nudCalInterval.Minimum
            ElseIf CInt(nudCalInterval.Text) > nudCalInterval.Maximum Then
                nudCalInterval.Text = nudCalInterval.Maximum
            End If
        End If

    End Sub

    ''' <summary>
    ''' On bad input it resets to 10 rather than Minimum. Otherwise it snaps to the allowed
    ''' intervals with breaks at 15, 25, 45, 120, 240 and 450. For example, 100 gives 60, 121 gives
    ''' 180 and 500 gives 600.
    ''' </summary>
    Private Sub nudSamInterval_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudSamInterval.Validating

        If Not (g_ClsOther.IsAlphaNumeric(nudSamInterval.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudSamInterval.Text = 10
            e.Cancel = True
            Return
        Else

            Dim minVal As Integer = CInt(nudSamInterval.Text)

            If minVal <= 15 Then
                minVal = 10
            ElseIf minVal <= 25 Then
                minVal = 20
            ElseIf minVal <= 45 Then
                minVal = 30
            ElseIf minVal <= 120 Then
                minVal = 60
            ElseIf minVal <= 240 Then
                minVal = 180
            ElseIf minVal <= 450 Then
                minVal = 300
            Else
                minVal = 600
            End If

            nudSamInterval.Text = minVal

        End If

    End Sub

    ''' <summary>
    ''' Gives keyboard shortcuts that act on the cradle matched by the header serial number and
    ''' model. Nothing happens when no device matches. In these tests the = comparison binds before
    ''' And, so each test means Shift, Control and the given key together.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'Ctrl+Shift+Tキーが押されたか調べる
        Dim cradle As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        If cradle Is Nothing Then
            Exit Sub
        End If

        If e.Shift And e.Control And e.KeyCode = Keys.T Then
            Dim ret As Integer = cradle.DateTimeRead()
            g_MainForm.WriteLogList(APPLOG_STATUS, cradle.DateTime.Read)
        ElseIf e.Shift And e.Control And e.KeyCode = Keys.N Then
            Dim ret As Integer = cradle.NowDensityValueRead()
            ' The loop counter starts at 1 while SensorValue is read from 0, so all
            ' MAX_SENSOR_NUMBER values from 0 to MAX_SENSOR_NUMBER - 1 are logged.
            For idx As Integer = 1 To MAX_SENSOR_NUMBER
                g_MainForm.WriteLogList(APPLOG_STATUS, cradle.NowDensityValue.Read.SensorValue(idx - 1))
            Next
        ElseIf e.Shift And e.Control And e.KeyCode = Keys.P Then
            ' Ctrl+Shift+P writes 1 and Ctrl+Shift+O writes 0. Any non-zero return is logged as a
            ' failed command.
            Dim ret As Integer = cradle.Cradle.BalvePompCradleWrite(1)
            If ret <> 0 Then
                g_MainForm.WriteLogList(APPLOG_STATUS, g_ClsAppMessage.GetMessage(mdlCalibrationStation.MESSAGE_CONTROL_CX_EACH_COMMAND))
            End If
        ElseIf e.Shift And e.Control And e.KeyCode = Keys.O Then
            Dim ret As Integer = cradle.Cradle.BalvePompCradleWrite(0)
            If ret <> 0 Then
                g_MainForm.WriteLogList(APPLOG_STATUS, g_ClsAppMessage.GetMessage(mdlCalibrationStation.MESSAGE_CONTROL_CX_EACH_COMMAND))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The text must pass the IsAlphaNumeric check, which reports Message073, and must be exactly 4
    ''' characters long, which reports Message600. Either failure cancels and keeps focus in the
    ''' box.
    ''' </summary>
    Private Sub txtUserPasswd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserPassword.Validating, txtMaintePassword.Validating

        If Not (g_ClsOther.IsAlphaNumeric(sender.Text, 4)) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf Not (Len(sender.text) = 4) Then
            Dim newMessage As String = g_ClsAppMessage.GetMessage("Message600")
            MessageBox.Show(newMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True

        End If

        ' Trimming runs after both checks and in every case, so the checks see the text before
        ' spaces are removed.
        sender.text = Trim(sender.text)

    End Sub

    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBeep.SelectedIndexChanged, cmbDestination.SelectedIndexChanged, cmbUserID.SelectedIndexChanged, cmbStationID.SelectedIndexChanged

        If Not (m_DoneFormLoad) Then
            Exit Sub
        End If

        If m_DoNotExec Then
            Exit Sub
        Else

            ' Copying the selection into the text box raises its TextChanged handler as well,
            ' which refreshes the space count.
            If sender Is cmbUserID Then
                txtUserID.Text = sender.text
            ElseIf sender Is cmbStationID Then
                txtStationID.Text = sender.text
            End If

            If sender Is cmbDestination Then
                ' Destination index 0 or 3 shows pnlNotice and grid column 11 and hides the
                ' calibration interval and remainder panels. Any other index does the reverse. The
                ' column is chosen by position, so reordering the grid columns changes which
                ' column is toggled.
                If cmbDestination.SelectedIndex = 0 Or cmbDestination.SelectedIndex = 3 Then
                    pnlCalInterval.Visible = False
                    pnlCalRemainder.Visible = False
                    pnlNotice.Visible = True
                    dgvSensor.Columns(11).Visible = True
                Else
                    pnlNotice.Visible = False
                    pnlCalInterval.Visible = True
                    pnlCalRemainder.Visible = True
                    dgvSensor.Columns(11).Visible = False
                End If
            End If

            m_IsModify = True

        End If

    End Sub

    ''' <summary>
    ''' Called when the serial, station or user box loses focus, so the count shows only for the box
    ''' being edited.
    ''' </summary>
    Private Sub lblSpaceCountClear(ByVal sender As Object, ByVal e As System.EventArgs)

        lblSpaceCount.Text = ""

    End Sub

    ''' <summary>
    ''' Counts the leading spaces of the sender's text. InStr gives the 1-based position of the
    ''' trimmed text, so "  AB " gives 3 - 1 = 2. Text made only of spaces reports its full length,
    ''' and empty text reports 0.
    ''' </summary>
    Private Sub lblSpaceCountUpdate(ByVal sender As Object, ByVal e As System.EventArgs)

        If sender.text <> "" Then
            If Not (Trim(sender.text) = "") Then
                lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), CStr(InStr(sender.text, Trim(sender.text)) - 1), "", "")
            Else
                lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), CStr(Len(sender.text)), "", "")
            End If
        Else
            lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), CStr(0), "", "")
        End If

    End Sub

End Class
