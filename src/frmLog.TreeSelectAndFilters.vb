Imports DockingE2.General
Imports Microsoft.Win32
Imports DockingE2.AppConstants
Imports JRO

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '//for Listview Comparer

    Private Sub tvwHistory_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwHistory.AfterSelect
        ' m_DoNotExec is set while the tree is being rebuilt, so selection changes raised during a
        ' rebuild must not refill the list or buttons.
        If m_DoNotExec = True Then Exit Sub

        Try

            ' The context menu is attached again on every selection, because chk_CheckedChanged
            ' and rdb_CheckedChanged clear the list before rebuilding the tree.
            Me.lvwHistory.ContextMenu = Me.mnuList

            '//Clear ListView
            Me.lvwHistory.Clear()

            '//Clear History Detail
            Me.ClearHistoryDetail()

            ' A node with children lists those children and disables the print panel. A leaf node
            ' loads its history records and enables it.
            If e.Node.GetNodeCount(False) > 0 Then

                '//Show All Items except Action of history.

                '//Clear ListView
                Me.lvwHistory.Clear()

                '//Define Column Header Text by First Node
                Select Case e.Node.FirstNode.Text
                    ' When the first child's text is one of these messages, sorting is turned off
                    ' so the children keep their tree order, and the single column uses String141.
                    Case g_ClsAppMessage.GetMessage("String061"), g_ClsAppMessage.GetMessage("String062"), g_ClsAppMessage.GetMessage("String063"), _
                        g_ClsAppMessage.GetMessage("String064"), g_ClsAppMessage.GetMessage("String065"), _
                        g_ClsAppMessage.GetMessage("String066"), g_ClsAppMessage.GetMessage("String069"), g_ClsAppMessage.GetMessage("String070"), _
                        g_ClsAppMessage.GetMessage("String080")
                        '//Sort Disabled

                        '//Prevent Sort with Date data
                        Me.lvwHistory.ListViewItemSorter = Nothing
                        Me.lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String141"), 200, HorizontalAlignment.Left)

                    Case Else
                        '//Othrrs.
                        '//Sort Enabled

                        '//Set ListView Sort Type to String Type.
                        Me.m_Comp.ColType = General.Comparer.SortType.ByString
                        '//Assign the comparer object to your ListView
                        Me.lvwHistory.ListViewItemSorter = Me.m_Comp

                        Me.lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String071"), 200, HorizontalAlignment.Left)
                End Select


                '//Add Each Metrix to ListView
                For Each tmpNode As TreeNode In e.Node.Nodes
                    Dim lvwItem As ListViewItem
                    ' Each list item takes its tree node's image, so the list icons match the
                    ' tree.
                    lvwItem = Me.lvwHistory.Items.Add(tmpNode.Text, tmpNode.ImageIndex)
                Next

                '//Disable Print Button
                Me.pnlButton.Enabled = False

                '//Set Last Selected Index
                Me.m_lastSelectedIndex = Me.lvwHistory.Items.Count

            Else
                '//Select by System Node. - All or History
                '************** ---> Select Specific Metrix

                '//Set ListView Sort Type to String Type.
                Me.m_Comp.ColType = General.Comparer.SortType.ByString
                '//Assign the comparer object to your ListView
                Me.lvwHistory.ListViewItemSorter = Me.m_Comp

                '//Refresh History List up to selected Matrix
                Me.RefreshHistoryList()

                '//Enable Print Button
                Me.pnlButton.Enabled = True

            End If

            ' Only these image indices enable the report button. Index 2 also needs a parent with
            ' image 5 or 6.
            Select Case Me.tvwHistory.SelectedNode.ImageIndex
                Case 22, 25, 28

                    '//Allow all report button on Metrix Name
                    Me.btnReport.Enabled = True

                Case 2

                    '//Allow all report button on Sensor Name
                    Me.btnReport.Enabled = True

                    ' A top-level node with image 2 has no parent and keeps the report button
                    ' enabled.
                    If Me.tvwHistory.SelectedNode.Parent Is Nothing Then Exit Select

                    Select Case Me.tvwHistory.SelectedNode.Parent.ImageIndex
                        ' Leaves the report button enabled.
                        Case 5, 6
                        Case Else
                            '//Disable Report
                            Me.btnReport.Enabled = False
                    End Select
                Case Else
                    '//Disable Report
                    Me.btnReport.Enabled = False
            End Select

            '//Save Last Selected Node
            Me.m_lastSelectedTree = e.Node

        Catch ex As Exception
            ' The full error goes to the log, and the user sees only the generic Message000.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every tree selection before the list is refilled, so no detail, print or certificate
    ''' button is left over from the previous entry.
    ''' </summary>
    Private Sub ClearHistoryDetail()
        '//Clear Log Header
        Me.lhdHeader.txtSerialNo.Clear()
        Me.lhdHeader.txtStationID.Clear()
        Me.lhdHeader.txtUserID.Clear()
        Me.lhdHeader.txtDateTime.Clear()
        Me.lhdHeader.txtSampleCount.Clear()
        Me.lhdHeader.txtSampleInterval.Clear()
        Me.lhdHeader.lvwSensor.Clear()
        Me.lhdHeader.txtOperator.Clear()

        '//Disable Print Control on Each PROCEDURES
        Me.lhdHeader.btnPrint.Enabled = False
        Me.lhdHeader.btnCertificate.Enabled = False

        '//Clear Top ContextMenu MenuItem
        Me.MenuItem1.Text = ""
        Me.MenuItem2.Text = ""
        Me.MenuItem4.Text = ""
        Me.MenuItem5.Text = ""
        Me.MenuItem6.Text = ""
        Me.MenuItem7.Text = ""
        Me.MenuItem8.Text = ""
        Me.MenuItem9.Text = ""
    End Sub

    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSerialNo.CheckedChanged, chkStationID.CheckedChanged, chkUserID.CheckedChanged
        If m_DoNotExec = True Then Exit Sub

        '//Prevent Recursive Call
        Try
            '//Set Recursive Call Prevention
            m_DoNotExec = True

            '//Clear TreeView Selected Node
            Me.tvwHistory.SelectedNode = Nothing

            '//Clear ListView
            Me.lvwHistory.Clear()
            '//Disable the Command Button
            Me.pnlButton.Enabled = False
            '//Disable the Report Button
            Me.btnReport.Enabled = False


            '//Show group of radio button - Type/Date base
            If Me.chkSerialNo.Checked = False And Me.chkStationID.Checked = False And Me.chkUserID.Checked = False Then
                ' With no filter checked, the type/date choice is offered and date grouping is
                ' picked; any filter hides it and forces type grouping. The rdbType change this
                ' causes is ignored while m_DoNotExec is set, so the tree is rebuilt only once,
                ' below.
                Me.grpBase.Visible = True
                '//Refresh History TreeView 
                Me.rdbDate.Checked = True
            Else
                '//Check by Serial or StationID or UserID
                Me.grpBase.Visible = False
                '//Refresh History TreeView 
                Me.rdbType.Checked = True
            End If

            Me.RefreshHistoryTree()

            ' The filter state is saved to g_Setting only when the form was opened from MAIN.
            If Me.m_whereFrom = enumWhereFrom.MAIN Then
                '//Save Status
                If sender Is chkSerialNo Then
                    g_Setting.frmLog_chkSerialNo = Me.chkSerialNo.Checked
                ElseIf sender Is chkStationID Then
                    g_Setting.frmLog_chkStationID = Me.chkStationID.Checked
                ElseIf sender Is chkUserID Then
                    g_Setting.frmLog_chkUserID = Me.chkUserID.Checked
                End If
            End If

            '//Recover Recursive Call Prevention
            m_DoNotExec = False

        Catch ex As Exception
            m_DoNotExec = False
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Only rdbType is wired. Choosing date grouping reaches here only when it also unchecks
    ''' rdbType.
    ''' </summary>
    Private Sub rdb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbType.CheckedChanged
        If m_DoNotExec = True Then Exit Sub

        Try

            '//Clear TreeView Selected Node
            Me.tvwHistory.SelectedNode = Nothing
            '//Clear ListView
            Me.lvwHistory.Clear()
            '//Disable the Command Button
            Me.pnlButton.Enabled = False
            '//Disable the Report Button
            Me.btnReport.Enabled = False

            '//Set Recursive Call Prevention
            m_DoNotExec = True

            ' The guard covers only the rebuild, so AfterSelect events raised by it do nothing.
            ' The clearing above runs before the guard is set.
            Me.RefreshHistoryTree()

            '//Recover Recursive Call Prevention
            m_DoNotExec = False

            If Me.m_whereFrom = enumWhereFrom.MAIN Then
                '//Save Status
                g_Setting.frmLog_rdbType = Me.rdbType.Checked
            End If

        Catch ex As Exception
            m_DoNotExec = False
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub


End Class
