' Edits the gas-detector settings form: sensor rows in dgvSensor, the station and user lists, and
' the controls that mark the form as changed. Overlay combo boxes edit the cell at mCol/mRow.
' Their Leave handlers write the choice back, and for the sensor combo they reload the row's
' limits through setLIdata and pair rows 2 and 3 through COH2. CheckWarnAlarm and CheckMaxMin read
' the hidden limit cells that setLIdata fills. Handlers that set m_IsModify stay silent until
' m_DoneFormLoad is set and while m_DoNotExec is raised, so code-driven updates don't count as
' user edits. The station and user lists are read from the device, or for stations from a file.
#Region "Imports"

Imports System.Text
Imports System.Math
Imports System.IO
Imports JRO
Imports DockingE2.General
Imports DockingE2.Databases
Imports DockingE2.Devices.BaseDevice
Imports Welretro

#End Region ' Imports

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

    ' use:   define device 

#End Region ' Member Variables

#Region "Member Functions"

    'Check the space between Alarm and the Hi Lo Limit
    Private Function CheckWarnAlarm(ByVal GasNo As Integer) As Boolean
        ' The result starts True and only a failed comparison clears it, so any cell that is not
        ' numeric skips its check and counts as passing.
        CheckWarnAlarm = True
        Dim isCOH2 As Boolean = False

        ' An oxygen-type sensor reverses the first check. Its warning must not be below its alarm,
        ' because both trip on a falling value.
        If dgvSensor.Item("SENSOR_TYPE", GasNo).Value = SensorTypeEnum.enumSensorOXY Then
            isCOH2 = True
        End If

        Try
            ' The Warning/Alarm order is only tested when both cells parse as numbers with the
            ' comma-aware helpers.
            If IsNumericComma(dgvSensor.Item("Warning", GasNo).Value) And IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                If Not isCOH2 Then
                    If CSngComma(dgvSensor.Item("Warning", GasNo).Value) > CSngComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If
                Else
                    If CSngComma(dgvSensor.Item("Warning", GasNo).Value) < CSngComma(dgvSensor.Item("Alarm", GasNo).Value) Then
                        CheckWarnAlarm = False
                    End If
                End If
            End If

            ' The second check requires Alarm to be no higher than AlarmH for every sensor type.
            If IsNumericComma(dgvSensor.Item("Alarm", GasNo).Value) And IsNumericComma(dgvSensor.Item("AlarmH", GasNo).Value) Then
                If Not isCOH2 Then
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
            ' An exception is only printed to the debug output, and the value set so far is
            ' returned.
            Debug.Print(" CheckWarnAlarm err ")
        End Try
    End Function

    Private Sub nudBumpTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBumpTime.ValueChanged
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        ' Steps that land on an unsupported bump time are snapped to a nearby allowed one. For
        ' example, 40 or 50 becomes 45 and 70 becomes 90. Assigning Value raises ValueChanged
        ' again, but the snapped values match no Case, so the second pass only sets the modified
        ' flag.
        Dim v As Integer = sender.Value
        Select Case v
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
        Dim iMax As Integer
        Dim iMin As Integer
        Dim iDat As Integer

        ' The -101 value is accepted without any range check.
        If dat = -101 Then Return True

        ' Values and limits are divided by the row's DIGIT step and stored in Integers, so the
        ' comparison runs in whole steps. For example, 19.5 with DIGIT 0.1 gives 195.
        Dim sngDigit As Single = dgvSensor.Rows(Gas).Cells("DIGIT").Value
        iDat = dat / sngDigit
        CheckMaxMin = False

        ' For sensors that are not oxygen type, Typ picks a limit pair: 1 to 3 use the alarm
        ' limits, 4 uses STEL, 5 uses TWA and 7 uses the calibration limits. Any other Typ passes.
        If dgvSensor.Rows(Gas).Cells("SENSOR_TYPE").Value <> SensorTypeEnum.enumSensorOXY Then
            Select Case Typ
                Case 1, 2, 3
                    iMin = dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / sngDigit
                    iMax = dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 4
                    iMin = dgvSensor.Rows(Gas).Cells("STEL_LO").Value / sngDigit
                    iMax = dgvSensor.Rows(Gas).Cells("STEL_HI").Value / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 5
                    iMin = dgvSensor.Rows(Gas).Cells("TWA_LO").Value / sngDigit
                    iMax = dgvSensor.Rows(Gas).Cells("TWA_HI").Value / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 7
                    iMin = dgvSensor.Rows(Gas).Cells("CAL_LO").Value / sngDigit
                    iMax = dgvSensor.Rows(Gas).Cells("CAL_HI").Value / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case Else
                    CheckMaxMin = True
            End Select
        Else
            Select Case Typ
                Case 1
                    ' For oxygen sensors, Typ 1 must lie between the row's Alarm value and 20.
                    ' With DIGIT 0.1 and Alarm 18, that is 180 to 200 steps.
                    iMin = dgvSensor.Rows(Gas).Cells("Alarm").Value / sngDigit 'LO-ALARM
                    iMax = 20 / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 2
                    ' Typ 2 must lie between ALARM_LO and the row's current Warning value, so the
                    ' allowed range moves with that cell.
                    iMin = dgvSensor.Rows(Gas).Cells("ALARM_LO").Value / sngDigit   'LO_WARNING
                    iMax = dgvSensor.Rows(Gas).Cells("Warning").Value / sngDigit    'LO_ALARM
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 3
                    ' Typ 3 has a fixed lower bound of 21.8 (218 steps when DIGIT is 0.1) and uses
                    ' ALARM_HI as its upper bound.
                    iMin = 21.8 / sngDigit                                          'HI_ALARM
                    iMax = dgvSensor.Rows(Gas).Cells("ALARM_HI").Value / sngDigit
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case 7
                    iMin = dgvSensor.Rows(Gas).Cells("CAL_LO").Value / sngDigit     'CAL_LO
                    iMax = dgvSensor.Rows(Gas).Cells("CAL_HI").Value / sngDigit     'CAL_HI
                    If (iDat >= iMin And iDat <= iMax) Then CheckMaxMin = True
                Case Else
                    CheckMaxMin = True
            End Select
        End If
    End Function

    Private Sub cmbSensor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensor.GotFocus
        ' （ダメだった方法）sender.SelectedItem; だと、cmbSensor.Leave() で、cmbSensor SelectIndexChanged が実行され、
        ' cmbSensor.Text がまだ、前の値である時に cmbSensor.Selectem..Item にセットしてしまう
        m_dgvSensorOrgStr = cmbSensor.SelectedIndex

    End Sub

    Private Sub cmbCalGrp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCalGrp.Leave
        ' The cell is only written, and the form only flagged as changed, when the combo text
        ' differs from what the cell holds. The overlay combo is then hidden.
        If Me.dgvSensor.Item(Me.mCol, Me.mRow).Value <> Me.cmbCalGrp.Text Then
            m_IsModify = True
            Me.dgvSensor.Item(Me.mCol, Me.mRow).Value = Me.cmbCalGrp.Text
        End If
        Me.cmbCalGrp.Visible = False
    End Sub

    Private Sub cmbSensorOnOff_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensorOnOff.Leave
        ' Same write-back rule as the calibration-group combo, applied to the on/off combo at the
        ' cell being edited.
        If Me.dgvSensor.Item(Me.mCol, Me.mRow).Value <> Me.cmbSensorOnOff.Text Then
            m_IsModify = True
            Me.dgvSensor.Item(Me.mCol, Me.mRow).Value = Me.cmbSensorOnOff.Text
        End If
        Me.cmbSensorOnOff.Visible = False
    End Sub

    Private Sub cmbSensor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSensor.Leave
        Dim OldValue As String
        Dim i As Integer

        OldValue = dgvSensor.Item(mCol, mRow).Value
        ' No work is done when the selected sensor text already matches the cell.
        If dgvSensor.Item(mCol, mRow).Value <> cmbSensor.Text Then
            m_IsModify = True

            dgvSensor.Item(mCol, mRow).Value = cmbSensor.Text
            '        COH2Sensor
            If cmbSensor.Text = "---(---)" Then
                ' Choosing the empty entry clears the row. m_DoNotExec is raised so handlers fired
                ' by these cell writes don't treat them as user edits.
                m_DoNotExec = True
                UnsetGas(mRow)
                COH2(mRow, 0)
                m_DoNotExec = False
            Else
                ' Reloading is skipped when the chosen index equals the one saved on focus, so
                ' leaving without a real change keeps the current limits.
                i = CheckGasSelect(mRow)
                If i <> Me.m_dgvSensorOrgStr Then
                    setLIdata(mRow, i)
                    ' Only these two models pair rows 2 and 3. COH2 runs after setLIdata because
                    ' it reads the GASNAME that setLIdata just wrote.
                    If txtHeaderModel.Text = "CO-04(C-)" Or txtHeaderModel.Text = "CO-04BT(C-)" Then
                        COH2(mRow, i)
                    End If
                End If
            End If
        End If

        cmbSensor.Visible = False
    End Sub

    Private Sub UnsetGas(ByVal gas As Integer)
        dgvSensor.Item("SensorFullName", gas).Value = "---(---)"
        ' Every column from 1 onward is overwritten with "*****" except columns 6 and 8 to 13.
        ' Column 0 is left as it is.
        For i As Integer = 1 To dgvSensor.ColumnCount - 1
            Select Case i
                Case 6, 8, 9, 10, 11, 12, 13
                Case Else
                    dgvSensor.Item(i, gas).Value = "*****"
            End Select
        Next

    End Sub

    Private Sub COH2(ByVal gas As Integer, ByVal idx As Integer)
        Dim i As Integer
        ' Only rows 2 and 3 take part in pairing, and calls for any other row do nothing.
        If gas = 2 Then
            '        CO-H2(H2)を選択した場合
            If dgvSensor.Item("GASNAME", gas).Value = "H2_CO-H2" Then
                For i = 1 To 5
                    dgvSensor.Rows(gas).Cells(i).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                Next
                If dgvSensor.Item("GASNAME", gas + 1).Value <> "CO_CO-H2" Then
                    setLIdata(gas + 1, idx)
                End If
            Else
                For i = 1 To 5
                    dgvSensor.Rows(gas).Cells(i).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                Next
                ' Otherwise row 2's colours are restored, and row 3 is cleared if it still holds
                ' the CO half or row 2 now holds a single sensor. InStr returns a position, so any
                ' match counts as True.
                If dgvSensor.Item("GASNAME", gas + 1).Value = "CO_CO-H2" Or InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") Then
                    Call UnsetGas(gas + 1)
                End If
            End If
        ElseIf gas = 3 Then
            '        CO-H2(CO)を選択、又はSingleSensorをセットした場合
            If dgvSensor.Item("GASNAME", gas).Value = "CO_CO-H2" Then
                If dgvSensor.Item("GASNAME", gas - 1).Value <> "H2_CO-H2" Then
                    setLIdata(gas - 1, idx)
                    For i = 1 To 5
                        dgvSensor.Rows(gas - 1).Cells(i).Style.BackColor = dgvSensor.RowHeadersDefaultCellStyle.BackColor
                    Next
                End If
            Else
                If dgvSensor.Item("GASNAME", gas - 1).Value = "H2_CO-H2" Or InStr(dgvSensor.Item("GASNAME", gas).Value, "SINGLE") Then
                    Call UnsetGas(gas - 1)
                    For i = 1 To 5
                        dgvSensor.Rows(gas - 1).Cells(i).Style.BackColor = dgvSensor.RowsDefaultCellStyle.BackColor
                    Next
                End If
            End If
        End If

    End Sub

    Private Sub setLIdata(ByVal gas As Integer, ByVal idx As Integer)
        Dim dev As GW3
        ' The form's device is used as a GW3. LIData(gas, idx) holds the limit set for sensor
        ' choice idx on that row.
        dev = m_dev

        With dev
            ' The device's stored alarm, STEL, TWA and auto-calibration values are reformatted
            ' with the chosen sensor's decimal point. The -101 arguments are passed unchanged to
            ' the formatter.
            dgvSensor.Item("Warning", gas).Value = g_ClsOther.GasValueAtFormat(.FirstAlarm.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
            dgvSensor.Item("Alarm", gas).Value = g_ClsOther.GasValueAtFormat(.SecondAlarm.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
            dgvSensor.Item("AlarmH", gas).Value = g_ClsOther.GasValueAtFormat(.ThirdAlarm.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
            dgvSensor.Item("STEL", gas).Value = g_ClsOther.GasValueAtFormat(.STELAlarm.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
            dgvSensor.Item("TWA", gas).Value = g_ClsOther.GasValueAtFormat(.TWAAlarm.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)
            dgvSensor.Item("AUTO_CAL", gas).Value = g_ClsOther.GasValueAtFormat(.AutoCALDensity.Read.SensorValue(gas), .LIData(gas, idx).Point, -101, -101, -101, -101, "", False)

            ' These limit and scaling cells are the inputs that CheckMaxMin later divides by
            ' DIGIT.
            dgvSensor.Item("ALARM_LO", gas).Value = .LIData(gas, idx).AlarmLoLimit
            dgvSensor.Item("ALARM_HI", gas).Value = .LIData(gas, idx).AlarmHiLimit
            dgvSensor.Item("STEL_LO", gas).Value = .LIData(gas, idx).StelLoLimit
            dgvSensor.Item("STEL_HI", gas).Value = .LIData(gas, idx).StelHiLimit
            dgvSensor.Item("TWA_LO", gas).Value = .LIData(gas, idx).TWALoLimit
            dgvSensor.Item("TWA_HI", gas).Value = .LIData(gas, idx).TWAHiLimit
            dgvSensor.Item("CAL_LO", gas).Value = .LIData(gas, idx).CalLoLimit
            dgvSensor.Item("CAL_HI", gas).Value = .LIData(gas, idx).CalHiLimit
            dgvSensor.Item("FULL_SCALE", gas).Value = .LIData(gas, idx).FullScale
            dgvSensor.Item("POINT", gas).Value = .LIData(gas, idx).Point
            dgvSensor.Item("DIGIT", gas).Value = .LIData(gas, idx).Digit
            dgvSensor.Item("UNIT", gas).Value = g_ClsOther.StrUnitCode(.LIData(gas, idx).Unit)
            ' GASNAME is written last, and COH2 tests it to decide how rows 2 and 3 pair.
            dgvSensor.Item("GASNAME", gas).Value = .LIData(gas, idx).Name
            dgvSensor.Refresh()
        End With
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWakeup.TextChanged, txtUserPassword.TextChanged, txtMaintePassword.TextChanged

        ' Text changes made during load or under m_DoNotExec don't mark the form as modified.
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        m_IsModify = True

    End Sub

    Private Sub dtpBattery_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpBattery.ValueChanged

        ' Same guard as the text boxes, applied to the battery date picker.
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub

        m_IsModify = True

    End Sub

    Private Sub btnReadStation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadStation.Click
        Dim dev As GW3
        Dim cn As OleDbCon = Nothing
        Dim s1 As String
        Dim ret As Integer

        Try
            Me.Cursor = Cursors.WaitCursor

            ' The device is looked up among the cradles by the serial number and model shown in
            ' the header.
            dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

            ret = dev.StationIDRead()
            ' A nonzero return from the device read shows the shared message and leaves. The
            ' Finally block still restores the cursor, and cn is still Nothing at that point.
            If (ret <> 0) Then
                s1 = g_ClsAppMessage.GetMessage("Message061")
                MsgBox(s1)
                Exit Sub
            End If

            cn = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            ' The list conversion runs inside a database transaction that is committed on success
            ' and rolled back if any exception reaches the Catch block.
            cn.BeginTrans()
            s1 = dev.StationList2Csv(vbTab)
            cn.CommitTrans()

            setStation(s1)
            ' After the list is rebuilt, the station currently set on the device is reselected,
            ' and m_StationIDRead records that the list has been loaded.
            cmbStationID.SelectedItem = txtStationID.Text

            m_StationIDRead = True

        Catch ex As Exception
            ' Errors are written only to the application log and are not shown to the user.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, String.Concat(ex.Message, vbCrLf, ex.StackTrace))
            If (cn IsNot Nothing) Then
                cn.RollbackTrans()
            End If
        Finally
            ' The connection is always disconnected, whether the transaction was committed or
            ' rolled back.
            If (cn IsNot Nothing) Then
                cn.Disconnect()
                cn = Nothing
            End If

            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnReadUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadUser.Click
        Dim dev As GW3
        Dim cn As OleDbCon = Nothing
        Dim s1 As String
        Dim ret As Integer

        Try
            Me.Cursor = Cursors.WaitCursor

            dev = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

            ' Same flow as reading stations, but for the user list. A nonzero return stops with
            ' the same message.
            ret = dev.UserIDRead()
            If (ret <> 0) Then
                s1 = g_ClsAppMessage.GetMessage("Message061")
                MsgBox(s1)
                Exit Sub
            End If

            cn = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            cn.BeginTrans()
            s1 = dev.UserList2Csv(vbTab)
            cn.CommitTrans()

            ' The combo is rebuilt and the device's current user ID reselected, and m_UserIDRead
            ' is set.
            setUser(s1)
            cmbUserID.SelectedItem = txtUserID.Text

            m_UserIDRead = True

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, String.Concat(ex.Message, vbCrLf, ex.StackTrace))
            If (cn IsNot Nothing) Then
                cn.RollbackTrans()
            End If
        Finally
            If (cn IsNot Nothing) Then
                cn.Disconnect()
                cn = Nothing
            End If

            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnStationExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStationExport.Click
        Dim a As String
        Using sd As SaveFileDialog = New SaveFileDialog()
        Dim fs As FileStream
        Dim sr1 As System.IO.StreamWriter
        Dim i As Integer
        sd.InitialDirectory = StartupDirectory
        sd.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        sd.FilterIndex = 2
        sd.RestoreDirectory = True
        sd.FileName = "Station.csv"

        If sd.ShowDialog() = DialogResult.OK Then
            fs = New FileStream(sd.FileName, FileMode.Create)
            ' The file is written in the system default ANSI encoding. Closing the writer also
            ' closes the underlying FileStream.
            sr1 = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)

            For i = 0 To dgvStation.Rows.Count - 1
                ' Each row is written as its column 0 number and its name, joined by separator()
                ' and ending in CRLF.
                a = dgvStation.Rows(i).Cells(0).Value & separator() & dgvStation.Rows(i).Cells(1).Value & vbCrLf
                sr1.Write(a)
            Next

            sr1.Close()
            MsgBox("Export Complete")

        End If
        End Using
    End Sub

    Private Sub btnStationImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStationImport.Click
        Using fd As OpenFileDialog = New OpenFileDialog()
        Dim tmp As String
        Dim tmpS() As String
        Dim sr1 As System.IO.StreamReader
        Dim i As Integer
        Dim j As Integer
        fd.InitialDirectory = StartupDirectory
        fd.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        fd.FilterIndex = 2
        fd.RestoreDirectory = True

        If fd.ShowDialog() = DialogResult.OK Then
            ' Import reads with the same default encoding that export uses, so exported files read
            ' back unchanged.
            sr1 = New System.IO.StreamReader(fd.FileName, System.Text.Encoding.Default)
            Try

            ' The existing grid and combo entries are cleared before reading, so a file with no
            ' usable lines leaves both empty.
            dgvStation.Rows.Clear()
            cmbStationID.Items.Clear()

            i = 0
            Do
                tmp = sr1.ReadLine()
                If tmp Is Nothing Then Exit Do

                ' Only the first character returned by separator() is used to split each line.
                ' Lines with fewer than two fields are skipped without taking a row number.
                tmpS = tmp.Split(CChar(separator()))
                If tmpS.Length < 2 Then Continue Do

                dgvStation.Rows.Add()
                ' Column 0 is renumbered from 1 in reading order, and the file's first field is
                ' dropped.
                dgvStation.Item(0, i).Value = i + 1
                dgvStation.Item(1, i).Value = tmpS(1)
                ' Fields after the second are joined back with the separator, so a name that
                ' contains the separator character keeps its full text.
                For j = 2 To tmpS.Length() - 1
                    dgvStation.Item(1, i).Value &= separator() & tmpS(j)
                Next
                cmbStationID.Items.Add(dgvStation.Item(1, i).Value)
                i += 1
                ' Reading stops after 128 stored rows, and any later lines are ignored.
                If i > 127 Then Exit Do
            Loop

            Finally
                sr1.Close()
            End Try
            Dim OnlyDisplay As Boolean = True
            Dim Quotes As Boolean = True

            For i = 0 To dgvStation.Rows.Count - 1
                ' A name is shaded red when checkE2string rejects it or it is longer than 16
                ' characters, and white otherwise. Invalid rows are still kept and marked as read.
                If Not checkE2string(dgvStation.Item(1, i).Value, OnlyDisplay, Quotes) Or Len(dgvStation.Item(1, i).Value) > 16 Then
                    dgvStation.Item(1, i).Style.BackColor = Color.Red
                Else
                    dgvStation.Item(1, i).Style.BackColor = Color.White
                End If
            Next

            btnStationExport.Enabled = True
            cmbStationID.Visible = True
            cmbStationID.SelectedItem = txtStationID.Text
            ' A successful import counts as an edit and as a loaded station list, which enables
            ' export and shows the station combo.
            m_IsModify = True
            m_StationIDRead = True
        End If
        End Using
    End Sub

#End Region ' Member Functions

#Region "Designer"

#End Region ' Designer

End Class
