' Lets the user choose a drive and folder, lists the log files there that pass the two filter
' check boxes, and reads each checked file. Choosing a drive sets Dir1.Path, whose Change event
' rebuilds List1 and stores the folder, with a trailing backslash, in g_Drive. cmdRead then joins
' g_Drive to each checked name. The filter states are saved in g_Setting. g_isCancel ends as True
' on Cancel and False after a read.
Imports System.IO

Public Class frmRead
    ''' <summary>
    ''' Also makes chkAll_CheckedChanged return early while the drive is being put back.
    ''' </summary>
    Private m_RestoringDrive As Boolean
    Private Sub frmRead_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_RestoringDrive = False
        Me.Font = g_Setting.Font
        ' Keeps only the first two characters of the drive entry and adds a backslash, e.g. "c:
        ' [System]" becomes "c:\".
        g_Drive = Microsoft.VisualBasic.Left(Drive1.Drive, 2) & "\"
        Drive1.Drive = g_Drive
        chkTXT.Checked = g_Setting.frmNetwork_chkTest
        chkDAT.Checked = g_Setting.frmNetwork_chkLog
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        g_isCancel = True
        Me.Close()
    End Sub

    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        Dim frm As New frmWaiting
        Me.Cursor = Cursors.WaitCursor
        Me.AddOwnedForm(frm)
        frm.Show()
        frm.Refresh()

        Dim i As Integer
        Dim sFileName As String
        Dim Model, SN As String
        ' Each branch below must match a filter in Dir1_Change, since only listed names can be
        ' checked here.
        For i = 0 To List1.CheckedItems.Count - 1
            sFileName = List1.CheckedItems(i)

            If sFileName.ToUpper.EndsWith(".DAT") Then
                ' Dir1_Change lists a .DAT name only if it has a space. So "GX-Force 12345.DAT"
                ' gives Model "GX-Force", then SN "12345.DAT", and after cutting four characters
                ' SN is "12345".
                Model = Mid(sFileName, 1, InStr(sFileName, " ") - 1)
                SN = Mid(sFileName, InStr(sFileName, " ") + 1)
                SN = Mid(SN, 1, Len(SN) - 4)
                If Model = "GX-Force" Then
                    Dim device As New DockingE2.GXForce
                    device.Model = Model
                    device.SerialNo = SN
                    device.ReadLog(g_Drive & sFileName)
                    device = Nothing
                ElseIf is04(Model) Then
                    Dim device As New DockingE2.Welretro(Model)
                    device.Model = Model
                    device.SerialNo = SN
                    device.ReadLog(g_Drive & sFileName)
                    device = Nothing
                ElseIf isGW3(Model) Then
                    Dim device As New DockingE2.GW3("")
                    device.Model = Model
                    device.SerialNo = SN
                    device.ReadLog(g_Drive & sFileName)
                    device = Nothing
                End If
            Else
                ' Any other checked name is an SDM- .BIN entry. The folder and the name are passed
                ' separately.
                ReadLogBin(g_Drive, sFileName)
            End If
            ' Lets the waiting form repaint between files.
            System.Windows.Forms.Application.DoEvents()
        Next
        frm.Dispose()
        Me.Cursor = Cursors.Default
        g_isCancel = False
        Me.Close()
    End Sub

    Private Sub Drive1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive1.SelectedIndexChanged
        If m_RestoringDrive = True Then Return
        On Error GoTo DriveError
        cmdRead.Enabled = False
        ' A drive entry longer than two characters includes a label, so only "x:" is kept. If
        ' setting the path fails, control goes to DriveError.
        If Len(Drive1.Drive) > 2 Then
            Dir1.Path = Microsoft.VisualBasic.Left(Drive1.Drive, 2)
        Else
            Dir1.Path = Drive1.Drive
        End If
        Exit Sub
DriveError:
        ' Setting Drive1.Drive raises SelectedIndexChanged again. m_RestoringDrive stops that nested call,
        ' and the list falls back to the last drive that worked.
        m_RestoringDrive = True
        Drive1.Drive = g_Drive
        m_RestoringDrive = False
    End Sub

    Private Sub Dir1_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.Change
        Try

            Dim inputs As String
            Dim pos As Integer

            ' Dir with a path returns the first file name. Each later Dir() with no arguments
            ' returns the next one, until it returns an empty string.
            inputs = Dir(Dir1.Path & "\", vbNormal)

            List1.Items.Clear()

            Do Until inputs = vbNullString
                If inputs <> "." And inputs <> ".." Then
                    Dim ext As String = System.IO.Path.GetExtension(inputs)
                    ' chkTXT controls the binary files: names starting with "SDM-" and ending in
                    ' .BIN, in any case.
                    If chkTXT.Checked AndAlso Mid(inputs, 1, 4).ToUpper = "SDM-" AndAlso ext.ToUpper = ".BIN" Then
                        List1.Items.Add(inputs)
                    End If

                    pos = InStr(inputs, " ")
                    ' chkDAT controls .DAT files with a space. The text before the first space
                    ' must be one of the models cmdRead_Click can handle.
                    If chkDAT.Checked AndAlso ext.ToUpper = ".DAT" AndAlso pos <> 0 Then
                        Dim model As String = Mid(inputs, 1, pos - 1)
                        If model = "GX-Force" Then
                            List1.Items.Add(inputs)
                        ElseIf is04(model) Then
                            List1.Items.Add(inputs)
                        ElseIf isGW3(model) Then
                            List1.Items.Add(inputs)
                        End If
                    End If

                End If
                inputs = Dir()
            Loop

            ' g_Drive holds the whole folder path, not only the drive, so cmdRead_Click reads from
            ' the folder shown.
            g_Drive = Dir1.Path & "\"

            ' The list was just rebuilt with nothing checked, so the select-all box and the Read
            ' button are reset to match.
            chkAll.Checked = False
            cmdRead.Enabled = False
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        If m_RestoringDrive = True Then Return
        Dim i As Integer
        For i = 0 To List1.Items.Count - 1
            List1.SetItemChecked(i, chkAll.Checked)
        Next
    End Sub

    Private Sub List1_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles List1.ItemCheck
        ' ItemCheck fires before the change takes effect, so CheckedItems.Count is still the old
        ' count. Going from 0 to 1 enables Read, and going from 1 to 0 disables it.
        If List1.CheckedItems.Count = 0 AndAlso e.NewValue = CheckState.Checked Then
            cmdRead.Enabled = True
        ElseIf List1.CheckedItems.Count = 1 AndAlso e.NewValue = CheckState.Unchecked Then
            cmdRead.Enabled = False
        End If
    End Sub

    Private Sub chkTXT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTXT.CheckedChanged
        g_Setting.frmNetwork_chkTest = chkTXT.Checked
        ' Rebuilds the list under the new filter. This also happens when the form loads and sets
        ' the box.
        Dir1_Change(sender, e)
    End Sub

    Private Sub chkDAT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDAT.CheckedChanged
        g_Setting.frmNetwork_chkLog = chkDAT.Checked
        Dir1_Change(sender, e)
    End Sub
End Class
