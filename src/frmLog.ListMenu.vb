' Controls the history list's context menu, deciding when its delete item is enabled and handling
' the deletion itself. The popup handler enables delete only when the last right-clicked list item
' is the selected one, the main form is idle, no download runs, and neither the selected tree
' node, its parent nor the selected list item carries the protected image. The click handler
' repeats those selection checks, then asks for a password and a confirmation before calling
' deleteHistoryList. Polling is suspended for the whole deletion and restored afterwards.
#Region "Import"
Imports System.Drawing.Printing
#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with ImageIndex on tree nodes and list items; a match on the node, its parent or
    ''' the item blocks deletion.
    ''' </summary>
    Private Const LVM_HISTORY_LOGNO_COL As Integer = 12

#Region "Function/Sub"
    Private Sub mnuList_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuList.Popup
        Dim objParent As TreeNode

        ' Delete applies only when the item under the last click is the one recorded as selected.
        If m_lastSelectedListItem IsNot m_lastClickListItem Then
            mniDeleteList.Enabled = False
        Else
            ' Deletion is allowed only in the STANDBY or POLLING_STOPPED states.
            If g_MainForm.Status <> frmMain.EnumStatus.STANDBY And g_MainForm.Status <> frmMain.EnumStatus.POLLING_STOPPED Then
                mniDeleteList.Enabled = False
            Else
                If g_MainForm.checkStatus(BaseDevice.EnumStatus.Download) Then
                    mniDeleteList.Enabled = False
                Else
                    ' The index guard protects the Items lookup below; for example, with 3 items
                    ' and index 3, 2 < 3 disables delete.
                    If tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
                        mniDeleteList.Enabled = False
                    Else
                        If tvwHistory.SelectedNode.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                            mniDeleteList.Enabled = False
                        Else
                            If lvwHistory.Items.Item(m_lastSelectedIndex).ImageIndex = LVM_HISTORY_LOGNO_COL Then
                                mniDeleteList.Enabled = False
                            Else
                                ' A top-level node has no parent, so only its own image and the
                                ' item's image decide.
                                objParent = tvwHistory.SelectedNode.Parent
                                If objParent Is Nothing Then
                                    mniDeleteList.Enabled = True
                                Else
                                    If objParent.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                                        mniDeleteList.Enabled = False
                                    Else
                                        mniDeleteList.Enabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub mniDeleteList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDeleteList.Click
        Dim strString As String
        ' A nonzero result aborts before the Try, so the Finally that re-enables polling does not
        ' run.
        If g_MainForm.PollingEnable(False) <> 0 Then
            Exit Sub
        End If

        Try
            ' The popup checks are repeated because the selection or list may have changed since
            ' the menu opened.
            If tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
                Exit Sub
            End If

            If tvwHistory.SelectedNode.ImageIndex = LVM_HISTORY_LOGNO_COL Then Exit Sub

            If lvwHistory.Items(m_lastSelectedIndex).ImageIndex = LVM_HISTORY_LOGNO_COL Then 'A03
                Exit Sub
            End If

            Dim objParent As TreeNode
            objParent = tvwHistory.SelectedNode.Parent
            If Not objParent Is Nothing Then
                If objParent.ImageIndex = LVM_HISTORY_LOGNO_COL Then Exit Sub
            End If


            Dim blnIsClearAllData As Boolean

            Dim dlg As frmPassword = Nothing
            Dim ret As DialogResult
            Try
                dlg = New frmPassword
                ret = dlg.ShowDialog()
                ' Cancel on the password dialog stops everything; Yes sets the clear-all flag.
                If ret = Windows.Forms.DialogResult.Cancel Then Exit Sub
                If ret = Windows.Forms.DialogResult.Yes Then
                    blnIsClearAllData = True
                Else
                    blnIsClearAllData = False
                End If
                dlg.Dispose()

                strString = g_ClsAppMessage.GetMessage("Message014")
                If MessageBox.Show(strString, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                deleteHistoryList()

            Catch ex As Exception
                ' Errors are logged with their stack trace and shown as a generic message.
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                strString = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(strString, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Finally
                If dlg IsNot Nothing Then dlg.Dispose()
            End Try
        Finally
            ' Runs on every exit once polling was disabled, including the early Exit Sub paths.
            g_MainForm.PollingEnable(True)
        End Try

    End Sub
#End Region

End Class
