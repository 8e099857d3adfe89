' Handles the main window's user actions: closing, the clock, the cylinder gas, configuration and
' log windows, the list view mode, the connected-device filter, the log list and device list
' refresh. The cylinder and configuration handlers follow the same order: show a waiting form
' owned by this form, loop until PollingEnable(False) returns 0 while still pumping messages,
' dispose the waiting form, then open the target window with m_EnableAutoProcess cleared. Closing
' asks for confirmation, aborts m_CommandThread if it is still running and turns PCDisp off on
' cradles that have it on. RefreshDeviceList moves calls onto the UI thread and runs one refresh
' at a time under m_LockRefresh.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constant and Variable Declarations"
#End Region

#Region "Controls"
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' A running command thread (not Nothing and not Stopped) gets a warning icon and message,
    ''' otherwise a plain question. Choosing Cancel keeps the window open through e.Cancel. An
    ''' exception raised before e.Cancel is set is logged and written to the log list, and the close
    ''' still goes ahead.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Dim msg As String
            Dim icon As MessageBoxIcon

            If m_CommandThread IsNot Nothing AndAlso m_CommandThread.ThreadState <> Threading.ThreadState.Stopped Then
                msg = g_ClsAppMessage.GetMessage("Message031")
                icon = MessageBoxIcon.Exclamation
            Else
                msg = g_ClsAppMessage.GetMessage("Message013")
                icon = MessageBoxIcon.Question
            End If

            If MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, icon) = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            Else
                ' The thread state is checked again because the thread can finish while the
                ' confirmation box is open.
                If m_CommandThread IsNot Nothing AndAlso m_CommandThread.ThreadState <> Threading.ThreadState.Stopped Then
                    m_CommandThread.Abort()
                End If
                ' Only cradles whose isPCDisp is True get PCDisp(False), and each is cast to
                ' SDMBASE for that call.
                For i As Integer = 0 To g_Cradles.Count - 1
                    If g_Cradles(i).isPCDisp = True Then
                        CType(g_Cradles(i), SDMBASE).PCDisp(False)
                    End If
                Next
            End If
        Catch ex As Exception
            Dim ErrMsg As String

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, ErrMsg)
        End Try
    End Sub
#End Region

#Region "Timer Events"
    Private Sub tmrStatusTime_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStatusTime.Tick
        Try
            ' The "G" format gives the general date and time pattern of the current culture,
            ' refreshed on each tick.
            lblDateTime.Text = Format(Now, "G")

        Catch ex As Exception
            Dim ErrMsg As String

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, ErrMsg)
        Finally

        End Try
    End Sub
#End Region

#Region "Button Click"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim msg As String
        Dim icon As MessageBoxIcon

        ' If the user cancels the confirmation, StopThread_ is not called and nothing changes.
        msg = g_ClsAppMessage.GetMessage("Message572")
        icon = MessageBoxIcon.Exclamation

        If MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, icon) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        StopThread_()
    End Sub

    Private Sub btnCylinders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCylinders.Click
        Try
            Dim frm As Form
            Dim fWaiting As Form

            Cursor.Current = Cursors.WaitCursor
            fWaiting = New frmWaiting
            ' If a waiting form is already owned, an earlier click is still waiting for polling to
            ' stop. The new waiting form is thrown away and the old one is brought forward, so two
            ' waits cannot overlap.
            frm = g_ClsOther.GetOwnedFormByType(Me, fWaiting.GetType)
            If frm Is Nothing Then
                Call AddOwnedForm(fWaiting)
                fWaiting.Show()
            Else
                fWaiting.Dispose()
                fWaiting = Nothing
                frm.Activate()
                Exit Sub
            End If
            ' This has no time limit. It sleeps 10 ms per turn, and DoEvents keeps the window
            ' painting and taking clicks, which is why the duplicate check above is needed.
            Do Until PollingEnable(False) = 0
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            fWaiting.Dispose()
            fWaiting = Nothing

            ' frmCylinderGas is shown modelessly, so automatic processing is off only while the
            ' form is created or brought back. It is set True again right after Show returns.
            m_EnableAutoProcess = False
            '---- Use specified cylinder gas ----
            Dim frmCyli As New frmCylinderGas
            ' An existing cylinder form is reused: it is made visible and restored if minimized,
            ' otherwise activated.
            frm = g_ClsOther.GetOwnedFormByType(Me, frmCyli.GetType)
            If frm Is Nothing Then
                Call AddOwnedForm(frmCyli)
                ' Selection in the cylinder control is left editable for this entry point.
                frmCyli.CtrlCylinder.ReadOnlySelect = False
                frmCyli.Show()
            Else
                frmCyli.Dispose()
                frmCyli = Nothing
                frm.Visible = True
                If frm.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                    frm.WindowState = System.Windows.Forms.FormWindowState.Normal
                Else
                    frm.Activate()
                End If
            End If
            m_EnableAutoProcess = True

        Catch ex As Exception
            Dim ErrMsg As String

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            ' Errors here go to a message box rather than the log list used by the Closing
            ' handler.
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        Try
            Dim frm As Form
            Dim fWaiting As Form
            Dim ErrMsg As String

            ' --- Check Config ---
            If OwnedForms.GetUpperBound(0) >= 0 Then
                ' This branch runs when OwnedForms has at least one entry (an empty array gives an
                ' upper bound of -1). Configuration therefore opens only when no other owned
                ' window exists, including a waiting form.
                ErrMsg = g_ClsAppMessage.GetMessage("Message040")
                MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor
            fWaiting = New frmWaiting
            frm = g_ClsOther.GetOwnedFormByType(Me, fWaiting.GetType)
            If frm Is Nothing Then
                Call AddOwnedForm(fWaiting)
                fWaiting.Show()
            Else
                fWaiting.Dispose()
                fWaiting = Nothing
                frm.Activate()
                Exit Sub
            End If
            Do Until PollingEnable(False) = 0
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            fWaiting.Dispose()
            fWaiting = Nothing

            '---- Password ----
            Dim frmPass As New frmPassword
            Dim Res As DialogResult

            Res = frmPass.ShowDialog()
            ' Cancel undoes the polling stop before leaving. Yes selects power-saving mode, and
            ' any other result leaves it off.
            If Res = DialogResult.Cancel Then
                frmPass.Dispose()
                PollingEnable(True)
                Exit Sub
            End If
            Dim PowerSaving As Boolean
            If Res = DialogResult.Yes Then
                PowerSaving = True
            Else
                PowerSaving = False
            End If
            frmPass.Dispose()

            Dim preWaitingTimeForAutoPowerOff As Integer

            ' The old auto power-off wait is kept so a change made in the dialog can be detected
            ' after it closes.
            preWaitingTimeForAutoPowerOff = g_Setting.WaitingTimeForAutoPowerOff

            Dim frmC As New frmConfig(PowerSaving)

            AddOwnedForm(frmC)
            ' The dialog is modal, so automatic processing stays off for the whole time settings
            ' are being edited.
            m_EnableAutoProcess = False    '---- During share settings Stop to regular processing  ----

            If frmC.ShowDialog = DialogResult.OK Then
                ' When the wait changed, each cradle's device gets a new deadline from now. For
                ' example, a value of 300 gives a deadline five minutes after OK. Cradles whose
                ' Device() is Nothing are skipped.
                If preWaitingTimeForAutoPowerOff <> g_Setting.WaitingTimeForAutoPowerOff Then
                    For Each cradle As BaseCradle In g_Cradles
                        Dim device As BaseDevice = cradle.Device()
                        If Not device Is Nothing Then device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    Next
                End If
                ' The device list is rebuilt only when settings were accepted.
                RefreshDeviceList()
            End If

            frmC.Dispose()

            ' Automatic processing and polling are restored whether the dialog returned OK or not.
            m_EnableAutoProcess = True
            PollingEnable(True)

        Catch ex As Exception
            Dim ErrMsg As String

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnViewLogs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewLogs.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim i As Integer
            Dim lngEnd As Integer
            Dim found As Boolean = False

            i = 0
            ' The search runs over g_MainForm's owned forms. i stops at the first frmLog, and i is
            ' used below only when found is True.
            lngEnd = g_MainForm.OwnedForms.GetUpperBound(0)
            Do While i <= lngEnd
                If TypeOf g_MainForm.OwnedForms(i) Is frmLog Then
                    found = True
                    Exit Do
                End If
                i += 1
            Loop

            If Not found Then
                Dim frm As New frmLog(frmLog.enumWhereFrom.MAIN, "", "")
                g_MainForm.AddOwnedForm(frm)
                frm.Show()
            Else
                ' An existing log window is reset to the main-window view, with empty serial
                ' number and model, then reinitialised and shown or restored.
                Dim frm As frmLog = CType(g_MainForm.OwnedForms(i), frmLog)
                frm.whereFrom = frmLog.enumWhereFrom.MAIN
                frm.SerialNo = ""
                frm.Model = ""
                frm.initialView()
                frm.Visible = True
                If frm.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                    frm.WindowState = System.Windows.Forms.FormWindowState.Normal
                Else
                    frm.Activate()
                End If
            End If

        Catch ex As Exception
            Dim ErrMsg As String
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Close raises frmMain_Closing, so the exit goes through the same confirmation.
        Me.Close()
    End Sub
#End Region

#Region "Radio Button Checked Changed"
    Private Sub rdoLargeIcon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLargeIcon.CheckedChanged
        ' CheckedChanged fires for both the button that loses the check and the one that gains it.
        ' Only the newly checked one acts. Checked is read late-bound because sender is Object.
        If sender.Checked = True Then
            lvwDevice.View = View.LargeIcon
            ' Printing is allowed only in the Details view.
            btnPrint.Enabled = False
        End If
    End Sub

    Private Sub rdoDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDetails.CheckedChanged
        If sender.Checked = True Then
            btnPrint.Enabled = True
            ' Repainting is suspended while the view switches and lvwFitHidden adjusts the
            ' columns.
            lvwDevice.BeginUpdate()
            lvwDevice.View = View.Details
            lvwFitHidden()
        End If
    End Sub
#End Region

#Region "CheckBox Checked Changed"
    Private Sub chkConnectedDevice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectedDevice.CheckedChanged
        ' Any change of the filter, on or off, rebuilds the whole device list.
        RefreshDeviceList()
    End Sub
#End Region

#Region "ListBox Events"
    Private Sub lstLog_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLog.DoubleClick
        ' Double-clicking shows the full text of the selected log line, which may be too long for
        ' the list width.
        MessageBox.Show(CStr(lstLog.SelectedItem), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#Region "Re-Display listview"
    Public Sub RefreshDeviceList()
        ' Calls from worker threads are passed to the UI thread before the lock is taken, and
        ' Invoke waits until the refresh has finished there. The lock is taken only on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New DelegateNone(AddressOf RefreshDeviceList))
            Exit Sub
        End If
        ' Refreshes run one at a time, and the start and end log lines mark each one in the
        ' application log.
        SyncLock m_LockRefresh
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock start RefreshDeviceList ")

            Call RefreshDeviceList_()

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock end RefreshDeviceList ")
        End SyncLock
    End Sub
#End Region

End Class
