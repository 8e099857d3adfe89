Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Reflection
Imports DockingE2

''' <summary>Job 29, Print: the history browser's list printed with its Print button. Under Mono a printer's page
''' (CUPS-PDF too) loses every string drawn in a layout rectangle, because libgdiplus places printer text 100/72 too
''' far out, outside the rectangle's clip: the printed list shows only its title and rule. So the pages are drawn
''' the printer-less way (MONO.md §9): with no printer installed, Print sets the job up and ends in the program's
''' error message, and the program's own page handler then draws the pages on bitmaps.</summary>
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
        Assert.True(PrinterSettings.InstalledPrinters.Count = 0, "run this test with no printer installed (no cupsd), as CI does")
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
        Assert.True(WaitFor(Function() m_Dialogs.Shown("Message000"), 5), "no error message without a printer")

        ' Print has made the list's text and column formats; it sets the page counter to 1 only after the page
        ' settings, which throw first without a printer. Then the pages as the printer would get them (A4 at
        ' 1/100 inch, the margins Print sets): below the rule under the column names each list row is one band of text.
        GetType(frmLog).GetField("m_CountPage", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, 1)
        Dim printPage As MethodInfo = GetType(frmLog).GetMethod("pdcHistory_Print", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim rows As Integer = 0
        Dim pages As Integer = 0
        Dim args As PrintPageEventArgs
        Do
            Using bmp As New Bitmap(827, 1169), g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                args = New PrintPageEventArgs(g, New Rectangle(10, 40, 777, 1049), New Rectangle(0, 0, 827, 1169), New PageSettings())
                printPage.Invoke(frm, New Object() {frm, args})
                pages += 1
                Dim dark = Function(x As Integer, y As Integer) bmp.GetPixel(x, y).GetBrightness() < 0.6
                Dim y0 As Integer = Enumerable.Range(0, 1169).First(Function(y) Enumerable.Range(10, 777).Count(Function(x) dark(x, y)) > 700)
                While Enumerable.Range(10, 777).Count(Function(x) dark(x, y0)) > 700
                    y0 += 1
                End While
                Dim inked As Boolean = False
                For y As Integer = y0 To 1168
                    Dim ink As Boolean = Enumerable.Range(0, 827).Any(Function(x) dark(x, y))
                    If ink AndAlso Not inked Then rows += 1
                    inked = ink
                Next
            End Using
        Loop While args.HasMorePages AndAlso pages < 50
        Assert.Equal(frm.lvwHistory.Items.Count, rows)
    End Sub

End Class
