' Keeps the main form's device list view in step with the live device and cradle objects held in
' g_Cradles, and opens or deletes devices chosen in that list. RefreshDeviceListStatus moves onto
' the UI thread and rewrites each row's status text from the device found by serial number and
' model, or from the cradle found by port when no device is found. Double-click, the Open menu
' item and Enter all go through ShowDeviceForm, which picks one of three matching show routines by
' model; each reuses an owned form with the same serial number or, after a password dialog,
' creates and owns a new one. DeleteDevice removes the selected devices' rows from several tables
' in one transaction and then rebuilds the list. Every method reads cells by column header Index
' (chdSerialNo, chdModel, chdCOMM, chdStatus), so those columns must keep their positions.
Option Strict Off
Option Explicit On
Imports System.Threading.Thread
Imports DockingE2.General
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps column 0 collapsed and auto-sizes every other column that does not already have width
    ''' 0; in a WinForms ListView, width -2 fits a column to both its header and its contents, so
    ''' columns hidden by width 0 stay hidden.
    ''' </summary>
    Private Sub lvwFitHidden()
        lvwDevice.Columns(0).Width = 0
        lvwDevice.EndUpdate()

        For i As Integer = 1 To lvwDevice.Columns.Count - 1
            If lvwDevice.Columns(i).Width <> 0 Then lvwDevice.Columns(i).Width = -2
        Next


        lvwDevice.Refresh()
    End Sub

#Region "Synchronizing device list status display with status of Device"
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread, Invoke blocks the caller until the refresh
    ''' has run on the form's own thread, because list view controls may only be touched there.
    ''' </summary>
    Public Sub RefreshDeviceListStatus()
        If Me.InvokeRequired Then
            Invoke(New DelegateNone(AddressOf RefreshDeviceListStatus_))
        Else
            RefreshDeviceListStatus_()
        End If
    End Sub


    ''' <summary>
    ''' Rows are matched to live objects by the text in their cells, not by stored references. For
    ''' example, a device in StandBy on the cradle at address 3 gives a first cell of "[ 3] ", then
    ''' the StandBy text, a line break and the serial number.
    ''' </summary>
    Public Sub RefreshDeviceListStatus_()
        Dim msg As String
        Dim strAddr As String
        Dim port As String
        Dim crd As BaseCradle
        Dim dev As BaseDevice
        Dim lvwItem As Windows.Forms.ListViewItem
        Dim model As String
        Dim serialNo As String
        Dim strStatus As String

        Try
            ' BeginUpdate stops repaints while rows are rewritten. EndUpdate must follow on both
            ' the success path and the failure path, which is why the Catch block also calls it.
            lvwDevice.BeginUpdate()

            For Each lvwItem In lvwDevice.Items

                serialNo = lvwItem.SubItems.Item(chdSerialNo.Index).Text
                model = lvwItem.SubItems.Item(chdModel.Index).Text
                port = lvwItem.SubItems.Item(chdCOMM.Index).Text

                ' The device lookup takes priority. The cradle by port is only used to build the
                ' row text when no live device matches the serial number and model.
                dev = g_Cradles.DeviceBySerialNo(serialNo, model)
                crd = g_Cradles.CradleByPort(port)
                If dev IsNot Nothing Then
                    strStatus = GetStatusStr(dev.Status)
                    lvwItem.SubItems.Item(chdStatus.Index).Text = strStatus
                    ' PadLeft(2) gives one-digit addresses a leading space, so "[ 5]" and "[12]"
                    ' line up. Addresses with three or more digits are left unchanged.
                    strAddr = CStr(dev.Cradle.Address).PadLeft(2, " "c)

                    lvwItem.SubItems.Item(0).Text = "[" & strAddr & "] " & strStatus & vbCrLf & serialNo
                Else
                    ' Rows whose port cell reads "___" get no cradle lookup. Those rows, and rows
                    ' whose port finds no cradle, keep whatever status text they already had.
                    If port <> "___" Then
                        crd = g_Cradles.CradleByPort(port)
                        If crd IsNot Nothing Then
                            ' Only a Connection_Closed cradle error produces text, so the status
                            ' cell for any other cradle state becomes empty.
                            strStatus = GetCradleStr(crd.CradleErrString)
                            lvwItem.SubItems.Item(chdStatus.Index).Text = strStatus
                            strAddr = CStr(crd.Address).PadLeft(2, " "c)

                            ' No serial-number line is added here, because no device matched this
                            ' row.
                            lvwItem.SubItems.Item(0).Text = "[" & strAddr & "] " & strStatus
                        End If
                    End If
                End If

            Next

            ' Only the status column is re-fitted, since it is the only column whose text changed
            ' width in this pass.
            lvwDevice.Columns(chdStatus.Index).Width = -2
            lvwDevice.EndUpdate()
            lvwDevice.Refresh()
        Catch ex As Exception
            ' Any exception, such as a row missing a subitem, ends the whole pass. Rows after the
            ' failing one are not updated; the error is logged with its stack trace and a generic
            ' message is shown.
            lvwDevice.EndUpdate()
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a device status into display text from the message table. Several connection states
    ''' share one message (String171), and None_status or any value not listed gives an empty
    ''' string, which blanks the status cell.
    ''' </summary>
    Private Function GetStatusStr(ByVal stsCode As BaseDevice.EnumStatus) As String
        Select Case stsCode
            Case BaseDevice.EnumStatus.None_status

                Return ""


            Case BaseDevice.EnumStatus.Connection_Establishing, BaseDevice.EnumStatus.Connection_Recover, BaseDevice.EnumStatus.Connected_Standby
                Return g_ClsAppMessage.GetMessage("String171")

            Case BaseDevice.EnumStatus.Connection_Error
                Return g_ClsAppMessage.GetMessage("String172")

            Case BaseDevice.EnumStatus.Reset
                Return g_ClsAppMessage.GetMessage("String173")

            Case BaseDevice.EnumStatus.Shut_Down
                Return g_ClsAppMessage.GetMessage("String174")

            Case BaseDevice.EnumStatus.ClearLogs
                Return g_ClsAppMessage.GetMessage("String178")


            Case BaseDevice.EnumStatus.Download_Error
                Return g_ClsAppMessage.GetMessage("String169")

            Case BaseDevice.EnumStatus.Upload
                Return g_ClsAppMessage.GetMessage("String175")

            Case BaseDevice.EnumStatus.Upload_Error
                Return g_ClsAppMessage.GetMessage("String176")

            Case BaseDevice.EnumStatus.Calibration_Completed_NG
                Return g_ClsAppMessage.GetMessage("String177")

            Case BaseDevice.EnumStatus.Download
                Return g_ClsAppMessage.GetMessage("String179")

            Case BaseDevice.EnumStatus.Standby_COMMError
                Return g_ClsAppMessage.GetMessage("String170")

            Case BaseDevice.EnumStatus.Calibration
                Return g_ClsAppMessage.GetMessage("String168")

            Case BaseDevice.EnumStatus.Load
                Return g_ClsAppMessage.GetMessage("String166")

            Case BaseDevice.EnumStatus.Completed
                Return g_ClsAppMessage.GetMessage("String165")

            Case BaseDevice.EnumStatus.StandBy
                Return g_ClsAppMessage.GetMessage("String114")

            Case BaseDevice.EnumStatus.Zeroing
                Return g_ClsAppMessage.GetMessage("String115")

            Case BaseDevice.EnumStatus.Reload
                Return g_ClsAppMessage.GetMessage("String120")

            Case BaseDevice.EnumStatus.Get_Serial_No
                Return g_ClsAppMessage.GetMessage("String372")

            Case BaseDevice.EnumStatus.Test_Download
                Return g_ClsAppMessage.GetMessage("String373")

            Case BaseDevice.EnumStatus.Test_Upload
                Return g_ClsAppMessage.GetMessage("String374")

            Case BaseDevice.EnumStatus.Bump
                Return g_ClsAppMessage.GetMessage("String378")

            Case BaseDevice.EnumStatus.Bump_Completed
                Return g_ClsAppMessage.GetMessage("String379")

            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' Only Connection_Closed maps to text (String167); none and every other error value give an
    ''' empty string.
    ''' </summary>
    Private Function GetCradleStr(ByVal stsCode As BaseCradle.EnumErrString) As String
        Select Case stsCode

            Case BaseCradle.EnumErrString.none
                Return ""
            Case BaseCradle.EnumErrString.Connection_Closed
                Return g_ClsAppMessage.GetMessage("String167")

            Case Else
                Return ""

        End Select
    End Function
#End Region

    ''' <summary>
    ''' Handles both the list double-click and the mniOpen menu item. Both open forms in read-only
    ''' mode, because True is passed as IsReadOnly.
    ''' </summary>
    Private Sub lvwDevice_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvwDevice.DoubleClick, _
                                                                                            mniOpen.Click
        Try
            ShowDeviceForm(True)
        Catch ex As Exception
            Dim Msg As String
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lvwDevice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwDevice.KeyDown
        Try
            ' Plain Enter opens the selected devices, while Alt+Enter is ignored here.
            If e.KeyCode = Keys.Enter Then
                If Not e.Alt Then
                    ShowDeviceForm(True)
                End If
            End If
        Catch ex As Exception
            Dim Msg As String
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' For each selected row, either reuses the SDM configuration form already owned for that row's
    ''' port or creates a new one. The row's port must map to an SDMBASE cradle for the cast and the
    ''' PasswordOnOff read. When the password is on, the dialog checks against that cradle's own
    ''' password, and Cancel leaves the whole method, so any remaining selected rows are not
    ''' handled.
    ''' </summary>
    Private Sub ShowSDMForm()
        For Each lvwItem As ListViewItem In lvwDevice.SelectedItems
            Dim port As String = lvwItem.SubItems.Item(chdCOMM.Index).Text

            Dim SDMForm As frmSDMConfig = GetSDMFormByCOM3R(port)

            If SDMForm Is Nothing Then

                Dim cradle As SDMBASE = CType(g_Cradles.CradleByPort(port), SDMBASE)
                If cradle.PasswordOnOff = 1 Then '0:Off  1:On
                    Dim pw_check As frmPassword = New frmPassword(cradle.Password)
                    pw_check.PasswordType = enumPasswordTypes.enumSDM
                    Dim ret As DialogResult = pw_check.ShowDialog()
                    If ret = Windows.Forms.DialogResult.Cancel Then
                        pw_check.Dispose()
                        Return
                    End If
                    pw_check.Dispose()
                End If

                Dim sdm As New frmSDMConfig(port)
                ' Making the new form owned lets GetSDMFormByCOM3R find it through OwnedForms on
                ' the next call, so a port never gets a second window this way. Owned forms are
                ' also minimized and closed along with the main form.
                AddOwnedForm(sdm)

                sdm.Show()
            Else
                ' A hidden form is made visible first. A minimized one is restored, and otherwise
                ' Activate brings it to the front.
                SDMForm.Visible = True
                If SDMForm.WindowState = FormWindowState.Minimized Then
                    SDMForm.WindowState = FormWindowState.Normal
                Else
                    SDMForm.Activate()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' IsReadOnly False means the opened form is switched to edit mode. The method does nothing
    ''' when no row is selected. SDM models and GX-6100, 9000Series and EAGLE3 rows open no form
    ''' here. Any failure, such as non-numeric id text, is logged and reported by the Catch below.
    ''' </summary>
    Private Sub ShowDeviceForm(ByVal IsReadOnly As Boolean)

        Try


            If lvwDevice.SelectedItems.Count = 0 Then Exit Sub

            Dim lvwItem As ListViewItem
            Dim serialNo As String
            Dim model As String
            Dim dev As BaseDevice
            Dim id As Integer

            Cursor.Current = Cursors.WaitCursor
            For Each lvwItem In lvwDevice.SelectedItems

                model = lvwItem.SubItems.Item(chdModel.Index).Text

                Select Case model
                    Case "SDM-04", "SDM-GW3", "SDM-Force"

                    Case "SDM-6100", "SDM-9000", "SDM-EAGLE3"

                    Case Else
                        serialNo = lvwItem.SubItems.Item(chdSerialNo.Index).Text
                        ' The id comes from the subitem at index Columns.Count, one past the last
                        ' header column, so every row must carry that extra subitem. CInt throws
                        ' on non-numeric text.
                        id = CInt(lvwItem.SubItems.Item(lvwDevice.Columns.Count).Text)
                        dev = g_Cradles.DeviceBySerialNo(serialNo, model)
                        ' A row is opened when it has no live device, using only its stored id, or
                        ' when its device is not busy. For example, a device in StandBy opens, but
                        ' one in Download, ClearLogs, Reload, Load, Bump or Calibration is
                        ' silently skipped.
                        If dev Is Nothing OrElse (dev.Status <> BaseDevice.EnumStatus.Download And _
                                                    dev.Status <> BaseDevice.EnumStatus.ClearLogs And _
                                                    dev.Status <> BaseDevice.EnumStatus.Reload And _
                                                    dev.Status <> BaseDevice.EnumStatus.Load And _
                                                    dev.Status <> BaseDevice.EnumStatus.Bump And _
                                                    dev.Status <> BaseDevice.EnumStatus.Calibration) Then
                            Select Case model
                                Case "GX-6100"

                                Case "9000Series", "EAGLE3"

                                Case "GX-Force"
                                    showGXForce(IsReadOnly, serialNo, id)

                                Case Else
                                    ' Models that match neither is04 nor isGW3 open nothing.
                                    If is04(model) = True Then
                                        showWelretro(IsReadOnly, serialNo, id)
                                    ElseIf isGW3(model) = True Then
                                        showGw3(IsReadOnly, serialNo, id)
                                    End If
                            End Select
                        End If
                End Select
            Next
        Catch ex1 As Exception
            Dim Msg As String
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex1.Message & vbCrLf & ex1.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Finds an owned GX-Force form by the serial number in its header text box. A new form is
    ''' created only after the password dialog returns something other than Cancel. PasswordType is
    ''' read back after the dialog closes and passed to the new form, so the value the dialog leaves
    ''' there is what applies. showWelretro and showGw3 follow the same steps, so a change here
    ''' usually needs to be made in all three.
    ''' </summary>
    Private Sub showGXForce(ByVal IsReadOnly As Boolean, ByVal serialNo As String, ByVal id As Integer)
        Dim form As frmDeviceGXForce = Nothing
        For Each tmpForm As Form In OwnedForms
            If TypeOf (tmpForm) Is frmDeviceGXForce Then
                If CType(tmpForm, frmDeviceGXForce).txtHeaderSerialNo.Text = serialNo Then
                    form = CType(tmpForm, frmDeviceGXForce)
                    Exit For
                End If
            End If
        Next

        If form Is Nothing Then
            Dim pw_check As New frmPassword
            pw_check.PasswordType = enumPasswordTypes.enumGX3R
            Dim ret As DialogResult = pw_check.ShowDialog()
            Dim passwordType As enumPasswordTypes = pw_check.PasswordType
            If ret = Windows.Forms.DialogResult.Cancel Then
                pw_check.Dispose()
                Return
            End If
            pw_check.Dispose()
            Dim dev As New frmDeviceGXForce(id)
            AddOwnedForm(dev)
            dev.PasswordType = passwordType
            dev.Show()
            ' ToEditMode runs with DoNotExec set to True, and the flag is cleared right after, so
            ' whatever the form gates on that flag is off during the switch. Keep these three
            ' lines together.
            If IsReadOnly = False Then
                dev.DoNotExec = True
                dev.ToEditMode()
                dev.DoNotExec = False
            End If
        Else
            form.Visible = True
            If form.WindowState = FormWindowState.Minimized Then
                form.WindowState = FormWindowState.Normal
            Else
                form.Activate()
            End If
            ' When reusing a form in edit mode, the device is also reloaded by id. A newly built
            ' form already received the id in its constructor, so it needs no reload. A read-only
            ' reopen keeps the form's current contents.
            If IsReadOnly = False Then
                form.DoNotExec = True
                form.ToEditMode()
                form.DoNotExec = False
                form.ReloadDevice(id)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same lookup, password and edit-mode steps as showGXForce, but for frmDeviceWelretro forms.
    ''' It also uses the enumGX3R password type.
    ''' </summary>
    Private Sub showWelretro(ByVal IsReadOnly As Boolean, ByVal serialNo As String, ByVal id As Integer)
        Dim form As frmDeviceWelretro = Nothing
        For Each tmpForm As Form In OwnedForms
            If TypeOf (tmpForm) Is frmDeviceWelretro Then
                If CType(tmpForm, frmDeviceWelretro).txtHeaderSerialNo.Text = serialNo Then
                    form = CType(tmpForm, frmDeviceWelretro)
                    Exit For
                End If
            End If
        Next

        If form Is Nothing Then
            Dim pw_check As New frmPassword
            pw_check.PasswordType = enumPasswordTypes.enumGX3R
            Dim ret As DialogResult = pw_check.ShowDialog()
            Dim passwordType As enumPasswordTypes = pw_check.PasswordType
            If ret = Windows.Forms.DialogResult.Cancel Then
                pw_check.Dispose()
                Return
            End If
            pw_check.Dispose()
            Dim dev As New frmDeviceWelretro(id)
            AddOwnedForm(dev)
            dev.PasswordType = passwordType
            dev.Show()
            If IsReadOnly = False Then
                dev.DoNotExec = True
                dev.ToEditMode()
                dev.DoNotExec = False
            End If
        Else
            form.Visible = True
            If form.WindowState = FormWindowState.Minimized Then
                form.WindowState = FormWindowState.Normal
            Else
                form.Activate()
            End If
            If IsReadOnly = False Then
                form.DoNotExec = True
                form.ToEditMode()
                form.DoNotExec = False
                form.ReloadDevice(id)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup, password and edit-mode steps as showGXForce, but for frmDeviceGW3 forms. It
    ''' also uses the enumGX3R password type.
    ''' </summary>
    Private Sub showGw3(ByVal IsReadOnly As Boolean, ByVal serialNo As String, ByVal id As Integer)
        Dim form As frmDeviceGW3 = Nothing
        For Each tmpForm As Form In OwnedForms
            If TypeOf (tmpForm) Is frmDeviceGW3 Then
                If CType(tmpForm, frmDeviceGW3).txtHeaderSerialNo.Text = serialNo Then
                    form = CType(tmpForm, frmDeviceGW3)
                    Exit For
                End If
            End If
        Next

        If form Is Nothing Then
            Dim pw_check As New frmPassword
            pw_check.PasswordType = enumPasswordTypes.enumGX3R
            Dim ret As DialogResult = pw_check.ShowDialog()
            Dim passwordType As enumPasswordTypes = pw_check.PasswordType
            If ret = Windows.Forms.DialogResult.Cancel Then
                pw_check.Dispose()
                Return
            End If
            pw_check.Dispose()
            Dim dev As New frmDeviceGW3(id)
            AddOwnedForm(dev)
            dev.PasswordType = passwordType
            dev.Show()
            If IsReadOnly = False Then
                dev.DoNotExec = True
                dev.ToEditMode()
                dev.DoNotExec = False
            End If
        Else
            form.Visible = True
            If form.WindowState = FormWindowState.Minimized Then
                form.WindowState = FormWindowState.Normal
            Else
                form.Activate()
            End If
            If IsReadOnly = False Then
                form.DoNotExec = True
                form.ToEditMode()
                form.DoNotExec = False
                form.ReloadDevice(id)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first owned frmSDMConfig whose CommPort equals port, or Nothing when there is
    ''' none. TryCast skips owned forms of other types instead of throwing.
    ''' </summary>
    Public Function GetSDMFormByCOM3R(ByVal port As String) As frmSDMConfig
        Dim retForm As frmSDMConfig = Nothing

        For Each tmpForm As Form In OwnedForms

            Dim sdm As frmSDMConfig = TryCast(tmpForm, frmSDMConfig)
            If (sdm IsNot Nothing AndAlso sdm.CommPort = port) Then
                Return sdm
            End If
        Next

        Return retForm
    End Function

    ''' <summary>
    ''' Delete all devices selected.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteDevice()
        ' Collects the database IDs of every selected serial number, asks for confirmation,
        ' deletes matching rows from six tables in one transaction and then rebuilds the list.
        Dim strSql As String
        Dim msg As String
        Dim db As OleDbCon = Nothing
        Dim reader As OleDbDataReader

        ' Deletion is refused silently unless the main form is in STANDBY or POLLING_STOPPED and
        ' checkStatus reports no download in progress.
        If Status <> EnumStatus.STANDBY And Status <> EnumStatus.POLLING_STOPPED Then
            Exit Sub
        End If
        If checkStatus(BaseDevice.EnumStatus.Download) Then
            Exit Sub
        End If

        Try
            If lvwDevice.SelectedItems.Count = 0 Then
                msg = g_ClsAppMessage.GetMessage("Message044")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                Dim model As String
                Dim lvwItem As ListViewItem
                Dim serialNo As String
                strSql = ""

                Dim pw_check As New frmPassword
                ' This password dialog is shown without setting a password type. Cancel stops the
                ' deletion, and any other result continues.
                Dim rlt As DialogResult = pw_check.ShowDialog()
                If rlt = Windows.Forms.DialogResult.Cancel Then
                    pw_check.Dispose()
                    Return
                End If
                Dim ckdelete As Boolean = False
                If rlt = Windows.Forms.DialogResult.Yes Then
                    ckdelete = True
                Else
                    ckdelete = False
                End If

                pw_check.Dispose()
                Cursor.Current = Cursors.WaitCursor

                ' The connection is opened before the loop, so the Finally block's Disconnect
                ' covers every exit, including the early Returns inside the loop and the Exit Subs
                ' after it.
                db = New OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)
                serialNo = ""
                Dim allID As String = ""
                Dim punctuation As String = ""
                Dim allSerialNo As String = ""
                For Each lvwItem In lvwDevice.SelectedItems

                    model = lvwItem.SubItems.Item(chdModel.Index).Text
                    serialNo = lvwItem.SubItems.Item(chdSerialNo.Index).Text

                    ' A selected device that is currently live in g_Cradles blocks the whole
                    ' deletion: the message is shown and nothing is deleted, including rows
                    ' already gathered.
                    If g_Cradles.DeviceBySerialNo(serialNo, model) IsNot Nothing Then
                        msg = g_ClsAppMessage.GetMessage("Message053")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    If allSerialNo <> "" Then allSerialNo &= ","
                    ' Single quotes are doubled so each serial number stays one SQL literal. For
                    ' example, A1 and O'B become 'A1','O''B'.
                    allSerialNo &= "'" & serialNo.Replace("'", "''") & "'"

                    ' Every ID stored for the serial number is appended, so one serial number can
                    ' add several IDs. Because punctuation stays empty until the first ID, the
                    ' result looks like "4,9,12" with no leading comma.
                    strSql = "SELECT DISTINCT ID, MODEL FROM IDS WHERE SERIALNO = '" & serialNo.Replace("'", "''") & "'"

                    reader = db.SelectSql(strSql)
                    While reader.Read
                        allID &= punctuation & reader.GetValue(0)
                        punctuation = ","
                    End While
                    reader.Close()
                Next

                ' When no selected serial number has any IDS rows, nothing is deleted and no
                ' confirmation is asked, even if history rows exist for those serial numbers.
                If allID = "" Then Exit Sub
                msg = g_ClsAppMessage.GetMessage("Message014")
                If MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                ' CommitTrans is reached only when all six deletes have run without an exception;
                ' an exception jumps straight to the Catch block.
                db.BeginTrans()

                strSql = "DELETE"
                strSql &= " FROM IDS"
                strSql &= " WHERE ID IN (" & allID & ")"
                db.ExecuteSql(strSql)

                strSql = "DELETE"
                strSql &= " FROM PORT"
                strSql &= " WHERE ID IN (" & allID & ")"
                db.ExecuteSql(strSql)

                strSql = "DELETE"
                strSql &= " FROM GXFORCE"
                strSql &= " WHERE ID IN (" & allID & ")"
                db.ExecuteSql(strSql)

                strSql = "DELETE"
                strSql &= " FROM WELRETRO"
                strSql &= " WHERE ID IN (" & allID & ")"
                db.ExecuteSql(strSql)

                strSql = "DELETE"
                strSql &= " FROM GW3"
                strSql &= " WHERE ID IN (" & allID & ")"
                db.ExecuteSql(strSql)

                strSql = "DELETE"
                ' History rows are keyed by serial number rather than by ID, so this delete uses
                ' the quoted serial-number list.
                strSql &= " FROM CLATESTHIST"
                strSql = strSql & " WHERE SERIALNO IN (" & allSerialNo & ")"

                db.ExecuteSql(strSql)

                db.CommitTrans()

                ' The list is rebuilt after the commit so the deleted devices no longer appear.
                RefreshDeviceList()
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If db IsNot Nothing Then
                db.Disconnect()
            End If
            ' Restores the normal cursor that was replaced by the wait cursor after the password
            ' check, on every exit path.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
