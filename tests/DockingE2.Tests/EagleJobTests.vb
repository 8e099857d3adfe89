Imports DockingE2

''' <summary>Job 32 for the EAGLE3: the older direct-linked detector that the program makes a GhostSDM of.</summary>
Public Class EagleJobTests
    Implements IDisposable

    Private m_Station As StationStandIn

    Public Sub New()
        StartMain()
        ' Job 12 runs on docking only when the settings ask for it.
        g_Setting.MustReadLogs = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMain()
        If m_Station IsNot Nothing Then m_Station.Dispose()
    End Sub

    Private Function Docked() As BaseDevice
        For Each cra As BaseCradle In g_Cradles
            If cra.Device IsNot Nothing AndAlso Trim(cra.Device.SerialNo) = "SIM0000001" AndAlso cra.Device.Model = "EAGLE3" Then Return cra.Device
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

    ' Job 32: a docked EAGLE3 answers the identification itself; the program makes a GhostSDM, registers the
    ' detector, stores its settings (IDS, PORT, EAGLE3) and downloads its logs.
    <Fact>
    Public Sub EAGLE3IsRegisteredReadAndDownloaded()
        m_Station = New StationStandIn("EAGLE3")
        Assert.True(WaitFor(Function() TypeOf g_Cradles.CradleByPort(m_Station.PortName) Is GhostSDM, 30), "station not found")
        Assert.True(WaitFor(Function() Docked() IsNot Nothing, 40), "detector not listed")
        Dim where As String = " WHERE SERIALNO LIKE 'SIM0000001%' AND MODEL = 'EAGLE3'"
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM IDS" & where & " AND TYPE = 0") > 0, 60), "settings not stored")
        Assert.Equal(1, Count("SELECT COUNT(*) FROM EAGLE3 WHERE ID IN (SELECT ID FROM IDS" & where & ")"))
        Assert.True(Count("SELECT COUNT(*) FROM PORT WHERE GASNAME1 = 'CH4' AND GASNAME4 = 'CO' AND FULL_SCALE4 = 500 AND GASNAME6 = 'NH3' AND ID IN (SELECT ID FROM IDS" & where & ")") > 0, "gas table not stored")
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM LOG_HEAD" & where) > 0, 60), "logs not downloaded")
    End Sub

End Class
