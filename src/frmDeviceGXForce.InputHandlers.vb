' Handles input on a device settings form: it checks and snaps edited values, records whether
' anything changed, saves the memo and operator text to the database, and closes the form when the
' device is ejected. Most handlers return early until m_DoneFormLoad is set or while m_DoNotExec
' is set, so values filled in by code are not counted as user edits. Device setting edits set
' m_IsModify, while the memo and operator boxes set only m_IsModifyComment, so the two kinds of
' change are tracked apart. Validating handlers turn typed numbers into the allowed steps, and
' ValueChanged handlers do the same for spinner clicks.
Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form


#Region " フィールド "

#End Region

#Region " 内部処理関数 "
    ''' <summary>
    ''' Writes the memo and operator text to the IDS row whose ID is m_ID inside one transaction,
    ''' and returns 0 on success or -1 on failure. Every value passes through Val2SqlStr so it is
    ''' quoted as a SQL literal. On any exception the error is logged and the transaction rolled
    ''' back, and the Finally block disconnects on both paths.
    ''' </summary>
    Private Function InsertCommentLog() As Integer
        Dim DbCon As General.OleDbCon = Nothing
        Dim strCommand As String
        Dim DevCradle As BaseDevice

        Try
            ' The connection is opened before the outer Try's Finally can use it, so if this
            ' constructor throws, DbCon stays Nothing and the Finally block skips Disconnect.
            DbCon = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD", 1000, 10)
            DbCon.BeginTrans()

            Try
                strCommand = "UPDATE IDS "
                strCommand &= " SET "
                strCommand &= " [NOTE] = " & DbCon.Val2SqlStr(txtMemo.Text) & " , OPERATOR = " & DbCon.Val2SqlStr(txtOperator.Text)
                strCommand &= " WHERE ID = " & DbCon.Val2SqlStr(m_ID)

                DbCon.ExecuteSql(strCommand)

                DbCon.CommitTrans()

                DevCradle = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

                Return 0  'OK
            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                DbCon.RollbackTrans()
                Return -1  'NG
            End Try
        Finally
            If DbCon IsNot Nothing Then
                DbCon.Disconnect()
            End If
        End Try

    End Function
#End Region


#Region " フォームイベントハンドラ "

    ''' <summary>
    ''' For each sensor row except the "---(---)" placeholder, finds the row in DefaultAlarmSetting
    ''' with the same sensor ID and copies its first match into the five alarm and concentration
    ''' columns. Rows with no match keep their values. Any error is logged and shown as Message000.
    ''' </summary>
    Private Sub btnRestoreAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim filDefAlarm As New DataView
            Dim rowDGV As DataRow

            filDefAlarm.Table = g_Setting.DefaultAlarmSetting


            For Each rowDGV In Me.dgvSensor.Rows
                If rowDGV("SensorFullName") <> "---(---)" Then
                    ' The filter is replaced for each row, so Count and Item(0) always refer to
                    ' the current sensor ID only.
                    filDefAlarm.RowFilter = "ID = '" & rowDGV("Sensor ID") & "'"

                    If filDefAlarm.Count > 0 Then
                        rowDGV("1st Alarm") = filDefAlarm.Item(0)("1stAlarm")
                        rowDGV("2nd Alarm") = filDefAlarm.Item(0)("2ndAlarm")
                        rowDGV("TWA Alarm") = filDefAlarm.Item(0)("TWAAlarm")
                        rowDGV("STEL Alarm") = filDefAlarm.Item(0)("STELAlarm")
                        rowDGV("Concentration") = filDefAlarm.Item(0)("Concentration")
                    End If
                End If
            Next
            filDefAlarm = Nothing

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            Dim strErrMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                                         MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    '----------------------------------------------------
    'キャンセルボタンクリック
    '----------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()              '表示を閉じる
    End Sub

    '----------------------------------------------------
    'フォーム閉止時処理
    '----------------------------------------------------
    Private Sub frmDevice_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Assumes the form was shown with an owner, because Owner is used without a Nothing check.
        Me.Owner.RemoveOwnedForm(Me)

        'ポーリング再開
        If btnOK.Enabled = True Then g_MainForm.PollingEnable(True)

        'フォームを削除する
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Brings the form to the front and disables it, shows a dialog that closes itself after 10
    ''' seconds, then closes the form. Clearing both modify flags first means the form closes with
    ''' no edits marked as pending.
    ''' </summary>
    Public Sub CloseByDeviceEject()
        Dim strErrMsg As String
        Dim frmTimingEjectMsg As frmTimingDialog

        Me.Visible = True

        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Activate()
        End If
        ' Disabling the form keeps the user from editing while the eject message is shown.
        Me.Enabled = False

        ' Message042 gets "10" as its first argument, which matches the CloseSecond value given to
        ' the dialog below.
        strErrMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message042"), _
                    "10", "", "")

        frmTimingEjectMsg = New frmTimingDialog
        frmTimingEjectMsg.Message1 = g_ClsAppMessage.GetMessage("Message041")
        frmTimingEjectMsg.Message2 = strErrMsg
        frmTimingEjectMsg.CloseSecond = 10

        Call frmTimingEjectMsg.ShowDialog(Me)
        frmTimingEjectMsg.Dispose()

        m_IsModify = False
        m_IsModifyComment = False

        Me.Close()

    End Sub


#End Region

#Region " コントロールイベントハンドラ "

    Private Sub rdoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoA1H.CheckedChanged, rdoTWA.CheckedChanged, _
              rdoBuzzerHigh.CheckedChanged, rdoBuzzerLow.CheckedChanged, rdoBumpLimitTypeEnable.Click, rdoBumpLimitTypeDisable.Click, _
              rdoBumpLimitTypeNone.Click, rdoCalLimitTypeEnable.Click, rdoCalLimitTypeDisable.Click, rdoCalLimitTypeNone.Click, _
              rdoNoticeLimitTypeEnable.Click, rdoNoticeLimitTypeDisable.Click, rdoNoticeLimitTypeNone.Click

        ' The same two guards appear in every change handler: no edit is recorded during form load
        ' or while m_DoNotExec marks values being set by code.
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub
        m_IsModify = True

    End Sub

    Private Sub CheckBoxModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                   Handles chkCalAfterBump.CheckedChanged, chkBumpRemainder.CheckedChanged, chkCalLimitDisp.CheckedChanged, _
                   chkPasswordProtection.CheckedChanged, chkAlarmLatching.CheckedChanged, chkDemanZero.CheckedChanged, chkAutoZero.CheckedChanged, chkIDDisp.CheckedChanged, _
                   chkLunchBreak.CheckedChanged, chkUserPassword.CheckedChanged, chkMaintePassword.CheckedChanged, chkDModeSetting.CheckedChanged, chkKeyTone.CheckedChanged, _
                   chkDispFollower.CheckedChanged, chkDispSuppress.CheckedChanged, chkNotice.CheckedChanged, chkAlarmFunction.CheckedChanged, chkIrDAAnytime.CheckedChanged, _
                   chkLongEnagy.CheckedChanged, chkVibration.CheckedChanged, chkStealth.CheckedChanged, chkDispCalMax.CheckedChanged, chkNCI.CheckedChanged, _
                   chkLongLifeDisp.CheckedChanged, chkLogOverwirte.CheckedChanged, chkCalInitialGo.CheckedChanged, chkBumpInitialGo.CheckedChanged, chkEN.CheckedChanged, _
                   chkDispPumpOff.CheckedChanged, chkLeakBuzzer.CheckedChanged, chkLeak.CheckedChanged

        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        m_IsModify = True


    End Sub

    ''' <summary>
    ''' Snaps spinner clicks onto the allowed sampling intervals. 15 becomes 10, 50 becomes 30, 40
    ''' or 170 becomes 60, 70 or 290 becomes 180, 190 or 590 becomes 300, and 310 becomes 600.
    ''' Values such as 10, 20, 30 or 60 fall through unchanged.
    ''' </summary>
    Private Sub nudSamInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSamInterval.ValueChanged
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        Dim intVal As Integer = sender.Value

        If intVal = 10 Then               '10秒
        ElseIf intVal = 15 Then           '15秒
            ' Assigning Value raises ValueChanged again. The nested call sees an allowed value
            ' that matches no branch, so it does not snap again.
            sender.Value = 10
        ElseIf intVal = 20 Then           '20秒
        ElseIf intVal = 50 Then           '50秒
            sender.Value = 30
        ElseIf intVal = 40 OrElse intVal = 170 Then      '40秒, 170秒
            sender.Value = 60
        ElseIf intVal = 70 OrElse intVal = 290 Then      '70秒, 290秒
            sender.Value = 180
        ElseIf intVal = 190 OrElse intVal = 590 Then     '190秒, 590秒
            sender.Value = 300
        ElseIf intVal = 310 Then          '310秒
            sender.Value = 600
        End If

        m_IsModify = True

    End Sub

    Private Sub nudBumpInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpInterval.Validating
        Dim strErrMsg As String
        ' An entry for which IsAlphaNumeric returns 0 is rejected: the field is reset to its
        ' Minimum, and e.Cancel keeps focus in the control. Numeric entries outside the range are
        ' clamped without a message.
        If g_ClsOther.IsAlphaNumeric(nudBumpInterval.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpInterval.Text = nudBumpInterval.Minimum
            e.Cancel = True
        ElseIf CInt(nudBumpInterval.Text) < nudBumpInterval.Minimum Then
            nudBumpInterval.Text = nudBumpInterval.Minimum
        ElseIf CInt(nudBumpInterval.Text) > nudBumpInterval.Maximum Then
            nudBumpInterval.Text = nudBumpInterval.Maximum
        End If

    End Sub

    Private Sub nudBumpTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpTime.Validating
        Dim strErrMsg As String
        Dim intVal As Integer

        If g_ClsOther.IsAlphaNumeric(nudBumpTime.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpTime.Text = nudBumpTime.Minimum
            e.Cancel = True
        Else
            intVal = CInt(nudBumpTime.Text)
            ' Rounds to the nearest of 30, 45, 60 or 90 seconds, using the midpoints as cut-offs.
            ' For example, 52 becomes 45, 53 becomes 60, and 76 or more becomes 90.
            If intVal <= 37 Then        '30sec
                intVal = 30
            ElseIf intVal <= 52 Then    '45sec
                intVal = 45
            ElseIf intVal <= 75 Then    '60sec
                intVal = 60
            Else                        '90sec
                intVal = 90
            End If
            nudBumpTime.Text = intVal
        End If

    End Sub

    Private Sub nudBumpThreshold_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpThreshold.Validating
        Dim strErrMsg As String
        Dim intVal As Integer

        If g_ClsOther.IsAlphaNumeric(nudBumpThreshold.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudBumpThreshold.Text = nudBumpThreshold.Minimum
            e.Cancel = True
        Else
            intVal = CInt(nudBumpThreshold.Text)
            ' Rounds to the nearest multiple of 10 from 10 to 50. For example, 24 becomes 20, 25
            ' becomes 30, and anything from 45 up becomes 50.
            If intVal < 15 Then          'pct
                intVal = 10
            ElseIf intVal < 25 Then      'pct
                intVal = 20
            ElseIf intVal < 35 Then      'pct
                intVal = 30
            ElseIf intVal < 45 Then     'pct
                intVal = 40
            Else                        'pct
                intVal = 50
            End If
            nudBumpThreshold.Text = intVal
        End If

    End Sub

    Private Sub nudCalAfterBump_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalAfterBump.Validating
        Dim strErrMsg As String
        Dim intVal As Integer

        If g_ClsOther.IsAlphaNumeric(nudCalAfterBump.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudCalAfterBump.Text = nudCalAfterBump.Minimum
            e.Cancel = True
        Else

            intVal = CInt(nudCalAfterBump.Text)
            ' Only two values are kept. Below the midpoint of 105 the value becomes 90, and 105 or
            ' more becomes 120.
            If intVal < 105 Then        'sec
                intVal = 90
            Else                        'sec
                intVal = 120
            End If
            nudCalAfterBump.Text = intVal
        End If

    End Sub

    ''' <summary>
    ''' Records an edit for any of the listed spinners. nudSamInterval is also handled by its own
    ''' ValueChanged handler above.
    ''' </summary>
    Private Sub NumericUDModify_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudSamInterval.ValueChanged, nudCalInterval.ValueChanged, _
          nudCalAfterBump.ValueChanged, nudBumpThreshold.ValueChanged, nudBumpTime.ValueChanged, _
          nudBumpInterval.ValueChanged, nudBeepTime.ValueChanged, nudBacklight.ValueChanged, nudNoticeInterval.ValueChanged

        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        m_IsModify = True

        If sender Is Me.nudBeepTime Then

            ' Every beep time except 0.5 is forced to a whole number. m_nudBeepTime holds the last
            ' accepted value, so 0.1 is added or subtracted in the direction of the change before
            ' CInt rounds. For example, 1.5 reached from 1 gives CInt(1.6) = 2, while 1.5 reached
            ' from 2 gives CInt(1.4) = 1.
            If nudBeepTime.Value <> 0.5 Then
                If CSng(Me.nudBeepTime.Value) > m_nudBeepTime Then
                    nudBeepTime.Value = CInt(nudBeepTime.Value + 0.1)
                Else
                    nudBeepTime.Value = CInt(nudBeepTime.Value - 0.1)
                End If

                ' Rounding down can reach 0. For example, 0.4 reached from a higher value gives
                ' CInt(0.3) = 0, and this step raises it back to the 0.5 minimum.
                If nudBeepTime.Value = 0 Then
                    nudBeepTime.Value = 0.5
                End If
                ' The stored value is updated only after snapping. The nested ValueChanged raised
                ' by the assignments above adds or subtracts 0.1 from a whole number, and CInt
                ' rounds it back to the same value.
                Me.m_nudBeepTime = nudBeepTime.Value
            End If
        End If

    End Sub

    Private Sub txtSerialNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserID.GotFocus, txtStationID.GotFocus, txtSerialNo.GotFocus
        lblSpaceCountUpdate(sender, e)
    End Sub

    Private Sub txtSerialNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerialNo.KeyPress
        ' CheckE2Chr filters which characters may be typed. An accepted key is still refused once
        ' the text has 20 or more characters, unless it is Backspace. Refused keys are replaced
        ' with ChrW(0), marked handled, and followed by a beep.
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), False, False) = True Then
            If Len(sender.text) > 19 And Asc(e.KeyChar) <> Keys.Back Then
                e.KeyChar = ChrW(0)
                e.Handled = True
                Beep()
            End If
        Else
            e.KeyChar = ChrW(0)
            e.Handled = True
            Beep()
        End If
    End Sub

    Private Sub txtStationUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserID.KeyPress, txtStationID.KeyPress
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True) = True Then
            ' The same rule as for the serial number, with different CheckE2Chr flags and a limit
            ' of 16 characters.
            If Len(sender.text) > 15 And Asc(e.KeyChar) <> Keys.Back Then
                e.KeyChar = ChrW(0)
                e.Handled = True
                Beep()
            End If
        Else
            e.KeyChar = ChrW(0)
            e.Handled = True
            Beep()
        End If
    End Sub

    Private Sub txtSerialNo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserID.LostFocus, txtStationID.LostFocus, txtSerialNo.LostFocus
        lblSpaceCountClear(sender, e)
    End Sub

    ''' <summary>
    ''' Updates the leading-space count as the user types and records an edit. Text copied in from
    ''' the combo boxes also arrives here.
    ''' </summary>
    Private Sub TextBoxModify3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtSerialNo.TextChanged, txtUserID.TextChanged, txtStationID.TextChanged
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub
        lblSpaceCountUpdate(sender, e)
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Memo and operator changes are tracked apart from device settings. This handler has no load
    ''' guards, so text filled in during load also sets m_IsModifyComment.
    ''' </summary>
    Private Sub TextBoxModify2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOperator.TextChanged, txtMemo.TextChanged
        m_IsModifyComment = True
    End Sub

    ''' <summary>
    ''' Shared by both interval spinners through the sender. Non-numeric text is reset to Minimum
    ''' and keeps focus, and numbers outside the range are clamped to Minimum or Maximum.
    ''' </summary>
    Private Sub nudCalInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalInterval.Validating, nudNoticeInterval.Validating
        Dim strErrMsg As String
        Dim nudTarget As NumericUpDown = CType(sender, NumericUpDown)
        If g_ClsOther.IsAlphaNumeric(nudTarget.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            nudTarget.Text = nudTarget.Minimum
            e.Cancel = True
        ElseIf CInt(nudTarget.Text) < nudTarget.Minimum Then
            nudTarget.Text = nudTarget.Minimum
        ElseIf CInt(nudTarget.Text) > nudTarget.Maximum Then
            nudTarget.Text = nudTarget.Maximum
        End If

    End Sub

    '----------------------------------------------------
    '値取り扱い設定(デフォルト測定間隔)
    '----------------------------------------------------
    Private Sub nudSamInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudSamInterval.Validating
        Dim strErrMsg As String
        Dim intVal As Integer

        If g_ClsOther.IsAlphaNumeric(nudSamInterval.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The reset value here is the fixed 10, not the control's Minimum.
            nudSamInterval.Text = 10
            e.Cancel = True
        Else
            intVal = CInt(nudSamInterval.Text)
            ' Rounds the typed value to an allowed interval using cut-offs roughly halfway between
            ' steps. For example, 100 becomes 60, 121 becomes 180, and 451 or more becomes 600.
            If intVal <= 15 Then        '10sec
                intVal = 10
            ElseIf intVal <= 25 Then    '20sec
                intVal = 20
            ElseIf intVal <= 45 Then    '30sec
                intVal = 30
            ElseIf intVal <= 120 Then   '60sec
                intVal = 60
            ElseIf intVal <= 240 Then   '180sec
                intVal = 180
            ElseIf intVal <= 450 Then   '300sec
                intVal = 300
            Else                        '600sec
                intVal = 600
            End If
            nudSamInterval.Text = intVal
        End If

    End Sub


    '----------------------------------------------------
    'キー押下時処理
    '----------------------------------------------------
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim DevCradle As BaseDevice
        Dim intRtn, i As Integer

        ' Every shortcut needs the device matching the header serial number and model. Without it,
        ' key presses are ignored.
        DevCradle = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        If DevCradle Is Nothing Then Exit Sub

        ' Ctrl+Shift+T logs the device clock, and Ctrl+Shift+N logs the first five sensor
        ' readings, indexes 0 to 4. Ctrl+Shift+P writes 1 and Ctrl+Shift+O writes 0 to the cradle,
        ' and both log Message061 when the write returns nonzero.
        If e.Shift = True And e.Control = True And e.KeyCode = Keys.T Then
            intRtn = DevCradle.DateTimeRead()
            g_MainForm.WriteLogList(2, DevCradle.DateTime.Read)
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.N Then
            intRtn = DevCradle.NowDensityValueRead()
            For i = 1 To 5
                g_MainForm.WriteLogList(2, DevCradle.NowDensityValue.Read.SensorValue(i - 1))
            Next
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.P Then
            intRtn = DevCradle.Cradle.BalvePompCradleWrite(1)
            If intRtn <> 0 Then g_MainForm.WriteLogList(2, g_ClsAppMessage.GetMessage("Message061"))
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.O Then
            intRtn = DevCradle.Cradle.BalvePompCradleWrite(0)
            If intRtn <> 0 Then g_MainForm.WriteLogList(2, g_ClsAppMessage.GetMessage("Message061"))
        End If

    End Sub

    '----------------------------------------------------
    'テキストバリデート処理(パスワード)
    '----------------------------------------------------
    Private Sub txtUserPasswd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserPassword.Validating, txtMaintePassword.Validating
        Dim strErrMsg As String

        ' A password must pass IsAlphaNumeric and be exactly 4 characters long, or focus stays in
        ' the box. The length is checked before trimming, so surrounding spaces count toward the
        ' four characters.
        If g_ClsOther.IsAlphaNumeric(sender.Text, 4) = 0 Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf (Len(sender.text) <> 4) Then
            strErrMsg = g_ClsAppMessage.GetMessage("Message600")
            MessageBox.Show(strErrMsg, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
        sender.text = Trim(sender.text)

    End Sub

    '----------------------------------------------------
    'コンボボックスチェンジ
    '----------------------------------------------------
    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
               Handles cmbUserID.SelectedIndexChanged, cmbStationID.SelectedIndexChanged, cmbDestination.SelectedIndexChanged, cmbLeak.SelectedIndexChanged, _
               cmbLEL.SelectedIndexChanged, cmbHcAlt.SelectedIndexChanged, cmbBeep.SelectedIndexChanged

        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        ' Picking a user or station ID copies it into the matching text box. That raises
        ' TextChanged, which updates the space count and records an edit.
        If sender Is Me.cmbUserID Then txtUserID.Text = sender.text
        If sender Is Me.cmbStationID Then txtStationID.Text = sender.text

        If sender Is Me.cmbDestination Then
            ' Destination indexes 0 and 3 show the notice panel and sensor grid column 11 and hide
            ' the calibration interval and remainder panels. Every other index does the opposite.
            If cmbDestination.SelectedIndex = 0 Or cmbDestination.SelectedIndex = 3 Then
                Me.pnlCalInterval.Visible = False
                Me.pnlCalRemainder.Visible = False
                Me.pnlNotice.Visible = True
                Me.dgvSensor.Columns(11).Visible = True
            Else
                Me.pnlNotice.Visible = False
                Me.pnlCalInterval.Visible = True
                Me.pnlCalRemainder.Visible = True
                Me.dgvSensor.Columns(11).Visible = False
            End If
        End If

        m_IsModify = True

    End Sub

    Private Sub lblSpaceCountClear(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lblSpaceCount.Text = ""
    End Sub

    ''' <summary>
    ''' Shows how many spaces come before the first non-space character. InStr finds where the
    ''' trimmed text starts, so "  AB " gives 3 - 1 = 2. Text of spaces only reports its full
    ''' length, and empty text reports 0.
    ''' </summary>
    Private Sub lblSpaceCountUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.text <> "" Then
            If Trim(sender.text) <> "" Then
                Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), InStr(sender.text, Trim(sender.text)) - 1, "", "")
            Else
                Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), Len(sender.text), "", "")
            End If
        Else
            Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), 0, "", "")
        End If
    End Sub

#End Region

End Class
