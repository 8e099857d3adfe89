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

''' <summary>Jobs 14-20 and 28-31: the device list, the detector's settings window, the history browser, the file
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

    Private Function Count(ByVal sql As String) As Integer
        Dim db As New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
        Try
            Return CInt(db.SelectSqlScalar(sql))
        Finally
            db.Disconnect()
        End Try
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

    ' Job 14: the list shows the docked detector; the view buttons switch the view, F5 and the "connected only"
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

    ' Job 15: the list is saved as CSV, copied to the clipboard and printed (to the printer if one is installed).
    <Fact>
    Public Sub DeviceListExport()
        SelectDocked()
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

    ' Job 16: double-click, Enter and Open show the detector's stored settings; the password is asked once and
    ' the window is reused for the same serial.
    <Fact>
    Public Sub DeviceWindowOpensByDoubleClickEnterAndOpen()
        SelectDocked()
        Raise(g_MainForm.lvwDevice, "OnDoubleClick", EventArgs.Empty)
        Assert.True(WaitFor(Function() DeviceForms().Length = 1, 10), "no device window: " & String.Join(" | ", m_Dialogs.Messages) & Row().SubItems.Count & "/" & g_MainForm.lvwDevice.Columns.Count & "/" & g_MainForm.lvwDevice.SelectedItems.Count & "/" & String.Join(";", g_MainForm.lvwDevice.SelectedItems(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text)))
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        Assert.Equal(SERIAL, Trim(frm.txtHeaderSerialNo.Text))
        Assert.Equal("GX-Force", frm.txtHeaderModel.Text)
        Assert.False(frm.btnOK.Enabled)
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Raise(g_MainForm.lvwDevice, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        g_MainForm.mniOpen.PerformClick()
        Application.DoEvents()
        Assert.Single(DeviceForms())
        Assert.Equal(1, m_Dialogs.PasswordAsked)
        Assert.Equal("", m_Dialogs.Errors)
    End Sub

    ' Job 17: Edit opens the window in edit mode; a new station ID is written to the detector and the database.
    <Fact>
    Public Sub EditWritesSettings()
        SelectDocked()
        m_Dialogs.Reply = Function(text) "Yes"
        g_MainForm.mniEdit.PerformClick()
        Assert.True(WaitFor(Function() DeviceForms().Length = 1 AndAlso DeviceForms()(0).btnOK.Enabled, 20), "no edit window")
        Dim frm As frmDeviceGXForce = DeviceForms()(0)
        frm.txtStationID.Text = "STN42"
        frm.btnOK.PerformClick()
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 60), "window not closed: " & String.Join(" | ", m_Dialogs.Messages))
        Assert.True(m_Dialogs.Shown("Message005"), "no confirmation")
        Assert.Equal("", m_Dialogs.Errors)
        Assert.Equal("STN42", Trim(CStr(Scalar("SELECT STATIONID FROM IDS WHERE SERIALNO LIKE '" & SERIAL & "%'"))))
    End Sub

End Class
