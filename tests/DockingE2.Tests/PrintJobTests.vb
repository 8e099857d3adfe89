Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports DockingE2

''' <summary>History browser, Print: the history browser's list printed with its Print button to a CUPS-PDF queue, the
''' default printer (README, Printing), and the PDF's pages read back as images.</summary>
Public Class PrintJobTests
    Implements IDisposable

    Private Const SERIAL As String = "SIM0000001"
    Private ReadOnly m_Station As StationStandIn
    Private ReadOnly m_Dialogs As New Dialogs

    Public Sub New()
        m_Station = New StationStandIn("GXForce")
        StartMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Dialogs.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        m_Station.Dispose()
    End Sub

    <Fact>
    Public Sub HistoryListPrintsRows()
        ' cups-pdf writes its files to the folder named by Out in its settings.
        Dim outDir As String = File.ReadAllLines("/etc/cups/cups-pdf.conf").First(Function(l) l.StartsWith("Out ")).Substring(4).Trim()
        Dim before() As String = Directory.GetFiles(outDir, "*.pdf")
        ' The docked detector's logs are downloaded on docking; its power-on event is listed.
        g_Setting.MustReadLogs = True
        g_Setting.VisiblePowerEvent = True
        Dim done As String = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), SERIAL)
        Assert.True(WaitFor(Function() g_MainForm.lstLog.Items.Cast(Of Object).Any(Function(i) i.ToString().EndsWith(done)), 60), "logs not downloaded")
        g_MainForm.btnViewLogs.PerformClick()
        Dim frm As frmLog = Nothing
        Assert.True(WaitFor(Function()
                                frm = g_MainForm.OwnedForms.OfType(Of frmLog).FirstOrDefault(Function(f) Not f.IsDisposed)
                                Return frm IsNot Nothing AndAlso frm.Visible
                            End Function, 20), "no log window")
        Dim node As TreeNode = frm.tvwHistory.Nodes(0)
        While node.Nodes.Count > 0
            node = node.Nodes(0)
        End While
        frm.tvwHistory.SelectedNode = node
        Application.DoEvents()
        Assert.NotEmpty(frm.lvwHistory.Items)

        frm.btnPrint.PerformClick()
        Assert.True(m_Dialogs.Shown("Message037"), "print not confirmed")
        Dim pdf As String = Nothing
        Assert.True(WaitFor(Function()
                                pdf = Directory.GetFiles(outDir, "*.pdf").Except(before).FirstOrDefault()
                                Return pdf IsNot Nothing AndAlso File.GetLastWriteTime(pdf) < Now.AddSeconds(-2)
                            End Function, 60), "nothing printed")
        Assert.Equal("", m_Dialogs.Errors)

        ' The pages at 100 dpi, 1/100 inch a pixel as the program draws them: below the rule under the column
        ' names each list row is one band of text.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "print" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Process.Start(New ProcessStartInfo("pdftoppm", "-r 100 -png """ & pdf & """ """ & Path.Combine(dir, "page") & """") With {.UseShellExecute = False}).WaitForExit()
        Dim rows As Integer = 0
        For Each png As String In Directory.GetFiles(dir, "*.png").OrderBy(Function(p) p)
            Using bmp As New Bitmap(png)
                Dim dark = Function(x As Integer, y As Integer) bmp.GetPixel(x, y).GetBrightness() < 0.6
                Dim y0 As Integer = Enumerable.Range(0, bmp.Height).First(Function(y) Enumerable.Range(10, 777).Count(Function(x) dark(x, y)) > 700)
                While Enumerable.Range(10, 777).Count(Function(x) dark(x, y0)) > 700
                    y0 += 1
                End While
                Dim inked As Boolean = False
                For y As Integer = y0 To bmp.Height - 1
                    Dim ink As Boolean = Enumerable.Range(0, bmp.Width).Any(Function(x) dark(x, y))
                    If ink AndAlso Not inked Then rows += 1
                    inked = ink
                Next
            End Using
        Next
        Directory.Delete(dir, True)
        Assert.Equal(frm.lvwHistory.Items.Count, rows)
    End Sub

End Class
