Imports DockingE2

''' <summary>Docking, log download and the device list for the other detector models: a -04 model (Welretro) and a GW-3 in a station, and the
''' direct-linked GX-6100 / 9000Series / EAGLE3 that the program makes a GhostSDM of.</summary>
Public Class ModelJobTests
    Implements IDisposable

    Private m_Station As StationStandIn

    Public Sub New()
        StartMain()
        ' The log download runs on docking only when the settings ask for it.
        g_Setting.MustReadLogs = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        If m_Station IsNot Nothing Then m_Station.Dispose()
    End Sub

    Private Function Docked(ByVal model As String) As BaseDevice
        For Each cra As BaseCradle In g_Cradles
            If cra.Device IsNot Nothing AndAlso Trim(cra.Device.SerialNo) = "SIM0000001" AndAlso cra.Device.Model = model Then Return cra.Device
        Next
        Return Nothing
    End Function

    ''' <summary>Docks the model and waits until the detector is listed, its settings are stored (IDS TYPE 0 and a
    ''' row in its model table) and its logs are downloaded (a LOG_HEAD row).</summary>
    Private Function Dock(ByVal standInModel As String, ByVal model As String, ByVal table As String) As BaseDevice
        m_Station = New StationStandIn(standInModel)
        Assert.True(WaitFor(Function() g_Cradles.CradleByPort(m_Station.PortName) IsNot Nothing, 30), "station not found")
        Assert.True(WaitFor(Function() Docked(model) IsNot Nothing, 40), "detector not listed")
        Dim where As String = " WHERE SERIALNO LIKE 'SIM0000001%' AND MODEL = '" & model & "'"
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM IDS" & where & " AND TYPE = 0") > 0, 60), "settings not stored")
        Assert.Equal(1, Count("SELECT COUNT(*) FROM " & table & " WHERE ID IN (SELECT ID FROM IDS" & where & ")"))
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM LOG_HEAD" & where) > 0, 60), "logs not downloaded")
        Return Docked(model)
    End Function

    ''' <summary>Opens (with edit: Edits) the detector's row in the main list and answers the password prompt.</summary>
    Private Function OpenDeviceWindow(Of T As Form)(Optional ByVal edit As Boolean = False) As T
        Assert.True(WaitFor(Function()
                                For Each item As ListViewItem In g_MainForm.lvwDevice.Items
                                    item.Selected = (Trim(item.SubItems(g_MainForm.chdSerialNo.Index).Text) = "SIM0000001")
                                    If item.Selected Then Return True
                                Next
                                Return False
                            End Function, 30), "no row in the list")
        Dim answer As Timer = Ui.Answer("frmPassword", "OK")
        Try
            If edit Then g_MainForm.mniEdit.PerformClick() Else g_MainForm.mniOpen.PerformClick()
            Dim win As T = Nothing
            Assert.True(WaitFor(Function()
                                    win = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                    Return win IsNot Nothing
                                End Function, 20), "no device window")
            Return win
        Finally
            answer.Dispose()
        End Try
    End Function

    ' Docking, download, list: a CO-04 (Welretro family) in an SDM-04 station.
    <Fact>
    Public Sub WelretroIsRegisteredReadAndShown()
        Dock("CO-04", "CO-04", "WELRETRO")
        Assert.True(Count("SELECT COUNT(*) FROM PORT WHERE GASNAME1 = 'CO' AND FULL_SCALE1 = 500") > 0, "gas table not stored")
        Dim win As frmDeviceWelretro = OpenDeviceWindow(Of frmDeviceWelretro)()
        Assert.Equal("SIM0000001", Trim(win.txtHeaderSerialNo.Text))
        Assert.Equal("CO-04", win.txtHeaderModel.Text)
        Assert.StartsWith("CO", CStr(win.dgvSensor.Rows(0).Cells(0).Value))
    End Sub

    ' Editing settings of a CO-04: a new sampling interval is written to the detector (its second, empty sensor slot goes
    ' out as a no-value field, which the detector keeps and echoes eight wide) and stored in IDS.
    <Fact>
    Public Sub WelretroEditWritesSamplingInterval()
        Dock("CO-04", "CO-04", "WELRETRO")
        Dim trend As String = "SELECT TREND_CYCLE FROM IDS WHERE SERIALNO LIKE 'SIM0000001%' AND MODEL = 'CO-04'"
        Assert.Equal(30, Count(trend))
        Dim win As frmDeviceWelretro = OpenDeviceWindow(Of frmDeviceWelretro)(True)
        Assert.True(WaitFor(Function() win.btnOK.Enabled, 20), "no edit window")
        win.nudSamInterval.Value = 10
        Using yes As Timer = Ui.Answer("MessageBoxForm", "Yes")
            win.btnOK.PerformClick()
            Assert.True(WaitFor(Function() win.IsDisposed, 90), "window not closed")
        End Using
        Assert.Equal(10, Count(trend))
    End Sub

    ' Docking, download, list: a GW-3(CO) in an SDM-GW3 station.
    <Fact>
    Public Sub GW3IsRegisteredReadAndShown()
        Dock("GW3", "GW-3(CO)", "GW3")
        Assert.True(Count("SELECT COUNT(*) FROM PORT WHERE GASNAME1 = 'CO' AND FULL_SCALE1 = 500") > 0, "gas table not stored")
        Dim win As frmDeviceGW3 = OpenDeviceWindow(Of frmDeviceGW3)()
        Assert.Equal("SIM0000001", Trim(win.txtHeaderSerialNo.Text))
        Assert.Equal("GW-3(CO)", win.txtHeaderModel.Text)
        Assert.StartsWith("CO", CStr(win.dgvSensor.Rows(0).Cells(0).Value))
    End Sub

    ' Direct-linked detector, download: a GX-6100 answers the identification itself; the program makes a GhostSDM, registers the detector,
    ' stores its settings (gas table with units) and downloads its logs: the power on/off events and the last bump
    ' test (the detector's own record: six gas groups, the first four judged a pass), each under a LOG_HEAD row.
    ' (A 9000Series takes the same path: its NineK object reports the model GX-6100, so a GX6100 object serves it.)
    <Fact>
    Public Sub GX6100IsRegisteredAndRead()
        Dock("GX6100", "GX-6100", "GX6100")
        Assert.IsType(Of GhostSDM)(g_Cradles.CradleByPort(m_Station.PortName))
        Assert.True(Count("SELECT COUNT(*) FROM PORT WHERE GASNAME1 = 'CH4' AND GASNAME4 = 'CO' AND UNIT4 = " & g_ClsOther.StrUnitCode("ppm")) > 0, "gas table not stored")
        Assert.True(Count("SELECT COUNT(*) FROM POWER_EVENT WHERE RELNO IN (SELECT SEQNO FROM LOG_HEAD WHERE MODEL = 'GX-6100')") > 0, "events not stored")
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP WHERE GAS1JUDGE = 2 AND GAS4JUDGE = 2 AND GAS6NAME = 'NH3'"))
        ' The V1 column holds the three V1 values only, not the radio rule strings before them.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM GX6100 WHERE V1 = '0" & vbTab & "0" & vbTab & "0'"))
    End Sub

    ' Direct-linked detector: a docked EAGLE3 answers the identification itself; the program makes a GhostSDM, registers the
    ' detector, stores its settings (IDS, PORT with its gas table, EAGLE3) and downloads its logs.
    <Fact>
    Public Sub EAGLE3IsRegisteredReadAndDownloaded()
        Dim dev As BaseDevice = Dock("EAGLE3", "EAGLE3", "EAGLE3")
        Assert.IsType(Of GhostSDM)(g_Cradles.CradleByPort(m_Station.PortName))
        Assert.True(Count("SELECT COUNT(*) FROM PORT WHERE GASNAME1 = 'CH4' AND GASNAME4 = 'CO' AND FULL_SCALE4 = 500 AND GASNAME6 = 'NH3'") > 0, "gas table not stored")
        ' Each sensor's resolution and unit come from their own fields of the gas table (H2S: resolution 0.1, ppm).
        Assert.Equal(0.1F, dev.Digit.Read.Data(2))
        Assert.Equal(g_ClsOther.StrUnitCode("ppm"), CInt(dev.Unit.Read.Data(2)))
    End Sub

End Class
