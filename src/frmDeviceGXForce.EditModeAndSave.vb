' Supports editing and saving a GX-Force device on this form. csv2LITable reads tab-separated
' lines into LIData, and initStationUser, setStation and setUser fill the Station and User grids
' and combo boxes. ToEditMode unlocks controls by permission and loads sensor values from the
' device. btnOK_Click validates, confirms and logs the comment, then disables cradle polling and
' stores the device in m_SaveDevice. It hands the write to tmrSave_Tick, which must run after it
' because it relies on m_SaveDevice and m_fmWaiting. m_IsModify and m_IsModifyComment are shared
' flags that decide whether OK saves, only logs the comment, or just closes.
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.General

Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

#Region "Define Varria"





#End Region

#Region "Controls"

#End Region

#Region "Define SubFunction"

    'Side by SideのExcel、CSVから数値を読み込む
    Private Sub csv2LITable(ByVal Sstr As String)
        ' i is the table row and starts at 1, while j is the sensor index and starts at 0. Each
        ' CrLf-terminated line fills LIData(j, i). Text after the last CrLf is ignored, and an
        ' empty string leaves LIData unchanged.
        Dim i As Integer = 1
        Dim TsvArray() As String
        Dim j As Integer = 0
        Dim DELIMITER As String = vbTab

        ' The device's current table supplies the descriptive fields that the text does not carry.
        Dim dev As GXForce
        dev = CType(m_dev, GXForce)

        Do
            Dim CrLf_Pos As Integer
            ' InStr is 1-based and returns 0 when no CrLf is left, which ends the loop.
            CrLf_Pos = InStr(Sstr, vbCrLf)
            If CrLf_Pos = 0 Then
                Exit Do
            End If

            Dim Str1 As String
            Str1 = Mid(Sstr, 1, CrLf_Pos - 1)

            ' Each line needs at least 21 tab-separated fields, because fields 7 to 20 are read
            ' below; a shorter line raises an exception here.
            TsvArray = Str1.Split(DELIMITER)

            ' The name, scale, digit, point and unit are copied from the device rather than the
            ' text, so only the numeric levels and limits below come from the file.
            LIData(j, i).Name3 = dev.LIData(j, i).Name3
            LIData(j, i).Name = dev.LIData(j, i).Name
            LIData(j, i).FullScale = dev.LIData(j, i).FullScale
            LIData(j, i).Digit = dev.LIData(j, i).Digit
            LIData(j, i).Point = dev.LIData(j, i).Point
            LIData(j, i).Unit = dev.LIData(j, i).Unit
            ' Fields 7 to 20 hold the alarm levels and limits, in GasTable2Csv's column order.
            LIData(j, i).Warn = CSngComma(TsvArray(7))
            LIData(j, i).Alarm = CSngComma(TsvArray(8))
            LIData(j, i).AlarmH = CSngComma(TsvArray(9))
            LIData(j, i).Stel = CSngComma(TsvArray(10))
            LIData(j, i).Twa = CSngComma(TsvArray(11))
            LIData(j, i).AutoCal = CSngComma(TsvArray(12))
            LIData(j, i).AlarmLoLimit = CSngComma(TsvArray(13))
            LIData(j, i).AlarmHiLimit = CSngComma(TsvArray(14))
            LIData(j, i).StelLoLimit = CSngComma(TsvArray(15))
            LIData(j, i).StelHiLimit = CSngComma(TsvArray(16))
            LIData(j, i).TWALoLimit = CSngComma(TsvArray(17))
            LIData(j, i).TWAHiLimit = CSngComma(TsvArray(18))
            LIData(j, i).CalLoLimit = CSngComma(TsvArray(19))
            LIData(j, i).CalHiLimit = CSngComma(TsvArray(20))
            i = i + 1

            ' Rows 1 to 29 fill one sensor before moving on. The 29th line sets i to 30, which
            ' moves on to j + 1 at row 1, so the 30th line lands in LIData(1, 1).
            If i = 30 Then
                j = j + 1
                i = 1  'i'の初期化は入れないとまずい
            End If


            ' The remainder starts just after the CR, so the LF stays at the front of the next
            ' line's field 0, which is never read here.
            Sstr = Mid(Sstr, CrLf_Pos + 1)

        Loop

    End Sub

    ''' <summary>
    ''' Both grids get the same two-column layout: a numbered "No" column and a name column. An
    ''' empty TSV string means no IDs were read, so the matching read flag is cleared and its combo
    ''' box is hidden. Otherwise the rows are filled from the text.
    ''' </summary>
    Private Sub initStationUser(ByVal StationTsv As String, ByVal UserTsv As String)
        Dim iRow As Integer
        '初期化
        '***********************************
        ' Station設定
        '***********************************
        With dgvStation
            'サイズが変更しきぬよう設定
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = False
            .ReadOnly = True
            ' The column count is set before the loop because the loop bound reads
            ' dgvStation.ColumnCount.
            .ColumnCount = 2

            'ソートは不可にする
            For iRow = 0 To dgvStation.ColumnCount - 1
                .Columns(iRow).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            .Columns(0).Name = "No"
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '文字位置を右詰に設定
            .Columns(0).ReadOnly = True
            ' The number column takes the row-header colour, so it reads as a label rather than
            ' data.
            .Columns(0).DefaultCellStyle.BackColor = .RowHeadersDefaultCellStyle.BackColor
            .Columns(1).Name = "Station"
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft '文字位置を左詰に設定
            .Columns(1).ReadOnly = False
            .Rows.Clear()
        End With
        ' The combo box is cleared before either branch, so an empty StationTsv leaves it empty as
        ' well as hidden.
        cmbStationID.Items.Clear()
        If StationTsv = "" Then
            m_StationIDRead = False
            cmbStationID.Visible = False
        Else
            m_StationIDRead = True
            setStation(StationTsv)
        End If

        '***********************************
        ' User設定
        '***********************************
        With dgvUser
            'サイズが変更しきぬよう設定
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = False
            .ReadOnly = True
            .ColumnCount = 2

            'ソートは不可にする
            For iRow = 0 To dgvUser.ColumnCount - 1
                .Columns(iRow).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            .Columns(0).Name = "No"
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '文字位置を右詰に設定
            .Columns(0).ReadOnly = True
            .Columns(0).DefaultCellStyle.BackColor = .RowHeadersDefaultCellStyle.BackColor
            .Columns(1).Name = "User"
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft '文字位置を左詰に設定
            .Columns(1).ReadOnly = False
            ' cmbUserID is cleared inside the dgvUser block, matching the station combo box being
            ' cleared above.
            cmbUserID.Items.Clear()
            .Rows.Clear()
        End With
        If UserTsv = "" Then
            m_UserIDRead = False
            cmbUserID.Visible = False
        Else
            m_UserIDRead = True
            setUser(UserTsv)
        End If
    End Sub

    ''' <summary>
    ''' Each CrLf-terminated line becomes one grid row, numbered from 1, with field 1 as the name;
    ''' the same name is added to cmbStationID. For example,
    ''' "a&lt;TAB&gt;S1&lt;CR&gt;&lt;LF&gt;a&lt;TAB&gt;S2&lt;CR&gt;&lt;LF&gt;" gives rows (1, S1)
    ''' and (2, S2). A line without a tab has no field 1 and raises an exception.
    ''' </summary>
    Private Sub setStation(ByVal StationTsv As String)
        'Stringの分割文字
        Dim DELIMITER As String = vbTab
        Dim TsvArray() As String
        Dim CrLf_Pos As Integer
        Dim Str1 As String
        Dim listparam(1) As String

        '値の表示
        dgvStation.Rows.Clear()


        Dim i As Integer = 0
        Do
            CrLf_Pos = InStr(StationTsv, vbCrLf)
            If CrLf_Pos = 0 Then
                Exit Do
            End If

            Str1 = Mid(StationTsv, 1, CrLf_Pos - 1)

            TsvArray = Str1.Split(DELIMITER)

            ' The Integer i + 1 is converted to text implicitly, so row numbers start at 1 while i
            ' counts from 0.
            listparam(0) = i + 1
            listparam(1) = TsvArray(1)

            dgvStation.Rows.Add(listparam)

            cmbStationID.Items.Add(TsvArray(1))

            i += 1

            StationTsv = Mid(StationTsv, CrLf_Pos + 1)
        Loop

        ' These run even when no complete line was found, so a non-empty string without a CrLf
        ' shows an empty combo box with export enabled.
        cmbStationID.Visible = True
        btnStationExport.Enabled = True

    End Sub

    ''' <summary>
    ''' Mirrors setStation for users: field 1 of each CrLf-terminated line becomes a numbered row in
    ''' dgvUser and an item in cmbUserID.
    ''' </summary>
    Private Sub setUser(ByVal UserTsv As String)
        'Stringの分割文字
        Dim DELIMITER As String = vbTab
        Dim TsvArray() As String
        Dim CrLf_Pos As Integer
        Dim Str1 As String
        Dim listparam(1) As String

        '値の表示
        dgvUser.Rows.Clear()


        Dim i As Integer = 0
        Do
            CrLf_Pos = InStr(UserTsv, vbCrLf)
            If CrLf_Pos = 0 Then
                Exit Do
            End If

            Str1 = Mid(UserTsv, 1, CrLf_Pos - 1)

            TsvArray = Str1.Split(DELIMITER)

            listparam(0) = i + 1
            listparam(1) = TsvArray(1)

            dgvUser.Rows.Add(listparam)

            cmbUserID.Items.Add(TsvArray(1))

            i += 1

            UserTsv = Mid(UserTsv, CrLf_Pos + 1)
        Loop

        cmbUserID.Visible = True
        btnUserExport.Enabled = True
    End Sub


#End Region

#Region "Define Event"
    'デバイス変更
    Public Sub ReloadDevice(ByVal id As Integer)
        ' The new id is stored before RefreshDevice, which reloads the form using it.
        m_ID = id

        'リフレシュデバイス
        RefreshDevice()

    End Sub

    Public Sub ToEditMode()

        ' The device is looked up again by the header serial number and model, so m_dev matches
        ' the device currently in the cradle.
        m_dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

        ' The import, read and reset-alarm buttons are enabled whatever the permissions; the
        ' panels below depend on g_Setting.
        btnStationImport.Enabled = True
        btnUserImport.Enabled = True
        btnReadStation.Enabled = True
        btnReadUser.Enabled = True

        btnResetAlarm.Enabled = True
        '編集可能に変更
        If g_Setting.CanDeviceParameterSetting Then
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

        If g_Setting.CanDeviceSensorSetting Then
            dgvSensor.ReadOnly = False
        End If

        ' Column 0 (the sensor choice) becomes editable either with the sensor-choice permission
        ' or when the gas-select password was used. Its cells also lose their locked background
        ' colour.
        If g_Setting.CanDeviceSensorChoice Or PasswordType = enumPasswordTypes.enumGasSelect Then
            For i As Integer = 0 To dgvSensor.Rows.Count - 1
                dgvSensor.Rows(i).Cells(0).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                dgvSensor.Rows(i).Cells(0).ReadOnly = False
            Next
        End If

        If g_Setting.VisibleManagementCode Then
            pnlROM.Visible = True
        End If

        btnOK.Enabled = True
        ' CType throws InvalidCastException if m_dev is not a GXForce.
        Dim dev As GXForce = CType(m_dev, GXForce)
        ' Rows 0 to 3 are filled. For each row, the table number from GetTableNo selects the
        ' LIData entry whose Point sets the decimal places used to format that row's levels. The
        ' other formatting arguments are passed identically for all six columns.
        For iRow As Integer = 0 To 3

            setLIdata(iRow, GetTableNo(iRow))
            dgvSensor("Warning", iRow).Value = g_ClsOther.GasValueAtFormat(dev(iRow).R.Warning, dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)
            dgvSensor("Alarm", iRow).Value = g_ClsOther.GasValueAtFormat(dev(iRow).R.Alarm, dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)
            dgvSensor("AlarmH", iRow).Value = g_ClsOther.GasValueAtFormat(dev(iRow).R.AlarmH, dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)
            dgvSensor("STEL", iRow).Value = g_ClsOther.GasValueAtFormat(dev(iRow).R.Stel, dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)
            dgvSensor("TWA", iRow).Value = g_ClsOther.GasValueAtFormat(dev(iRow).R.Twa, dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)
            ' AUTO_CAL comes from the device's auto-calibration density read values rather than
            ' from dev(iRow).R.
            dgvSensor("AUTO_CAL", iRow).Value = g_ClsOther.GasValueAtFormat(dev.AutoCALDensity.Read.SensorValue(iRow), dev.LIData(iRow, GetTableNo(iRow)).Point, -101.0F, -101.0F, -101, -101.0F, "", False)

        Next

        HCAlias(m_HcIndex)

    End Sub


    ''' <summary>
    ''' Only one log browser is kept among the main form's owned forms. An existing one is
    ''' redirected to this device and brought forward; otherwise a new one is created, owned by the
    ''' main form, and shown.
    ''' </summary>
    Private Sub btnViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogs.Click
        Try

            Dim LogBrowser As frmLog

            Dim LogExist As Boolean = False
            Dim LogForms() As Form = g_MainForm.OwnedForms
            Dim iForm As Integer
            For iForm = 0 To LogForms.GetUpperBound(0)
                If TypeOf LogForms(iForm) Is frmLog Then
                    LogExist = True
                    Exit For
                End If
            Next

            If Not LogExist Then
                LogBrowser = New frmLog(frmLog.enumWhereFrom.DEVICE, txtHeaderSerialNo.Text, txtHeaderModel.Text)
                g_MainForm.AddOwnedForm(LogBrowser)
                LogBrowser.Show()
                LogBrowser.SelectDevice(txtHeaderSerialNo.Text, False)
            Else
                ' Exit For leaves iForm on the matching index, which is why it can be reused here.
                LogBrowser = LogForms(iForm)
                LogBrowser.whereFrom = frmLog.enumWhereFrom.DEVICE
                LogBrowser.
                    SelectDevice(txtHeaderSerialNo.Text, True)
                LogBrowser.SerialNo = txtHeaderSerialNo.Text
                LogBrowser.Model = txtHeaderModel.Text
                LogBrowser.initialView()
                LogBrowser.Visible = True
                ' A minimized browser is restored; otherwise it is activated so it comes to the
                ' front.
                If LogBrowser.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                    LogBrowser.WindowState = System.Windows.Forms.FormWindowState.Normal
                Else
                    LogBrowser.Activate()
                End If
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The device is fetched before the Try block. It is checked for Nothing only after the
        ' comment-only path, which never uses it.
        Dim dev As BaseDevice = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
        Try
            ' If the memo was edited back to its original text, it counts as unchanged.
            If m_IsModifyComment Then
                If txtMemo.Text = m_OrgMemo Then
                    m_IsModifyComment = False
                End If
            End If
            'check modified comment
            If (Not m_IsModify) And (Not m_IsModifyComment) Then
                Me.Close()
                Exit Sub
            End If
            ' When only the comment changed, Yes writes just the comment log. A nonzero result
            ' from InsertCommentLog shows an error and keeps the form open.
            If (Not m_IsModify) And m_IsModifyComment Then
                Dim message As String = g_ClsAppMessage.GetMessage("Message005")
                Dim resultDialog As DialogResult = MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If resultDialog = DialogResult.Cancel Then
                    Exit Sub
                ElseIf resultDialog = DialogResult.No Then
                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()
                    Exit Sub
                End If

                'Insert a record into comment table
                Dim intResult As Integer
                intResult = InsertCommentLog()

                If intResult <> 0 Then
                    message = g_ClsAppMessage.GetMessage("Message567")
                    MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' The device is checked only once real setting changes exist; if it is gone,
            ' CloseByDeviceEject is called instead of saving.
            If dev Is Nothing Then
                CloseByDeviceEject()
                Exit Sub
            End If

            Select Case txtSerialNo.Text
                Case ""
                    Dim strMessage As String = g_ClsAppMessage.GetMessage("Message026")
                    MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
            End Select

            Select Case txtStationID.Text
                Case ""
                    Dim strMessage As String = g_ClsAppMessage.GetMessage("Message027")
                    MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
            End Select

            Select Case txtUserID.Text
                Case ""
                    Dim strMessage As String = g_ClsAppMessage.GetMessage("Message028")
                    MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
            End Select

            ' Rows whose name is "---(---)" count as empty sensor slots, and at least one real
            ' sensor is required.
            Dim count = 0
            For iRow As Integer = 0 To dgvSensor.Rows.Count - 1
                If dgvSensor("SensorFullName", iRow).Value <> "---(---)" Then
                    count = count + 1
                End If
            Next
            If count = 0 Then
                Dim strMessage As String = g_ClsAppMessage.GetMessage("Message098")
                MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If


            ' AlarmCheck returns -1 when all rows pass, or else the index of the failing row.
            ' Oxygen sensors get a different message from other gases.
            Dim index As Integer = AlarmCheck()
            If index <> -1 Then
                Dim strMessage As String
                If dgvSensor("SENSOR_TYPE", index).Value = SensorTypeEnum.enumSensorOXY Then
                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message655"), dgvSensor("SensorFullName", index).Value, "", "")
                Else
                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message654"), dgvSensor("SensorFullName", index).Value, "", "")
                End If
                MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' ValidateCheck runs after AlarmCheck and marks out-of-range cells in red before this
            ' message appears.
            If Not ValidateCheck() Then
                Dim strMessage As String = g_ClsAppMessage.GetMessage("Message685")
                MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If


            Dim msg As String

            ' The question differs when saving as default, and the "as alarm default" checkbox
            ' text is appended to either question.
            If chkSaveDefault.Checked Then
                msg = g_ClsAppMessage.GetMessage("Message653")
            Else
                msg = g_ClsAppMessage.GetMessage("Message005")
            End If

            'Show As AlarmDefault Msg
            If chkAsAlarmDefault.Checked Then
                msg = msg & " (" & chkAsAlarmDefault.Text & ")"
            End If

            Dim result As DialogResult = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            '----------------------------------------------------------------------
            'yes-> save data
            'no-> did not save data, quit
            'Cancel-> did not save data, go back to screen
            '----------------------------------------------------------------------
            If result = DialogResult.Cancel Then
                Exit Sub
            ElseIf result = DialogResult.No Then
                m_IsModify = False
                m_IsModifyComment = False
                Me.Close()
                Exit Sub
            End If

            'Set the waiting mouse
            Cursor.Current = Cursors.WaitCursor
            ' Polling stays off while the device is written. m_SaveDevice keeps this device so
            ' tmrSave_Tick and its error path can turn polling back on.
            dev.Cradle.EnablePolling = False
            m_SaveDevice = dev

            'Insert CommentLog
            '----------------------------------------------------------------------
            If InsertCommentLog() <> 0 Then
                msg = g_ClsAppMessage.GetMessage("Message567")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                dev.Cradle.EnablePolling = True
                Exit Sub
            End If

            '----------------------------------------------------------------------
            '書き込み中
            '----------------------------------------------------------------------
            m_fmWaiting = New frmWaiting
            Me.AddOwnedForm(m_fmWaiting)
            m_fmWaiting.Show()

            ' The write is left to tmrSave_Tick, so the waiting form is shown before the lengthy
            ' device write begins.
            tmrSave.Enabled = True


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks every non-empty sensor row, marking each cell red on failure or white on success. It
    ''' does not stop at the first failure, so every bad cell is highlighted. It returns False if
    ''' any cell failed.
    ''' </summary>
    Private Function ValidateCheck() As Boolean
        Dim iRow As Integer
        Dim iCol As Integer
        Dim returnValue As Boolean = True

        For iRow = 0 To dgvSensor.Rows.Count - 1
            If dgvSensor.Item(0, iRow).Value <> "---(---)" Then
                ' Columns 1 to 5 and column 7 are checked; column 6 is skipped. Cells showing
                ' "*****" are not checked.
                For iCol = 1 To 5
                    If dgvSensor.Item(iCol, iRow).Value <> "*****" Then
                        ' CSng throws on non-numeric text; the caller's Catch then shows the
                        ' generic error.
                        If Not CheckMaxMin(iRow, CSng(dgvSensor.Item(iCol, iRow).Value), iCol) Then
                            dgvSensor.Rows(iRow).Cells(iCol).Style.BackColor = Color.Red
                            returnValue = False
                        Else
                            dgvSensor.Rows(iRow).Cells(iCol).Style.BackColor = Color.White
                        End If
                    End If

                Next
                If dgvSensor.Item(7, iRow).Value <> "*****" Then
                    If Not CheckMaxMin(iRow, CSng(dgvSensor.Item(7, iRow).Value), 7) Then
                        dgvSensor.Rows(iRow).Cells(7).Style.BackColor = Color.Red
                        returnValue = False
                    Else
                        dgvSensor.Rows(iRow).Cells(7).Style.BackColor = Color.White
                    End If
                End If
            End If

        Next

        Return returnValue
    End Function

    '----------------------------------------------------------------------
    'データを書き込み
    '----------------------------------------------------------------------
    Private m_SaveDevice As BaseDevice

    Private Sub tmrSave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
        Dim dev As BaseDevice = Nothing
        Try

            ' The timer is stopped first, so the save runs once per OK.
            tmrSave.Enabled = False

            dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)
            Dim msg As String

            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message082"), Trim(txtHeaderSerialNo.Text), "", "")
            g_MainForm.WriteLogList(1, msg)

            ' A result of 0 means success; -1, -2 and -3 select the error messages below. The
            ' waiting form is disposed as soon as the write returns.
            Dim intResult As Integer = SettingDeviceAndInsertDeviceLog(dev)
            m_fmWaiting.Dispose()

            If dev IsNot Nothing Then
                ' Auto power-off is pushed back by the configured number of seconds from the
                ' current time.
                dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
            End If

            If Not intResult = 0 Then
                Select Case intResult
                    Case -1
                        msg = g_ClsAppMessage.GetMessage("Message061")
                    Case -2
                        msg = g_ClsAppMessage.GetMessage("Message059")
                    Case -3
                        msg = g_ClsAppMessage.GetMessage("Message025")
                End Select

                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' A result of 0 with no device is logged with Message072, which takes both the
                ' header and body serial numbers. Otherwise the completion message Message083 is
                ' logged.
                If dev Is Nothing Then
                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message072"), Trim(txtHeaderSerialNo.Text), Trim(txtSerialNo.Text), "")
                    g_MainForm.WriteLogList(1, msg)

                Else
                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message083"), Trim(txtHeaderSerialNo.Text), "", "")
                    g_MainForm.WriteLogList(1, msg)

                End If
            End If

            'Refresh Device List after Modify Sensor Setting
            g_MainForm.RefreshDeviceList()

            ' The flags are cleared before closing, so closing does not treat the form as having
            ' unsaved changes.
            m_IsModify = False
            m_IsModifyComment = False
            m_SaveDevice.Cradle.EnablePolling = True
            Me.Close()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            ' On an exception the waiting form and polling are restored where they were set, and
            ' the form stays open.
            If m_fmWaiting IsNot Nothing Then
                m_fmWaiting.Dispose()
            End If
            If m_SaveDevice IsNot Nothing Then
                m_SaveDevice.Cradle.EnablePolling = True
            End If

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub



    ''' <summary>
    ''' Returns the result of CheckGasSelect for this gas index. ToEditMode uses it as the second
    ''' index into LIData when choosing which table row applies to a sensor.
    ''' </summary>
    Private Function GetTableNo(ByVal GasIndex As Integer) As Integer

        Dim LangCode As Integer = 0

        LangCode = CheckGasSelect(GasIndex)


        Return CInt(LangCode)
    End Function


#End Region


End Class
