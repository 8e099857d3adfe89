' Moves the user-name list between the dgvUser grid and a CSV file, and checks names typed into
' the user and station grids. Import refills the grid and cmbUserID. It then checks each name
' against checkE2string and a 16-character limit, and colours failing cells red. The keystroke
' filter and the end-of-edit check apply the same character set and length, so typed and imported
' names follow one rule. The restore and alarm-reset handlers ask for confirmation and reset the
' device. They write its EEPROM and wait three seconds, then read every parameter back so the form
' shows the device's new state.
Imports System.IO
Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

    Private Sub btnUserExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserExport.Click
        Dim file As System.IO.FileStream
        Dim m_CSV As StreamWriter

        Using sfDialog As New SaveFileDialog
        Dim i As Integer
        Dim szLine As String

        sfDialog.InitialDirectory = StartupDirectory
        sfDialog.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        sfDialog.FilterIndex = 2
        sfDialog.RestoreDirectory = True
        sfDialog.FileName = "User.csv"

        If sfDialog.ShowDialog() = DialogResult.OK Then
            file = New FileStream(sfDialog.FileName, FileMode.Create)
            ' Encoding.Default is the system ANSI code page, the same one import reads with, so a
            ' file written here reads back unchanged.
            m_CSV = New StreamWriter(file, System.Text.Encoding.Default)

            For i = 0 To dgvUser.Rows.Count - 1
                ' Each row is written as column 0, the separator, then column 1, which is the
                ' order import expects: it skips field 0 and takes the name from field 1 on.
                szLine = dgvUser.Rows(i).Cells(0).Value & separator() & dgvUser.Rows(i).Cells(1).Value & vbNewLine
                m_CSV.Write(szLine)
            Next
            m_CSV.Close()
            MsgBox("Export Complete")
        End If

        End Using
    End Sub

    Private Sub btnUserImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserImport.Click
        Dim sLine As String
        Dim arrayStr1() As String
        Using oFile As OpenFileDialog = New OpenFileDialog
        Dim stmRdr As StreamReader
        oFile.InitialDirectory = StartupDirectory
        oFile.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        oFile.FilterIndex = 2
        oFile.RestoreDirectory = True

        If oFile.ShowDialog() = DialogResult.OK Then
            ' The grid and combo are cleared only after a file is chosen, so cancelling the dialog
            ' keeps the current list.
            stmRdr = New StreamReader(oFile.FileName, System.Text.Encoding.Default)

            dgvUser.Rows.Clear()
            cmbUserID.Items.Clear()

            Dim i As Integer = 0
            Dim j As Integer
            Try
            While True
                sLine = stmRdr.ReadLine
                If sLine Is Nothing Then Exit While
                arrayStr1 = sLine.Split(separator)
                ' Lines with fewer than two fields are skipped without advancing i, so the row
                ' numbers in column 0 stay contiguous (1, 2, 3…) whatever the file's own first
                ' field says.
                If arrayStr1.Length < 2 Then Continue While

                dgvUser.Rows.Add()
                dgvUser.Item(0, i).Value = i + 1
                dgvUser.Item(1, i).Value = arrayStr1(1)
                ' Fields after the second are joined back with the separator. A name that itself
                ' held the separator, such as "A,B" split into "1","A","B", is rebuilt as "A,B"
                ' rather than cut short.
                For j = 2 To arrayStr1.Length - 1
                    dgvUser.Item(1, i).Value = dgvUser.Item(1, i).Value & separator() & arrayStr1(j)
                Next

                cmbUserID.Items.Add(dgvUser.Item(1, i).Value)
                i += 1

                ' The loop ends once 128 rows have been added (i reaches 128), so extra lines in
                ' the file are ignored.
                If i > 127 Then Exit While
            End While
            Finally
            stmRdr.Close()
            End Try

            'validity check
            Dim onlyDisplay As Boolean = True
            Dim quotes As Boolean = True
            For i = 0 To dgvUser.Rows.Count - 1
                ' This is the same rule CellEndEdit applies to typed cells: allowed characters
                ' only and at most 16 of them. Failing rows stay in the grid but are marked red.
                If Not checkE2string(dgvUser.Item(1, i).Value, onlyDisplay, quotes) Or Len(dgvUser.Item(1, i).Value) > 16 Then
                    dgvUser.Item(1, i).Style.BackColor = Color.Red
                Else
                    dgvUser.Item(1, i).Style.BackColor = Color.White
                End If
            Next

            btnUserExport.Enabled = True
            cmbUserID.Visible = True
            cmbUserID.SelectedItem = txtUserID.Text
            ' Marking the form modified tells the rest of the form that the imported list differs
            ' from what the device holds.
            m_IsModify = True
            m_UserIDRead = True
        End If
        End Using
    End Sub

    Private Sub dgvStationUser_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvUser.CellEndEdit, dgvStation.CellEndEdit
        Dim s As String

        ' The whole value is checked, including its length.
        s = sender.Item(e.ColumnIndex, e.RowIndex).Value
        Dim onlyDisplay = True
        Dim quotes = True
        If Not checkE2string(s, onlyDisplay, quotes) Then
            'invalid code charactor was included!
            sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Red
        Else
            If Len(s) > 16 Then
                sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.Red
            Else
                sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub dgvStationUser_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvUser.EditingControlShowing, dgvStation.EditingControlShowing
        ' The editing TextBox can be reused between cells. Removing each handler before adding it
        ' keeps a handler from being attached twice, which would run the check and label updates
        ' repeatedly per keystroke. Only column 1, the name column, is filtered.
        If sender.CurrentCell.ColumnIndex = 1 And e.Control IsNot Nothing Then
            Dim tbx As TextBox = CType(e.Control, TextBox)
            RemoveHandler tbx.KeyPress, AddressOf StationUserChrCheck
            RemoveHandler tbx.TextChanged, AddressOf lblSpaceCountUpdate
            RemoveHandler tbx.LostFocus, AddressOf lblSpaceCountClear
            AddHandler tbx.KeyPress, AddressOf StationUserChrCheck
            AddHandler tbx.TextChanged, AddressOf lblSpaceCountUpdate
            AddHandler tbx.LostFocus, AddressOf lblSpaceCountClear
        End If
    End Sub

    Private Sub StationUserChrCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True) Then
            'code charactor was included
            If Len(sender.text) > 15 And Asc(e.KeyChar) <> 8 Then
                ' Clearing KeyChar and setting Handled both stop the character from reaching the
                ' TextBox.
                e.KeyChar = ""
                e.Handled = True
                Beep()
            End If
        Else
            'invalid code charactor was included!
            e.KeyChar = ""
            e.Handled = True
            Beep()
        End If
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim dlgRes As DialogResult
        Dim Starttime As Date

        dlgRes = MsgBox(g_ClsAppMessage.GetMessage("Message656"), MsgBoxStyle.OkCancel)
        ' Cancel leaves the device untouched. Only OK goes on to the factory reset.
        If dlgRes = DialogResult.Cancel Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Dim _Device As GXForce
        _Device = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

        ' The EEPROM write, wait and read-back run only when the reset reports RET_NORMAL.
        ' ToEditMode and the cursor reset below run either way.
        If _Device.RecoveryFactorySettings() = RET_NORMAL Then
            _Device.EEPROMWrite()
            Starttime = Now
            ' The three-second wait gives the device time after the EEPROM write before parameters
            ' are read back. DoEvents keeps the form repainting during the wait.
            Do While DateDiff(DateInterval.Second, Starttime, Now) < 3
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            _Device.getAllParameter()

            ' Re-running the load handler refills every control from the freshly read parameters.
            frmDevice_Load(sender, e)
        End If

        ToEditMode()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub btnResetAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetAlarm.Click
        Dim dlgRes As DialogResult
        Dim Starttime As Date
        Dim Ret As Boolean = False

        dlgRes = MsgBox(g_ClsAppMessage.GetMessage("Message661"), MsgBoxStyle.OkCancel)
        If dlgRes = DialogResult.Cancel Then Exit Sub

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim _Device As GXForce
            _Device = g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text)

            ' Unlike the factory restore, initSensor and ToEditMode run only when the alarm reset
            ' succeeds.
            If _Device.RecoveryAlarmSettings() = RET_NORMAL Then
                _Device.EEPROMWrite()
                Starttime = Now
                Do While DateDiff(DateInterval.Second, Starttime, Now) < 3
                    Threading.Thread.Sleep(10)
                    Application.DoEvents()
                Loop
                _Device.getAllParameter()

                initSensor()

                ToEditMode()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Any exception is reported, and the cursor is always restored and the device list
            ' refreshed.
            Me.Cursor = Cursors.Default

            ' The device list is refreshed even after a failure, so the main form reflects
            ' whatever state the device is now in.
            g_MainForm.RefreshDeviceList()
        End Try

    End Sub

    Private Function checkE2string(ByVal OrgStr As String, Optional ByVal OnlyDisplay As Boolean = False, Optional ByVal Quotes As Boolean = True) As Boolean
        Dim i As Integer
        Dim chr As Integer
        Dim allbytes As Integer
        Const SPACE As Integer = 32

        ' An empty string never enters the loop and so counts as valid; only the caller's length
        ' check limits it.
        checkE2string = True

        allbytes = Len(OrgStr)
        For i = 1 To allbytes
            chr = Asc(Mid(OrgStr, i, 1))
            ' A space passes anywhere but the first position, and also there when Space1stOK is
            ' set. For example, "A B" passes, but " AB" fails unless Space1stOK is true.
            If (i <> 1 Or Space1stOK) And chr = SPACE Then
                checkE2string = True
            ElseIf chr = 45 Then
                'hyphen (-)
                checkE2string = True
            ElseIf chr = 95 Then
                'underline (_)
                checkE2string = True
            ElseIf chr = 47 Then
                '"/"
                checkE2string = True
            ElseIf chr = 60 Or chr = 62 Then
                '"<,>"
                checkE2string = True
            ElseIf chr >= 48 And chr <= 57 Then
                ''0 ~ 9
                checkE2string = True
            ElseIf chr >= 65 And chr <= 90 Then
                'A ~Z
                checkE2string = True
            Else
                ' Lowercase letters and any other character fail, and the scan stops at the first
                ' one, so "Ab1" returns False at the "b".
                checkE2string = False
                Exit For
            End If
        Next
    End Function

    Private Sub chkLongLifeDisp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLongLifeDisp.CheckedChanged
        If chkLongLifeDisp.Checked Then
            chkLongEnagy.Visible = True
        Else
            chkLongEnagy.Visible = False
            ' The dependent box is unchecked as it is hidden, so its option can't stay selected
            ' while it can't be seen.
            chkLongEnagy.Checked = False
        End If
    End Sub

    Private Sub dudFs_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dudFs.SelectedItemChanged
        ' The load and m_DoNotExec guards keep value changes made by code from marking the form as
        ' modified; only user changes afterwards count.
        If Not m_DoneFormLoad Then Exit Sub
        If m_DoNotExec Then Exit Sub
        m_IsModify = True
    End Sub

End Class
