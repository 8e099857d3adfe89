Imports System.IO
Imports DockingE2

Public Class SettingTests

    ' Job 23: the configuration is read from the INI (made with its defaults when missing) and a changed value is saved.
    <Fact>
    Public Sub ChangedSettingIsSavedToTheIniAndReadBack()
        Dim dir As String = Boot.Start()
        Assert.True(File.Exists(Path.Combine(dir, "SDM-PC3.ini")))
        g_Setting.MaxRetry = 7
        Assert.Equal(0, g_Setting.WriteSetting())
        Dim again As New Setting(dir & "\SDM-PC3.ini")
        again.ReadSetting()
        Assert.Equal(7S, again.MaxRetry)
    End Sub

End Class
