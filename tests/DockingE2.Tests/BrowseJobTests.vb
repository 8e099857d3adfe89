Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports DockingE2

''' <summary>Answers the dialogs a job opens as a user would: records the text of every message box and clicks
''' the button Reply chooses for it, types Password into frmPassword, and fills a file dialog with FileName.</summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Reply As Func(Of String, String) = Function(text) "OK"
    Public Password As String = ""
    Public PasswordAsked As Integer
    Public FileName As String
    ''' <summary>Work done once on each window of the named type when it shows (posted, so that a modal window it
    ''' opens does not hold up the answers to the dialogs that follow).</summary>
    Public ReadOnly Actions As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private ReadOnly m_Timer As New Timer With {.Interval = 200}
    Private m_Busy As Boolean

    Public Sub New()
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If m_Busy Then Return
        m_Busy = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If Not f.Visible OrElse m_Seen.Contains(f) Then Continue For
                If Actions.ContainsKey(f.GetType().Name) Then
                    m_Seen.Add(f)
                    Dim act As Action(Of Form) = Actions(f.GetType().Name)
                    Dim target As Form = f
                    f.BeginInvoke(New MethodInvoker(Sub() act(target)))
                    Continue For
                End If
                Select Case f.GetType().Name
                    Case "MessageBoxForm"
                        m_Seen.Add(f)
                        Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                        Messages.Add(text)
                        Click(f, Reply(text), "OK", "Yes")
                    Case "frmPassword"
                        m_Seen.Add(f)
                        PasswordAsked += 1
                        f.Controls.Find("txtPassword", True)(0).Text = Password
                        Click(f, "OK")
                    Case "DialogForm"
                        If FileName Is Nothing Then Continue For
                        m_Seen.Add(f)
                        For Each c As Control In All(f)
                            If c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = FileName
                        Next
                        Click(f, "Save", "Open")
                End Select
            Next
        Finally
            m_Busy = False
        End Try
    End Sub

    Private Shared Function All(ByVal parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(All(c))
        Next
        Return list
    End Function

    Private Shared Sub Click(ByVal f As Form, ParamArray ByVal texts() As String)
        For Each text As String In texts
            For Each c As Control In All(f)
                If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text AndAlso c.Enabled Then
                    CType(c, Button).PerformClick()
                    Return
                End If
            Next
        Next
    End Sub

    ''' <summary>True when the program showed its general error message (Message000) or the given one.</summary>
    Public Function Shown(ByVal messageName As String) As Boolean
        Dim text As String = g_ClsAppMessage.GetMessage(messageName)
        Return Messages.Any(Function(m) m.StartsWith(text))
    End Function

    Public ReadOnly Property Errors() As String
        Get
            Return String.Join(" | ", Messages.Where(Function(m) m.StartsWith(g_ClsAppMessage.GetMessage("Message000"))))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub

End Class

''' <summary>The device list, the detector's settings window, the history browser, the file
''' import and the network search, run from the main window against the station stand-in with a docked GX-Force.</summary>
Public Class BrowseJobTests
    Implements IDisposable

    Private Const SERIAL As String = "SIM0000001"
    Private ReadOnly m_Station As StationStandIn
    Private ReadOnly m_Dir As String
    Private ReadOnly m_Dialogs As New Dialogs

    Public Sub New()
        m_Station = New StationStandIn("GXForce")
        m_Dir = StartMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Dialogs.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        m_Station.Dispose()
    End Sub

    Private Function Docked() As BaseDevice
        For Each cra As BaseCradle In g_Cradles
            If cra.Device IsNot Nothing AndAlso Trim(cra.Device.SerialNo) = SERIAL Then Return cra.Device
        Next
        Return Nothing
    End Function

    Private Function Scalar(ByVal sql As String) As Object
        Dim db As New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
        Try
            Return db.SelectSqlScalar(sql)
        Finally
            db.Disconnect()
        End Try
    End Function

    Private Function Row() As ListViewItem
        For Each item As ListViewItem In g_MainForm.lvwDevice.Items
            If Trim(item.SubItems(g_MainForm.chdSerialNo.Index).Text) = SERIAL Then Return item
        Next
        Return Nothing
    End Function

    ''' <summary>Waits until the docked detector is registered, idle and listed, and selects its row.</summary>
    Private Sub SelectDocked()
        Assert.True(WaitFor(Function() Docked() IsNot Nothing AndAlso Docked().Status = BaseDevice.EnumStatus.Standby AndAlso Row() IsNot Nothing, 60), "detector not listed: " & If(Docked() Is Nothing, "none", Docked().Status.ToString()) & " rows " & g_MainForm.lvwDevice.Items.Count)
        ' The polling thread refreshes the list as the detector becomes idle: let it settle first.
        WaitFor(Function() False, 2)
        g_MainForm.RefreshDeviceList()
        For Each item As ListViewItem In g_MainForm.lvwDevice.Items
            item.Selected = (item Is Row())
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Raises a control's event as the user's action does (OnDoubleClick, OnKeyDown, ...).</summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal onMethod As String, ByVal args As EventArgs)
        Dim m As MethodInfo = Nothing
        Dim t As Type = target.GetType()
        While m Is Nothing AndAlso t IsNot Nothing
            m = t.GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, New Type() {args.GetType()}, Nothing)
            If m Is Nothing Then m = t.GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            t = t.BaseType
        End While
        m.Invoke(target, New Object() {args})
    End Sub

    Private Function DeviceForms() As frmDeviceGXForce()
        Return g_MainForm.OwnedForms.OfType(Of frmDeviceGXForce).Where(Function(f) Not f.IsDisposed).ToArray()
    End Function

    ' Device list: it shows the docked detector; the view buttons switch the view, F5 and the "connected only"
    ' box refill it (an undocked detector stays listed only without the box), a column click sorts it, the
    ' context menu offers the device commands for an idle detector.
    <Fact>
    Public Sub DeviceListOptionsAndRefresh()
        SelectDocked()
        g_MainForm.rdoLargeIcon.Checked = True
        Assert.Equal(View.LargeIcon, g_MainForm.lvwDevice.View)
        Assert.False(g_MainForm.btnPrint.Enabled)
        g_MainForm.rdoDetails.Checked = True
        Assert.Equal(View.Details, g_MainForm.lvwDevice.View)
        Assert.True(g_MainForm.btnPrint.Enabled)

        Raise(g_MainForm.lvwDevice, "OnColumnClick", New ColumnClickEventArgs(g_MainForm.chdSerialNo.Index))
        Raise(g_MainForm.lvwDevice, "OnColumnClick", New ColumnClickEventArgs(g_MainForm.chdSerialNo.Index))
        Raise(g_MainForm, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.NotNull(Row())

        SelectDocked()
        Raise(g_MainForm.mnuMain, "OnPopup", EventArgs.Empty)
        Assert.True(g_MainForm.mniOpen.Enabled)
        Assert.True(g_MainForm.mniEdit.Enabled)
        Assert.True(g_MainForm.mniReload.Enabled)
        Assert.True(g_MainForm.mniClearLogs.Enabled)
        Assert.True(g_MainForm.mniPowerOff.Enabled)

        m_Station.Command("out")
        Assert.True(WaitFor(Function() Docked() Is Nothing, 40), "detector still docked")
        g_MainForm.chkConnectedDevice.Checked = True
        Assert.True(WaitFor(Function() Row() Is Nothing, 5), "undocked detector listed with 'connected only'")
        g_MainForm.chkConnectedDevice.Checked = False
        Assert.True(WaitFor(Function() Row() IsNot Nothing, 5), "stored detector not listed")
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Device list export: the list is saved as CSV, copied to the clipboard and printed (to the printer if one is installed).
    <Fact>
    Public Sub DeviceListExport()
        SelectDocked()
        g_MainForm.rdoDetails.Checked = True
        Dim csv As String = Path.Combine(m_Dir, "list.csv")
        m_Dialogs.FileName = csv
        g_MainForm.btnSave.PerformClick()
        Assert.True(WaitFor(Function() File.Exists(csv), 10), "no CSV")
        Dim lines() As String = File.ReadAllLines(csv)
        Assert.Contains(lines, Function(l) l.StartsWith(SERIAL) AndAlso l.Contains(separator() & "GX-Force" & separator()))

        g_MainForm.btnClipBoard.PerformClick()
        Assert.Contains(vbTab & "GX-Force" & vbTab, Clipboard.GetText())
        Assert.Contains(SERIAL, Clipboard.GetText())

        g_MainForm.btnPrint.PerformClick()
        Assert.True(m_Dialogs.Shown("Message037"), "print not confirmed")
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            Assert.Equal("", m_Dialogs.Errors)
        Else
            ' No printer at all: the print fails with the program's error message.
            Assert.True(WaitFor(Function() m_Dialogs.Shown("Message000"), 5))
        End If
    End Sub

    ' Viewing settings: double-click, Enter and Open show the detector's stored settings; the password is asked once and
    ' the window is reused for the same serial.
    <Fact>
    Public Sub DeviceWindowOpensByDoubleClickEnterAndOpen()
        SelectDocked()
        Raise(g_MainForm.lvwDevice, "OnDoubleClick", EventArgs.Empty)
        Assert.True(WaitFor(Function() DeviceForms().Length = 1, 10), "no device window: " & String.Join(" | ", m_Dialogs.Messages))
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        Assert.Equal(SERIAL, Trim(frm.txtHeaderSerialNo.Text))
        Assert.Equal("GX-Force", frm.txtHeaderModel.Text)
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Raise(g_MainForm.lvwDevice, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        g_MainForm.mniOpen.PerformClick()
        Application.DoEvents()
        Assert.Single(DeviceForms())
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Editing settings: Edit opens the window in edit mode; a new station ID and CO warning level pass the window's checks
    ' against the gas table, are written to the detector, read back and stored in the database.
    <Fact>
    Public Sub EditWritesSettings()
        SelectDocked()
        m_Dialogs.Reply = Function(text) "Yes"
        g_MainForm.mniEdit.PerformClick()
        Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        frm.txtStationID.Text = "STN42"
        frm.dgvSensor("Warning", 3).Value = "30"
        frm.btnOK.PerformClick()
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 60), "window not closed: " & String.Join(" | ", m_Dialogs.Messages) & " / " & String.Join(";", frm.dgvSensor.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("SensorFullName").Value) & "=" & CStr(r.Cells(0).Value))))
        Assert.True(m_Dialogs.Shown("Message005"), "no confirmation")
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Assert.Equal("", m_Dialogs.Errors)
        Assert.Equal("STN42", Trim(CStr(Scalar("SELECT STATIONID FROM IDS WHERE SERIALNO LIKE '" & SERIAL & "%'"))))
        Assert.Equal(30.0, CDbl(Scalar("SELECT P.WARNING4 FROM PORT P, IDS I WHERE P.ID = I.ID AND I.SERIALNO LIKE '" & SERIAL & "%'")))
    End Sub

    ' Editing settings, comment only: a changed memo is stored in IDS without writing to the detector.
    <Fact>
    Public Sub EditMemoOnlyStoresComment()
        SelectDocked()
        m_Dialogs.Reply = Function(text) "Yes"
        g_MainForm.mniEdit.PerformClick()
        Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        frm.txtMemo.Text = "checked by test"
        frm.btnOK.PerformClick()
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 20), "window not closed: " & String.Join(" | ", m_Dialogs.Messages))
        Assert.Equal("", m_Dialogs.Errors)
        Assert.Contains("checked by test", CStr(Scalar("SELECT [NOTE] FROM IDS WHERE SERIALNO LIKE '" & SERIAL & "%'")))
    End Sub

    ' Station-ID list: it is read from the detector, exported as CSV and imported back; a name the
    ' detector can't hold is marked red.
    <Fact>
    Public Sub StationAndUserListsReadExportImport()
        SelectDocked()
        g_MainForm.mniEdit.PerformClick()
        Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        frm.tabInstrument.SelectedTab = frm.tpgStationUser
        Application.DoEvents()
        frm.btnReadStation.PerformClick()
        frm.btnReadUser.PerformClick()
        Assert.True(frm.dgvStation.Rows.Count > 0, "no station list: " & String.Join(" | ", m_Dialogs.Messages))
        Assert.True(frm.dgvUser.Rows.Count > 0, "no user list")
        Dim csv As String = Path.Combine(m_Dir, "Station.csv")
        m_Dialogs.FileName = csv
        frm.btnStationExport.PerformClick()
        Assert.True(File.Exists(csv), "no export")
        Assert.True(m_Dialogs.Messages.Contains("Export Complete"))
        File.WriteAllLines(csv, New String() {"1" & separator() & "PLANT-A", "2" & separator() & "lower case"})
        frm.btnStationImport.PerformClick()
        Assert.True(WaitFor(Function() frm.dgvStation.Rows.Count >= 2 AndAlso CStr(frm.dgvStation.Item(1, 0).Value) = "PLANT-A", 10), "not imported")
        Assert.Equal(Drawing.Color.White, frm.dgvStation.Item(1, 0).Style.BackColor)
        Assert.Equal(Drawing.Color.Red, frm.dgvStation.Item(1, 1).Style.BackColor)
        ' A blank line in the file is skipped.
        File.WriteAllLines(csv, New String() {"", "1" & separator() & "PLANT-B"})
        frm.btnStationImport.PerformClick()
        Assert.True(WaitFor(Function() frm.dgvStation.Rows.Count >= 1 AndAlso CStr(frm.dgvStation.Item(1, 0).Value) = "PLANT-B", 10), "blank line not skipped")
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Restore defaults: factory and alarm defaults are restored on the detector after a confirmation, and the window
    ' reads the settings back.
    <Fact>
    Public Sub RestoreFactoryAndAlarmDefaults()
        SelectDocked()
        g_MainForm.mniEdit.PerformClick()
        Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        ' Restore sits on the maintenance tab of the parameter page, reset on the sensor page: the user shows
        ' the page and clicks the button, which takes the focus.
        frm.tabOption.SelectedTab = frm.Mainte
        Application.DoEvents()
        frm.btnRestore.Focus()
        frm.btnRestore.PerformClick()
        Assert.True(m_Dialogs.Shown("Message656"), "restore not confirmed")
        Assert.True(frm.btnOK.Enabled)
        frm.tabInstrument.SelectedTab = frm.tpgSensorSetting
        Application.DoEvents()
        frm.btnResetAlarm.Focus()
        frm.btnResetAlarm.PerformClick()
        Assert.True(m_Dialogs.Shown("Message661"), "reset not confirmed")
        Assert.False(frm.IsDisposed)
        Assert.True(frm.btnOK.Enabled)
        Assert.Equal(SERIAL, Trim(frm.txtHeaderSerialNo.Text))
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Restore defaults with a second detector stored after this one: the alarm reset reads this detector back and the
    ' sensor page still shows its own sensors.
    <Fact>
    Public Sub ResetAlarmShowsOwnSensors()
        SelectDocked()
        Using other As New StationStandIn("CO-04", "--serial", "SIM0000002", "--station-serial", "SDMSIM0002")
            Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM IDS WHERE SERIALNO LIKE 'SIM0000002%' AND TYPE = 0") > 0, 90), "second detector not stored")
            SelectDocked()
            g_MainForm.mniEdit.PerformClick()
            Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
            Dim frm As frmDeviceGXForce = DeviceForms()(0)
            Dim gas As String = CStr(frm.dgvSensor("SensorFullName", 0).Value)
            frm.tabInstrument.SelectedTab = frm.tpgSensorSetting
            Application.DoEvents()
            frm.btnResetAlarm.Focus()
            frm.btnResetAlarm.PerformClick()
            Assert.True(m_Dialogs.Shown("Message661"), "reset not confirmed")
            Assert.Equal(gas, CStr(frm.dgvSensor("SensorFullName", 0).Value))
            Assert.Equal("", m_Dialogs.Errors)
        End Using
    End Sub

    ' Device commands: reload re-reads the detector after a confirmation, clear logs empties its log, power off switches it
    ' off and it leaves the station.
    <Fact>
    Public Sub ReloadClearLogsPowerOff()
        SelectDocked()
        g_MainForm.mniReload.PerformClick()
        Assert.True(m_Dialogs.Shown("Message683"), "reload not confirmed")
        Assert.True(WaitFor(Function() Docked().Status = BaseDevice.EnumStatus.Standby, 60), "reload did not end: " & Docked().Status.ToString())

        SelectDocked()
        g_MainForm.mniClearLogs.PerformClick()
        Assert.True(m_Dialogs.Shown("Message590"), "clear not confirmed")
        Assert.True(WaitFor(Function() Docked().Status = BaseDevice.EnumStatus.Standby, 60), "clear did not end: " & Docked().Status.ToString())

        SelectDocked()
        g_MainForm.mniPowerOff.PerformClick()
        Assert.True(m_Dialogs.Shown("Message588"), "power off not confirmed")
        Assert.True(WaitFor(Function() Docked() Is Nothing, 60), "detector still on")
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Log list: log lines go to the list and, with LogListSaveFile, to the day's log file; F1 dumps every docked
    ' detector's flash to log\<serial>_<model>.DAT.
    <Fact>
    Public Sub LogListLogFileAndFlashDump()
        SelectDocked()
        g_Setting.LogListSaveFile = True
        g_MainForm.WriteLogList(1, "browse test line")
        Assert.True(WaitFor(Function() g_MainForm.lstLog.Items.Cast(Of Object).Any(Function(i) CStr(i).EndsWith("browse test line")), 5))
        Dim logFile As String = Path.Combine(m_Dir, "log", "SDM-PC3" & Now.ToString("yyyyMMdd") & ".log")
        Assert.Contains("browse test line", File.ReadAllText(logFile))

        FlashDump()
        Dim dumps() As String = Directory.GetFiles(Path.Combine(m_Dir, "log"), "*.DAT")
        Assert.Single(dumps)
        Assert.StartsWith(SERIAL, Path.GetFileName(dumps(0)))
        Assert.True(New FileInfo(dumps(0)).Length > 0)
    End Sub

    ''' <summary>F1: the flash dump of every docked detector. The key talks to the detector from the window's
    ''' thread, so the polling threads are stopped around it, as the program does before its other direct commands.</summary>
    Private Sub FlashDump()
        Assert.True(WaitFor(Function() g_MainForm.PollingEnable(False) = 0, 30), "polling did not stop")
        Try
            Raise(g_MainForm, "OnKeyDown", New KeyEventArgs(Keys.F1))
        Finally
            g_MainForm.PollingEnable(True)
        End Try
    End Sub

    Private Function LogForm() As frmLog
        Return g_MainForm.OwnedForms.OfType(Of frmLog).FirstOrDefault(Function(f) Not f.IsDisposed)
    End Function

    Private Shared Function Leaves(ByVal nodes As TreeNodeCollection) As List(Of TreeNode)
        Dim list As New List(Of TreeNode)
        For Each n As TreeNode In nodes
            If n.Nodes.Count = 0 Then list.Add(n) Else list.AddRange(Leaves(n.Nodes))
        Next
        Return list
    End Function

    ''' <summary>Selects every leaf of the history tree in turn; returns the number of list rows of each.</summary>
    Private Function WalkTree(ByVal frm As frmLog) As Dictionary(Of TreeNode, Integer)
        Dim result As New Dictionary(Of TreeNode, Integer)
        For Each n As TreeNode In Leaves(frm.tvwHistory.Nodes)
            frm.tvwHistory.SelectedNode = n
            Application.DoEvents()
            result(n) = frm.lvwHistory.Items.Count
        Next
        Return result
    End Function

    Private Shared Function AllText(ByVal parent As Control) As String
        Dim s As String = ""
        For Each c As Control In parent.Controls
            s &= " " & c.Text & AllText(c)
        Next
        Return s
    End Function

    ' History browser: View Logs shows the detector's stored logs in the tree and list, a record's values in the detail
    ' view; the list saves as CSV and copies; deleting asks the password and removes the record.
    <Fact>
    Public Sub HistoryBrowserShowsSavesAndDeletes()
        SelectDocked()
        ' Power on/off events are shown when the configuration allows them.
        g_Setting.VisiblePowerEvent = True
        ImportDump()
        Dim frm As frmLog = LogForm()
        Raise(frm, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Dim walk As Dictionary(Of TreeNode, Integer) = WalkTree(frm)
        Dim filled As TreeNode = walk.Where(Function(kv) kv.Value > 0).Select(Function(kv) kv.Key).FirstOrDefault()
        Assert.True(filled IsNot Nothing, "no records: " & String.Join("; ", walk.Select(Function(kv) kv.Key.FullPath & "=" & kv.Value)))
        frm.tvwHistory.SelectedNode = filled
        Application.DoEvents()
        frm.lvwHistory.Items(0).Selected = True
        Application.DoEvents()

        Dim csv As String = Path.Combine(m_Dir, "history.csv")
        m_Dialogs.FileName = csv
        frm.btnSave.PerformClick()
        Assert.True(WaitFor(Function() File.Exists(csv), 10), "no CSV")
        frm.btnClipBoard.PerformClick()
        Assert.False(String.IsNullOrEmpty(Clipboard.GetText()))

        Dim stored As Integer = Count("SELECT COUNT(*) FROM POWER_EVENT") + Count("SELECT COUNT(*) FROM LOG_HEAD")
        g_Setting.Password = "admin1"
        m_Dialogs.Password = "admin1"
        frm.lvwHistory.Items(0).Selected = True
        Raise(frm.lvwHistory, "OnKeyDown", New KeyEventArgs(Keys.D Or Keys.Alt))
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Assert.True(m_Dialogs.Shown("Message014"), "delete not confirmed")
        Assert.Equal("", m_Dialogs.Errors)
        Assert.True(Count("SELECT COUNT(*) FROM POWER_EVENT") + Count("SELECT COUNT(*) FROM LOG_HEAD") < stored, "nothing deleted")
    End Sub

    ' History browser with a test record: a bump test run from the main window is listed under its serial's "Bump test"
    ' node; its detail view shows the record's serial number, and the list saves as CSV.
    <Fact>
    Public Sub HistoryBrowserShowsBumpTest()
        Dim c As SDMBASE.StructureCylinder = g_Setting.CommonCylinder(0)
        c.CylinderName = "MIX4" : c.valid = True : c.RealGas = True : c.YYYMMDD = Now.AddYears(1)
        g_Setting.CommonCylinder(0) = c
        Dim gases(,) As String = {{"CH4", "50", "%LEL"}, {"O2", "12", "vol%"}, {"H2S", "25", "ppm"}, {"CO", "50", "ppm"}}
        For i As Integer = 0 To 3
            g_Setting.CommonCylinderGas(0, i) = New SDMBASE.strCylinderGas With {.GasName = gases(i, 0), .concentration = CSng(gases(i, 1)), .unit = gases(i, 2)}
        Next
        g_Setting.CommonInlet(0) = 1
        g_Setting.CommonCylinderWrite()
        SelectDocked()
        Dim t1 As Timer = Answer("frmSelectLZ", "Next")
        Dim t2 As Timer = Answer("frmSelectLZ", "OK")
        Try
            g_MainForm.btnBump.PerformClick()
            Dim ends() As BaseDevice.EnumStatus = {BaseDevice.EnumStatus.BumpSuccess, BaseDevice.EnumStatus.BumpFail, BaseDevice.EnumStatus.BumpError}
            Assert.True(WaitFor(Function() Array.IndexOf(ends, Docked().Status) >= 0, 180), "no bump result: " & Docked().Status.ToString())
        Finally
            t1.Dispose() : t2.Dispose()
        End Try
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP"))

        g_MainForm.btnViewLogs.PerformClick()
        Assert.True(WaitFor(Function() LogForm() IsNot Nothing AndAlso LogForm().Visible, 20), "no log window")
        Dim frm As frmLog = LogForm()
        Dim walk As Dictionary(Of TreeNode, Integer) = WalkTree(frm)
        Dim bump As TreeNode = walk.Keys.FirstOrDefault(Function(n) n.FullPath.Contains(g_ClsAppMessage.GetMessage("String064")) AndAlso walk(n) > 0)
        Assert.True(bump IsNot Nothing, "no bump record: " & String.Join("; ", walk.Select(Function(kv) kv.Key.FullPath & "=" & kv.Value)))
        frm.tvwHistory.SelectedNode = bump
        Application.DoEvents()
        frm.lvwHistory.Items(0).Selected = True
        Application.DoEvents()
        Assert.Contains(SERIAL, AllText(frm.lhdHeader))
        Dim csv As String = Path.Combine(m_Dir, "bump.csv")
        m_Dialogs.FileName = csv
        frm.btnSave.PerformClick()
        Assert.True(WaitFor(Function() File.Exists(csv), 10), "no CSV")
        Assert.Equal("", m_Dialogs.Errors)

        frm.btnPrint.PerformClick()
        Assert.True(m_Dialogs.Shown("Message037"), "print not confirmed")
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            Assert.Equal("", m_Dialogs.Errors)
        Else
            Assert.True(WaitFor(Function() m_Dialogs.Shown("Message000"), 5))
        End If
    End Sub

    ' File import: a detector's flash dump (F1) saved as "<model> <serial>.DAT" in a folder is listed by Import and
    ' read into the database.
    <Fact>
    Public Sub ImportReadsDatDump()
        SelectDocked()
        Dim heads As Integer = Count("SELECT COUNT(*) FROM LOG_HEAD")
        Assert.Equal(New String() {"GX-Force " & SERIAL & ".DAT"}, ImportDump())
        Assert.False(g_isCancel)
        Assert.True(Count("SELECT COUNT(*) FROM LOG_HEAD") > heads, "nothing imported")
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' File import of a station result log (SDM-*.BIN) cut short inside its second record: the whole record is read
    ' and the cut one left out. Once the file is copied again in full, Import reads the second record too.
    <Fact>
    Public Sub ImportReadsBinLeavingCutRecordOut()
        Dim bin(2 * 1344 - 1) As Byte
        For Each start As Integer In {0, 1344}
            Text.Encoding.ASCII.GetBytes("GX-Force").CopyTo(bin, start + &H10)
            Text.Encoding.ASCII.GetBytes(SERIAL).CopyTo(bin, start + &H1C)
            ' 2026/12/1 or 2, 10:00:00; item 1 with two sensors.
            bin(start + &H78) = 26 : bin(start + &H79) = 12 : bin(start + &H7A) = CByte(1 + start \ 1344) : bin(start + &H7B) = 10
            bin(start + 126) = 1 : bin(start + 127) = 2
            Text.Encoding.ASCII.GetBytes("O2").CopyTo(bin, start + 160)
            Text.Encoding.ASCII.GetBytes("CH4").CopyTo(bin, start + 160 + 96)
        Next
        Dim folder As String = Path.Combine(m_Dir, "usb")
        Directory.CreateDirectory(folder)
        Dim binPath As String = Path.Combine(folder, "SDM-RESULT.BIN")
        File.WriteAllBytes(binPath, bin.Take(1344 + 160 + 96 + 48).ToArray())
        ImportFolder(folder)
        Assert.Equal(1, Count("SELECT COUNT(*) FROM SDMRESULT"))
        File.WriteAllBytes(binPath, bin)
        ImportFolder(folder)
        Assert.Equal(2, Count("SELECT COUNT(*) FROM SDMRESULT"))
    End Sub

    ''' <summary>Dumps the docked detector's flash (F1), copies the dump into a folder as "model serial.DAT" and
    ''' imports that folder; returns the files Import listed.</summary>
    Private Function ImportDump() As String()
        FlashDump()
        Dim dump As String = Directory.GetFiles(Path.Combine(m_Dir, "log"), "*.DAT").Single()
        Dim folder As String = Path.Combine(m_Dir, "usb")
        Directory.CreateDirectory(folder)
        File.Copy(dump, Path.Combine(folder, "GX-Force " & SERIAL & ".DAT"))
        Return ImportFolder(folder)
    End Function

    ''' <summary>Opens View Logs and reads every station log (SDM-*.BIN) and detector dump (DAT) in the folder with
    ''' Import; returns the files Import listed.</summary>
    Private Function ImportFolder(ByVal folder As String) As String()
        Dim listed As New List(Of String)
        m_Dialogs.Actions("frmRead") = Sub(f)
                                           Dim r As frmRead = CType(f, frmRead)
                                           r.chkTXT.Checked = True
                                           r.chkDAT.Checked = True
                                           r.Dir1.Path = folder
                                           listed.AddRange(r.List1.Items.Cast(Of Object).Select(Function(i) CStr(i)))
                                           r.chkAll.Checked = True
                                           r.cmdRead.PerformClick()
                                       End Sub
        g_MainForm.btnViewLogs.PerformClick()
        Assert.True(WaitFor(Function() LogForm() IsNot Nothing AndAlso LogForm().Visible, 20), "no log window")
        LogForm().btnImport2.PerformClick()
        Return listed.ToArray()
    End Function

End Class

''' <summary>The network search from the history browser finds the stand-in's LAN side on 127.0.0.1:1024.
''' It also tries every address of the machine's own /24 subnets, so it runs only where the machine has nothing
''' but loopback (a network namespace, as CI runs the tests).</summary>
Public Class NetworkSearchTests
    Implements IDisposable

    Private ReadOnly m_Station As StationStandIn

    Public Sub New()
        m_Station = New StationStandIn("GXForce", "--lan-port", "1024")
        StartMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        m_Station.Dispose()
    End Sub

    <Fact>
    Public Sub NetworkSearchFindsStandIn()
        Dim others = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().Where(Function(n) n.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback AndAlso n.GetIPProperties().UnicastAddresses.Count > 0).ToList()
        Assert.True(others.Count = 0, "run this test only in a loopback-only network namespace (ip netns): " & String.Join(",", others.Select(Function(n) n.Name)))
        Dim found As New List(Of String)
        Using dialogs As New Dialogs
            dialogs.Actions("frmNetwork") = Sub(f)
                                                Dim n As frmNetwork = CType(f, frmNetwork)
                                                n.txtAddress.Text = "127.0.0.1"
                                                n.btnAdd.PerformClick()
                                                n.btnSearch.PerformClick()
                                                For Each item As ListViewItem In n.lvwFound.Items
                                                    found.Add(item.Text & " " & item.SubItems(1).Text)
                                                Next
                                                n.Close()
                                            End Sub
            g_MainForm.btnViewLogs.PerformClick()
            Dim frm As frmLog = Nothing
            Assert.True(WaitFor(Function()
                                    frm = g_MainForm.OwnedForms.OfType(Of frmLog).FirstOrDefault()
                                    Return frm IsNot Nothing AndAlso frm.Visible
                                End Function, 20), "no log window")
            frm.btnNetwork.PerformClick()
        End Using
        Assert.Contains(found, Function(s) s.StartsWith("127.0.0.1 ") AndAlso s.Contains("SDMSIM0001"))
        Assert.Equal("127.0.0.1", g_Setting.frmNetwork_AddGrourp)
    End Sub

End Class
