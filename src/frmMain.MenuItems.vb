' Handles the main form's context menu and buttons, turning the list-view selection into actions
' on the devices and cradles held in g_Cradles. Each action handler first copies every row's
' selection into the matching device's or cradle's IsSelected flag. It then asks the user to
' confirm, turns off polling on each flagged cradle and writes a new status for other code to act
' on. mnuMain_Popup decides which of those menu items are enabled from the selected rows' model,
' COMM text and device status, then from the user's permissions. Every handler logs exceptions
' with their stack trace and shows a generic internal-error message instead of letting them
' escape.
Imports DockingE2.General
Imports Microsoft.VisualBasic.MsgBoxStyle

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks devices for log download. A selected row counts only when a device with that serial
    ''' number and model exists and is not in any of the six statuses tested below. Rows that fail
    ''' the test are deselected in the list, so the view shows what will actually run. Unselected
    ''' rows clear their device's flag, so a flag left over from an earlier action is not acted on
    ''' here.
    ''' </summary>
    Private Sub mniDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDownload.Click

        Dim strMsg As String
        Dim obCradle As BaseCradle
        Dim objDevice As BaseDevice

        Try

            Dim blnIsAnyDeviceSelected As Boolean
            For Each objItem As ListViewItem In Me.lvwDevice.Items

                ' The device is found by the text of the serial-number and model columns. A row
                ' with no matching device gives Nothing, which is handled below.
                objDevice = g_Cradles.DeviceBySerialNo(objItem.SubItems(Me.chdSerialNo.Index).Text, objItem.SubItems(Me.chdModel.Index).Text)

                If objItem.Selected Then
                    'Get the lvw item
                    If objDevice IsNot Nothing Then
                        ' A device already waiting for or doing a standby, clear, reload, load or
                        ' download job is rejected. For example, a device whose status is Download
                        ' is not queued a second time.
                        Dim blnIsValidStatus As Boolean = _
                            Not objDevice.Status = BaseDevice.EnumStatus.BumpStandby And _
                            Not objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby And _
                            Not objDevice.Status = BaseDevice.EnumStatus.ClearLogs And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Reload And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Load And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Download
                        'Set the selection to the cradle
                        If blnIsValidStatus Then
                            blnIsAnyDeviceSelected = True
                            objDevice.IsSelected = True
                        Else
                            ' Clears the list row as well as the flag, so the user can see this
                            ' device was left out.
                            objItem.Selected = False
                            objDevice.IsSelected = False
                        End If
                    Else
                        objItem.Selected = False
                    End If
                Else
                    If objDevice IsNot Nothing Then
                        objDevice.IsSelected = False
                    End If
                End If

            Next objItem

            'Check if the device is selected or not
            If Not blnIsAnyDeviceSelected Then
                ' If no row passed the test, the handler leaves without asking anything.
                Exit Sub
            End If

            'Display the confirm message
            'MSW000048=Are you sure you want to download logs?
            strMsg = g_ClsAppMessage.GetMessage("Message586")

            ' On Cancel no status changes, but the IsSelected flags set above stay as they are
            ' until the next handler copies the selection again.
            If MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' Works from the cradles rather than the rows. Each cradle whose device was flagged
            ' has polling turned off and its device status set to Download. The handler does not
            ' wait for the download itself.
            For Each obCradle In g_Cradles

                If Not obCradle.Device Is Nothing Then
                    'Check if it is selected
                    If obCradle.Device.IsSelected Then
                        obCradle.EnablePolling = False
                        obCradle.Device.Status = BaseDevice.EnumStatus.Download
                    End If
                End If
            Next obCradle

        Catch ex As Exception 
            ' Message and stack trace are written as one RELEASE-mode entry, separated by CR LF.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same selection rule as the download handler but sets ClearLogs. For example, with
    ''' three rows selected and one device in Load, that row is deselected and the other two devices
    ''' get ClearLogs.
    ''' </summary>
    Private Sub mniClearLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniClearLogs.Click

        Dim strMsg As String
        Dim obCradle As BaseCradle
        Dim objDevice As BaseDevice

        Try
            Dim blnIsAnyDeviceSelected As Boolean
            For Each objItem As ListViewItem In Me.lvwDevice.Items

                objDevice = g_Cradles.DeviceBySerialNo(objItem.SubItems(Me.chdSerialNo.Index).Text, objItem.SubItems(Me.chdModel.Index).Text)

                If objItem.Selected Then
                    'Get the lvw item
                    If objDevice IsNot Nothing Then
                        ' Same six excluded statuses as the download handler, so a device already
                        ' clearing logs or busy with another job is skipped.
                        Dim blnIsValidStatus As Boolean = _
                            Not objDevice.Status = BaseDevice.EnumStatus.BumpStandby And _
                            Not objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby And _
                            Not objDevice.Status = BaseDevice.EnumStatus.ClearLogs And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Reload And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Load And _
                            Not objDevice.Status = BaseDevice.EnumStatus.Download
                        'Set the selection to the cradle
                        If blnIsValidStatus Then
                            blnIsAnyDeviceSelected = True
                            objDevice.IsSelected = True
                        Else
                            objItem.Selected = False
                            objDevice.IsSelected = False
                        End If
                    Else
                        objItem.Selected = False
                    End If
                Else
                    If objDevice IsNot Nothing Then
                        objDevice.IsSelected = False
                    End If
                End If

            Next objItem

            'Check if the device is selected or not
            If Not blnIsAnyDeviceSelected Then
                Exit Sub
            End If


            'Display the confirm message
            'MSW000052=Are you sure you want to clear logs?
            strMsg = g_ClsAppMessage.GetMessage("Message590")

            If MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            For Each obCradle In g_Cradles

                If Not obCradle.Device Is Nothing Then
                    'Check if it is selected
                    If obCradle.Device.IsSelected Then
                        obCradle.EnablePolling = False
                        ' Only flagged devices change status. A device that is not selected keeps
                        ' its current status and its cradle keeps polling.
                        obCradle.Device.Status = BaseDevice.EnumStatus.ClearLogs
                    End If
                End If
            Next obCradle

        Catch ex As Exception 
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the device form for the first selected row. If no row is selected, SelectedItems(0)
    ''' throws and the Catch shows the internal-error message. The popup handler keeps this item
    ''' disabled when nothing is selected.
    ''' </summary>
    Private Sub mniEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniEdit.Click

        Dim strMsg As String
        Dim strSerialNo, strModel As String
        Dim objDevice As BaseDevice

        Try

            'Find device in object cradles
            strSerialNo = Me.lvwDevice.SelectedItems(0).SubItems(chdSerialNo.Index).Text
            strModel = Me.lvwDevice.SelectedItems(0).SubItems(chdModel.Index).Text
            objDevice = g_Cradles.DeviceBySerialNo(strSerialNo, strModel)

            ' The row may still be in the list after its device has gone from g_Cradles, so the
            ' user is told instead of the form being opened.
            If objDevice Is Nothing Then
                'MSW000040=Device information is unavailable.
                strMsg = g_ClsAppMessage.GetMessage("Message070")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The waiting form is owned by this form. While it exists, OwnedForms is not empty,
            ' which the calibration button checks.
            Dim wfm As New frmWaiting
            Me.AddOwnedForm(wfm)
            wfm.Show()

            ' Calls PollingEnable(False) until it returns 0. Each pass sleeps 10 ms and pumps
            ' messages, so the waiting form keeps repainting.
            Do Until PollingEnable(False) = 0
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            ' The waiting form is disposed before the device form opens, so it is no longer owned
            ' by then.
            wfm.Dispose()

            ShowDeviceForm(False)

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the selected devices the GoOff status. Unlike download and clear, no status is
    ''' excluded: a device with a job in progress is still flagged. A selected row without a device
    ''' stays selected in the list but adds nothing.
    ''' </summary>
    Private Sub mniPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniPowerOff.Click

        Dim strMsg As String
        Dim obCradle As BaseCradle
        Dim objDevice As BaseDevice

        Try

            Dim blnIsAnyDeviceSelected As Boolean
            For Each objItem As ListViewItem In Me.lvwDevice.Items

                objDevice = g_Cradles.DeviceBySerialNo(objItem.SubItems(Me.chdSerialNo.Index).Text, objItem.SubItems(Me.chdModel.Index).Text)

                If objItem.Selected Then
                    'Get the lvw item
                    If objDevice IsNot Nothing Then
                        'Set the selection to the cradle
                        blnIsAnyDeviceSelected = True
                        objDevice.IsSelected = True
                    End If
                Else
                    If objDevice IsNot Nothing Then
                        objDevice.IsSelected = False
                    End If
                End If

            Next objItem

            'Check if the device is selected or not
            If Not blnIsAnyDeviceSelected Then
                Exit Sub
            End If

            'Display the confirm message
            'MSW000046=Are you sure you want to do "Power OFF"?
            strMsg = g_ClsAppMessage.GetMessage("Message588")

            If MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            For Each obCradle In g_Cradles

                If Not obCradle.Device Is Nothing Then
                    'Check if it is selected
                    If obCradle.Device.IsSelected Then
                        obCradle.EnablePolling = False
                        ' Polling is turned off on the cradle before its device's status becomes
                        ' GoOff, the same order the other action handlers use.
                        obCradle.Device.Status = BaseDevice.EnumStatus.GoOff
                    End If
                End If

            Next obCradle

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Powers off cradles rather than devices. Selected rows are matched to cradles by their COMM
    ''' column text. Only a cradle with no device attached is flagged; a cradle holding a device has
    ''' its flag cleared. A cradle that is not an SDMBASE makes CType throw, and the outer Catch
    ''' handles it.
    ''' </summary>
    Private Sub mniSDMPowerOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSDMPowerOff.Click

        Dim strMsg As String

        Try

            Dim blnIsAnySDMSelected As Boolean
            Dim It As IEnumerator
            Dim objItem As ListViewItem
            Dim strCOMM As String
            Dim objSDM As SDMBASE
            'Set selection to sdm base
            It = Me.lvwDevice.SelectedItems.GetEnumerator
            Do While It.MoveNext
                objItem = CType(It.Current, ListViewItem)
                strCOMM = objItem.SubItems(chdCOMM.Index).Text
                ' CradleByPort may give Nothing for a row whose port has no cradle, and such a row
                ' is skipped.
                objSDM = CType(g_Cradles.CradleByPort(strCOMM), SDMBASE)
                If objSDM IsNot Nothing Then
                    If objSDM.Device Is Nothing Then
                        objSDM.IsSelected = True
                        blnIsAnySDMSelected = True
                    Else
                        objSDM.IsSelected = False
                    End If
                End If
            Loop

            'No selected any SDM
            If Not blnIsAnySDMSelected Then
                Exit Sub
            End If

            'Comfirm message
            'MSW000446=Are you sure you want to do "Power OFF"?
            strMsg = g_ClsAppMessage.GetMessage("Message698")
            If MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                ' On Cancel every cradle's flag is cleared, not just the ones set above, so
                ' nothing stays marked for a later action.
                For i As Integer = g_Cradles.Count - 1 To 0 Step -1
                    g_Cradles(i).IsSelected = False
                Next i
                Exit Sub
            End If
            ' COM checking stays off until the Finally block turns it back on after its wait.
            Me.EnableComCheck = False

            'Set the status of the sdms to "go off"
            Dim intCount As Integer = g_Cradles.Count
            Dim intNum As Integer = 0
            Dim objCradle As BaseCradle
            ' intCount was taken before this loop. intNum counts the cradles switched to
            ' STS_GO_OFF, and the wait below uses the two together.
            For i As Integer = g_Cradles.Count - 1 To 0 Step -1
                objCradle = g_Cradles(i)
                If objCradle.IsSelected Then
                    objCradle.EnablePolling = False
                    objCradle.CradleStatus = BaseCradle.EnumStatus.STS_GO_OFF
                    intNum += 1
                End If
            Next i
            ' Waits up to 2 seconds for g_Cradles.Count to fall to intCount - intNum. For example,
            ' with 5 cradles and 2 sent off, the loop ends at a count of 3 or when the time runs
            ' out, whichever comes first.
            Dim tmTimeout As Date = DateAndTime.Now.AddSeconds(2)
            Try
                Do While True
                    If g_Cradles.Count = intCount - intNum Then
                        Exit Do
                    End If
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(10)
                    If DateTime.Compare(tmTimeout, Now) < 0 Then
                        Exit Do
                    End If
                Loop
            Catch ex As Exception
                ' A failure while waiting only goes to debug output, and RefreshDeviceList still
                ' runs.
                Debug.Print(ex.Message)
            End Try
            'Clear all the sdms
            Me.RefreshDeviceList()

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally also runs after the early Exit Sub for no selection or Cancel. So every path
            ' pumps messages for 5 seconds and then sets EnableComCheck to True, even when it was
            ' never set to False.
            Dim tmWaiting As Date = DateAndTime.Now.AddSeconds(5)
            Do
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop Until Now > tmWaiting
            Me.EnableComCheck = True
        End Try

    End Sub

    ''' <summary>
    ''' Decides the menu state in four steps. Every item is disabled first. Each selected row then
    ''' enables items by its model and COMM text, and these add up, so a mixed selection gets the
    ''' union. Any selected device in a busy status then disables everything. Last, missing
    ''' permissions disable Edit and SDM Open. mniAutoScroll is never changed here.
    ''' </summary>
    Private Sub mnuMain_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMain.Popup

        Dim strMsg As String
        Dim objDevice As BaseDevice
        Dim blnIsOpen As Boolean = False
        Dim blnIsPowerOff As Boolean = False

        Try

            'Initial
            Me.mniSDMOpen.Enabled = False
            Me.mniOpen.Enabled = False
            Me.mniEdit.Enabled = False
            Me.mniPowerOff.Enabled = False
            Me.mniSDMPowerOff.Enabled = False
            Me.mniDownload.Enabled = False
            Me.mniClearLogs.Enabled = False
            Me.mniReload.Enabled = False

            ' With no selection, every action item stays disabled.
            If Me.lvwDevice.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            'Check if selected only SDM base
            Dim strCOM, strModel, strSerialNo As String
            For i As Integer = Me.lvwDevice.SelectedItems.Count - 1 To 0 Step -1
                strCOM = Me.lvwDevice.SelectedItems(i).SubItems(chdCOMM.Index).Text
                strModel = Me.lvwDevice.SelectedItems(i).SubItems(chdModel.Index).Text
                ' InStr is 1-based and returns 0 when "SDM-" is absent, so this branch handles
                ' models without that text.
                If InStr(strModel, "SDM-") = 0 Then
                    Me.mniOpen.Enabled = True
                    ' A row whose COMM column reads "___" gets only mniOpen. The other device
                    ' items need a different COMM value.
                    If strCOM <> "___" Then
                        ' The first three model strings leave mniSDMOpen unchanged and the fourth
                        ' enables it. Any other model enables it only when is04 or isGW3 returns
                        ' True for that model.
                        Select Case strModel
                            Case "GX-6100"
                            Case "9000Series"
                            Case "EAGLE3"
                            Case "GX-Force" : Me.mniSDMOpen.Enabled = True
                            Case Else
                                If is04(strModel) Then
                                    Me.mniSDMOpen.Enabled = True
                                ElseIf isGW3(strModel) Then
                                    Me.mniSDMOpen.Enabled = True
                                End If
                        End Select
                        Me.mniEdit.Enabled = True
                        Me.mniDownload.Enabled = True
                        Me.mniReload.Enabled = True
                        Me.mniClearLogs.Enabled = True
                        Me.mniPowerOff.Enabled = True
                    End If
                Else
                    ' A model containing "SDM-" enables the SDM items unless isNotSDM says it is
                    ' excluded.
                    If Not isNotSDM(strModel) Then


                        Me.mniSDMPowerOff.Enabled = True
                        Me.mniSDMOpen.Enabled = True
                    End If
                End If
            Next i

            ' This second pass runs after enabling, so it overrides it. For example, if two rows
            ' are selected and one device is in Charge, every item ends up disabled.
            For i As Integer = Me.lvwDevice.SelectedItems.Count - 1 To 0 Step -1
                strCOM = Me.lvwDevice.SelectedItems(i).SubItems(chdCOMM.Index).Text
                strModel = Me.lvwDevice.SelectedItems(i).SubItems(chdModel.Index).Text
                strSerialNo = Me.lvwDevice.SelectedItems(i).SubItems(chdSerialNo.Index).Text
                ' A row with no matching device is skipped here and keeps what the first pass
                ' enabled.
                objDevice = g_Cradles.DeviceBySerialNo(strSerialNo, strModel)

                If objDevice IsNot Nothing Then
                    If objDevice.Status = BaseDevice.EnumStatus.Download Or _
                       objDevice.Status = BaseDevice.EnumStatus.Busy Or _
                       objDevice.Status = BaseDevice.EnumStatus.ClearLogs Or _
                       objDevice.Status = BaseDevice.EnumStatus.Reload Or _
                       objDevice.Status = BaseDevice.EnumStatus.Load Or _
                       objDevice.Status = BaseDevice.EnumStatus.Charge Or _
                       objDevice.Status = BaseDevice.EnumStatus.BatteryFail Or _
                       objDevice.Status = BaseDevice.EnumStatus.Discharge Or _
                       objDevice.Status = BaseDevice.EnumStatus.Bump Or _
                       objDevice.Status = BaseDevice.EnumStatus.Calibration Then

                        Me.mniSDMOpen.Enabled = False
                        Me.mniSDMPowerOff.Enabled = False
                        Me.mniOpen.Enabled = False
                        Me.mniEdit.Enabled = False
                        Me.mniReload.Enabled = False
                        Me.mniPowerOff.Enabled = False
                        Me.mniDownload.Enabled = False
                        Me.mniClearLogs.Enabled = False

                    End If
                End If
            Next i

            'Check user's authority
            If Not g_Setting.CanDeviceParameterSetting Then
                ' Permission checks come last, so no earlier step can turn these items back on for
                ' a user without the setting.
                Me.mniEdit.Enabled = False
            End If

            If Not g_Setting.CanCradleParameterSetting Then
                Me.mniSDMOpen.Enabled = False
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Only flips the check mark. Whatever reads mniAutoScroll.Checked decides the scrolling.
    ''' </summary>
    Private Sub mniAutoScroll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniAutoScroll.Click

        Me.mniAutoScroll.Checked = Not Me.mniAutoScroll.Checked

    End Sub

    ''' <summary>
    ''' sender is typed as Object, so these calls are late-bound. The current sorter is cast to
    ''' General.Comparer and indexed by the clicked column. That value, negated, goes to
    ''' m_Comp.Sorter with the column, and the result becomes the new sorter. A sorter that is
    ''' Nothing or of another type makes the cast throw into the Catch.
    ''' </summary>
    Private Sub lvwDevice_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwDevice.ColumnClick

        Dim strMsg As String

        Try

            ' BeginUpdate and EndUpdate stop the list from redrawing while Sort reorders the
            ' items.
            sender.BeginUpdate()
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, General.Comparer)(e.Column)) 'reference the comparer
            sender.Sort()
            sender.EndUpdate()


        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Starts manual calibration only when this form owns no other form.
    ''' </summary>
    Private Sub btnCalibration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalibration.Click

        Dim strMsg As String

        Try

            ' GetUpperBound(0) is -1 for an empty OwnedForms array. With one owned form, such as
            ' the waiting form from the Edit handler, it is 0, so the message is shown and
            ' calibration does not start.
            If OwnedForms.GetUpperBound(0) >= 0 Then
                'MSW000082=Please do not activate multiple screens at the same time.
                strMsg = g_ClsAppMessage.GetMessage("Message040")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'Run manual calibration
            ManualCalibration()

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
            'MSW000000=Internal error.
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
