' Exports and imports the user-name list in the dgvUser grid as separated text, and checks station
' and user names while they are typed and after each edit. It also restores a GW3 device to
' factory or alarm settings and checks the wakeup field. Imported and edited names go through
' checkE2string and a 16-character limit, and invalid cells turn red. Both restore handlers follow
' the same order: confirm, look up the device from the header serial and model boxes, run the
' recovery call, write the EEPROM, wait about three seconds, then re-read all parameters.
Option Explicit On
Imports DockingE2.General
Imports System.IO
Imports System.Threading

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one line per grid row, column 0 then the separator then column 1, in the system
    ''' default encoding; for example row 1 named ABC becomes 1, separator, ABC, CRLF. Closing the
    ''' writer also closes the FileStream.
    ''' </summary>
    Private Sub btnUserExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUserExport.Click
        Dim line As String
        Dim SFD As New System.Windows.Forms.SaveFileDialog
        SFD.InitialDirectory = StartupDirectory
        SFD.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        SFD.FilterIndex = 2
        SFD.RestoreDirectory = True
        SFD.FileName = "User.csv"

        If SFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim F As FileStream = New FileStream(SFD.FileName, FileMode.Create)
            Dim SW As StreamWriter = New StreamWriter(F, System.Text.Encoding.Default)
            For i = 0 To dgvUser.Rows.Count - 1

                line = dgvUser.Rows(i).Cells(0).Value & separator() _
                & dgvUser.Rows(i).Cells(1).Value & vbCrLf
                SW.Write(line)

            Next
            SW.Close()
            MsgBox("Export Complete")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds dgvUser and cmbUserID from a file, renumbering rows from 1 and ignoring each line's
    ''' first field, then marks invalid names and sets the modified and user-ID-read flags.
    ''' </summary>
    Private Sub btnUserImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUserImport.Click
        Dim line As String
        Dim token() As String
        Dim j As Integer

        Dim OFD As New System.Windows.Forms.OpenFileDialog
        OFD.InitialDirectory = StartupDirectory
        OFD.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        OFD.FilterIndex = 2
        OFD.RestoreDirectory = True

        If OFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim F As StreamReader = New StreamReader(OFD.FileName, System.Text.Encoding.Default)
            Try
            dgvUser.Rows.Clear()
            cmbUserID.Items.Clear()
            Dim r As Integer = 0
            Do
                line = F.ReadLine
                If line Is Nothing Then Exit Do

                token = line.Split(separator())
                ' A line with no separator is skipped and does not use up a row number.
                If token.Length < 2 Then Continue Do
                dgvUser.Rows.Add()
                dgvUser.Item(0, r).Value = r + 1
                dgvUser.Item(1, r).Value = token(1)
                For j = 2 To token.Length - 1
                    dgvUser.Item(1, r).Value = dgvUser.Item(1, r).Value & separator() & token(j)
                Next
                cmbUserID.Items.Add(dgvUser.Item(1, r).Value)

                r = r + 1
                ' Reading stops once 128 rows are filled (r reaches 128), and the rest of the file
                ' is ignored.
                If r > 127 Then Exit Do
            Loop
            Finally
                ' The reader is closed even if filling the grid throws.
                F.Close()
            End Try
            Dim OnlyDisplay As Boolean = True
            Dim Quotes As Boolean = True
            For i = 0 To dgvUser.Rows.Count - 1
                ' A name is red if it has a disallowed character or is longer than 16; Or
                ' evaluates both tests.
                If Not checkE2string(dgvUser.Item(1, i).Value, OnlyDisplay, Quotes) Or Len(dgvUser.Item(1, i).Value) > 16 Then
                    dgvUser.Item(1, i).Style.BackColor = Color.Red
                Else
                    dgvUser.Item(1, i).Style.BackColor = Color.White
                End If
            Next
            btnUserExport.Enabled = True
            cmbUserID.Visible = True
            cmbUserID.SelectedItem = txtUserID.Text
            m_IsModify = True
            m_UserIDRead = True
        End If
    End Sub


    ''' <summary>
    ''' Shared by dgvStation and dgvUser, with sender as the late-bound grid, so any edited cell is
    ''' checked by the same rules as imported names.
    ''' </summary>
    Private Sub dgvStationUser_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvStation.CellEndEdit _
        , dgvUser.CellEndEdit

        Dim ColIndex As Integer = e.ColumnIndex
        Dim RowIndex As Integer = e.RowIndex
        Dim Str As String
        Dim OnlyDisplay As Boolean = True
        Dim Quotes As Boolean = True
        'Check valid character
        Str = sender.Item(ColIndex, RowIndex).Value

        If Not checkE2string(Str, OnlyDisplay, Quotes) Then
            sender.Item(ColIndex, RowIndex).Style.BackColor = Color.Red
        ElseIf (Len(Str) > 16) Then
            sender.Item(ColIndex, RowIndex).Style.BackColor = Color.Red
        Else
            sender.Item(ColIndex, RowIndex).Style.BackColor = Color.White
        End If
    End Sub
    ''' <summary>
    ''' Column 1 gets the key and space-count handlers. Each handler is removed before it is added
    ''' because the grid can reuse the same TextBox, and a second subscription would run every
    ''' handler twice.
    ''' </summary>
    Private Sub dgvStationUser_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvStation.EditingControlShowing _
    , dgvUser.EditingControlShowing

        If sender.CurrentCell.ColumnIndex = 1 And Not e.Control Is Nothing Then
            Dim tbControl As TextBox = CType(e.Control, TextBox)
            RemoveHandler tbControl.KeyPress, AddressOf StationUserChrCheck
            RemoveHandler tbControl.TextChanged, AddressOf lblSpaceCountUpdate
            RemoveHandler tbControl.LostFocus, AddressOf lblSpaceCountClear
            AddHandler tbControl.KeyPress, AddressOf StationUserChrCheck
            AddHandler tbControl.TextChanged, AddressOf lblSpaceCountUpdate
            AddHandler tbControl.LostFocus, AddressOf lblSpaceCountClear
        End If
    End Sub
    ''' <summary>
    ''' Blocks any key that CheckE2Chr rejects. Once the text already has 16 characters (Len &gt;
    ''' 15), it blocks every key except Backspace, so a 17th character cannot be typed.
    ''' </summary>
    Private Sub StationUserChrCheck(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True) Then
            If Len(sender.text) > 15 And Not (Asc(e.KeyChar) = Keys.Back) Then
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

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim dlgRes As DialogResult
        Dim Device As GW3

        dlgRes = MsgBox(g_ClsAppMessage.GetMessage("Message656"), MsgBoxStyle.OkCancel)

        If dlgRes = DialogResult.Cancel Then
            Exit Sub
        Else
            Me.Cursor = Cursors.WaitCursor
            Try

            ' If the device is not a GW3, DirectCast throws, and the Catch below shows the
            ' message.
            Device = DirectCast(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GW3)
            ' A nonzero return skips the write and reload with no message.
            If Device.RecoveryFactorySettings() = 0 Then
                Device.EEPROMWrite()
                Dim dtNow As Date = Now()
                ' Waits roughly three seconds while pumping messages so the window keeps
                ' repainting; other UI events can run during this wait.
                While DateDiff(DateInterval.Second, dtNow, Now()) < 3
                    Thread.Sleep(10)
                    Application.DoEvents()
                End While

                ' Re-reads the device and reloads the whole form so the controls show the restored
                ' values.
                Device.getAllParameter()
                frmDevice_Load(sender, e)
            End If

            ' Runs whether or not recovery returned 0, unlike the alarm reset below.
            ToEditMode()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works like the factory restore but reinitialises the sensor view, enters edit mode only on
    ''' success, and refreshes the main device list after any attempt that gets past the prompt.
    ''' </summary>
    Private Sub btnResetAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetAlarm.Click
        Dim dlgRes As DialogResult
        Dim Device As GW3

        Dim result As Boolean = False

        dlgRes = MsgBox(g_ClsAppMessage.GetMessage("Message661"), MsgBoxStyle.OkCancel)
        If dlgRes = DialogResult.Cancel Then
            Exit Sub
        Else
            Try
                Me.Cursor = Cursors.WaitCursor

                Device = DirectCast(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), GW3)
                If Device.RecoveryAlarmSettings() = 0 Then
                    Device.EEPROMWrite()
                    Dim dtNow As Date = Now()
                    While DateDiff(DateInterval.Second, dtNow, Now()) < 3
                        Thread.Sleep(10)
                        Application.DoEvents()
                    End While

                    Device.getAllParameter()
                    initSensor()
                    ToEditMode()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
                g_MainForm.RefreshDeviceList()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if every character is a space, - _ / &lt; &gt;, a digit or an uppercase
    ''' letter. Lowercase is rejected, and an empty string returns True. For example, AB 1 passes,
    ''' ab fails, and a leading space fails unless Space1stOK is set.
    ''' </summary>
    Private Function checkE2string(ByVal OrgStr As String, Optional ByVal OnlyDisplay As Boolean = False, Optional ByVal Quotes As Boolean = True) As Boolean
        Dim i As Integer
        Dim c As Integer
        Dim len_OrgStr As Integer

        checkE2string = True
        len_OrgStr = Len(OrgStr)
        For i = 1 To len_OrgStr
            c = Asc(Mid(OrgStr, i, 1))
            ' A space is allowed from the second character on, or in the first position when
            ' Space1stOK is set.
            If (Not i = 1 Or Space1stOK) And c = 32 Then ' space
                checkE2string = True
            ElseIf c = 45 Then  '-
                checkE2string = True
            ElseIf c = 95 Then  '_
                checkE2string = True
            ElseIf c = 47 Then  '/
                checkE2string = True
            ElseIf c = 60 Or c = 62 Then '<,>
                checkE2string = True
            ElseIf (c >= 48 And c <= 57) Then
                checkE2string = True
            ElseIf (c >= 65 And c <= 90) Then
                checkE2string = True

            Else
                ' The first bad character ends the scan with False.
                checkE2string = False
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Marks the form modified only after loading has finished and while m_DoNotExec is clear, so
    ''' values set in code do not count as user changes.
    ''' </summary>
    Private Sub dtpPump_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not m_DoneFormLoad Then
            Exit Sub

        ElseIf m_DoNotExec Then
            Exit Sub
        Else
            m_IsModify = True
        End If
    End Sub


    ''' <summary>
    ''' Expects YYMMDDhhmm, two digits per field. An empty box becomes all zeros, and a date part of
    ''' 000000 skips the date checks. A non-numeric hour or minute reads as 0 through Val.
    ''' </summary>
    Private Sub txtWakeup_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtWakeup.Validating
        Dim YY As String
        Dim MM As String
        Dim dd As String
        Dim hh As Integer
        Dim mi As Integer
        Dim exe As Boolean
        Dim wakeupString As String
        Dim actualDate As String
        Dim currentDate As Date

        wakeupString = sender.Text
        If wakeupString = "" Then
            sender.Text = "0000000000"
        Else
            YY = Mid(wakeupString, 1, 2)
            MM = Mid(wakeupString, 3, 2)
            dd = Mid(wakeupString, 5, 2)
            hh = Val(Mid(wakeupString, 7, 2))
            mi = Val(Mid(wakeupString, 9, 2))
            ' The two-digit year is placed in the 2000s before IsDate checks the combination.
            actualDate = "20" & YY & "/" & MM & "/" & dd

            If Not IsDate(actualDate) And Not Mid(wakeupString, 1, 6) = "000000" Then ' wrong date combination
                e.Cancel = True
            Else
                If Not Mid(wakeupString, 1, 6) = "000000" Then
                    currentDate = Now()
                    ' Cancels when the date is before today; today's date is accepted.
                    If currentDate.Date.CompareTo(CDate(actualDate)) > 0 Then
                        exe = 1
                    Else
                        exe = 0
                    End If
                    If exe Then
                        e.Cancel = True
                    End If
                End If
            End If
            ' Hour 24 passes and 25 or more cancels; minutes above 59 cancel.
            If hh > 24 Then e.Cancel = True
            If mi > 59 Then e.Cancel = True
        End If
    End Sub

End Class
