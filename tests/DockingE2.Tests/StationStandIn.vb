Imports System.IO

''' <summary>Runs the station stand-in (stubs/Station) beside the test, on its own pty pair and registry key.</summary>
Public Class StationStandIn
    Implements IDisposable

    Private ReadOnly m_Process As Process
    Public ReadOnly Dir As String
    Public ReadOnly PortName As String

    Public Sub New(ByVal model As String, ParamArray ByVal options() As String)
        Dir = Path.Combine(Path.GetTempPath(), "dockinge2-stn-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        PortName = Path.Combine(Dir, "ttyPC")
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "Station", "bin", "Release", "StationStandIn.exe"))
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" --model ""{1}"" --dir ""{2}"" --instance {3} --lan-port 0 {4}",
                                                              exe, model, Dir, Path.GetFileName(Dir).Replace("-", ""), String.Join(" ", options)))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        m_Process = Process.Start(info)
        ' Reads the child's output asynchronously, so its writes are consumed while nobody is
        ' listening.
        m_Process.BeginOutputReadLine()
        Dim until As Date = Now.AddSeconds(20)
        While Not File.Exists(PortName) AndAlso Now < until
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>A command on the stand-in's input: out, in, off, gas off, quit, ...</summary>
    Public Sub Command(ByVal line As String)
        m_Process.StandardInput.WriteLine(line)
        m_Process.StandardInput.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The catch lets Dispose run a second time after the process has already exited, as when a
        ' test disposes the station itself.
        Try
            Command("quit")
            If Not m_Process.WaitForExit(5000) Then m_Process.Kill()
        Catch
        End Try
    End Sub

End Class
