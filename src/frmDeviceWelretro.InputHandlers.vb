' Handles the input side of the device settings form. It saves the operator comment to the
' database, restores default alarm values into the sensor grid, snaps numeric entries onto the
' values the device accepts, filters keystrokes in the ID fields, and offers keyboard shortcuts
' that query or drive the docked device. Nearly every change handler first checks m_DoneFormLoad
' and m_DoNotExec, so events raised during loading or programmatic filling are ignored, and
' otherwise sets m_IsModify; comment fields set m_IsModifyComment instead. Closing goes through
' frmDevice_Closed, which detaches the form from its owner, resumes main-form polling when btnOK
' is enabled, and disposes the form.
Imports DockingE2.General

Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' コメントの更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertCommentLog() As Integer
        ' Declared outside the Try so the Finally block can disconnect whatever was opened; a
        ' failure in the constructor or in BeginTrans is not caught here and reaches the caller
        ' after Finally runs.
        Dim cnn As OleDbCon = Nothing

        Try
            cnn = New OleDbCon(mdlCalibrationStation.g_Setting.DataLocation, EncStr, ConThreadTime, ConRetryCount)

            '-- begin transaction
            Call cnn.BeginTrans()

            ' Only the statement and the commit are covered by this inner handler, so a failure
            ' here rolls back the open transaction and returns -1 instead of throwing.
            Try
                Dim strSQL As String
                ''-- log
                strSQL = "UPDATE IDS "
                strSQL = strSQL & " SET "
                ' Only NOTE and OPERATOR of the IDS row whose ID equals m_ID are updated; each
                ' value goes through Val2SqlStr to become a SQL literal before being concatenated.
                strSQL = strSQL & " [NOTE] = " & cnn.Val2SqlStr(txtMemo.Text)
                strSQL = strSQL & " , OPERATOR = " & cnn.Val2SqlStr(txtOperator.Text)
                strSQL = strSQL & " WHERE ID = " & cnn.Val2SqlStr(m_ID)
                Call cnn.ExecuteSql(strSQL)
                ''-- log
                '' コミット
                Call cnn.CommitTrans()

                Dim wk As BaseDevice = g_Cradles.DeviceBySerialNo(Me.txtHeaderSerialNo.Text, Me.txtHeaderModel.Text)

                ' 0 tells the caller the update succeeded, and -1 below tells it the update
                ' failed.
                Return 0

            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)

                '-- ロールバック
                Call cnn.RollbackTrans()

                Return -1

            End Try
        Finally
            ' Runs on success, on failure and on an escaping exception, so a connection that was
            ' created is released on every path.
            If (Not cnn Is Nothing) Then cnn.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' アラームの初期値復元ボタン押し
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRestoreAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strMessage As String

        Try
            Dim dv As DataView

            '-- ビューの初期化
            dv = New DataView
            ' DefaultAlarmSetting supplies the defaults; one view is reused for every grid row by
            ' changing RowFilter rather than searching the table each time.
            dv.Table = g_Setting.DefaultAlarmSetting

            For Each row As DataRow In Me.dgvSensor.Rows
                ' Rows showing the placeholder "---(---)" are skipped, so empty sensor slots keep
                ' their current values.
                If (row.Item("SensorFullName") <> "---(---)") Then
                    ' The Sensor ID is wrapped in single quotes, so the filter compares it as a
                    ' string against the ID column.
                    dv.RowFilter = "ID = '" & row.Item("Sensor ID") & "'"
                    ' A sensor with no default entry is left unchanged; when several entries share
                    ' the ID, only the first in view order is copied.
                    If dv.Count > 0 Then
                        row.Item("1st Alarm") = dv(0).Item("1stAlarm")
                        row.Item("2nd Alarm") = dv(0).Item("2ndAlarm")
                        row.Item("TWA Alarm") = dv(0).Item("TWAAlarm")
                        row.Item("STEL Alarm") = dv(0).Item("STELAlarm")
                        row.Item("Concentration") = dv(0).Item("Concentration")
                    End If
                End If
            Next
            dv = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            '"アラーム情報のロードに失敗しました"
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            ' A failure anywhere in the loop stops the restore part-way, so rows already updated
            ' keep their new values while later rows keep their old ones.
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closing raises Closed, where owner cleanup, polling and disposal take place.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmDevice_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Detaches from the owner first so the owner no longer lists this form; polling is then
        ' resumed only when btnOK is enabled.
        Me.Owner.RemoveOwnedForm(Me)

        '-- ポーリング起動
        If Me.btnOK.Enabled = True Then g_MainForm.PollingEnable(True)

        ' Disposal happens in this handler, so code that closes this form does not dispose it
        ' itself.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Called when the adapter is removed from the device: it brings the form forward, disables
    ''' input, shows a ten-second timed notice, then closes.
    ''' </summary>
    Public Sub CloseByDeviceEject()

        '-- 最前面に表示
        Me.Visible = True
        ' A minimized window is restored rather than activated so the notice appears over a
        ' visible form.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Activate()
        End If

        ' Disabled so no further edits can be made while the countdown dialog is up.
        Me.Enabled = False
        'Message041:「ドック装着用アダプタがデバイスから外されました」
        'Message042:「{0}秒後にウィンドウを閉じます」
        Dim AValue As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message042"), "10", "", "")
        Dim frm As New frmTimingDialog
        With frm
            .Message1 = g_ClsAppMessage.GetMessage("Message041")
            .Message2 = AValue
            ' Keep this in step with the "10" passed into Message042 above, or the shown text and
            ' the actual timeout will differ.
            .CloseSecond = 10
            .ShowDialog(Me)
        End With
        ' ShowDialog returns only after the dialog has closed, so it is disposed once it is
        ' finished.
        frm.Dispose()

        ' Both flags are cleared before Close so neither settings nor comment edits remain marked
        ' modified when the form closes.
        Me.m_IsModify = False
        Me.m_IsModifyComment = False

        Me.Close()
    End Sub

    ''' <summary>
    ''' Radio clicks and the alarm and buzzer CheckedChanged events only mark the settings as
    ''' modified; the two guards keep load-time and programmatic changes from counting.
    ''' </summary>
    Private Sub rdoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoBumpLimitTypeNone.Click, rdoCalLimitTypeNone.Click, rdoNoticeLimitTypeNone.Click, rdoBumpLimitTypeDisable.Click, rdoBumpLimitTypeEnable.Click, rdoCalLimitTypeDisable.Click, rdoCalLimitTypeEnable.Click, rdoNoticeLimitTypeDisable.Click, rdoNoticeLimitTypeEnable.Click, rdoA1H.CheckedChanged, rdoTWA.CheckedChanged, rdoBuzzerHigh.CheckedChanged, rdoBuzzerLow.CheckedChanged
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        Me.m_IsModify = True
    End Sub
    ''' <summary>
    ''' その他チェックボックスが変更されたイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBoxModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIDDisp.CheckedChanged, chkWakeuop.CheckedChanged, chkAlarmLatching.CheckedChanged, chkLunchBreak.CheckedChanged, chkKeyTone.CheckedChanged, chkAlarmFunction.CheckedChanged, chkDispSuppress.CheckedChanged, chkDemanZero.CheckedChanged, chkDModeSetting.CheckedChanged, chkUserPassword.CheckedChanged, chkCalInitialGo.CheckedChanged, chkBumpInitialGo.CheckedChanged, chkAutoZero.CheckedChanged, chkCalAfterBump.CheckedChanged, chkCalLimitDisp.CheckedChanged, chkNotice.CheckedChanged, chkIrDAAnytime.CheckedChanged, chkMaintePassword.CheckedChanged, chkVibration.CheckedChanged, chkStealth.CheckedChanged, chkDispCalMax.CheckedChanged, chkBumpRemainder.CheckedChanged, chkLogOverwirte.CheckedChanged, chkCalgroup.CheckedChanged, chkEN.CheckedChanged, chkPasswordProtection.CheckedChanged, chkPriority.CheckedChanged, chkDispFollower.CheckedChanged
        ' Same guards as rdoClick: checkbox changes made during load or while m_DoNotExec is set
        ' leave m_IsModify untouched.
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        Me.m_IsModify = True
    End Sub

    ''' <summary>
    ''' サンプリング間隔が変更されたイベント（分を選択した場合は、ステップ変更）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudSamInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSamInterval.ValueChanged
        Dim intValue As Integer
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        ' sender is late-bound, so Value is read and written on whichever NumericUpDown raised the
        ' event.
        intValue = CInt(sender.Value)
        ' Values a spin step can land on outside the allowed set 10, 20, 30, 60, 180, 300, 600 are
        ' moved to a neighbour: going up from 30 to 40 jumps to 60 and going down from 60 to 50
        ' falls back to 30; likewise 70 becomes 180, 170 becomes 60, 190 becomes 300, 290 becomes
        ' 180, 310 becomes 600, 590 becomes 300 and 15 becomes 10.
        Select Case intValue
            Case 10
            '-- 15to10
            Case 15
                sender.Value = 10
            Case 20
                '-- 20to30
            Case 50
                sender.Value = 30
            Case 40, 170
                sender.Value = 60
            Case 70, 290
                sender.Value = 180
            Case 190, 590
                sender.Value = 300
            Case 310
                sender.Value = 600
        End Select

        ' NumericUDModify_ValueChanged also handles this control and sets the same flag.
        Me.m_IsModify = True
    End Sub
    ''' <summary>
    ''' バンプテスト間隔
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudBumpInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpInterval.Validating
        Dim strMessage As String

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(Me.nudBumpInterval.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On rejected text the control is reset to its Minimum, and e.Cancel keeps focus in
            ' the field until valid input is given.
            Me.nudBumpInterval.Text = Me.nudBumpInterval.Minimum
            e.Cancel = True
            Exit Sub
        End If

        ' Numbers that pass the check but fall outside Minimum..Maximum are clamped to the nearer
        ' bound rather than rejected.
        If CInt(Me.nudBumpInterval.Text) < Me.nudBumpInterval.Minimum Then
            Me.nudBumpInterval.Text = Me.nudBumpInterval.Minimum
        ElseIf CInt(Me.nudBumpInterval.Text) > Me.nudBumpInterval.Maximum Then
            Me.nudBumpInterval.Text = Me.nudBumpInterval.Maximum
        End If
    End Sub
    ''' <summary>
    ''' バンプテスト時間
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudBumpTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpTime.Validating
        Dim strMessage As String

        Dim wkTime As Integer

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(Me.nudBumpTime.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.nudBumpTime.Text = Me.nudBumpTime.Minimum
            e.Cancel = True
            Exit Sub
        End If

        ' Any accepted number is snapped to 30, 45, 60 or 90 at the midpoints: up to 37 gives 30,
        ' 38 to 52 gives 45, 53 to 75 gives 60, and anything larger gives 90, so 50 becomes 45 and
        ' 200 becomes 90.
        wkTime = CInt(Me.nudBumpTime.Text)
        If wkTime <= 37 Then
            wkTime = 30
        ElseIf wkTime <= 52 Then
            wkTime = 45
        ElseIf wkTime <= 75 Then
            wkTime = 60
        Else
            wkTime = 90
        End If
        Me.nudBumpTime.Text = CStr(wkTime)
    End Sub

    ''' <summary>
    ''' バンプテスト合格判定基準
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudBumpThreshold_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBumpThreshold.Validating
        Dim strMessage As String

        Dim wkThreshold As Integer

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(Me.nudBumpThreshold.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.nudBumpThreshold.Text = Me.nudBumpThreshold.Minimum
            e.Cancel = True
            Exit Sub
        End If

        ' Snaps to a multiple of ten from 10 to 50 with halves rounding up: 14 becomes 10, 15
        ' becomes 20, 27 becomes 30, and anything 45 or above becomes 50.
        wkThreshold = CInt(Me.nudBumpThreshold.Text)
        If wkThreshold < 15 Then
            wkThreshold = 10
        ElseIf wkThreshold < 25 Then
            wkThreshold = 20
        ElseIf wkThreshold < 35 Then
            wkThreshold = 30
        ElseIf wkThreshold < 45 Then
            wkThreshold = 40
        Else
            wkThreshold = 50
        End If
        Me.nudBumpThreshold.Text = CStr(wkThreshold)
    End Sub

    Private Sub nudCalAfterBump_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalAfterBump.Validating
        Dim strMessage As String

        Dim wkTime As Integer

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(Me.nudCalAfterBump.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.nudCalAfterBump.Text = Me.nudCalAfterBump.Minimum
            e.Cancel = True
            Exit Sub
        End If

        ' Only two values remain possible: entries below 105 become 90, and 105 or more become
        ' 120.
        wkTime = CInt(Me.nudCalAfterBump.Text)
        If wkTime < 105 Then
            wkTime = 90
        Else
            wkTime = 120
        End If
        Me.nudCalAfterBump.Text = CStr(wkTime)
    End Sub

    ''' <summary>
    ''' Shared change handler for the numeric fields; it marks the settings modified and, for the
    ''' beep time, keeps the value at 0.5 or a whole number.
    ''' </summary>
    Private Sub NumericUDModify_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudCalInterval.ValueChanged, nudBumpInterval.ValueChanged, nudBumpTime.ValueChanged, nudBumpThreshold.ValueChanged, nudCalAfterBump.ValueChanged, nudBeepTime.ValueChanged, nudOneTouch.ValueChanged, nudBacklight.ValueChanged, nudNoticeInterval.ValueChanged, nudSamInterval.ValueChanged
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        Me.m_IsModify = True

        If sender Is Me.nudBeepTime Then
            ' 0.5 is left as it is; any other value is pushed to an integer in the direction of
            ' the change, judged against the last stored m_nudBeepTime, e.g. spinning up from 0.5
            ' to 0.6 gives CInt(0.7) = 1.
            If Me.nudBeepTime.Value <> 0.5 Then
                If Me.nudBeepTime.Value > Me.m_nudBeepTime Then
                    Me.nudBeepTime.Value = CInt(Me.nudBeepTime.Value + 0.1)
                Else
                    Me.nudBeepTime.Value = CInt(Me.nudBeepTime.Value - 0.1)
                End If
                ' Rounding downward can reach 0, which is replaced by 0.5 so the smallest value
                ' stays 0.5.
                If Me.nudBeepTime.Value = 0 Then Me.nudBeepTime.Value = CDec(0.5)
                ' Stored as the previous value for the direction test on the next change.
                Me.m_nudBeepTime = CSng(Me.nudBeepTime.Value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the leading-space count as soon as one of the three ID fields gets focus.
    ''' </summary>
    Private Sub txtSerialNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNo.GotFocus _
                                                                                                    , txtUserID.GotFocus _
                                                                                                    , txtStationID.GotFocus
        Call Me.lblSpaceCountUpdate(sender, e)
    End Sub
    ''' <summary>
    ''' Serial-number keys must pass CheckE2Chr with both flags false; once the text holds 20
    ''' characters, every further key except Backspace is swallowed with a beep.
    ''' </summary>
    Private Sub txtSerialNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerialNo.KeyPress
        If (g_ClsOther.CheckE2Chr(Asc(e.KeyChar), False, False)) Then
            If Len(sender.text) > 19 And Asc(e.KeyChar) <> Keys.Back Then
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
    ''' User and station IDs use CheckE2Chr with both flags true and a 16-character limit, with the
    ''' same Backspace exception.
    ''' </summary>
    Private Sub txtStationUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserID.KeyPress, txtStationID.KeyPress
        If (g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True)) Then
            If Len(sender.text) > 15 And Asc(e.KeyChar) <> Keys.Back Then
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
    ''' Clears the space-count hint when an ID field loses focus, so the hint only describes the
    ''' field being edited.
    ''' </summary>
    Private Sub txtSerialNo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNo.LostFocus, txtUserID.LostFocus, txtStationID.LostFocus
        Call Me.lblSpaceCountClear(sender, e)
    End Sub

    ''' <summary>
    ''' Edits in the ID fields refresh the space-count hint and mark the settings modified, but only
    ''' after load and outside programmatic updates.
    ''' </summary>
    Private Sub TextBoxModify3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNo.TextChanged, txtUserID.TextChanged, txtStationID.TextChanged
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        Call Me.lblSpaceCountUpdate(sender, e)

        Me.m_IsModify = True
    End Sub

    ''' <summary>
    ''' Comment edits are tracked apart from m_IsModify and without the load guards, so filling
    ''' these boxes during load also sets m_IsModifyComment.
    ''' </summary>
    Private Sub TextBoxModify2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOperator.TextChanged, txtMemo.TextChanged
        '-- コメント系統は染み込みは行わない
        Me.m_IsModifyComment = True
    End Sub

    ''' <summary>
    ''' 校正間隔
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudCalInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalInterval.Validating, nudNoticeInterval.Validating
        Dim strMessage As String

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(sender.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Shared by the calibration and notice intervals, so sender is used late-bound and
            ' each control's own Minimum and Maximum apply.
            sender.Text = sender.Minimum
            e.Cancel = True
            Exit Sub
        End If

        ' Numbers that pass the check but lie outside the range are clamped to the nearer bound
        ' rather than rejected.
        If CInt(sender.Text) < sender.Minimum Then
            sender.Text = sender.Minimum
        ElseIf CInt(sender.Text) > sender.Maximum Then
            sender.Text = sender.Maximum
        End If
    End Sub

    ''' <summary>
    ''' Snaps typed values onto the same set 10, 20, 30, 60, 180, 300, 600 that
    ''' nudSamInterval_ValueChanged keeps for spin steps.
    ''' </summary>
    Private Sub nudSamInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudSamInterval.Validating
        Dim strMessage As String

        Dim intInterval As Integer

        '-- 正常に入力されているかどうかチェック
        If g_ClsOther.IsAlphaNumeric(Me.nudSamInterval.Text, 4) = False Then
            strMessage = g_ClsAppMessage.GetMessage("Message073")
            Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Rejected text resets to 10, the smallest allowed interval, rather than to the
            ' control's Minimum.
            Me.nudSamInterval.Text = CStr(10)
            e.Cancel = True
            Exit Sub
        End If

        ' Each value goes to the allowed value whose band holds it: 15 or less gives 10, up to 25
        ' gives 20, up to 45 gives 30, up to 120 gives 60, up to 240 gives 180, up to 450 gives
        ' 300, and above that 600; so 100 becomes 60 and 250 becomes 300.
        intInterval = CInt(Me.nudSamInterval.Text)
        If intInterval <= 15 Then
            intInterval = 10
        ElseIf intInterval <= 25 Then
            intInterval = 20
        ElseIf intInterval <= 45 Then
            intInterval = 30
        ElseIf intInterval <= 120 Then
            intInterval = 60
        ElseIf intInterval <= 240 Then
            intInterval = 180
        ElseIf intInterval <= 450 Then
            intInterval = 300
        Else
            intInterval = 600
        End If
        Me.nudSamInterval.Text = CStr(intInterval)

    End Sub

    ''' <summary>
    ''' Ctrl+Shift shortcuts for the device found by the header serial number and model; when no
    ''' such device is found, every key is ignored.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim dv As BaseDevice
        Dim retCode As Integer

        dv = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        If dv Is Nothing Then Exit Sub

        If e.Shift And e.Control And e.KeyCode = Keys.T Then
            '時刻の確認
            retCode = dv.DateTimeRead()
            ' Ctrl+Shift+T reads the device clock and writes the value read to the main form's log
            ' list.
            g_MainForm.WriteLogList(BaseCommunication.LOGMark.STR, dv.DateTime.Read)
        ElseIf e.Shift And e.Control And e.KeyCode = Keys.N Then
            'センサーの状態
            retCode = dv.NowDensityValueRead()
            ' Sensor values are zero-based, so i running from 1 to MAXSENSER logs entries 0 to
            ' MAXSENSER - 1.
            For i As Integer = 1 To BaseCommunication.MAXSENSER
                g_MainForm.WriteLogList(BaseCommunication.LOGMark.STR, dv.NowDensityValue.Read.SensorValue(i - 1))
            Next
        ElseIf e.Shift And e.Control And e.KeyCode = Keys.P Then
            'バルブポンプを起動
            retCode = dv.Cradle.BalvePompCradleWrite(1)
            ' Ctrl+Shift+P writes 1 and Ctrl+Shift+O writes 0 to the cradle valve pump; a nonzero
            ' return logs Message061.
            If retCode <> 0 Then
                g_MainForm.WriteLogList(BaseCommunication.LOGMark.STR, g_ClsAppMessage.GetMessage("Message061"))
                Exit Sub
            End If

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.O Then
            'バルブポンプを停止
            retCode = dv.Cradle.BalvePompCradleWrite(0)
            If retCode <> 0 Then
                g_MainForm.WriteLogList(BaseCommunication.LOGMark.STR, g_ClsAppMessage.GetMessage("Message061"))
                Exit Sub
            End If

        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Both password fields must pass IsAlphaNumeric and be exactly four characters long; otherwise
    ''' a message is shown and e.Cancel keeps focus in the field.
    ''' </summary>
    Private Sub txtUserPasswd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserPassword.Validating, txtMaintePassword.Validating
        Dim strMessage As String

        With sender
            If g_ClsOther.IsAlphaNumeric(.Text, 4) = False Then
                strMessage = g_ClsAppMessage.GetMessage("Message073")
                Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
            ElseIf Len(sender.text) <> 4 Then
                strMessage = g_ClsAppMessage.GetMessage("Message600")
                Call MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
            End If
            ' Trimming runs after the checks, whether they passed or not, so the four-character
            ' test counts leading and trailing spaces.
            .text = Trim(sender.text)
        End With
    End Sub

    ''' <summary>
    ''' Picking a user or station ID copies the text into its text box, whose TextChanged handler
    ''' then refreshes the space-count hint.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUserID.SelectedIndexChanged, cmbStationID.SelectedIndexChanged, cmbBeep.SelectedIndexChanged, cmbDestination.SelectedIndexChanged
        If Not Me.m_DoneFormLoad Then Exit Sub
        If Me.m_DoNotExec Then Exit Sub

        If sender Is Me.cmbUserID Then
            Me.txtUserID.Text = sender.text
        ElseIf sender Is Me.cmbStationID Then
            Me.txtStationID.Text = sender.text
        End If

        If sender Is Me.cmbDestination Then
            ' Destination indexes 0 and 3 show the notice panel and grid column 11 and hide the
            ' calibration interval and remainder panels; every other destination shows the
            ' opposite set.
            If Me.cmbDestination.SelectedIndex = 0 Or Me.cmbDestination.SelectedIndex = 3 Then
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
        Me.m_IsModify = True

    End Sub

    ''' <summary>
    ''' Empties the hint label; paired with lblSpaceCountUpdate on focus changes.
    ''' </summary>
    Private Sub lblSpaceCountClear(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.lblSpaceCount.Text = ""
    End Sub
    ''' <summary>
    ''' Fills Message691 with the number of leading spaces in the sender's text.
    ''' </summary>
    Private Sub lblSpaceCountUpdate(ByVal sender As Object, ByVal e As System.EventArgs)
        'Message691:「入力可能文字数：スペースは{0}文字で入力してください」
        If sender.text <> "" Then
            ' InStr finds where the trimmed text begins, so one less is the leading-space count:
            ' for "  AB " Trim gives "AB" at position 3, and 2 is shown.
            If Trim(sender.text) <> "" Then
                Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), InStr(sender.text, Trim(sender.text)) - 1, "", "")
            Else
                ' Text made only of spaces counts every character as leading, e.g. three spaces
                ' show 3.
                Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), Len(sender.text), "", "")
            End If
        Else
            Me.lblSpaceCount.Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message691"), "0", "", "")
        End If
    End Sub
End Class
