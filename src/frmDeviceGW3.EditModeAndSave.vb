' Handles the GW3 device form's edit mode, its save flow and opening the log window. ToEditMode
' unlocks controls according to the global permission settings. btnOK_Click either saves only a
' changed comment, or validates the sensor grid, asks for confirmation, stops polling, logs the
' comment, shows a waiting form and starts tmrSave. tmrSave_Tick then writes to the device,
' reports the result, restarts polling on m_SaveDevice and closes the form. The flags m_IsModify
' and m_IsModifyComment, together with m_SaveDevice and m_fmWaiting, carry state from the click to
' the tick, so the tick depends on btnOK_Click having run first.
Imports System.Data.OleDb
Imports DockingE2.General.SerialHandler
Imports DockingE2.General
Imports DockingE2.Devices
Imports System.ComponentModel
Imports JRO

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

#Region "宣言部"

#End Region

    ''' <summary>
    ''' Looks up the device again by the header serial and model and stores it in m_dev. This method
    ''' only enables or shows controls and never disables any, so calling it widens what can be
    ''' edited. The parameter panels and the memo depend on CanDeviceParameterSetting, the grid on
    ''' CanDeviceSensorSetting, and pnlROM on VisibleManagementCode.
    ''' </summary>
    Public Sub ToEditMode()
        m_dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

        btnStationImport.Enabled = True
        btnUserImport.Enabled = True

        btnReadStation.Enabled = True
        btnReadUser.Enabled = True

        Me.btnResetAlarm.Enabled = True
        If g_Setting.CanDeviceParameterSetting = True Then
            pnlParameterSetting1.Enabled = True
            pnlParameterSetting2.Enabled = True
            pnlUserMode.Enabled = True
            pnlUserMode2.Enabled = True
            pnlMaintenanceMode.Enabled = True
            pnlFactoryMode.Enabled = True
            pnlDispMode.Enabled = True
            pnlGasSelectMode.Enabled = True
            txtMemo.ReadOnly = False
        End If

        If g_Setting.CanDeviceSensorSetting = True Then
            dgvSensor.ReadOnly = False
        End If

        If g_Setting.VisibleManagementCode = True Then
            pnlROM.Visible = True
        End If

        btnOK.Enabled = True

        ' The row index i also serves as the gas index passed to GetTableNo, so each of the
        ' m_sensorCnt rows is filled using the table number that its gas selection gives.
        For i As Integer = 0 To m_sensorCnt - 1
            '各行に交換回数（追加）、ロットNo,台帳No(管理Noに変更になったがクラス上の名前として残しているのみになった
            '連続稼働時間等のデータを格納する
            setLIdata(i, GetTableNo(i))
        Next
    End Sub

    ''' <summary>
    ''' Reuses an existing frmLog among the main form's owned forms, if one is found, instead of
    ''' opening a second log window.
    ''' </summary>
    Private Sub btnViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogs.Click
        Try
            Dim mesg As String
            Dim fmLog As frmLog
            Dim blnFound As Boolean = False
            Dim i As Integer

            Dim fms() As Form
            fms = g_MainForm.OwnedForms

            ' If there are no owned forms, GetUpperBound(0) is -1, the loop body never runs and
            ' blnFound stays False. After Exit For, i holds the index of the log window that was
            ' found.
            For i = 0 To fms.GetUpperBound(0)
                If TypeOf fms(i) Is frmLog Then
                    blnFound = True
                    Exit For
                End If
            Next

            If blnFound = False Then
                ' A new window is shown first and then told to select this device with False. A
                ' reused window gets True instead.
                fmLog = New frmLog(frmLog.enumWhereFrom.DEVICE, txtHeaderSerialNo.Text, txtHeaderModel.Text)
                g_MainForm.AddOwnedForm(fmLog)
                fmLog.Show()
                fmLog.SelectDevice(Me.txtHeaderSerialNo.Text, False)
            Else
                ' The reused window is given the new origin, serial and model, and is then rebuilt
                ' by initialView. It is restored if it was minimized, and otherwise brought to the
                ' front.
                fmLog = CType(fms(i), frmLog)

                fmLog.whereFrom = frmLog.enumWhereFrom.DEVICE
                fmLog.SelectDevice(Me.txtHeaderSerialNo.Text, True)
                fmLog.SerialNo = Me.txtHeaderSerialNo.Text
                fmLog.Model = Me.txtHeaderModel.Text
                fmLog.initialView()
                fmLog.Visible = True
                If fmLog.WindowState = FormWindowState.Minimized Then
                    fmLog.WindowState = FormWindowState.Normal
                Else
                    fmLog.Activate()
                End If
            End If
        Catch oExcept As Exception
            ' Any failure is written to the app log with its stack trace, and the generic
            ' Message000 is shown. The form stays open.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, oExcept.Message & vbCrLf & oExcept.StackTrace)
            Dim mesg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' This lookup happens before the comment-only branch, but its result is checked only on
        ' the full-save path. A comment-only save therefore works even when the device is absent.
        Dim oCradle As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        Try


            '2011.03.25 コメントのみの登録機能追加 Start-----------
            If m_IsModifyComment = True Then
                ' If the memo has been edited back to its original text, it no longer counts as a
                ' change.
                If txtMemo.Text = m_OrgMemo Then
                    m_IsModifyComment = False
                End If
            End If
            If m_IsModify = False And m_IsModifyComment = False Then
                Me.Close()
                Return
            End If
            ' Comment-only save. Cancel keeps the form open, No discards the changes and closes,
            ' and Yes writes through InsertCommentLog. A nonzero return shows Message567 and
            ' leaves the form open with its flags still set.
            If m_IsModify = False And m_IsModifyComment = True Then


                Dim rtn As Integer
                Dim mesg1 As String = g_ClsAppMessage.GetMessage("Message005")
                Dim result1 As DialogResult = MessageBox.Show(mesg1, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result1 = DialogResult.Cancel Then Return
                If result1 = DialogResult.No Then
                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()
                    Return
                End If

                rtn = InsertCommentLog()
                If rtn <> 0 Then
                    Dim mesg2 As String = g_ClsAppMessage.GetMessage("Message567")
                    MessageBox.Show(mesg2, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()
                End If

                Return
            End If
            '2011.03.25 コメントのみの登録機能追加 End-------------

            Dim mesg As String

            ' A missing device is handled by CloseByDeviceEject before any field checks run.
            If oCradle Is Nothing Then
                CloseByDeviceEject()
                Return
            End If

            ' The required fields are checked in a fixed order, and only the first empty one is
            ' reported.
            If txtSerialNo.Text = "" Then
                mesg = g_ClsAppMessage.GetMessage("Message026")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            If txtStationID.Text = "" Then
                mesg = g_ClsAppMessage.GetMessage("Message027")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            If txtUserID.Text = "" Then
                mesg = g_ClsAppMessage.GetMessage("Message028")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            'センサー1～7の内１つは登録されていてほしい 2008.05.08
            Dim cnt As Integer = 0
            ' Counts the rows whose name is not the "---(---)" placeholder. For example, if all
            ' seven rows show the placeholder, cnt stays 0 and saving is refused with Message098.
            For i As Integer = 0 To dgvSensor.Rows.Count - 1
                If dgvSensor.Item("SensorFullName", i).Value <> "---(---)" Then
                    cnt = cnt + 1
                End If
            Next
            If cnt = 0 Then
                mesg = g_ClsAppMessage.GetMessage("Message098")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' AlarmCheck returns an offending row index, or -1 when there is none. An
            ' oxygen-sensor row gets Message655 and any other row gets Message654, with the sensor
            ' name filled into the message in both cases.
            Dim iAlarmCheck As Integer = AlarmCheck()
            If iAlarmCheck <> -1 AndAlso dgvSensor.Item("SENSOR_TYPE", iAlarmCheck).Value = SensorTypeEnum.enumSensorOXY Then
                mesg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message655"), dgvSensor.Item("SensorFullName", iAlarmCheck).Value, "", "")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            ElseIf iAlarmCheck <> -1 Then
                mesg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message654"), dgvSensor.Item("SensorFullName", iAlarmCheck).Value, "", "")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            If ValidateCheck() = False Then
                mesg = g_ClsAppMessage.GetMessage("Message685")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' The confirmation text depends on chkSaveDefault, and the caption of
            ' chkAsAlarmDefault is appended when that box is ticked.
            If chkSaveDefault.Checked = True Then
                mesg = g_ClsAppMessage.GetMessage("Message653")
            Else
                mesg = g_ClsAppMessage.GetMessage("Message005")
            End If

            If chkAsAlarmDefault.Checked = True Then
                mesg &= " (" & chkAsAlarmDefault.Text & ")"
            End If

            Dim result As DialogResult = MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = DialogResult.Cancel Then Return
            If result = DialogResult.No Then
                m_IsModify = False
                m_IsModifyComment = False
                Me.Close()
                Return
            End If

            Cursor.Current = Cursors.WaitCursor

            '測定中かもしれないので、パネルの表示は行わずに
            'ポーリングがきれいに終了するまで待つ（強制end)
            oCradle.Cradle.EnablePolling = False
            ' m_SaveDevice keeps the device that had polling turned off, so that the tick can turn
            ' polling back on. If the comment log fails, polling is re-enabled here and no device
            ' write takes place.
            m_SaveDevice = oCradle
            If InsertCommentLog() <> 0 Then
                mesg = g_ClsAppMessage.GetMessage("Message567")
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                oCradle.Cradle.EnablePolling = True
                Return
            End If

            ' The device write is deferred to tmrSave's Tick, which runs only after this handler
            ' has returned, while the waiting form stays on screen.
            m_fmWaiting = New frmWaiting()
            AddOwnedForm(m_fmWaiting)
            m_fmWaiting.Show()

            tmrSave.Enabled = True
        Catch oExcept As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, oExcept.Message & vbCrLf & oExcept.StackTrace)
            Dim mesg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '//***************************************************************************
    '機能  : GW3設定値のチェック関数メソッド
    'Wpara : なし
    'Rpara : True:チェックOK False:チェックNG
    '備考  :
    '//***************************************************************************
    Private Function ValidateCheck() As Boolean
        ' Checks only rows that do not show the placeholder, and within them columns 1 to 5 and 7;
        ' column 6 is skipped. Cells containing "*****" are not checked. Every cell is examined
        ' rather than stopping at the first failure, so each out-of-range cell turns red and each
        ' passing cell is reset to white.
        ValidateCheck = True

        For i As Integer = 0 To dgvSensor.Rows.Count - 1
            If dgvSensor.Item(0, i).Value <> "---(---)" Then
                For j As Integer = 1 To 5
                    If dgvSensor.Item(j, i).Value <> "*****" Then
                        ' Text that is not numeric makes CType to Single throw. The exception
                        ' reaches btnOK_Click's handler, which shows Message000.
                        If CheckMaxMin(i, CType(dgvSensor.Item(j, i).Value, Single), j) = False Then
                            dgvSensor.Rows(i).Cells(j).Style.BackColor = Color.Red
                            ValidateCheck = False
                        Else
                            dgvSensor.Rows(i).Cells(j).Style.BackColor = Color.White
                        End If
                    End If
                Next
                If dgvSensor.Item(7, i).Value <> "*****" Then
                    If CheckMaxMin(i, CType(dgvSensor.Item(7, i).Value, Single), 7) = False Then
                        dgvSensor.Rows(i).Cells(7).Style.BackColor = Color.Red
                        ValidateCheck = False
                    Else
                        dgvSensor.Rows(i).Cells(7).Style.BackColor = Color.White
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' The device captured by btnOK_Click just before saving. tmrSave_Tick uses it to restore
    ''' polling, even when a fresh lookup there returns Nothing.
    ''' </summary>
    Private m_SaveDevice As BaseDevice

    Private Sub tmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
        Try
            Dim mesg As String
            ' The timer is stopped at once so that the save runs only a single time for each
            ' click.
            tmrSave.Enabled = False
            ' A fresh lookup that may return Nothing if the device has gone. It is passed to
            ' SettingDeviceAndInsertDeviceLog in either case.
            Dim oCradle As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
            '設定開始
            mesg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message082"), Trim(txtHeaderSerialNo.Text), "", "")
            g_MainForm.WriteLogList(1, mesg)
            Dim ret As Integer = SettingDeviceAndInsertDeviceLog(oCradle)
            ' The waiting form is disposed before any result message is shown.
            m_fmWaiting.Dispose()

            '!!＊＊＊＊ 20100316 追加　datetime problem 
            '測定終了から自動OFFタイマーをスタートする
            If oCradle IsNot Nothing Then
                ' The auto power-off deadline is set to now plus WaitingTimeForAutoPowerOff
                ' seconds. For example, a setting of 60 gives one minute after the save.
                oCradle.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
            End If

            ' A return of 0 means success. The serial, model and parameter write errors each map
            ' to their own message.
            If ret <> 0 Then
                Select Case ret
                    Case ENM_WRITE.WRITE_DEVICE_SERIALNO_ERROR
                        mesg = g_ClsAppMessage.GetMessage("Message061")
                    Case ENM_WRITE.WRITE_DEVICE_MODEL_ERROR
                        mesg = g_ClsAppMessage.GetMessage("Message059")
                    Case ENM_WRITE.WRITE_DEVICE_PARAM_ERROR
                        mesg = g_ClsAppMessage.GetMessage("Message025")
                End Select
                MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' On success, Message072 is logged with both the header serial and the body serial
                ' when the device is gone, and Message083 is logged otherwise.
                If oCradle Is Nothing Then
                    mesg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message072"), Trim(txtHeaderSerialNo.Text), Trim(txtSerialNo.Text), "")
                    g_MainForm.WriteLogList(1, mesg)
                Else
                    mesg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message083"), Trim(txtHeaderSerialNo.Text), "", "")
                    g_MainForm.WriteLogList(1, mesg)
                End If
            End If
            ' The device list is refreshed and both change flags are cleared whatever ret was,
            ' before polling resumes and the form closes.
            g_MainForm.RefreshDeviceList()
            m_IsModify = False
            m_IsModifyComment = False

            m_SaveDevice.Cradle.EnablePolling = True

            Me.Close()
        Catch oExcept As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, oExcept.Message & vbCrLf & oExcept.StackTrace)
            Dim mesg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(mesg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns CheckGasSelect's result for the given gas index unchanged.
    ''' </summary>
    Private Function GetTableNo(ByVal GasIndex As Integer) As Integer
        Dim iTableNo As Integer = 0

        iTableNo = CheckGasSelect(GasIndex)

        GetTableNo = iTableNo
    End Function

End Class
