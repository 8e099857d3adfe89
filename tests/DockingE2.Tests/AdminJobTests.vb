Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports DockingE2

''' <summary>The administration jobs of the main window, run as the user runs them.</summary>
Public Class AdminJobTests
    Implements IDisposable

    ''' <summary>
    ''' Set only by StartWithStation; tests that run without a station leave it Nothing, and Dispose
    ''' checks for that.
    ''' </summary>
    Private m_Station As StationStandIn
    ''' <summary>
    ''' Folder returned by StartMain or Boot.Start, under which the INI, .sdm and export files are
    ''' looked up.
    ''' </summary>
    Private m_Dir As String
    ''' <summary>
    ''' Every answerer from Auto, plus the one Dispose adds, is kept here so that each can be
    ''' disposed when the test ends and none acts on a later test.
    ''' </summary>
    Private ReadOnly m_Timers As New List(Of Timer)

    ''' <summary>
    ''' The order matters: the OK answerer is registered before any window closes, windows go before
    ''' the timers that answer their questions, and the station goes last, once nothing talks to it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' A window left open by a failed test may ask before it goes: the answer is OK.
        m_Timers.Add(Answer("MessageBoxForm", "OK"))
        ' ToArray takes a snapshot first, because disposing a form removes it from
        ' Application.OpenForms while the loop is walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' The main window is skipped here and closed by CloseMain.
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        ' Timers are disposed only after the windows are gone, so a question asked while a window
        ' closes still gets its OK.
        For Each t As Timer In m_Timers
            t.Dispose()
        Next
        If m_Station IsNot Nothing Then m_Station.Dispose()
    End Sub

    ''' <summary>Answers the window whose type name is typeName with act, for the rest of the test.</summary>
    Private Sub Auto(ByVal typeName As String, ByVal act As Action(Of Form))
        ' The timer stays active until Dispose, so the same answer is given each time a window of
        ' that type appears, not just the first time.
        m_Timers.Add(OnForm(typeName, act))
    End Sub

    ''' <summary>Types the password into frmPassword and presses OK.</summary>
    Private Shared Sub GivePassword(ByVal f As Form, ByVal password As String)
        ' The text is set before OK is pressed because OK reads the box; the cast fails if the
        ' answerer is attached to another window type.
        DirectCast(f, frmPassword).txtPassword.Text = password
        Press(f, "OK")
    End Sub

    ''' <summary>
    ''' Each helper opens its own connection and disconnects it, so no connection stays open across
    ''' the program's own work between asserts.
    ''' </summary>
    Private Shared Function Db(ByVal path As String) As General.OleDbCon
        Return New General.OleDbCon(path, "<db-password>", 1000, 10)
    End Function

    Private Shared Function Scalar(ByVal path As String, ByVal sql As String) As Object
        Dim con As General.OleDbCon = Db(path)
        Try
            Return con.SelectSqlScalar(sql)
        Finally
            ' Disconnect sits in Finally, so a failing query still releases the database before
            ' the assert reports.
            con.Disconnect()
        End Try
    End Function

    Private Shared Sub Execute(ByVal path As String, ByVal sql As String)
        Dim con As General.OleDbCon = Db(path)
        Try
            con.ExecuteSql(sql)
        Finally
            con.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Passes "" as the default, so a missing key shows up as a failed equality assert rather than
    ''' as an exception.
    ''' </summary>
    Private Shared Function Ini(ByVal section As String, ByVal key As String, ByVal file As String) As String
        Return New General.IniFile().ReadValueFromIniFile(section, key, "", file)
    End Function

    ''' <summary>Presses a key on the main window (its KeyDown handler, as the keyboard does).</summary>
    Private Shared Sub PressKey(ByVal key As Keys)
        ' OnKeyDown is protected, so it is fetched from Control by reflection and invoked on the
        ' main window; any override and its KeyDown subscribers then run as they do for a real
        ' key.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g_MainForm, New Object() {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Every row is set, so rows that fail pred are deselected and no earlier selection lingers.
    ''' </summary>
    Private Shared Sub SelectRows(ByVal pred As Func(Of ListViewItem, Boolean))
        For Each item As ListViewItem In g_MainForm.lvwDevice.Items
            item.Selected = pred(item)
        Next
    End Sub

    ' ---------------------------------------------------------------- Config

    ' The administrator password opens the configuration; a changed setting goes to the INI and a changed
    ' password to M_RIGHTUSE.
    <Fact>
    Public Sub ConfigSavesChangedSettingToIniAndRightsTable()
        m_Dir = StartMain()
        ' The administrator password is written to the INI first; WriteSetting returning 0 is
        ' taken as success.
        g_Setting.Password = "adm1"
        Assert.Equal(0, g_Setting.WriteSetting())
        Dim opened As Boolean = False, changed As Boolean = False
        ' Answerers are registered before the click because the dialogs open modally inside
        ' PerformClick, which returns only after they close.
        Auto("frmPassword", Sub(f) GivePassword(f, "adm1"))
        Auto("frmConfig", Sub(f)
                              opened = True
                              Dim c As frmConfig = DirectCast(f, frmConfig)
                              ' The result is kept and asserted after the click, because an
                              ' exception inside the answerer would not reach the test.
                              changed = ChangeGridValue(c.pgdSetting, "WaitingTimeForAutoPowerOff", 777)
                              c.txtUserPassword.Text = "usr2"
                              Press(f, "OK")
                          End Sub)
        g_MainForm.btnConfig.PerformClick()
        Assert.True(opened)
        Assert.True(changed, "the grid has no WaitingTimeForAutoPowerOff")
        ' Three places are checked: the INI value, the rights table and a freshly read Setting, so
        ' the change must be on disk and not only in memory.
        Assert.Equal("777", Ini("ParameterSetting", "WaitingTimeForAutoPowerOff", m_Dir & "\SDM-PC3.ini"))
        Assert.Equal("usr2", Scalar(g_SysDataLocation, "SELECT ADMIN FROM M_RIGHTUSE WHERE [OBJECT] = 'UserPassword'"))
        Dim again As New Setting(m_Dir & "\SDM-PC3.ini")
        again.ReadSetting()
        Assert.Equal(777, again.WaitingTimeForAutoPowerOff)
        Assert.Equal("usr2", again.UserPassword)
    End Sub

    ' A wrong password is refused (message, the dialog stays); Cancel then leaves without the configuration.
    <Fact>
    Public Sub ConfigRefusesWrongPassword()
        m_Dir = StartMain()
        ' The three passwords differ, so "wrong" matches none of them.
        g_Setting.Password = "adm1" : g_Setting.MaintenancePassword = "mnt1" : g_Setting.UserPassword = "usr1"
        Assert.Equal(0, g_Setting.WriteSetting())
        Dim tries As Integer = 0, refused As Integer = 0, configOpened As Boolean = False
        Auto("MessageBoxForm", Sub(f)
                                   refused += 1
                                   Press(f, "OK")
                               End Sub)
        Auto("frmPassword", Sub(f)
                                tries += 1
                                ' The first try gives a wrong password; any later showing is
                                ' cancelled, which ends the loop of retries.
                                If tries = 1 Then GivePassword(f, "wrong") Else Press(f, "Cancel")
                            End Sub)
        Auto("frmConfig", Sub(f)
                              configOpened = True
                              Press(f, "Cancel")
                          End Sub)
        g_MainForm.btnConfig.PerformClick()
        ' Exactly one message is expected, the refusal; Cancel must not produce a second one.
        Assert.Equal(1, refused)
        Assert.True(tries >= 2, "the password dialog did not stay open")
        Assert.False(configOpened)
    End Sub

    ''' <summary>Changes a property of the configuration grid as the user's edit does (PropertyValueChanged follows).</summary>
    Private Shared Function ChangeGridValue(ByVal grid As PropertyGrid, ByVal name As String, ByVal value As Object) As Boolean
        ' SelectedGridItem can be Nothing before the grid has built its rows; Refresh builds them.
        Dim root As GridItem = grid.SelectedGridItem
        If root Is Nothing Then
            grid.Refresh()
            root = grid.SelectedGridItem
        End If
        ' The search climbs to the root so that every category is searched, not just the one
        ' holding the selected row.
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim item As GridItem = FindItem(root, name)
        If item Is Nothing Then Return False
        grid.SelectedGridItem = item
        ' SetValue(Object, ByRef String) is looked up on the item's runtime type by reflection;
        ' the by-reference slot starts as Nothing, and the Boolean the call returns becomes this
        ' function's result.
        Dim setValue As MethodInfo = item.GetType().GetMethod("SetValue", New Type() {GetType(Object), GetType(String).MakeByRefType()})
        Dim args() As Object = {value, Nothing}
        Return CBool(setValue.Invoke(item, args))
    End Function

    Private Shared Function FindItem(ByVal parent As GridItem, ByVal name As String) As GridItem
        ' Depth-first search: the first descendant whose descriptor name matches exactly wins;
        ' category rows have no descriptor and are only searched through.
        For Each child As GridItem In parent.GridItems
            If child.PropertyDescriptor IsNot Nothing AndAlso child.PropertyDescriptor.Name = name Then Return child
            Dim found As GridItem = FindItem(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' ---------------------------------------------------------------- Cylinders

    ' The common cylinder register: an edited part number is saved to CommonCylinder.ini after Yes; a cylinder
    ' stored as usable shows ticked and stays usable.
    <Fact>
    Public Sub CylindersSavesEditedCylinderToCommonCylinderIni()
        m_Dir = StartMain()
        Dim c As SDMBASE.StructureCylinder = g_Setting.CommonCylinder(1)
        c.valid = True
        ' The changed element is written back into the array before the window opens, so the
        ' window reads cylinder 1 as usable.
        g_Setting.CommonCylinder(1) = c
        ' Yes answers the save question that OK raises.
        Auto("MessageBoxForm", Sub(f) Press(f, "Yes"))
        g_MainForm.btnCylinders.PerformClick()
        Dim frm As frmCylinderGas = Nothing
        ' The cylinder window is not modal: PerformClick returns first, and the test then polls
        ' until it is open and visible.
        Assert.True(WaitFor(Function()
                                frm = Application.OpenForms.OfType(Of frmCylinderGas).FirstOrDefault()
                                Return frm IsNot Nothing AndAlso frm.Visible
                            End Function, 20), "no cylinder window")
        Dim grid As DataGridView = frm.CtrlCylinder.dgvCylinder
        ' Column 5 is the usable tick; row 1 holds cylinder 1, marked valid above.
        Assert.Equal(Of Object)(True, grid.Item(5, 1).FormattedValue)
        ' An empty date cell is made current, focus goes to the date picker and then back to the
        ' grid; the cell must still be empty, so merely visiting the picker writes no date.
        grid.Item(4, 11).Value = DBNull.Value
        grid.CurrentCell = grid.Item(4, 11)
        Assert.True(frm.CtrlCylinder.dtpick.Focus(), "the date picker took no focus")
        grid.CurrentCell = grid.Item(2, 1)
        Assert.True(grid.Focus(), "the grid took no focus")
        Assert.Equal(DBNull.Value, grid.Item(4, 11).Value)
        ' Column 2 is the part number; row 1 maps to CommonCylinder(1) and to INI key "2".
        grid.Item(2, 1).Value = "PN-4711"
        Press(frm, "OK")
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 10), "the cylinder window stayed open")
        Assert.Equal("PN-4711", g_Setting.CommonCylinder(1).PNo)
        ' INI keys are one-based: array index 1 is stored under "2", as tab-separated fields.
        Dim cyl As String = Ini("Cylinder", "2", m_Dir & "\CommonCylinder.ini")
        ' Field 1 holds the part number and field 4 the usable flag, written as "True".
        Assert.Equal("PN-4711", cyl.Split(ControlChars.Tab)(1))
        Assert.True(g_Setting.CommonCylinder(1).valid)
        Assert.Equal("True", cyl.Split(ControlChars.Tab)(4))
    End Sub

    ' ---------------------------------------------------------------- Delete key

    ' A detector registered at an earlier docking: its IDS, model and PORT rows as the registration writes them.
    Private Sub StoreDevice(ByVal id As Integer, ByVal serial As String)
        ' The same ID goes into IDS, GXFORCE and PORT, so the delete test can check that each of
        ' the three tables loses its row.
        Execute(g_Setting.DataLocation, "INSERT INTO IDS (ID, TYPE, MODEL, SERIALNO, STATIONID, USERID, DATE_TIME, LOAD_DATE, TREND_CYCLE, CRADLE_SERIALNO) VALUES (" &
                id & ", 0, 'GX-Force', '" & serial & "', 'ST', 'US', #2026/01/10 10:00:00#, #2026/01/10 10:00:00#, 0, 'SDMSIM0001')")
        Execute(g_Setting.DataLocation, "INSERT INTO GXFORCE (ID, AP, SC, SD, SM, BK, BJ, BL, MR) VALUES (" & id & ", 0, 180, 0, 0, 30, 180, 0, '0')")
        Execute(g_Setting.DataLocation, "INSERT INTO PORT (ID, CHANNEL_MAP1, BUMP_DATE1, CAL_DATE1) VALUES (" & id & ", 1, #2026/01/10 10:00:00#, #2026/01/10 10:00:00#)")
    End Sub

    Private Function Listed(ByVal serial As String) As Boolean
        ' The serial cell is found through the chdSerialNo column index and trimmed before
        ' comparing, since the list text may be padded.
        Return g_MainForm.lvwDevice.Items.Cast(Of ListViewItem).Any(Function(i) Trim(i.SubItems(g_MainForm.chdSerialNo.Index).Text) = serial)
    End Function

    ' Delete on a stored detector's row asks the password, then confirmation, and removes its rows.
    <Fact>
    Public Sub DeleteKeyRemovesStoredDetector()
        m_Dir = StartMain()
        g_Setting.Password = "adm1"
        Assert.Equal(0, g_Setting.WriteSetting())
        StoreDevice(901, "DEL0000001")
        ' Detector 902 is a control case: it must survive the deletion of 901.
        StoreDevice(902, "KEEP000001")
        ' The list is re-read from the database so the rows inserted directly appear in it.
        g_MainForm.RefreshDeviceList()
        Assert.True(Listed("DEL0000001"))
        SelectRows(Function(i) Trim(i.SubItems(g_MainForm.chdSerialNo.Index).Text) = "DEL0000001")
        Auto("frmPassword", Sub(f) GivePassword(f, "adm1"))
        Auto("MessageBoxForm", Sub(f) Press(f, "OK"))
        ' PressKey returns only after the password and the confirmation have been answered by the
        ' timers, so the asserts see the finished deletion.
        PressKey(Keys.Delete)
        Assert.Equal(0, CInt(Scalar(g_Setting.DataLocation, "SELECT COUNT(*) FROM IDS WHERE ID = 901")))
        Assert.Equal(0, CInt(Scalar(g_Setting.DataLocation, "SELECT COUNT(*) FROM GXFORCE WHERE ID = 901")))
        Assert.Equal(0, CInt(Scalar(g_Setting.DataLocation, "SELECT COUNT(*) FROM PORT WHERE ID = 901")))
        Assert.Equal(1, CInt(Scalar(g_Setting.DataLocation, "SELECT COUNT(*) FROM IDS WHERE ID = 902")))
        Assert.False(Listed("DEL0000001"))
        Assert.True(Listed("KEEP000001"))
    End Sub

    ' A wrong password deletes nothing.
    <Fact>
    Public Sub DeleteKeyWithWrongPasswordKeepsRows()
        m_Dir = StartMain()
        g_Setting.Password = "adm1"
        Assert.Equal(0, g_Setting.WriteSetting())
        StoreDevice(901, "DEL0000001")
        g_MainForm.RefreshDeviceList()
        SelectRows(Function(i) Trim(i.SubItems(g_MainForm.chdSerialNo.Index).Text) = "DEL0000001")
        Dim tries As Integer = 0
        Auto("frmPassword", Sub(f)
                                tries += 1
                                ' The first try is wrong and the second is cancelled, so the
                                ' deletion is abandoned.
                                If tries = 1 Then GivePassword(f, "wrong") Else Press(f, "Cancel")
                            End Sub)
        Auto("MessageBoxForm", Sub(f) Press(f, "OK"))
        PressKey(Keys.Delete)
        ' A second try proves the dialog came back after the refusal instead of going ahead.
        Assert.True(tries >= 2)
        Assert.Equal(1, CInt(Scalar(g_Setting.DataLocation, "SELECT COUNT(*) FROM IDS WHERE ID = 901")))
        Assert.True(Listed("DEL0000001"))
    End Sub

    ' ---------------------------------------------------------------- F12

    ' F12 compacts the log database: the space of deleted rows is given back, the rows kept stay.
    <Fact>
    Public Sub F12CompactsTheLogDatabase()
        m_Dir = StartMain()
        Dim con As General.OleDbCon = Db(g_Setting.DataLocation)
        Try
            ' The 3000 inserts, each carrying a 200-character note, are committed together.
            con.BeginTrans()
            For i As Integer = 1 To 3000
                con.ExecuteSql("INSERT INTO IDS (ID, MODEL, SERIALNO, [NOTE]) VALUES (" & (1000 + i) & ", 'GX-Force', 'BULK" & i & "', '" & New String("x"c, 200) & "')")
            Next
            con.CommitTrans()
            ' ID > 1001 removes every bulk row except 1001 ("BULK1"), the row checked after
            ' compaction.
            con.ExecuteSql("DELETE FROM IDS WHERE ID > 1001")
        Finally
            con.Disconnect()
        End Try
        ' Size is compared on the database file on disk that DataLocation maps to.
        Dim path As String = System.Data.OleDb.JetSql.LocalPath(g_Setting.DataLocation)
        Dim before As Long = New FileInfo(path).Length
        ' Compaction must finish inside the key handling, since the size is read right after.
        PressKey(Keys.F12)
        Dim after As Long = New FileInfo(path).Length
        ' Integer division: with 2,000,000 bytes before, the file must be under 1,000,000 bytes
        ' after.
        Assert.True(after < before \ 2, "not compacted: " & before & " -> " & after)
        ' The kept row must still read back after compaction.
        Assert.Equal("BULK1", Scalar(g_Setting.DataLocation, "SELECT SERIALNO FROM IDS WHERE ID = 1001"))
    End Sub

    ' ---------------------------------------------------------------- certificate

    ' The Certificate button of a passed calibration record opens frmCertificate filled from the record.
    <Fact>
    Public Sub CertificateIsFilledFromTheCalibrationRecord()
        ' Only the program setup is needed here, not the main window; the LogHeader is hosted in a
        ' plain form.
        m_Dir = Boot.Start()
        g_Setting.LastCertificateType = "en-US"
        Dim host As New Form With {.Width = 900, .Height = 400}
        Dim lhd As New LogHeader With {.Dock = DockStyle.Fill}
        host.Controls.Add(lhd)
        ' The host is shown so the LogHeader and its button have live handles before they are
        ' clicked.
        host.Show()
        ' As frmLog fills it for a passed calibration (LogType 0).
        lhd.txtSerialNo.Text = "SIM0000001" : lhd.txtStationID.Text = "STATION-A" : lhd.txtUserID.Text = "USER-B"
        lhd.Model = "GX-Force" : lhd.LogType = 0 : lhd.GeneralJudge = "PASS" : lhd.CalDate = #3/4/2026 10:20:00 AM#
        lhd.pnlPrint.Visible = True : lhd.btnCertificate.Visible = True : lhd.btnCertificate.Enabled = True
        For Each h As String In {"Gas", "Before", "After", "Result"}
            lhd.lvwSensor.Columns.Add(h)
        Next
        ' Sub-items are read by position, not by header: 1 and 2 give Before and After, 8 and 9
        ' give the zero readings, so 20.5 and 20.9 in the O2 row appear as the gas 2 zero values.
        lhd.lvwSensor.Items.Add(New ListViewItem(New String() {"CH4(100%LEL)", "45", "50", "PASS", "10", "20", "50", "0", "1", "0", "PASS", "50"}))
        lhd.lvwSensor.Items.Add(New ListViewItem(New String() {"O2(25.0vol%)", "12.5", "12.0", "PASS", "19.5", "18.0", "23.5", "20.9", "20.5", "20.9", "PASS", "12.0"}))
        ' Texts are copied inside the answerer because the certificate is closed with Button2
        ' before PerformClick returns.
        Dim shown As New Dictionary(Of String, String)
        Auto("frmCertificate", Sub(f)
                                   Dim cert As frmCertificate = DirectCast(f, frmCertificate)
                                   For Each box As TextBox In {cert.txtModel_val, cert.txtSerial_val, cert.txtStation_val, cert.txtUser_val, cert.txtGas1, cert.txtGas1Range, _
                                                               cert.txtGas1Before, cert.txtGas1After, cert.txtGas1Zero_before, cert.txtGas1Zero_after, cert.txtGas2, cert.txtGas2Before, cert.txtGas2Zero_before, cert.txtGas2Zero_after}
                                       shown(box.Name) = box.Text
                                   Next
                                   cert.Button2.PerformClick()
                               End Sub)
        lhd.btnCertificate.PerformClick()
        host.Dispose()
        Assert.Equal("GX-Force", shown("txtModel_val"))
        Assert.Equal("SIM0000001", shown("txtSerial_val"))
        Assert.Equal("STATION-A", shown("txtStation_val"))
        Assert.Equal("USER-B", shown("txtUser_val"))
        ' "CH4(100%LEL)" is split at the parenthesis into the gas "CH4" and the range "100%LEL".
        Assert.Equal("CH4", shown("txtGas1"))
        Assert.Equal("100%LEL", shown("txtGas1Range"))
        Assert.Equal("45", shown("txtGas1Before"))
        Assert.Equal("50", shown("txtGas1After"))
        Assert.Equal("1", shown("txtGas1Zero_before"))
        Assert.Equal("0", shown("txtGas1Zero_after"))
        Assert.Equal("O2", shown("txtGas2"))
        Assert.Equal("12.5", shown("txtGas2Before"))
        Assert.Equal("20.5", shown("txtGas2Zero_before"))
        Assert.Equal("20.9", shown("txtGas2Zero_after"))
    End Sub

    ' Print (OK) on the certificate prints it as shown to the default printer (CUPS-PDF, README, Printing).
    <Fact>
    Public Sub CertificatePrintsOnOk()
        m_Dir = Boot.Start()
        g_Setting.LastCertificateType = "en-US"
        ' The output folder comes from the "Out " line of the PDF printer's configuration;
        ' Substring(4) drops that prefix.
        Dim outDir As String = File.ReadAllLines("/etc/cups/cups-pdf.conf").First(Function(l) l.StartsWith("Out ")).Substring(4).Trim()
        ' Files already present are listed first, so Except picks out only the new PDF.
        Dim before() As String = Directory.GetFiles(outDir, "*.pdf")
        Dim host As New Form With {.Width = 900, .Height = 400}
        Dim lhd As New LogHeader With {.Dock = DockStyle.Fill}
        host.Controls.Add(lhd)
        host.Show()
        lhd.txtSerialNo.Text = "SIM0000001" : lhd.Model = "GX-Force" : lhd.LogType = 0 : lhd.GeneralJudge = "PASS" : lhd.CalDate = #3/4/2026 10:20:00 AM#
        lhd.pnlPrint.Visible = True : lhd.btnCertificate.Enabled = True
        lhd.lvwSensor.Columns.Add("Gas")
        lhd.lvwSensor.Items.Add(New ListViewItem(New String() {"CH4(100%LEL)", "45", "50", "PASS"}))
        Auto("frmCertificate", Sub(f) DirectCast(f, frmCertificate).Button1.PerformClick())
        lhd.btnCertificate.PerformClick()
        host.Dispose()
        Dim pdf As String = Nothing
        Assert.True(WaitFor(Function()
                                pdf = Directory.GetFiles(outDir, "*.pdf").Except(before).FirstOrDefault()
                                ' Polling continues until the new file's last write is more than
                                ' two seconds old, so a file still being written is not read.
                                Return pdf IsNot Nothing AndAlso File.GetLastWriteTime(pdf) < Now.AddSeconds(-2)
                            End Function, 60), "nothing printed")
        ' The page carries the certificate's boxes and texts, not just its background.
        Dim png As String = Path.Combine(m_Dir, "cert")
        ' pdftoppm renders the page at 100 dpi into one PNG; with -singlefile it is named png &
        ' ".png", with no page-number suffix.
        Process.Start(New ProcessStartInfo("pdftoppm", "-r 100 -png -singlefile """ & pdf & """ """ & png & """") With {.UseShellExecute = False}).WaitForExit()
        Using bmp As New System.Drawing.Bitmap(png & ".png")
            Dim dark As Integer = 0
            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    ' Pixels with brightness below 0.6 count as ink; more than 1000 of them means
                    ' the page has content beyond a blank sheet.
                    If bmp.GetPixel(x, y).GetBrightness() < 0.6 Then dark += 1
                Next
            Next
            Assert.True(dark > 1000, "blank certificate: " & dark)
        End Using
    End Sub

    ' ---------------------------------------------------------------- station settings

    Private Function Cradle() As SDMBASE
        Return CType(g_Cradles.CradleByPort(m_Station.PortName), SDMBASE)
    End Function

    Private Function StationRow() As ListViewItem
        Return g_MainForm.lvwDevice.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.SubItems(g_MainForm.chdCOMM.Index).Text = m_Station.PortName)
    End Function

    ''' <summary>Starts the program with an empty station and waits for its row.</summary>
    Private Sub StartWithStation()
        m_Station = New StationStandIn("none")
        m_Dir = StartMain()
        ' Both the cradle object and its list row must exist before the menu can offer Station
        ' settings.
        Assert.True(WaitFor(Function() Cradle() IsNot Nothing AndAlso StationRow() IsNot Nothing, 90), "station not listed")
    End Sub

    ''' <summary>Right-click on the station's row, Station settings; the window that opens (Nothing if none).</summary>
    Private Function OpenStationSettings() As frmSDMConfig
        ' Only the station row ends up selected, so the menu acts on that station.
        SelectRows(Function(i) i Is StationRow())
        ' OnPopup is invoked by reflection, with both public and non-public flags, so the menu
        ' enables its items as it does when opened by a right-click.
        GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(g_MainForm.mnuMain, New Object() {EventArgs.Empty})
        Assert.True(g_MainForm.mniSDMOpen.Enabled, "Station settings is not offered")
        g_MainForm.mniSDMOpen.PerformClick()
        Dim frm As frmSDMConfig = Nothing
        ' The WaitFor result is ignored: frm stays Nothing if no visible window appears, and
        ' callers assert on it.
        WaitFor(Function()
                    frm = Application.OpenForms.OfType(Of frmSDMConfig).FirstOrDefault(Function(f) f.Visible)
                    Return frm IsNot Nothing
                End Function, 5)
        Return frm
    End Function

    ''' <summary>Brings the tab page holding the control to the front, as the user does before using it.</summary>
    Private Shared Sub ShowTab(ByVal c As Control)
        ' Climbs parents to the nearest TabPage; a control that is not on any tab leaves c
        ' Nothing, and no tab is changed.
        While c IsNot Nothing AndAlso Not TypeOf c Is TabPage
            c = c.Parent
        End While
        If c IsNot Nothing Then DirectCast(c.Parent, TabControl).SelectedTab = DirectCast(c, TabPage)
        ' DoEvents lets the tab change be processed before the control is used.
        Application.DoEvents()
    End Sub

    Private Sub SaveStationSettings(ByVal frm As frmSDMConfig)
        ' btnUpdateSDM writes to the station, and the window is expected to close once the writes
        ' are done.
        frm.btnUpdateSDM.PerformClick()
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 60), "the station settings did not close")
    End Sub

    ' The window shows the station's values; a changed automatic time, bump timer, cylinder and mail setting is
    ' written to the station, read back from it on reopening, and saved to Current.sdm.
    <Fact>
    Public Sub StationSettingsAreWrittenReadBackAndSaved()
        StartWithStation()
        Dim cra As SDMBASE = Cradle()
        Dim frm As frmSDMConfig = OpenStationSettings()
        Assert.NotNull(frm)
        ' Before any edit, the window must show what the cradle holds.
        Assert.Equal(CDec(cra.BumpTestGasTime), frm.nudBumpGas.Value)
        Assert.Equal(cra.AutoTime.Data1, frm.dtpExecTime.Value.Hour)
        ' Five is added, or subtracted if that would pass Maximum, so the value changes and stays
        ' in range: 30 with Maximum 32 becomes 25.
        Dim gasTime As Integer = CInt(frm.nudBumpGas.Value) + 5
        If gasTime > frm.nudBumpGas.Maximum Then gasTime = CInt(frm.nudBumpGas.Value) - 5
        frm.dtpExecTime.Value = Today.AddHours(5).AddMinutes(35)
        frm.nudBumpGas.Value = gasTime
        ' The cell is made current before its value is set, as it is when the user edits it.
        frm.dgvCylinder.CurrentCell = frm.dgvCylinder.Item(2, 0)
        frm.dgvCylinder.Item(2, 0).Value = "PN-22"
        Auto("frmMail", Sub(f)
                            Dim m As frmMail = DirectCast(f, frmMail)
                            m.chkMailFuntion.Checked = True
                            m.txtIP.Text = "127.0.0.2" : m.txtFrom.Text = "station@example.org" : m.txtTo.Text = "admin@example.org"
                            Press(f, "OK")
                        End Sub)
        ' The mail button sits on a tab page, so that page is brought forward before the click.
        ShowTab(frm.btnMail)
        frm.btnMail.PerformClick()
        SaveStationSettings(frm)

        ' Read back from the station (ReGet after the writes) ...
        cra = Cradle()
        Assert.Equal(5, cra.AutoTime.Data1)
        Assert.Equal(35, cra.AutoTime.Data2)
        Assert.Equal(gasTime, cra.BumpTestGasTime)
        Assert.Equal("PN-22", Trim(cra.Cylinder(0).PNo))
        Assert.Equal("station@example.org", Trim(cra.MailFromTo.SendFrom))
        Assert.Equal("admin@example.org", Trim(cra.MailFromTo.SendTo))
        Assert.Equal("127.0.0.2", Trim(cra.MailSetting.ServerIP))
        ' ... saved to Current.sdm ...
        Dim sdm As String = m_Dir & "\Current.sdm"
        ' The time is stored as two-digit hours and minutes: 5 h 35 min gives "05:35".
        Assert.Equal("05:35", Ini("Automatic", "ExecTime", sdm))
        Assert.Equal(CStr(gasTime), Ini("Bump", "BumpGas", sdm))
        ' Cylinder row 0 is key "1" in Current.sdm, and field 1 of the tab-separated line is its
        ' part number.
        Assert.Equal("PN-22", Trim(Ini("Cylinder", "1", sdm).Split(ControlChars.Tab)(1)))
        Assert.Equal("station@example.org", Trim(Ini("Mail", "SendFrom", sdm)))
        ' ... and shown on reopening.
        frm = OpenStationSettings()
        Assert.Equal(CDec(gasTime), frm.nudBumpGas.Value)
        Assert.Equal(5, frm.dtpExecTime.Value.Hour)
        Assert.Equal(35, frm.dtpExecTime.Value.Minute)
        Assert.Equal("PN-22", Trim(CStr(frm.dgvCylinder.Item(2, 0).Value)))
        frm.btnCancelSDM.PerformClick()
    End Sub

    ' Mail only on failure, set in the mail window, stays set on the station when other settings are saved later.
    <Fact>
    Public Sub StationSettingsKeepMailOnlyOnFailure()
        StartWithStation()
        Dim frm As frmSDMConfig = OpenStationSettings()
        Auto("frmMail", Sub(f)
                            Dim m As frmMail = DirectCast(f, frmMail)
                            m.chkMailFuntion.Checked = True
                            m.chkOnlyFAIL.Checked = True
                            Press(f, "OK")
                        End Sub)
        ShowTab(frm.btnMail)
        frm.btnMail.PerformClick()
        SaveStationSettings(frm)
        Assert.True(Cradle().MailSetting.OnlyFail)
        frm = OpenStationSettings()
        ' Only the bump time changes, so the second save must carry over the mail flag it did not
        ' touch.
        frm.nudBumpGas.Value = IIf(frm.nudBumpGas.Value + 5 > frm.nudBumpGas.Maximum, frm.nudBumpGas.Value - 5, frm.nudBumpGas.Value + 5)
        SaveStationSettings(frm)
        Assert.True(Cradle().MailSetting.OnlyFail)
    End Sub

    ' Cancel leaves the station as it was (the edit is dropped after the OK to the question).
    <Fact>
    Public Sub StationSettingsCancelLeavesStationUnchanged()
        StartWithStation()
        ' The bump time is read from the cradle before editing, to compare with the station
        ' afterwards.
        Dim before As Integer = Cradle().BumpTestGasTime
        Dim frm As frmSDMConfig = OpenStationSettings()
        Dim asked As Integer = 0
        Auto("MessageBoxForm", Sub(f)
                                   asked += 1
                                   Press(f, "OK")
                               End Sub)
        frm.nudBumpGas.Value = IIf(before + 5 > frm.nudBumpGas.Maximum, before - 5, before + 5)
        ' Two edits make the window see changes, so Cancel asks its question once; OK to it drops
        ' the edits.
        frm.chkFastBump.Checked = Not frm.chkFastBump.Checked
        frm.btnCancelSDM.PerformClick()
        Assert.True(WaitFor(Function() frm.IsDisposed OrElse Not frm.Visible, 10))
        Assert.Equal(1, asked)
        ' ReGet reads the station again, so the check covers what the station holds and not just
        ' what is cached.
        Cradle().ReGet()
        Assert.Equal(before, Cradle().BumpTestGasTime)
    End Sub

    ' An invalid IP address is not taken as typed: letters are not accepted, an octet over 255 (over 223 for the
    ' first) is cut back.
    <Fact>
    Public Sub StationSettingsRefuseInvalidIpAddress()
        StartWithStation()
        Dim frm As frmSDMConfig = OpenStationSettings()
        Dim key As New KeyPressEventArgs("x"c)
        ' The key press handler clears KeyChar to Chr(0) to refuse a letter.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.txtIP, New Object() {key})
        Assert.Equal(Chr(0), key.KeyChar)
        frm.txtIP.Text = "300.1.256.7"
        ' On validation, the first octet 300 is cut back to 223 and the third octet 256 to 255.
        GetType(Control).GetMethod("OnValidated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.txtIP, New Object() {EventArgs.Empty})
        Assert.Equal("223.1.255.7", frm.txtIP.Text)
        frm.txtSubnet.Text = "255.255.300.0"
        ' In the subnet the first octet 255 is kept and only 300 becomes 255; the 223 limit
        ' applies to the address alone.
        GetType(Control).GetMethod("OnValidated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.txtSubnet, New Object() {EventArgs.Empty})
        Assert.Equal("255.255.255.0", frm.txtSubnet.Text)
    End Sub

    ' Export to a .sdm file and import from it round-trip (through the file dialogs).
    <Fact>
    Public Sub StationSettingsExportAndImportRoundTrip()
        StartWithStation()
        Dim frm As frmSDMConfig = OpenStationSettings()
        Dim file As String = Path.Combine(m_Dir, "export.sdm")
        Dim original As Decimal = frm.nudBumpGas.Value
        ' IIf returns Object; the same plus-or-minus-five rule keeps the value in range, and it is
        ' converted to Decimal on assignment.
        Dim changed As Decimal = IIf(original + 5 > frm.nudBumpGas.Maximum, original - 5, original + 5)
        frm.nudBumpGas.Value = changed
        frm.dgvCylinder.CurrentCell = frm.dgvCylinder.Item(2, 1)
        frm.dgvCylinder.Item(2, 1).Value = "PN-EXP"
        Auto("DialogForm", Sub(f)
                               ' The file-name box is the control whose exact type is ComboBox
                               ' with DropDown style; subclasses are excluded by the type check.
                               Dim name As ComboBox = AllControls(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                               name.Text = file
                               ' Press returns whether the button was found, so one answerer
                               ' serves both dialogs: Save on export, Open on import.
                               If Not Press(f, "Save") Then Press(f, "Open")
                           End Sub)
        frm.btnExportSDMFile.PerformClick()
        Assert.True(IO.File.Exists(file), "not exported")
        ' The export wrote the edited bump time, not the one the station holds.
        Assert.Equal(CStr(changed), Ini("Bump", "BumpGas", file))
        ' Back to other values, then import.
        frm.nudBumpGas.Value = original
        frm.dgvCylinder.Item(2, 1).Value = "PN-OTHER"
        ' The import must restore the exported values over the edits made after the export.
        frm.btnImportSDMFile.PerformClick()
        Assert.Equal(changed, frm.nudBumpGas.Value)
        Assert.Equal("PN-EXP", Trim(CStr(frm.dgvCylinder.Item(2, 1).Value)))
        ' The imported values count as edits, so Cancel asks a question, which is answered with
        ' OK.
        Auto("MessageBoxForm", Sub(f) Press(f, "OK"))
        frm.btnCancelSDM.PerformClick()
    End Sub

    ''' <summary>
    ''' Depth-first list with each parent before its children, covering controls nested in panels
    ''' and tab pages.
    ''' </summary>
    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim all As New List(Of Control)
        For Each c As Control In parent.Controls
            all.Add(c)
            all.AddRange(AllControls(c))
        Next
        Return all
    End Function

    ' With the station's password on, its settings open only with that password; a wrong one is refused.
    <Fact>
    Public Sub StationSettingsAskTheStationPassword()
        StartWithStation()
        ' PasswordSetWrite returning 0 is taken as success; ReGet then confirms that the station
        ' reports the password as on.
        Assert.Equal(0, Cradle().PasswordSetWrite(1, "1234"))
        Cradle().ReGet()
        Assert.Equal(1, Cradle().PasswordOnOff)
        Dim tries As Integer = 0, refused As Integer = 0
        Auto("MessageBoxForm", Sub(f)
                                   refused += 1
                                   Press(f, "OK")
                               End Sub)
        Auto("frmPassword", Sub(f)
                                tries += 1
                                ' The first try gives a wrong password, and any later try gives
                                ' the one written to the station.
                                GivePassword(f, IIf(tries = 1, "9999", "1234"))
                            End Sub)
        Dim frm As frmSDMConfig = OpenStationSettings()
        ' Exactly two tries and one refusal: the wrong password is refused once and the right one
        ' opens the window.
        Assert.Equal(2, tries)
        Assert.Equal(1, refused)
        Assert.NotNull(frm)
        Assert.True(frm.chkPassword.Checked)
        frm.btnCancelSDM.PerformClick()
    End Sub

End Class
