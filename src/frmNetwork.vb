''' <summary>
''' Stations on the network: holds the registered station addresses (kept in
''' g_Setting.frmNetwork_AddGrourp, comma separated; an entry with "*" is an address group whose
''' "*" runs from 0 to 254), opens frmNetSearch for them and lists what it found (address and
''' serial number). Nothing is read into the database here, so it leaves g_isCancel True.
''' </summary>
Public Class frmNetwork

    ''' <summary>Registered single addresses, passed to frmNetSearch.regIPs.</summary>
    Friend regIPs As New System.Collections.ArrayList
    ''' <summary>Registered address groups with "*", passed to frmNetSearch.AddressGroup.</summary>
    Friend AddressGroup As New System.Collections.ArrayList
    ''' <summary>Addresses and serial numbers of the stations found, at the same indexes.</summary>
    Friend foundIPs As New System.Collections.ArrayList
    Friend foundINs As New System.Collections.ArrayList

    Private Sub frmNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        g_isCancel = True

        lstAddress.Items.Clear()
        For Each adr As String In Split(g_Setting.frmNetwork_AddGrourp, ",")
            If Trim(adr) <> "" Then lstAddress.Items.Add(Trim(adr))
        Next
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim adr As String = Trim(txtAddress.Text)
        If adr = "" OrElse lstAddress.Items.Contains(adr) Then Exit Sub
        lstAddress.Items.Add(adr)
        txtAddress.Text = ""
        SaveAddresses()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstAddress.SelectedIndex < 0 Then Exit Sub
        lstAddress.Items.RemoveAt(lstAddress.SelectedIndex)
        SaveAddresses()
    End Sub

    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress.KeyPress
        ' Digits, dots, "*" and backspace only, as an address or address group is typed.
        Select Case e.KeyChar
            Case "0"c To "9"c, "."c, "*"c, Chr(8)
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub SaveAddresses()
        Dim s As String = ""
        For Each adr As String In lstAddress.Items
            If s <> "" Then s &= ","
            s &= adr
        Next
        g_Setting.frmNetwork_AddGrourp = s
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        regIPs.Clear()
        AddressGroup.Clear()
        For Each adr As String In lstAddress.Items
            If InStr(adr, "*") > 0 Then
                AddressGroup.Add(adr)
            Else
                regIPs.Add(adr)
            End If
        Next

        Dim frm As New frmNetSearch
        frm.regIPs.AddRange(regIPs)
        frm.AddressGroup.AddRange(AddressGroup)
        frm.ShowDialog(Me)

        ' The search's threads may still add while the dialog closes after an abort, so the lists
        ' are copied once it is closed.
        foundIPs.Clear()
        foundINs.Clear()
        foundIPs.AddRange(frm.foundIPs)
        foundINs.AddRange(frm.foundINs)
        frm.Dispose()

        lvwFound.Items.Clear()
        For i As Integer = 0 To foundIPs.Count - 1
            Dim item As ListViewItem = lvwFound.Items.Add(CStr(foundIPs(i)))
            item.SubItems.Add(Trim(CStr(foundINs(i))))
        Next
        lblFound.Text = CStr(foundIPs.Count) & g_ClsAppMessage.GetMessage("foundMsg")
    End Sub

End Class
