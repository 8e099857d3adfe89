Imports System.Linq
Imports System.Reflection
Imports DockingE2

''' <summary>The history browser with downloaded logs: a docked GX-Force's flash (interval and alarm trend, snapshot) is
''' downloaded on docking; View Logs lists each record under the type that names it, a double-click on the interval
''' trend draws it in frmTrend and one on the snapshot shows its values in frmSnap.</summary>
Public Class TrendJobTests
    Implements IDisposable

    ''' <summary>
    ''' Created before the program starts and disposed after it closes, so it outlives the program's
    ''' run.
    ''' </summary>
    Private ReadOnly m_Station As StationStandIn

    Public Sub New()
        m_Station = New StationStandIn("GXForce")
        StartMain()
        ' Set once StartMain has run, so it applies to the program just started.
        g_Setting.MustReadLogs = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray copies the list because disposing forms changes OpenForms during the loop; the
        ' main window is left for CloseMain, which first stops cradle polling.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot g_MainForm Then f.Dispose()
        Next
        CloseMain()
        m_Station.Dispose()
    End Sub

    Private Function Owned(Of T As Form)() As T
        ' Returns the first owned window of type T that is not disposed, or Nothing when there is
        ' none; the WaitFor conditions and assertions rely on that Nothing.
        Return g_MainForm.OwnedForms.OfType(Of T).FirstOrDefault(Function(f) Not f.IsDisposed)
    End Function

    ' The history tree's leaves, the record types.
    Private Function TypeLeaves(ByVal frm As frmLog) As List(Of TreeNode)
        Dim found As New List(Of TreeNode)
        ' walk is declared before it is assigned, so the lambda can call itself through the
        ' captured variable; any childless node counts as a leaf, including an empty group.
        Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                        For Each n As TreeNode In nodes
                                                            If n.Nodes.Count = 0 Then found.Add(n) Else walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(frm.tvwHistory.Nodes)
        Return found
    End Function

    ''' <summary>Selects the tree leaf of the record type (String061 interval trend, String070 snapshot) and
    ''' double-clicks its first record.</summary>
    Private Sub OpenRecord(ByVal frm As frmLog, ByVal typeName As String)
        Dim leaves As List(Of TreeNode) = TypeLeaves(frm)
        ' Matching is by message text, so it depends on the loaded message table.
        Dim leaf As TreeNode = leaves.FirstOrDefault(Function(n) n.Text = g_ClsAppMessage.GetMessage(typeName))
        Assert.True(leaf IsNot Nothing, "no node " & typeName & ": " & String.Join("; ", leaves.Select(Function(n) n.FullPath)))
        frm.tvwHistory.SelectedNode = leaf
        ' DoEvents lets the selection handlers fill the record list before it is read.
        Application.DoEvents()
        Assert.True(frm.lvwHistory.Items.Count > 0, "no record under " & leaf.FullPath)
        frm.lvwHistory.Items(0).Selected = True
        Application.DoEvents()
        ' ListView has no public way to raise DoubleClick, so the protected OnDoubleClick is
        ' invoked to run the form's handlers on the item just selected.
        Dim m As MethodInfo = GetType(ListView).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(frm.lvwHistory, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub DownloadedTrendAndSnapshotOpen()
        ' Waits up to 90 s and uses snapshot rows as the sign that the download has finished; the
        ' other tables must then also have rows.
        Assert.True(WaitFor(Function() Count("SELECT COUNT(*) FROM SNAPSHOT") > 0, 90), "logs not downloaded")
        Assert.True(Count("SELECT COUNT(*) FROM LOG_HEAD WHERE TYPES = " & CInt(HeaderTypeEnums.enumHeadInterval)) > 0, "no interval trend")
        Assert.True(Count("SELECT COUNT(*) FROM LOG_HEAD WHERE TYPES = " & CInt(HeaderTypeEnums.enumHeadAlarm)) > 0, "no alarm trend")
        Assert.True(Count("SELECT COUNT(*) FROM CHISTORY") > 0, "no calibration history")

        g_MainForm.btnViewLogs.PerformClick()
        Assert.True(WaitFor(Function() Owned(Of frmLog)() IsNot Nothing AndAlso Owned(Of frmLog)().Visible, 20), "no log window")
        Dim frm As frmLog = Owned(Of frmLog)()

        ' Each record is listed under the type that names it: its name (LOG_HEAD NAMES, the list's last column)
        ' starts iv, al or ss.
        Dim kinds As New Dictionary(Of String, String) From {{"iv", "interval trend"}, {"al", "alarm trend"}, {"ss", "snapshot"}}
        Dim listedUnder As New Dictionary(Of String, String)
        Dim leaves As List(Of TreeNode) = TypeLeaves(frm)
        For Each leaf As TreeNode In leaves
            frm.tvwHistory.SelectedNode = leaf
            Application.DoEvents()
            For Each item As ListViewItem In frm.lvwHistory.Items
                ' The two lowercased first letters of the last column give the kind, so a name
                ' starting "IV" maps to "iv".
                Dim stem As String = Left(item.SubItems(item.SubItems.Count - 1).Text, 2).ToLower()
                ' Later leaves overwrite earlier ones, so a kind listed under two leaves is judged
                ' by the last one.
                If kinds.ContainsKey(stem) Then listedUnder(stem) = leaf.Text
            Next
        Next
        For Each kind As KeyValuePair(Of String, String) In kinds
            Assert.True(listedUnder.ContainsKey(kind.Key), kind.Value & " not listed")
            Assert.Equal(kind.Value, listedUnder(kind.Key).ToLower())
        Next

        OpenRecord(frm, "String061")
        Dim trend As frmTrend = Owned(Of frmTrend)()
        Assert.True(trend IsNot Nothing, "no trend window")
        ' Both private fields are read by reflection; every series needs at least one point, and
        ' m_Message must be empty.
        Dim values As List(Of List(Of Single)) = CType(GetType(frmTrend).GetField("m_Values", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(trend), List(Of List(Of Single)))
        Assert.Equal("", CStr(GetType(frmTrend).GetField("m_Message", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(trend)))
        Assert.True(values.Count > 0 AndAlso values.All(Function(v) v.Count > 0), "no trend points")

        OpenRecord(frm, "String070")
        Dim snap As frmSnap = Owned(Of frmSnap)()
        Assert.True(snap IsNot Nothing, "no snapshot window")
        ' The value has to appear somewhere in the texts of the nested controls or in the list
        ' cells.
        Assert.Contains("20.9", AllText(snap))
    End Sub

    Private Shared Function AllText(ByVal parent As Control) As String
        Dim s As String = ""
        For Each c As Control In parent.Controls
            s &= " " & c.Text & AllText(c)
            ' ListView items are not child controls, so their cells are added separately.
            If TypeOf c Is ListView Then
                For Each item As ListViewItem In CType(c, ListView).Items
                    For Each si As ListViewItem.ListViewSubItem In item.SubItems
                        s &= " " & si.Text
                    Next
                Next
            End If
        Next
        Return s
    End Function

End Class
