Imports DockingE2

''' <summary>The test engine (jobs 5, 7, 8, 9, 11, 13) run from the main window against the station stand-in.</summary>
Public Class EngineJobTests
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
        Dim cra As BaseCradle = g_Cradles.CradleByPort(m_Station.PortName)
        If cra Is Nothing Then Return Nothing
        Return cra.Device
    End Function

    Private Function Count(ByVal sql As String) As Integer
        Dim db As New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
        Try
            Return CInt(db.SelectSqlScalar(sql))
        Finally
            db.Disconnect()
        End Try
    End Function

    ' The Cylinders window's work: the common cylinders as the stand-in holds them (01 CH4/O2/H2S/CO mix, 02 CO)
    ' on inlets 1 and 2, saved to CommonCylinder.ini.
    Private Sub SetCylinders()
        Dim c As SDMBASE.StructureCylinder = g_Setting.CommonCylinder(0)
        c.CylinderName = "MIX4" : c.valid = True : c.RealGas = True : c.YYYMMDD = Now.AddYears(1)
        g_Setting.CommonCylinder(0) = c
        c.CylinderName = "CO200"
        g_Setting.CommonCylinder(1) = c
        Dim gases(,) As String = {{"CH4", "50", "%LEL"}, {"O2", "12", "vol%"}, {"H2S", "25", "ppm"}, {"CO", "50", "ppm"}}
        For i As Integer = 0 To 3
            g_Setting.CommonCylinderGas(0, i) = New SDMBASE.strCylinderGas With {.GasName = gases(i, 0), .concentration = CSng(gases(i, 1)), .unit = gases(i, 2)}
        Next
        g_Setting.CommonCylinderGas(1, 0) = New SDMBASE.strCylinderGas With {.GasName = "CO", .concentration = 200, .unit = "ppm"}
        g_Setting.CommonInlet(0) = 1
        g_Setting.CommonInlet(1) = 2
        g_Setting.CommonCylinderWrite()
    End Sub

    ' Selects the docked detector's row in the main list, as the user does before pressing a test button.
    Private Sub SelectDocked()
        For Each item As ListViewItem In g_MainForm.lvwDevice.Items
            item.Selected = (Trim(item.SubItems(g_MainForm.chdSerialNo.Index).Text) = "SIM0000001")
        Next
    End Sub

    Private Function Ready() As Boolean
        Return WaitFor(Function() Docked() IsNot Nothing AndAlso Docked().Status = BaseDevice.EnumStatus.Standby AndAlso g_MainForm.lvwDevice.Items.Count > 0, 60)
    End Function

    ' Job 7: a bump test of the docked detector passes with the stand-in's cylinders.
    <Fact>
    Public Sub BumpTestPasses()
        SetCylinders()
        Assert.True(Ready(), "detector not ready")
        SelectDocked()
        Dim t1 As Timer = Answer("frmSelectLZ", "Next")
        Dim t2 As Timer = Answer("frmSelectLZ", "OK")
        Dim t3 As Timer = Answer("MessageBoxForm", "OK")
        Try
            g_MainForm.btnBump.PerformClick()
            Assert.True(WaitFor(Function() Docked().Status = BaseDevice.EnumStatus.BumpSuccess OrElse Docked().Status = BaseDevice.EnumStatus.BumpFail OrElse Docked().Status = BaseDevice.EnumStatus.BumpError, 180), "no end: " & Docked().Status.ToString())
            Assert.Equal(BaseDevice.EnumStatus.BumpSuccess, Docked().Status)
            Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP"))
        Finally
            t1.Dispose() : t2.Dispose() : t3.Dispose()
        End Try
    End Sub

End Class
