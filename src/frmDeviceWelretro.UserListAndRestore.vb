' Imports a user list, validates and restricts ID text in the user and station grids, restores
' factory or alarm defaults on the connected device, and validates the wake-up time entry. Import
' fills dgvUser and cmbUserID from a separator-delimited file and colors each ID red or white
' using checkE2string plus a 16-character limit. The same two rules color a cell after editing,
' while StationUserChrCheck filters keys during editing. Both restore buttons confirm first, find
' the device by the header serial number and model, write EEPROM, wait about three seconds while
' pumping messages, then re-read every parameter.
Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    '    Welretro(Form1)  00-09-12  --------------------------------------------------------------
    '   UserID(Calibration Station User)インポート
    '   【機能】 - 呼出元
    '       ■ユーザーIDのインポート
    '   【動作】 - 処理
    '       ①ファイルOpen
    '       ②Name, ID, PWd(,Alias) 表示 / cmbCalUserID追加
    '       ③(pwd24が1の場合、)ID,Name,PW表示禁止文字チェック/黄色表示
    '       ⑤cmbUserIDにDefault表示
    '   【備考】

    Private Sub btnUserImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserImport.Click
        Dim RName() As String
        Dim strfilename As String
        Dim I, J As Integer

        '①ファイルOpen
        Using dlg As OpenFileDialog = New OpenFileDialog()
        dlg.InitialDirectory = StartupDirectory
        dlg.Filter = "All files (*.*)|*.*|Comma separated (*.csv)|*.csv"
        ' Index 2 selects the second filter pair, so the dialog opens showing only .csv files.
        dlg.FilterIndex = 2
        dlg.RestoreDirectory = True

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim filereader As System.IO.StreamReader
            ' The file is read in the system ANSI code page the export writes; any character outside
            ' the allowed ASCII set later fails checkE2string and the cell turns red.
            filereader = New System.IO.StreamReader(dlg.FileName, System.Text.Encoding.Default)
            Try
            dgvUser.Rows.Clear()
            cmbUserID.Items.Clear()

            I = 0
            Do
                '②Name, ID, PWd(,Alias) 表示 / cmbCalUserID追加
                strfilename = filereader.ReadLine()
                If strfilename Is Nothing Then
                    Exit Do
                Else
                    'csvのデータを分割
                    RName = strfilename.Split(CChar(separator))
                    ' Continue Do skips the I += 1 below, so a skipped line uses no row number and
                    ' leaves no gap.
                    If RName.Length < 2 Then Continue Do

                    dgvUser.Rows.Add()
                    ' Column 0 holds a 1-based row number.
                    dgvUser(0, I).Value = I + 1
                    ' The first CSV field is dropped and the ID starts at field 1. A line without
                    ' the separator has no RName(1) and is skipped above.
                    dgvUser(1, I).Value = RName(1)

                    For J = 2 To RName.Length - 1
                        ' Fields after the ID are joined back with the separator, so the ID keeps
                        ' any separators it contained. For example, with a comma separator,
                        ' "3,ADMIN,X" becomes "ADMIN,X", and the comma then fails checkE2string.
                        dgvUser(1, I).Value = dgvUser(1, I).Value & separator() & RName(J)
                    Next

                    cmbUserID.Items.Add(dgvUser(1, I).Value)
                End If
                '    UserName/ID=User

                I += 1
                ' Stops after 128 rows have been added, which caps the list at 128 users. Any
                ' further lines in the file are ignored.
                If I > 127 Then
                    Exit Do
                End If
            Loop
            Finally
            filereader.Close()
            End Try

            '③(pwd24が1の場合、)ID,Name,PW表示禁止文字チェック/黄色表示
            Dim OnlyDisplay As Boolean = True
            Dim Quotes As Boolean = True
            For I = 0 To dgvUser.Rows.Count - 1
                ' Or evaluates both sides. A cell turns red if any character is disallowed or the
                ' ID is longer than 16 characters; for example, "OPERATOR_01" (11 characters)
                ' stays white.
                If checkE2string(dgvUser(1, I).Value, OnlyDisplay, Quotes) = False _
                   Or 16 < Len(dgvUser(1, I).Value) Then
                    dgvUser(1, I).Style.BackColor = System.Drawing.Color.Red

                Else
                    dgvUser(1, I).Style.BackColor = System.Drawing.Color.White
                End If
            Next
            btnUserExport.Enabled = True
            cmbUserID.Visible = True
            ' Tries to show the form's current user ID as the selection in the freshly loaded
            ' combo.
            cmbUserID.SelectedItem = txtUserID.Text
            m_IsModify = True
            m_UserIDRead = True '// So that the user ID isn't reset when showing one item. N.B. もっとスマートな方法を思いつくまで、緊急避難的な措置です。 2009.09.12

        End If
        End Using
    End Sub

    Private Sub dgvStationUser_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvUser.CellEndEdit, dgvStation.CellEndEdit
        Const OnlyDisplay As Boolean = True
        Const Quotes As Boolean = True
        Dim strTmp As String

        ' The whole cell value is checked; the cell value itself is not truncated.
        strTmp = CType(sender.Item(e.ColumnIndex, e.RowIndex).Value, String)

        If checkE2string(strTmp, OnlyDisplay, Quotes) = False Then
            sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = System.Drawing.Color.Red
        Else
            If Len(strTmp) > 16 Then
                sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = System.Drawing.Color.Red

            Else
                sender.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = System.Drawing.Color.White
            End If
        End If
    End Sub

    Private Sub dgvStationUser_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvUser.EditingControlShowing, dgvStation.EditingControlShowing
        ' The grid reuses one editing TextBox across edits, so each handler is removed before it
        ' is added. Without that, every edit would attach another copy and each key would be
        ' checked several times. Only column 1 gets these handlers.
        If sender.CurrentCell.ColumnIndex = 1 And e.Control IsNot Nothing Then
            Dim tb As TextBox = CType(e.Control, TextBox)
            RemoveHandler tb.KeyPress, AddressOf StationUserChrCheck
            RemoveHandler tb.TextChanged, AddressOf lblSpaceCountUpdate
            RemoveHandler tb.LostFocus, AddressOf lblSpaceCountClear
            AddHandler tb.KeyPress, AddressOf StationUserChrCheck
            AddHandler tb.TextChanged, AddressOf lblSpaceCountUpdate
            AddHandler tb.LostFocus, AddressOf lblSpaceCountClear

        End If
    End Sub

    Private Sub StationUserChrCheck(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' A key that CheckE2Chr rejects is swallowed with a beep before it reaches the text box.
        If g_ClsOther.CheckE2Chr(Asc(e.KeyChar), True, True) = False Then
            e.KeyChar = ""
            e.Handled = True
            Beep()
        Else
            ' Once the text already holds 16 characters, every key except backspace (code 8) is
            ' swallowed. This keeps typed input within the same 16-character limit that
            ' CellEndEdit enforces.
            If Len(sender.text) > 15 And Not Asc(e.KeyChar) = 8 Then
                e.KeyChar = ""
                e.Handled = True
                Beep()
            End If
        End If
    End Sub

    Private Sub btnRestore_Click(sender As System.Object, e As System.EventArgs) Handles btnRestore.Click
        Dim dev As Welretro
        Dim msg As String
        Dim dr As DialogResult
        Dim mintTime As DateTime

        Try
            '[Message 656]The current setting of '* * * * * * ' will be returned to the default value. Is this OK? 
            msg = g_ClsAppMessage.GetMessage("Message656")
            dr = CType(MsgBox(msg, MsgBoxStyle.OkCancel), DialogResult)
            If dr = Windows.Forms.DialogResult.Cancel Then
                ' Returning inside Try still runs Finally, so the cursor is reset on cancel as
                ' well.
                Return
            End If

            Me.Cursor = Cursors.WaitCursor
            dev = CType(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), Welretro)
            ' Writing, waiting and reloading happen only when RecoveryFactorySettings returns 0.
            ' ToEditMode runs whatever it returns.
            If dev.RecoveryFactorySettings() = 0 Then
                dev.EEPROMWrite()

                mintTime = Now
                ' Sleeping in 10 ms steps with DoEvents keeps the form responsive for roughly
                ' three seconds before the parameters are read back.
                Do
                    System.Threading.Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                    If DateDiff(DateInterval.Second, mintTime, Now()) >= 3 Then
                        Exit Do
                    End If
                Loop

                dev.getAllParameter()
                ' Re-running the load handler refreshes every control from the parameters just
                ' read.
                frmDevice_Load(sender, e)
            End If
            ToEditMode()
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnResetAlarm_Click(sender As System.Object, e As System.EventArgs) Handles btnResetAlarm.Click
        Dim dev As Welretro
        Dim msg As String
        Dim dr As DialogResult
        Dim Errorflg As Boolean = False
        Dim ClickTime As DateTime

        ' The Catch shows any exception to the user, and the Finally block
        ' still runs.
        Try
            '[Message 661]The current ETV setting of '* * * * * * ' will be returned to the default value. Is this OK? 
            msg = g_ClsAppMessage.GetMessage("Message661")
            dr = CType(MsgBox(msg, MsgBoxStyle.OkCancel), DialogResult)
            If dr = Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            Me.Cursor = Cursors.WaitCursor
            dev = CType(g_Cradles.DeviceBySerialNo(txtHeaderSerialNo.Text, txtHeaderModel.Text), Welretro)
            ' Unlike btnRestore_Click, this handler calls ToEditMode only when
            ' RecoveryAlarmSettings returns 0.
            If dev.RecoveryAlarmSettings() = 0 Then
                dev.EEPROMWrite()

                ClickTime = Now
                Do
                    System.Threading.Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                    If DateDiff(DateInterval.Second, ClickTime, Now()) >= 3 Then
                        Exit Do
                    End If
                Loop

                dev.getAllParameter()
                initSensor()
                ToEditMode()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
            ' The device list in the main form is refreshed on every path, including cancel and
            ' exceptions.
            g_MainForm.RefreshDeviceList()
        End Try
    End Sub

    Private Function checkE2string(ByVal OrgStr As String, _
                                   Optional ByVal OnlyDisplay As Boolean = False, _
                                   Optional ByVal Quotes As Boolean = True) As Boolean

        '//=============================================================================================
        '/    名称: checkE2string
        '//---------------------------------------------------------------------------------------------
        Dim CheckOK = True
        Dim I As Integer
        Dim J As Integer
        Dim chk As Boolean
        Const C_Hyphen As Integer = 45
        Const C_Slash As Integer = 47
        Const C_Less As Integer = 60
        Const C_Greater As Integer = 62
        Const C_Under As Integer = 95

        '一文字づつチェック
        For I = 1 To Len(OrgStr)
            chk = False

            J = Asc(Mid$(OrgStr, I, 1))

            '③禁止文字以外 以下を含む
            ' _ - / < >
            ' 0-9
            ' A-Z

            '先頭スペース
            If (Not (I = 1) Or Space1stOK) And (J = 32) Then '先頭以外 + 先頭可
                chk = True
            ElseIf (J = C_Hyphen) Then  '先頭以外 + 先頭可
                chk = True
            ElseIf (J = C_Under) Then  '先頭以外 + 先頭可
                chk = True
            ElseIf (J = C_Slash) Then  '先頭以外 + 先頭可
                chk = True
            ElseIf (J = C_Less) Or (J = C_Greater) Then  '先頭以外 + 先頭可
                chk = True
            ElseIf (J >= 48) And (J <= 57) Then '0123456789
                chk = True
            ElseIf (J >= 65) And (J <= 90) Then 'A-Z
                chk = True
            Else
                chk = False
            End If
            If chk = False Then
                CheckOK = False
                ' The check stops at the first disallowed character.
                GoTo procCheckFinish
            End If
        Next I

procCheckFinish:
        Return CheckOK

    End Function
    Private Sub dtpPump_ValueChanged(sender As Object, e As System.EventArgs) Handles dtpBattery.ValueChanged
        ' Changes while the form is still loading, or while m_DoNotExec is set, do not mark the
        ' form as modified.
        If m_DoneFormLoad = False Then Exit Sub
        If m_DoNotExec Then Exit Sub
        m_IsModify = True
    End Sub

    Private Sub txtWakeup_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtWakeup.Validating

        Dim strSec As String
        Dim strMin As String
        Dim tmpHour As Integer
        Dim tmpMin As Integer
        Dim strYYYY As String
        Dim strWork As String

        '[V01.00]時刻のチェックを追加 

        strWork = sender.Text
        If strWork = "" Then
            ' An empty entry is replaced by all zeros and accepted without further checks.
            sender.Text = "0000000000"
            Exit Sub
        End If
        strYYYY = Mid(strWork, 1, 2)
        strSec = Mid(strWork, 3, 2)
        strMin = Mid(strWork, 5, 2)
        tmpHour = Val(Mid(strWork, 7, 2))
        tmpMin = Val(Mid(strWork, 9, 2))
        strSec = "20" & strYYYY & "/" & strSec & "/" & strMin

        '入力時刻チェック①(日付)
        If (Not IsDate(strSec)) And (Mid(strWork, 1, 6) <> "000000") Then
            e.Cancel = True
        Else
            If Mid(strWork, 1, 6) <> "000000" Then
                ' The date is known to be valid here. Validation is cancelled when today is later
                ' than it; today itself passes.
                If Now.Date.CompareTo(CDate(strSec)) > 0 Then GoTo EndGate1 Else GoTo EndGate
EndGate1:
                e.Cancel = True
            End If
EndGate:
        End If

        '入力時刻チェック②(分)
        If (tmpHour > 24) Then e.Cancel = True
        If (tmpMin > 59) Then e.Cancel = True

    End Sub
End Class
