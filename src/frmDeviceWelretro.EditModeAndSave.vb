' Fills the station and user grids and combo boxes from tab-separated text, turns the device form
' into edit mode according to the application settings, opens or reuses a log viewer, and
' validates and saves the edited device. Saving runs in two stages. btnOK_Click validates the
' input, asks for confirmation, turns cradle polling off, stores the device in m_SaveDevice,
' writes the comment log, shows a waiting form and starts tmrSave. tmrSave_Tick then writes the
' device, reports the result, turns polling back on through m_SaveDevice and closes the form, so
' m_SaveDevice must be set before the timer fires.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports DockingE2.General
Imports DockingE2.DB
Imports Microsoft.Win32

Partial Public Class frmDeviceWelretro
	Inherits System.Windows.Forms.Form
	''デバイスクラス

	''センサー数（ガスの数）

    ''デバイスID


	''待機中フォーム

	Private m_SaveDevice As BaseDevice


	''' <summary>
	''' Stationデータの設定
	'''     StationID が登録されていないデバイスの場合 StationTsv は ""
	''' </summary>
	''' <param name="StationTsv"></param>
	''' <remarks>Stationデータの設定</remarks>
	Private Sub initStationUser(ByVal StationTsv As String, ByVal UserTsv As String)
		' Both grids are built the same way: two unsortable columns, a read-only "No" column
		' shaded like the row headers, and the name column. An empty TSV clears the read flag and
		' hides the matching combo box; otherwise setStation or setUser fills the grid and the
		' combo box.
		dgvStation.AllowUserToResizeRows = False
		dgvStation.AllowUserToResizeColumns = False
		dgvStation.ReadOnly = True

		dgvStation.ColumnCount = 2
		Dim i As Integer
		For i = 0 To dgvStation.ColumnCount - 1
			dgvStation.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
		Next i

		dgvStation.Columns(0).Name = "No"
		dgvStation.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvStation.Columns(0).ReadOnly = True
		dgvStation.Columns(0).DefaultCellStyle.BackColor = dgvStation.RowHeadersDefaultCellStyle.BackColor

		dgvStation.Columns(1).Name = "Station"
		dgvStation.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
		dgvStation.Columns(1).ReadOnly = False

		dgvStation.Rows.Clear()
		cmbStationID.Items.Clear()

		If StationTsv = "" Then
			m_StationIDRead = False
			cmbStationID.Visible = False
		Else
			m_StationIDRead = True

			setStation(StationTsv)
		End If

		'
		dgvUser.AllowUserToResizeRows = False
		dgvUser.AllowUserToResizeColumns = False
		dgvUser.ReadOnly = True

		dgvUser.ColumnCount = 2
		For i = 0 To dgvUser.ColumnCount - 1
			dgvUser.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
		Next i

		dgvUser.Columns(0).Name = "No"
		dgvUser.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		dgvUser.Columns(0).ReadOnly = True
		dgvUser.Columns(0).DefaultCellStyle.BackColor = dgvUser.RowHeadersDefaultCellStyle.BackColor

		dgvUser.Columns(1).Name = "User"
		dgvUser.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
		dgvUser.Columns(1).ReadOnly = False

		cmbUserID.Items.Clear()

		dgvUser.Rows.Clear()

		If UserTsv = "" Then
			m_UserIDRead = False
			cmbUserID.Visible = False
		Else
			m_UserIDRead = True

			setUser(UserTsv)
		End If
	End Sub

	''' <summary>
	''' Stationをdgvに設定する
	''' </summary>
	''' <param name="StationTsv"></param>
	''' <remarks></remarks>
	Private Sub setStation(ByVal StationTsv As String)
		Dim TsvArray() As String
		Dim RowInf(1) As String
		Dim delim As String = vbTab
		Dim n As Integer
		dgvStation.Rows.Clear()
		n = 0

		Do While (1)
			' InStr is 1-based and returns 0 when no CRLF is left, so only lines ending in CRLF
			' are read; trailing text without a CRLF is ignored.
			Dim rIdx As Integer = InStr(StationTsv, vbCrLf)
			If rIdx = 0 Then Exit Do
			Dim ln As String = Mid(StationTsv, 1, rIdx - 1)
			' Only field 1 (the text after the first tab) is shown, so every line needs at least
			' one tab.
			TsvArray = ln.Split(CChar(delim))

			RowInf(0) = CStr(n + 1)
			RowInf(1) = TsvArray(1)

			dgvStation.Rows.Add(RowInf)
			cmbStationID.Items.Add(TsvArray(1))

			n += 1

			' Only the CR is dropped, so the next line starts with its LF. Example:
			' "1\tA\r\n2\tB\r\n" gives rIdx=5 and line "1\tA", leaving "\n2\tB\r\n". The stray LF
			' ends up in field 0, which is never read, so the next row is still "B".
			StationTsv = Mid(StationTsv, rIdx + 1)
		Loop
		' This runs whenever the TSV is non-empty, even if no CRLF-terminated line was found, so
		' the combo can appear empty.
		cmbStationID.Visible = True
		btnStationExport.Enabled = True
	End Sub


	''' <summary>
	''' Userをdgvに設定する
	''' </summary>
	''' <param name="UserTsv"></param>
	''' <remarks></remarks>
	Private Sub setUser(ByVal UserTsv As String)
		Dim TsvArray() As String
		Dim RowInf(1) As String
		Dim delim As String = vbTab
		Dim n As Integer
		dgvUser.Rows.Clear()
		n = 0

		Do While (1)
			' Same line-by-line parsing as setStation: split on CRLF, show tab field 1, and number
			' rows from 1.
			Dim rIdx As Integer = InStr(UserTsv, vbCrLf)
			If rIdx = 0 Then Exit Do
			Dim ln As String = Mid(UserTsv, 1, rIdx - 1)
			TsvArray = ln.Split(CChar(delim))

			RowInf(0) = CStr(n + 1)
			RowInf(1) = TsvArray(1)

			dgvUser.Rows.Add(RowInf)
			cmbUserID.Items.Add(TsvArray(1))

			n += 1

			UserTsv = Mid(UserTsv, rIdx + 1)
		Loop
		cmbUserID.Visible = True
		btnUserExport.Enabled = True
	End Sub


	''' <summary>
	''' デバイスをセットし、再描画する
	''' </summary>
	''' <param name="id">キャビネットのエントリーのデバイスID</param>
	''' <remarks></remarks>
	Public Sub ReloadDevice(ByVal id As Integer)
        ' m_ID is assigned before RefreshDevice is called.
        m_ID = id
		
		'キャビネットのエントリーに関連したデバイスをセットし、
		'デバイス数等の再計算をする
        RefreshDevice()
	End Sub

	''' <summary>
	''' デバイスを編集モードへ切り替え、変更フラグを初期化
	''' </summary>
	''' <remarks></remarks>
	Public Sub ToEditMode()
		''モード切り替え(キャビネットエントリの状態を取り出しているので
		''編集モードに存在する場合は同時に状態が切り替わる
		m_dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
		''初期処理
		btnStationImport.Enabled = True
		' Together with the station import button above, these buttons are enabled every time,
		' whatever the permission settings below.
		btnUserImport.Enabled = True
		btnReadStation.Enabled = True
		btnReadUser.Enabled = True
		btnResetAlarm.Enabled = True
		''パラメータ設定可,入力可
		If g_Setting.CanDeviceParameterSetting Then
			' These panels and the memo are enabled only when parameter setting is allowed;
			' otherwise they keep their current state.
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

		''固有情報設定可,クリック可
		If g_Setting.CanDeviceSensorSetting Then
			' The sensor grid becomes editable only when sensor setting is allowed.
			dgvSensor.ReadOnly = False
		End If

		''管理コードの表示設定
		If g_Setting.VisibleManagementCode Then
			pnlROM.Visible = True
		End If
		btnOK.Enabled = True


		''センサー情報の取得
		Dim i As Integer
		' Reloads each sensor row 0..m_sensorCnt-1, using the table number that GetTableNo takes
		' from CheckGasSelect.
		For i = 0 To m_sensorCnt - 1
			setLIdata(i, GetTableNo(i))
		Next
	End Sub


	''' <summary>
	''' ログボタンクリック処理
	''' </summary>
	''' <remarks></remarks>
	Private Sub btnViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogs.Click
		Dim msg As String
		Dim fmLog As frmLog
		Try
			Dim ChildForm() As System.Windows.Forms.Form
			Dim loopTo As Integer
			Dim i As Integer
			Dim blnFindLogView As Boolean

			blnFindLogView = False
			' Looks for an existing frmLog among the main form's owned forms. Exit For leaves i at
			' that form's index, which the else branch reuses. With no owned forms the upper bound
			' is -1 and the loop is skipped.
			ChildForm = g_MainForm.OwnedForms
			loopTo = ChildForm.GetUpperBound(0)
			For i = 0 To loopTo
				If TypeOf ChildForm(i) Is frmLog Then
					blnFindLogView = True
					Exit For
				End If
			Next
			If Not blnFindLogView Then
				'一度も開かれていない場合
				fmLog = New frmLog(frmLog.enumWhereFrom.DEVICE, txtHeaderSerialNo.Text, txtHeaderModel.Text)
				' Registering the new viewer as an owned form of the main form lets the next click
				' find and reuse it.
				g_MainForm.AddOwnedForm(fmLog)
				fmLog.Show()
				fmLog.SelectDevice(txtHeaderSerialNo.Text, False)
			Else
				'一度開いている場合
				fmLog = ChildForm(i)
				' The reused viewer is pointed at this device, re-initialised and shown. A
				' minimized viewer is restored; otherwise it is activated.
				fmLog.whereFrom = frmLog.enumWhereFrom.DEVICE
				fmLog.SelectDevice(txtHeaderSerialNo.Text, True)
				fmLog.SerialNo = txtHeaderSerialNo.Text
				fmLog.Model = txtHeaderModel.Text
				fmLog.initialView()
				fmLog.Visible = True
				If fmLog.WindowState = FormWindowState.Minimized Then
					fmLog.WindowState = FormWindowState.Normal
				Else
					fmLog.Activate()
				End If
			End If
		Catch ex As Exception
			''''''''''''''''''''''''''''''
			' エラー発生
			''''''''''''''''''''''''''''''
			g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			''＜メッセージ出力＞
			'予期せぬエラーが発生しました。
			msg = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			''～＜メッセージ出力＞
			''～エラー発生
		End Try
	End Sub


	''' <summary>
	''' OKボタンクリック処理
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim msg As String
		Dim r As DialogResult
		Dim i As Integer
		Dim AlarmRow As Integer
        ' Looked up once from the header serial number and model; Nothing means the device is no
        ' longer in the cradles.
        Dim dev As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

		Try
			' If the memo was edited and then changed back to its original text, it counts as
			' unchanged.
			If m_IsModifyComment Then
				If txtMemo.Text = m_OrgMemo Then
					m_IsModifyComment = False
				End If
			End If

			' Branches in order: nothing changed closes the form; only the comment changed asks
			' whether to save just the comment log; a missing device closes through
			' CloseByDeviceEject; otherwise the full validation and device write follow. The
			' device check comes after the comment-only branch, so a comment can be saved without
			' a connected device.
			If Not m_IsModify And Not m_IsModifyComment Then
				Me.Close()
			ElseIf Not m_IsModify And m_IsModifyComment Then
				'＜問い合わせ＞
				'データが変更されていますが保存せずに終了してもよろしいですか?
				msg = g_ClsAppMessage.GetMessage("Message005")
                r = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
				''～＜問い合わせ＞
                If r = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                ElseIf r = Windows.Forms.DialogResult.No Then
                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()
                    Exit Sub
                Else
                    ' InsertCommentLog returns 0 on success. On any other value the form stays
                    ' open and keeps its change flags.
                    If Not InsertCommentLog() = 0 Then
                        'コメントログの書き込みに失敗しました。
                        msg = g_ClsAppMessage.GetMessage("Message567")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        m_IsModify = False
                        m_IsModifyComment = False
                        Me.Close()
                    End If
                End If
            ElseIf dev Is Nothing Then
                CloseByDeviceEject()
                Exit Sub
			Else
				''シリアル№のチェック
				If txtSerialNo.Text = "" Then
					'シリアルＮｏを入力してください。
					msg = g_ClsAppMessage.GetMessage("Message026")
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If
				''ステーションIDチェック
				If Me.txtStationID.Text = "" Then
					'ステーションIDが設定されていません。
					msg = g_ClsAppMessage.GetMessage("Message027")
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If
				''ユーザーIDチェック
				If Me.txtUserID.Text = "" Then
					'ユーザーIDが設定されていません。
					msg = g_ClsAppMessage.GetMessage("Message028")
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If

				'センサーの有効数のチェック
				Dim cnt As Integer = 0
				' Counts the sensor rows whose name is not the placeholder "---(---)"; at least
				' one real sensor is required.
				For i = 0 To dgvSensor.Rows.Count - 1
					If dgvSensor.Item("SensorFullName", i).Value <> "---(---)" Then
						cnt += 1
					End If
				Next
				If cnt = 0 Then
					'センサーの数が最低数に達していません。
					msg = g_ClsAppMessage.GetMessage("Message098")
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If

				''アラームセンサーの値がアラーム対象外なら確認メッセージを表示
				AlarmRow = AlarmCheck()
				' AlarmCheck returns -1 when no alarm sensor is out of scope, otherwise the
				' offending row. Oxygen sensors get Message655, all other types Message654.
				If AlarmRow <> -1 Then
					If Me.dgvSensor.Item("SENSOR_TYPE", AlarmRow).Value = SensorTypeEnum.enumSensorOXY Then
						msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message655"), CStr(Me.dgvSensor.Item("SensorFullName", AlarmRow).Value), "", "")
					Else
						msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message654"), CStr(Me.dgvSensor.Item("SensorFullName", AlarmRow).Value), "", "")
					End If
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If

				''数値範囲チェック
				If Not ValidateCheck() Then
					msg = g_ClsAppMessage.GetMessage("Message685")
					MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If


				''デフォルト適用時のメッセージ処理
				If Me.chkSaveDefault.Checked Then
					msg = g_ClsAppMessage.GetMessage("Message653")
				Else
					msg = g_ClsAppMessage.GetMessage("Message005")
				End If
				If chkAsAlarmDefault.Checked Then
					msg = msg & " (" & chkAsAlarmDefault.Text & ")"
				End If
				r = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

				If r = DialogResult.Cancel Then
					Exit Sub
				ElseIf r = DialogResult.No Then
					' No discards all edits and closes without writing.
					m_IsModify = False
					m_IsModifyComment = False
					Me.Close()
					Exit Sub
                Else
                    Cursor.Current = Cursors.WaitCursor
                    ' Polling is turned off before anything is written. m_SaveDevice keeps this
                    ' device so tmrSave_Tick can turn polling back on even if its own lookup finds
                    ' nothing.
                    dev.Cradle.EnablePolling = False
                    m_SaveDevice = dev

                    If Not InsertCommentLog() = 0 Then
                        'コメントログの書き込みに失敗しました。
                        msg = g_ClsAppMessage.GetMessage("Message567")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' If the comment log fails, polling is restored and the device is not
                        ' written.
                        dev.Cradle.EnablePolling = True
                        Exit Sub
                    End If

                    '待機中表示
                    m_fmWaiting = New frmWaiting
                    Me.AddOwnedForm(m_fmWaiting)
                    m_fmWaiting.Show()
                    tmrSave.Enabled = True
                End If
			End If
		Catch ex As Exception
			''''''''''''''''''''''''''''''
			' エラー発生
			''''''''''''''''''''''''''''''
			g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			''＜メッセージ出力＞
			'予期せぬエラーが発生しました。
			msg = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			''～＜メッセージ出力＞
			''～エラー発生
		End Try
	End Sub


	''' <summary>
	''' データが有効かチェックを行う
	''' (結果がFalseの場合も入力しているデータを保持するので、最終チェックとして行う形式にした
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ValidateCheck() As Boolean
		Dim i As Integer
		Dim j As Integer
		Dim ret As Boolean = True
		For i = 0 To dgvSensor.Rows.Count - 1
			' Checks only rows with a real sensor (column 0 is not "---(---)"), covering columns
			' 1–5 and column 7; column 6 is never checked. Cells showing "*****" are skipped.
			If dgvSensor.Item(0, i).Value <> "---(---)" Then
				For j = 1 To 5
					If dgvSensor.Item(j, i).Value <> "*****" Then
						' A non-numeric cell makes CSng throw, which btnOK_Click's handler reports
						' as an unexpected error.
						If Not CheckMaxMin(i, CSng(dgvSensor.Item(j, i).Value), j) Then
							'範囲外
							dgvSensor.Rows(i).Cells(j).Style.BackColor = Color.Red
							' The loop keeps going after a failure so that every bad cell is
							' coloured, and in-range cells are reset to white.
							ret = False
						Else
							'範囲外ではない
							dgvSensor.Rows(i).Cells(j).Style.BackColor = Color.White
						End If
					End If
				Next j
				If dgvSensor.Item(7, i).Value <> "*****" Then
					If Not CheckMaxMin(i, CSng(dgvSensor.Item(7, i).Value), 7) Then
						'範囲外
						dgvSensor.Rows(i).Cells(7).Style.BackColor = Color.Red
						ret = False
					Else
						'範囲外ではない
						dgvSensor.Rows(i).Cells(7).Style.BackColor = Color.White
					End If
				End If
			End If
		Next i
		Return ret
	End Function


	''' <summary>
	''' 保存中処理
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub tmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
		Dim Device As BaseDevice
		Dim Res As Integer
        Dim Msg As String

		Try
			' The timer is stopped first, so each save runs only once per start in btnOK_Click.
			tmrSave.Enabled = False

			' Looked up again because the device may have been removed while the waiting form was
			' showing; the result may be Nothing.
			Device = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)


			''＜ロギング＞
			Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message082"), Trim(txtHeaderSerialNo.Text), "", "")
			g_MainForm.WriteLogList(1, Msg)
			''～＜ロギング＞

            Res = SettingDeviceAndInsertDeviceLog(Device)

            ''待機中表示解除
            m_fmWaiting.Dispose()

			'電源OFFまでの時間更新
            If Not Device Is Nothing Then Device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)

            If Not Res = 0 Then
                ' Result codes: -1 the device disconnected during the write, -2 it is measuring,
                ' -3 reference mode.
                Select Case Res
					Case -1
                        'データの書き込み中にデバイスが接続解除されました。
                        Msg = g_ClsAppMessage.GetMessage("Message061")
					Case -2
                        '測定中のため、現在のデータを書き込む事が出来ません。
                        Msg = g_ClsAppMessage.GetMessage("Message059")
					Case -3
						'参照モードの為、書き込み処理はできません。
						Msg = g_ClsAppMessage.GetMessage("Message025")
                End Select
                MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Even on success, a device that is no longer found gets Message072, which carries
                ' both the header serial number and the edited one.
                If Device Is Nothing Then
                    Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message072"), Trim(txtHeaderSerialNo.Text), Trim(txtSerialNo.Text), "")
                    g_MainForm.WriteLogList(1, Msg)
                Else
                    Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message083"), Trim(txtHeaderSerialNo.Text), "", "")
                    g_MainForm.WriteLogList(1, Msg)
                End If
            End If

            g_MainForm.RefreshDeviceList()

			' The change flags are cleared and polling is restored whatever Res was, and then the
			' form closes.
			m_IsModify = False
			m_IsModifyComment = False
			m_SaveDevice.Cradle.EnablePolling = True

			Me.Close()

		Catch ex As Exception
			''''''''''''''''''''''''''''''
			' エラー発生
			''''''''''''''''''''''''''''''
			g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			''＜メッセージ出力＞
			'予期せぬエラーが発生しました。
			Msg = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			''～＜メッセージ出力＞
			''～エラー発生
		End Try
	End Sub

	Private Function GetTableNo(ByVal GasIndex As Integer) As Integer
		Dim result As Integer = 0

		''自動ガス番号にする場合
		result = CheckGasSelect(GasIndex)

		' result starts at 0 but is always replaced by CheckGasSelect's value for this gas index.
		GetTableNo = result
	End Function


End Class
