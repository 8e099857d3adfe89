Imports System.IO
Imports DockingE2

''' <summary>Starts the program's globals the way Sub Main does, in a fresh folder, without showing a window.</summary>
Public Module Boot

    Public Function Start() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dockinge2-" & Guid.NewGuid().ToString("N"))
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(dir)
        ' The windows load their images from Application.StartupPath, which under the test runner is the runner's folder.
        Dim bmp As String = Path.Combine(Application.StartupPath, "bmp")
        If Not Directory.Exists(bmp) Then
            Directory.CreateDirectory(bmp)
            For Each f As String In Directory.GetFiles(Path.Combine(bin, "bmp"))
                File.Copy(f, Path.Combine(bmp, Path.GetFileName(f)))
            Next
        End If
        StartupDirectory = dir
        curCul = Threading.Thread.CurrentThread.CurrentCulture.Name
        g_AppLog = New General.AppLog
        g_ClsAppMessage = New General.AppMessage
        g_ClsStringHandler = New ClsStringHandler
        g_ClsOther = New ClsOther
        g_SysDataLocation = dir & "\SysData.mdb"
        g_DefLogDataLocation = dir & "\LogData.mdb"
        General.OleDbCon.CreateIfMissing(g_SysDataLocation, Path.Combine(bin, "schema", "SystemDB.sql"))
        General.OleDbCon.CreateIfMissing(g_DefLogDataLocation, Path.Combine(bin, "schema", "LogDB.sql"))
        g_Setting = New Setting(dir & "\SDM-PC3.ini")
        g_Setting.ReadSetting()
        g_Setting.CommonCylinderRead()
        g_Cradles = New Cradles
        Return dir
    End Function

End Module
