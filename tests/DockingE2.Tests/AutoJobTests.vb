Imports System.IO
Imports System.Linq
Imports DockingE2

''' <summary>
''' The jobs the program runs by itself or from the main list's context menu, against the station stand-in:
''' auto power-off of idle detectors, automatic bump test and calibration when due, the load-test loop,
''' log download and power-off of empty stations.
''' </summary>
Public Class AutoJobTests
    Implements IDisposable

    Private m_Station As StationStandIn
    Private ReadOnly m_Answers As New List(Of Timer)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t As Timer In m_Answers
            t.Dispose()
        Next
        CloseMain()
        g_LoadTestInterval = -1
        g_LoadTestAlternately = False
        If m_Station IsNot Nothing Then m_Station.Dispose()
    End Sub

    ' Starts the stand-in and the program; the cradles are polled every 2 s.
    Private Sub Start(ByVal model As String, ByVal ParamArray options() As String)
        m_Station = New StationStandIn(model, options)
        StartMain()
        g_Setting.InquiryInterval = 2
    End Sub

    ' The site's cylinders: the stand-in's sample set-up (cylinder 1 = 4-gas mix on inlet 1, 2 = CO on inlet 2).
    Private Sub UseSampleCylinders()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "Station", "CommonCylinder.sample.ini"),
                  Path.Combine(StartupDirectory, "CommonCylinder.ini"), True)
        g_Setting.CommonCylinderRead()
    End Sub

    Private Function Cradle() As BaseCradle
        Return g_Cradles.CradleByPort(m_Station.PortName)
    End Function

    Private Function Docked() As BaseDevice
        Dim cra As BaseCradle = Cradle()
        If cra Is Nothing Then Return Nothing
        Return cra.Device
    End Function

    ' Waits until the detector is docked and idle: the docking pass has ended with AutoCheck.
    Private Sub WaitDocked()
        Assert.True(WaitFor(Function() Docked() IsNot Nothing AndAlso Docked().IsAutoPowerOff AndAlso Docked().Status = BaseDevice.EnumStatus.Standby, 60), "detector not docked")
    End Sub

    ' True once the main window's log list has the catalogue message, filled in with the argument.
    Private Function Logged(ByVal message As String, ByVal arg As String) As Boolean
        Dim text As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(message), arg)
        Return g_MainForm.lstLog.Items.Cast(Of Object).Any(Function(i) i.ToString().EndsWith(text))
    End Function

    ' Selects the main list's rows whose column col holds text, and confirms the question that follows.
    Private Sub SelectRow(ByVal col As ColumnHeader, ByVal text As String)
        Assert.True(WaitFor(Function()
                                Dim found As Boolean = False
                                For Each item As ListViewItem In g_MainForm.lvwDevice.Items
                                    item.Selected = (Trim(item.SubItems(col.Index).Text) = text)
                                    found = found Or item.Selected
                                Next
                                Return found
                            End Function, 30), "no row " & text)
        m_Answers.Add(Answer("MessageBoxForm", "OK"))
    End Sub

    ' Auto power-off: a docked detector that stays idle past WaitingTimeForAutoPowerOff is switched off and dropped.
    <Fact>
    Public Sub IdleDetectorIsPoweredOff()
        Start("GXForce")
        g_Setting.WaitingTimeForAutoPowerOff = 4
        WaitDocked()
        Assert.True(WaitFor(Function() Logged("Message569", "SIM0000001"), 30), "not powered off")
        Assert.True(WaitFor(Function() Cradle() IsNot Nothing AndAlso Docked() Is Nothing, 10), "still listed")
    End Sub

    ' Log download: Download on the detector's row dumps its flash to the log folder and stores the records.
    <Fact>
    Public Sub DownloadFromContextMenu()
        Start("GXForce")
        WaitDocked()
        Assert.Equal(0, Count("SELECT COUNT(*) FROM LOG_HEAD"))
        SelectRow(g_MainForm.chdSerialNo, "SIM0000001")
        g_MainForm.mniDownload.PerformClick()
        Assert.True(WaitFor(Function() Logged("Message088", "SIM0000001"), 60), "not downloaded")
        Assert.True(Count("SELECT COUNT(*) FROM LOG_HEAD WHERE SERIALNO LIKE 'SIM0000001%'") > 0, "no LOG_HEAD row")
        Assert.True(Count("SELECT COUNT(*) FROM POWER_EVENT") > 0, "no POWER_EVENT row")
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(StartupDirectory, "log"), "SIM0000001*"))
        Assert.True(WaitFor(Function() Docked().Status = BaseDevice.EnumStatus.Standby, 10))
    End Sub

    ' Log download on docking: with MustReadLogs the docking pass downloads the logs by itself.
    <Fact>
    Public Sub DownloadOnDocking()
        Start("GXForce")
        g_Setting.MustReadLogs = True
        WaitDocked()
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM LOG_HEAD WHERE SERIALNO LIKE 'SIM0000001%'") > 0, 60), "no LOG_HEAD row")
        Assert.True(Logged("Message088", "SIM0000001"))
    End Sub

    ' Empty station power-off: Power OFF on an empty station's row switches the station off and drops it from the list.
    <Fact>
    Public Sub EmptyStationIsPoweredOff()
        Start("none")
        Assert.True(WaitFor(Function() Cradle() IsNot Nothing AndAlso Cradle().SerialNumber.Read IsNot Nothing, 30), "station not found")
        Dim address As String = CStr(Cradle().Address)
        SelectRow(g_MainForm.chdCOMM, m_Station.PortName)
        g_MainForm.mniSDMPowerOff.PerformClick()
        Assert.True(Logged("Message699", address), "not powered off")
        ' Switched off, it does not come back when the port scan runs again.
        Assert.False(WaitFor(Function() Cradle() IsNot Nothing, 8), "station came back")
    End Sub

    ' True once the detector has the status and the run is over (it ends by turning the port scan back on).
    Private Function Ended(ByVal status As BaseDevice.EnumStatus) As Boolean
        Return Docked() IsNot Nothing AndAlso Docked().Status = status AndAlso g_MainForm.EnableComCheck
    End Function

    ' Automatic bump test: a detector whose last bump (its PORT dates) is older than its bump interval is bump-tested by itself
    ' once WaitingTimeForAutoProcess has passed, with no click. With the alarm check after the bump off, the run
    ' ends in BumpSuccess (with it on, the detector ends in AlarmCheckSuccess and is powered off 15 s later).
    <Fact>
    Public Sub DueBumpTestRunsByItself()
        Start("GXForce", "--last-test", "40")
        UseSampleCylinders()
        g_Setting.AutoBumpTest = True
        g_Setting.AlarmCheckAfterBump = False
        g_Setting.WaitingTimeForAutoProcess = 3
        Assert.True(WaitFor(Function() Docked() IsNot Nothing AndAlso Docked().Status = BaseDevice.EnumStatus.BumpStandby, 60), "bump not due")
        Assert.True(WaitFor(Function() Ended(BaseDevice.EnumStatus.BumpSuccess), 240), "no bump test")
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP"))
    End Sub

    ' Automatic calibration: likewise a detector whose last calibration is older than its calibration interval is calibrated.
    <Fact>
    Public Sub DueCalibrationRunsByItself()
        Start("GXForce", "--last-test", "40")
        UseSampleCylinders()
        g_Setting.AutoCalibration = True
        g_Setting.AlarmCheckAfterCalibration = False
        g_Setting.WaitingTimeForAutoProcess = 3
        Assert.True(WaitFor(Function() Docked() IsNot Nothing AndAlso Docked().Status = BaseDevice.EnumStatus.CalibrationStandby, 60), "calibration not due")
        Assert.True(WaitFor(Function() Ended(BaseDevice.EnumStatus.CalibrationSuccess), 300), "no calibration")
        Assert.True(Count("SELECT COUNT(*) FROM CLATESTHIST") > 0, "no calibration record")
    End Sub

    ' Load-test loop: started with /LoadTest 1 /Alternately, one Bump click runs a bump test, then a calibration of
    ' the same detector, and so on until Cancel.
    <Fact>
    Public Sub LoadTestAlternatesBumpAndCalibration()
        Start("GXForce")
        UseSampleCylinders()
        WaitDocked()
        ' Under Mono two threads reading the station's registry key at once can miss it, and the port scan then drops
        ' the station between two runs (its list refresh can deadlock with the run's own). The loop does not poll the
        ' cradle, so after the check still due it polls no more and the port scan is the key's only reader.
        g_Setting.InquiryInterval = 3600
        WaitFor(Function() False, 3)
        g_Setting.AlarmCheckAfterBump = False
        g_Setting.AlarmCheckAfterCalibration = False
        ReadLoadTestOptions({"/LoadTest", "1", "/Alternately"})
        SelectRow(g_MainForm.chdSerialNo, "SIM0000001")
        m_Answers.Add(Answer("frmSelectLZ", "Next"))
        m_Answers.Add(Answer("frmSelectLZ", "OK"))
        g_MainForm.btnBump.PerformClick()
        Dim look As Date = Now
        Assert.True(WaitFor(Function()
                                If Now < look Then Return False
                                look = Now.AddSeconds(2)
                                Return Count("SELECT COUNT(*) FROM BUMP WHERE GAS1JUDGE = 2") > 0 AndAlso Count("SELECT COUNT(*) FROM CLATESTHIST") > 0
                            End Function, 300), "no bump and calibration")
        ' Cancel shows while a run is going on.
        Assert.True(WaitFor(Function() g_MainForm.btnCancel.CanSelect, 120), "no run after the first two")
        g_MainForm.btnCancel.PerformClick()
        ' The aborted run ends by turning the port scan back on.
        Assert.True(WaitFor(Function() g_MainForm.EnableComCheck, 120), "not stopped")
        Assert.Equal(frmMain.EnumStatus.STANDBY, g_MainForm.Status)
        Assert.Equal(-1, g_LoadTestInterval)
    End Sub

End Class
