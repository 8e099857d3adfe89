Imports DockingE2

''' <summary>The jobs that run against a docked detector, through the program's own main window and threads.</summary>
Public Class StationJobTests
    Implements IDisposable

    Private ReadOnly m_Station As StationStandIn

    Public Sub New()
        m_Station = New StationStandIn("GXForce")
        StartMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMain()
        m_Station.Dispose()
    End Sub

    Private Function Docked() As BaseDevice
        For Each cra As BaseCradle In g_Cradles
            If cra.Device IsNot Nothing AndAlso Trim(cra.Device.SerialNo) = "SIM0000001" Then Return cra.Device
        Next
        Return Nothing
    End Function

    ' Start, port scan, docking: the main window finds the station on its port, then registers the docked detector in the database.
    <Fact>
    Public Sub StationIsFoundAndDockedDetectorIsRegistered()
        Assert.True(WaitFor(Function() g_Cradles.CradleByPort(m_Station.PortName) IsNot Nothing, 30), "station not found")
        Assert.True(WaitFor(Function() Docked() IsNot Nothing, 40), "detector not listed")
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM IDS WHERE SERIALNO LIKE 'SIM0000001%'") > 0, 40), "no IDS row")
        Assert.True(Count("SELECT COUNT(*) FROM GXFORCE") > 0)
    End Sub

    ' Port scan: when the station goes away, its port is dropped from the list.
    <Fact>
    Public Sub StationThatGoesAwayIsRemoved()
        Assert.True(WaitFor(Function() g_Cradles.CradleByPort(m_Station.PortName) IsNot Nothing, 30))
        m_Station.Dispose()
        Assert.True(WaitFor(Function() g_Cradles.CradleByPort(m_Station.PortName) Is Nothing, 30))
    End Sub

End Class
