' Part of a device settings form. It checks the alarm thresholds entered in the sensor grid and
' writes values from the inline combo editors back into grid cells. It keeps sensor rows 2 and 3
' in step as a CO/H2 pair and marks the form as modified after edits. It also reads station and
' user ID lists from the device found by the header serial number, and imports and exports those
' lists as delimited files. The handlers share several pieces of form state: the load-complete and
' suppression flags that gate change handling, the m_IsModify dirty flag, the mCol/mRow target
' cell for combo editors, and the combo index captured on focus.
Imports DockingE2.General

Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    '画面読み込み時のエラーチェック不要フラグ

    '画面読み込み完了フラグ


    '---------------------------------------------------------------------------------------------------------------


    'Limit Alarm Warning AlarmHigh チェック
    Private Function CheckWarnAlarm(ByVal GasNo As Integer) As Boolean
        ' Returns True unless a threshold pair in row GasNo is out of order. For a non-oxygen
        ' sensor, Warning must not exceed Alarm; for an oxygen sensor the order is reversed and
        ' Warning must not be below Alarm, e.g. Warning 19.5 with Alarm 18 passes. Alarm must not
        ' exceed AlarmH for both kinds. A pair is compared only when both cells pass
        ' IsNumericComma, so a blank or non-numeric cell skips that pair instead of failing it.
        Dim bOXY As Boolean

        CheckWarnAlarm = True
        bOXY = False
        If dgvSensor.Item("SENSOR_TYPE", GasNo).Value = SensorTypeEnum.enumSensorOXY Then
            bOXY = True
        End If
        Try
            If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) And IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                If bOXY = False Then
                    If CSngComma(dgvSensor.Item("Warning", GasNo).Value) > CSngComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If
                Else

                    If CSngComma(dgvSensor.Item("Warning", GasNo).Value) < CSngComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If

                End If
            End If
            ' This check has the same direction for both branches, so an oxygen sensor's AlarmH is
            ' treated as the top of the range just like any other gas.
            If IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) And IsNumericComma(dgvSensor.Item("AlarmH", GasNo).Value) Then
                If bOXY = False Then
                    If CSngComma(dgvSensor.Item("Alarm", GasNo).Value) > CSngComma(dgvSensor.Item("AlarmH", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If
                Else

                    If CSngComma(dgvSensor.Item("Alarm", GasNo).Value) > CSngComma(dgvSensor.Item("AlarmH", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If


                End If
            End If

        Catch ex As Exception
            ' On an exception the result keeps the value it had at that point, so a failure before
            ' any comparison still reports True.
            Debug.Print(" CheckWarnAlarm err ")
        End Try
    End Function

    Private Sub nudBumpTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudBumpTime.ValueChanged
        ' Snaps the bump time to a permitted value: 35 becomes 30, 40 or 50 becomes 45, 55 or 80
        ' becomes 60, and 70 becomes 90. Writing sender.Value raises ValueChanged again, but the
        ' snapped values are not in the case list, so the nested call only sets the modified flag.
        Dim nVal As Integer


        '画面読み込み未完了なれば処理を行わない
        If m_DoneFormLoad = False Then
            ' Programmatic value changes made while the form loads must not mark the settings as
            ' modified.
            Exit Sub
        End If
        If m_DoNotExec = True Then
            Exit Sub
        End If
        nVal = sender.Value
        Select Case nVal
            Case 40, 50
                sender.Value = 45
            Case 55, 80
                sender.Value = 60
            Case 70
                sender.Value = 90
            Case 35
                sender.Value = 30
        End Select

        m_IsModify = True

    End Sub

    Private Function CheckMaxMin(ByVal Gas As Integer, ByVal dat As Single, ByVal Typ As Integer) As Boolean
        ' Checks dat against the allowed range for the limit kind Typ in row Gas. The value -101
        ' is accepted without any check. Both the value and the bounds are divided by the row's
        ' DIGIT step and converted to Integer before comparing, so they are compared in whole
        ' steps. Example: dat 12.5 with step 0.5 gives 25; ALARM_LO 5 and ALARM_HI 100 give 10 to
        ' 200, so the result is True. Any limit kind that is not matched is accepted.
        Dim st As Single
        Dim wrk As Integer
        Dim wrkMax As Integer
        Dim wrkMin As Integer
        Dim wrkBal As Boolean

        If dat = -101 Then
            Return True
        End If

        st = dgvSensor.Rows(Gas).Cells("DIGIT").Value
        ' Assigning to an Integer rounds to the nearest whole step, with ties going to the even
        ' value, so a dat that sits between steps is rounded before the range test.
        wrk = dat / st
        wrkBal = False

        If dgvSensor.Rows(Gas).Cells("SENSOR_TYPE").Value <> SensorTypeEnum.enumSensorOXY Then


        Select Case Typ
            Case CheckMaxMinBill.eAlarm, CheckMaxMinBill.eAlarm2, CheckMaxMinBill.StelLow
                wrkMin = dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / st
                wrkMax = dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / st
                If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
            Case CheckMaxMinBill.STEL
                wrkMin = dgvSensor.Rows(Gas).Cells("STEL_LO").Value / st
                wrkMax = dgvSensor.Rows(Gas).Cells("STEL_HI").Value / st
                If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
            Case CheckMaxMinBill.TWA
                wrkMin = dgvSensor.Rows(Gas).Cells("TWA_LO").Value / st
                wrkMax = dgvSensor.Rows(Gas).Cells("TWA_HI").Value / st
                If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
            Case CheckMaxMinBill.eCalib
                wrkMin = dgvSensor.Rows(Gas).Cells("CAL_LO").Value / st
                wrkMax = dgvSensor.Rows(Gas).Cells("CAL_HI").Value / st
                If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
            Case Else

                wrkBal = True

        End Select

        Else

            ' Oxygen sensors use different bounds. eAlarm runs from the row's current Alarm value
            ' up to a fixed 20, eAlarm2 runs from ALARM_LO up to the Warning value, and StelLow
            ' runs from a fixed 21.8 up to ALARM_HI. STEL and TWA fall to Case Else here and are
            ' therefore always accepted.
            Select Case Typ
                Case CheckMaxMinBill.eAlarm
                    wrkMin = dgvSensor.Rows(Gas).Cells("Alarm").Value / st
                    wrkMax = 20 / st
                    If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
                Case CheckMaxMinBill.eAlarm2
                    wrkMin = dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / st
                    wrkMax = dgvSensor.Rows(Gas).Cells("Warning").Value / st
                    If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
                Case CheckMaxMinBill.StelLow
                    wrkMin = 21.8 / st
                    wrkMax = dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / st
                    If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
                Case CheckMaxMinBill.eCalib
                    wrkMin = dgvSensor.Rows(Gas).Cells("CAL_LO").Value / st
                    wrkMax = dgvSensor.Rows(Gas).Cells("CAL_HI").Value / st
                    If wrk >= wrkMin And wrk <= wrkMax Then wrkBal = True
                Case Else

                    wrkBal = True

            End Select

        End If

        Return wrkBal

    End Function

    Private Sub cmbSensor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensor.GotFocus
        ' Remembers the sensor index the combo held when editing started, so that cmbSensor_Leave
        ' reloads limits only when a different gas was chosen.
        m_dgvSensorOrgStr = cmbSensor.SelectedIndex
    End Sub

    Private Sub cmbCalGrp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCalGrp.Leave
        ' mCol and mRow give the grid cell this combo is editing. The cell is written and the form
        ' marked modified only when the text actually changed, and the combo is hidden in either
        ' case.
        If dgvSensor.Item(mCol, mRow).Value <> cmbCalGrp.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbCalGrp.Text
        End If
        cmbCalGrp.Visible = False
    End Sub

    Private Sub cmbSensorOnOff_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensorOnOff.Leave
        If dgvSensor.Item(mCol, mRow).Value <> cmbSensorOnOff.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbSensorOnOff.Text
        End If
        cmbSensorOnOff.Visible = False
    End Sub

    '-- センサー
    Private Sub cmbSensor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensor.Leave
        ' Writes the chosen sensor into the edited cell. If the user chose "---(---)", the row is
        ' blanked and the CO/H2 pairing is cleared with index 0. Otherwise the device limits are
        ' reloaded only when the gas index differs from the one captured on focus, and pairing is
        ' applied only for the two CO-04 header models.
        Dim WorkOld As String = dgvSensor.Item(mCol, mRow).Value
        Dim idx As Integer
        If dgvSensor.Item(mCol, mRow).Value <> cmbSensor.Text Then
            m_IsModify = True
            dgvSensor.Item(mCol, mRow).Value = cmbSensor.Text
            If cmbSensor.Text = "---(---)" Then
                ' While the row is rewritten, the flag makes the handlers that test m_DoNotExec
                ' return early.
                m_DoNotExec = True
                UnsetGas(mRow)
                COH2(mRow, 0)
                m_DoNotExec = False
            Else
                idx = CheckGasSelect(mRow)
                If idx <> m_dgvSensorOrgStr Then
                    setLIdata(mRow, idx)
                    If txtHeaderModel.Text = "CO-04(C-)" Or txtHeaderModel.Text = "CO-04BT(C-)" Then
                        COH2(mRow, idx)
                    End If
                End If
            End If
        End If
        cmbSensor.Visible = False
    End Sub

    ''' <summary>
    ''' Blanks a sensor row. Every column from 1 onward is set to "*****" except columns 6 and 8 to
    ''' 13, which keep their values; column 0 is never touched.
    ''' </summary>
    Private Sub UnsetGas(ByVal gas As Integer)
        Dim i As Integer

        dgvSensor.Item("SensorFullName", gas).Value = "---(---)"

        For i = 1 To dgvSensor.ColumnCount - 1
            Select Case i
                Case 6, 8 To 13
            Case Else
                    dgvSensor.Item(i, gas).Value = "*****"
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Only rows 2 and 3 form the CO/H2 pair; any other row is left unchanged. When one row of the
    ''' pair is set to its CO-H2 gas, the partner row gets the device limits, and the H2 row's
    ''' columns 1 to 5 take the header colour. When a row leaves the pair, or is a SINGLE gas, the
    ''' partner row is blanked and the normal colour is restored.
    ''' </summary>
    Private Sub COH2(ByVal gas As Integer, ByVal idx As Integer)
        Dim i As Integer

        Select Case gas
            Case 2
                '　シングルH2の場合
                If dgvSensor.Item("GASNAME", gas).Value = "H2_CO-H2" Then
                    For i = 1 To 5
                        dgvSensor.Rows(gas).Cells(i).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    Next
                    '　CO/H2に対合にする
                    If dgvSensor.Item("GASNAME", gas + 1).Value <> "CO_CO-H2" Then
                        setLIdata(gas + 1, idx)
                    End If
                Else
                    For i = 1 To 5
                        dgvSensor.Rows(gas).Cells(i).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                    Next
                    '　初期設定
                    If dgvSensor.Item("GASNAME", gas + 1).Value = "CO_CO-H2" Or InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") Then
                        UnsetGas(gas + 1)
                    End If
                End If

                Exit Select
            Case 3
                '　COH2の場合
                If dgvSensor.Item("GASNAME", gas).Value = "CO_CO-H2" Then
                    If dgvSensor.Item("GASNAME", gas - 1).Value <> "H2_CO-H2" Then
                        setLIdata(gas - 1, idx)
                        For i = 1 To 5
                            dgvSensor.Rows(gas - 1).Cells(i).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                        Next
                    End If
                Else
                    '　初期設定
                    If dgvSensor.Item("GASNAME", gas - 1).Value = "H2_CO-H2" Or InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") Then
                        UnsetGas(gas - 1)
                        For i = 1 To 5
                            dgvSensor.Rows(gas - 1).Cells(i).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                        Next
                    End If
                End If
                Exit Select
        End Select


    End Sub

    ''' <summary>
    ''' Copies the eight lower and upper limits (alarm, STEL, TWA, calibration) for one row into the
    ''' hidden range columns that CheckMaxMin later reads.
    ''' </summary>
    Private Sub setLIdata(ByVal gas As Integer, ByVal idx As Integer)
        Dim wrk As Welretro
        ' m_dev must be a Welretro instance, or this assignment throws. Limit arrays are indexed by
        ' grid row, so row order must match the device's gas order.
        wrk = m_dev
        dgvSensor.Item("ALARM_LO", gas).Value = wrk.LimitAlarm.Under.SensorValue(gas)
        dgvSensor.Item("ALARM_HI", gas).Value = wrk.LimitAlarm.Upper.SensorValue(gas)
        dgvSensor.Item("STEL_LO", gas).Value = wrk.LimitSTEL.Under.SensorValue(gas)
        dgvSensor.Item("STEL_HI", gas).Value = wrk.LimitSTEL.Upper.SensorValue(gas)
        dgvSensor.Item("TWA_LO", gas).Value = wrk.LimitTWA.Under.SensorValue(gas)
        dgvSensor.Item("TWA_HI", gas).Value = wrk.LimitTWA.Upper.SensorValue(gas)
        dgvSensor.Item("CAL_LO", gas).Value = wrk.LimitCalCons.Under.SensorValue(gas)
        dgvSensor.Item("CAL_HI", gas).Value = wrk.LimitCalCons.Upper.SensorValue(gas)
        ' Repaints the grid so the new limit cells are shown at once.
        dgvSensor.Refresh()
    End Sub

    '-- WakeUpTime, Password, SPE No
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWakeup.TextChanged, txtUserPassword.TextChanged, txtMaintePassword.TextChanged, txtSPENo.TextChanged
        '画面読み込み未完了なれば処理を行わない
        If m_DoneFormLoad = False Then
            Exit Sub
        End If
        If m_DoNotExec = True Then
            Exit Sub
        End If

        ' All four text fields share this handler, so any edit to them after loading marks the
        ' settings as unsaved.
        m_IsModify = True

    End Sub

    Private Sub dtpBattery_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpBattery.ValueChanged
        '画面読み込み未完了なれば処理を行わない
        If m_DoneFormLoad = False Then
            Exit Sub
        End If
        If m_DoNotExec = True Then
            Exit Sub
        End If

        ' Same gating as the text boxes: a date change counts as an edit only after loading
        ' finishes and while changes are not being suppressed.
        m_IsModify = True

    End Sub

    '-------------------------------------------------------------------------------
    '   機能:ステーションID読込み
    '
    '   引数:sender:呼び出し元
    '       :e:イベント引数
    '
    '   戻値:なし
    '
    '　 備考:Eventで呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub btnReadStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadStation.Click
        ' Reads the station ID list from the device matching the header serial number and model,
        ' then fills the station grid and combo. On a device error a message is shown and nothing
        ' is loaded; the Finally block still restores the cursor. An exception is logged and any
        ' open transaction is rolled back.
        Dim dev As Welretro
        Dim Conn As General.OleDbCon = Nothing
        Dim Ret As Integer
        Dim str As String
        Dim Msg As String

        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text(), txtHeaderModel.Text())

            ' NO_ERR is the only success code; any other return stops the load before the grid is
            ' touched.
            Ret = dev.StationIDRead()
            If Ret <> NO_ERR Then
                Msg = g_ClsAppMessage.GetMessage("Message061") 'LCData Read Error
                MsgBox(Msg)
                Exit Sub
            End If


            Conn = New OleDbCon(g_Setting.DataLocation, PASSWORD, 1000, 10)
            Conn.BeginTrans()
            ' The CSV text is produced inside a database transaction that is committed before the
            ' grid is filled.
            str = dev.StationList2Csv
            Conn.CommitTrans()

            setStation(str)

            ' Selects the station ID currently shown in the text box, if that ID is among the
            ' items just loaded.
            cmbStationID.SelectedItem = txtStationID.Text


            ' Records that the station list has now been loaded.
            m_StationIDRead = True


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            If Conn IsNot Nothing Then
                Conn.RollbackTrans()
            End If
        Finally
            If Conn IsNot Nothing Then
                Conn.Disconnect()
                Conn = Nothing
            End If
            Cursor = System.Windows.Forms.Cursors.Default

        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '   機能:ユーザーID読込み
    '
    '   引数:sender:呼び出し元
    '       :e:イベント引数
    '
    '   戻値:なし
    '
    '　 備考:Eventで呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub btnReadUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadUser.Click
        ' Same flow as the station read, applied to the device's user ID list, the user grid and
        ' the user combo.
        Dim dev As Welretro
        Dim Conn As General.OleDbCon = Nothing
        Dim Ret As Integer
        Dim str As String
        Dim Msg As String

        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text(), txtHeaderModel.Text())

            Ret = dev.UserIDRead()
            If Ret <> NO_ERR Then
                Msg = g_ClsAppMessage.GetMessage("Message061") 'LCData Read Error
                MsgBox(Msg)
                Exit Sub
            End If


            Conn = New OleDbCon(g_Setting.DataLocation, PASSWORD, 1000, 10)
            Conn.BeginTrans()
            str = dev.UserList2Csv
            Conn.CommitTrans()

            setUser(str)

            cmbUserID.SelectedItem = txtUserID.Text


            ' Records that the user list has now been loaded.
            m_UserIDRead = True


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            If Conn IsNot Nothing Then
                Conn.RollbackTrans()
            End If
        Finally
            If Conn IsNot Nothing Then
                Conn.Disconnect()
                Conn = Nothing
            End If
            Cursor = System.Windows.Forms.Cursors.Default

        End Try

    End Sub

    '-------------------------------------------------------------------------------
    '   機能:ステーションID CSVファイル出力
    '
    '   引数:sender:呼び出し元
    '       :e:イベント引数
    '
    '   戻値:なし
    '
    '　 備考:Eventで呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub btnStationExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStationExport.Click
        ' Writes each station row as its number, the separator and its ID, followed by CRLF, using
        ' the system default ANSI encoding.
        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog
        Dim s As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim str As String
        Dim idx As Integer

        SaveFileDialog1.InitialDirectory = StartupDirectory
        SaveFileDialog1.Filter = _
            "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        ' FilterIndex is 1-based, so 2 preselects the CSV filter.
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True

        SaveFileDialog1.FileName = "Station.csv"        '出力ファイル名

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' FileMode.Create replaces any existing file of the same name.
            s = New System.IO.FileStream(SaveFileDialog1.FileName, System.IO.FileMode.Create)
            sw = New System.IO.StreamWriter(s, System.Text.Encoding.Default)
            For idx = 0 To dgvStation.Rows.Count - 1
                str = dgvStation.Rows(idx).Cells(0).Value & separator() & _
                      dgvStation.Rows(idx).Cells(1).Value & vbCrLf


                sw.Write(str)


            Next

            sw.Close()
            MsgBox("Export Complete")
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   機能:ステーションID CSVファイル読み込み
    '
    '   引数:sender:呼び出し元
    '       :e:イベント引数
    '
    '   戻値:なし
    '
    '　 備考:Eventで呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub btnStationImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStationImport.Click
        ' Replaces the station list with the contents of a file and then validates each ID. The
        ' grid and combo are cleared before reading, so cancelling the dialog keeps the old list,
        ' but opening a file discards it.
        Dim st As String
        Dim Open As New System.Windows.Forms.OpenFileDialog
        Open.InitialDirectory = StartupDirectory
        Open.Filter = _
            "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        Open.FilterIndex = 2
        Open.RestoreDirectory = True
        If Open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim sr As System.IO.StreamReader
            sr = New System.IO.StreamReader(Open.FileName, System.Text.Encoding.Default)
            dgvStation.Rows.Clear()
            cmbStationID.Items.Clear()

            Dim stArray() As String
            Dim i As Integer
            Dim j As Integer

            i = 0
            Do
                st = sr.ReadLine
                If st Is Nothing Then
                    Exit Do
                End If
                ' The first field is dropped and the row number is rebuilt as i + 1. Any fields
                ' after the second are joined back with the separator, so an ID that contains the
                ' separator survives intact. A line without a separator is skipped.
                stArray = st.Split(separator)
                If stArray.Length < 2 Then
                    Continue Do
                End If
                dgvStation.Rows.Add()
                dgvStation.Item(0, i).Value = i + 1
                dgvStation.Item(1, i).Value = stArray(1)
                For j = 2 To stArray.Length - 1
                    dgvStation.Item(1, i).Value = dgvStation.Item(1, i).Value & separator() & stArray(j)
                Next
                cmbStationID.Items.Add(dgvStation.Item(1, i).Value)

                i += 1
                ' At most 128 rows are loaded: after the 128th row i becomes 128 and the loop
                ' ends, and any remaining lines are ignored.
                If i > 127 Then
                    Exit Do
                End If
            Loop
            sr.Close()


            Dim OnlyDisplay As Boolean
            Dim Quotes As Boolean
            OnlyDisplay = True
            Quotes = True
            ' Invalid IDs are coloured red, not removed. An ID fails if checkE2string rejects it
            ' or if it is longer than 16 characters; for example, a 17-character ID turns red even
            ' if its characters are accepted.
            For i = 0 To dgvStation.Rows.Count - 1
                If checkE2string(dgvStation.Item(1, i).Value, OnlyDisplay, Quotes) = False Or _
                       Len(dgvStation.Item(1, i).Value) > 16 Then
                    dgvStation.Item(1, i).Style.BackColor = Color.Red
                Else
                    dgvStation.Item(1, i).Style.BackColor = Color.White
                End If

            Next

            btnStationExport.Enabled = True

            cmbStationID.Visible = True
            cmbStationID.SelectedItem = txtStationID.Text

            ' An import counts both as an unsaved change and as a loaded station list.
            m_IsModify = True
            m_StationIDRead = True
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   機能:ユーザーID CSVファイル出力
    '
    '   引数:sender:呼び出し元
    '       :e:イベント引数
    '
    '   戻値:なし
    '
    '　 備考:Eventで呼ばれる
    '-------------------------------------------------------------------------------
    Private Sub btnUserExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserExport.Click
        ' Same export format as the station list, written from the user grid to User.csv by
        ' default.
        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog
        Dim s As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim str As String
        Dim idx As Integer

        saveFileDialog1.InitialDirectory = StartupDirectory
        saveFileDialog1.Filter = _
            "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        saveFileDialog1.FileName = "User.csv"        '出力ファイル名

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            s = New System.IO.FileStream(saveFileDialog1.FileName, System.IO.FileMode.Create)
            sw = New System.IO.StreamWriter(s, System.Text.Encoding.Default)
            ' Each row is written as column 0, the separator and column 1, followed by CRLF; the
            ' file is closed only after all rows are written.
            For idx = 0 To dgvUser.Rows.Count - 1
                str = dgvUser.Rows(idx).Cells(0).Value & separator() & _
                      dgvUser.Rows(idx).Cells(1).Value & vbCrLf


                sw.Write(str)


            Next

            sw.Close()
            MsgBox("Export Complete")
        End If

    End Sub

End Class
