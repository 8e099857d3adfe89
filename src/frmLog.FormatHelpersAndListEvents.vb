' Partial frmLog code with formatting and bit-string helpers, a database-backed result classifier,
' and the two event handlers of the history list view. logStr turns a byte range into Shift_JIS
' text. SimpleJudge opens its own connection per call, reads one stored record and reduces it to a
' small integer code. The double-click handler either drills one level down the tvwHistory tree or
' opens a snapshot or trend window for the clicked row. The selection handler records the last
' selected row in m_lastSelectedIndex and m_lastSelectedListItem and refreshes the detail pane.
' Both handlers need tvwHistory.SelectedNode to be set; otherwise the exception is caught and the
' generic error message is shown.
Imports DockingE2.General
Imports DockingE2.Utility
Imports DockingE2.FlexCell

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------------------------------------
    '   ӿݍŌv`
    '       I@ݗpwpR_͂^fHonώXȇ
    '       ݂g𗘗p邱Ƃ͕sB
    '       pƂ͉ݗpwpRb`∤R_oɂ͗ߑKvB
    '       ϐ
    '           : ӿݍŌv`
    '       ߂l
    '           Ȃ
    '----------------------------------------------------------------------------------------------------------------
    Private Function frm(ByVal dat As Single, ByVal pnt As Integer) As String
        ' pnt picks 0 to 3 decimal places, and any other value falls back to none. For example,
        ' dat 3.14159 with pnt 2 uses "#0.00" and gives "3.14". The "#0" part keeps a leading
        ' zero, so 0.4 with pnt 1 gives "0.4".
        Select Case pnt
            Case 0
                Return Format(dat, "#0")
            Case 1
                Return Format(dat, "#0.0")
            Case 2
                Return Format(dat, "#0.00")
            Case 3
                Return Format(dat, "#0.000")
            Case Else
                Return Format(dat, "#0")
        End Select
    End Function


    '----------------------------------------------------------------------------------------------------------------
    '   10sf`Rs2iԂ
    '       
    '           Integer: 2й͒l
    '           string:
    '----------------------------------------------------------------------------------------------------------------
    Public Function Dec2Bin(ByVal hexNum As Integer) As String

        ' The binary digits are built by prepending the remainder of each halving, so the first
        ' bit found ends up rightmost. A zero or negative input skips the loop and returns an
        ' empty string, not "0".
        Dim newStr As String
        Dim num As Integer

        newStr = ""
        num = hexNum
        ' Trace for 6: remainder 0 gives "0" and num becomes 3, then "10" and 1, then "110" and 0,
        ' and the loop ends.
        Do While (num > 0)
            If ((num Mod 2) = 0) Then
                newStr = "0" & newStr
            Else
                newStr = "1" & newStr
            End If
            ' num / 2 is a Double division, and Int floors it; for the positive values that reach
            ' this line, that is plain integer halving.
            num = Int(num / 2)
        Loop

        Dec2Bin = newStr

    End Function

    '----------------------------------------------------------------------------------------------------------------
    '   2iŒŌŤ10《`
    '       
    '           string: Œ
    '       
    '           Integer: 10i
    '           string:
    '----------------------------------------------------------------------------------------------------------------
    Public Function Bin2Dec(ByVal binStr As String) As Integer
        ' The string is read left to right with shift-and-add, so the first character is the most
        ' significant bit. Any character other than "1" counts as 0, so "1x1" gives 5, and an
        ' empty string gives 0.
        Dim hexNum As Integer
        Dim cnt As Integer
        Dim binLen As Integer

        hexNum = 0
        binLen = Len(binStr)
        For cnt = 1 To binLen Step 1
            ' Trace for "110": 0*2+1 = 1, then 1*2+1 = 3, then 3*2 = 6. More than 31 significant
            ' digits would go past the Integer range.
            hexNum = hexNum * 2
            If Mid(binStr, cnt, 1) = "1" Then
                hexNum = hexNum + 1
            End If
        Next
        Bin2Dec = hexNum

    End Function

    '***********************************************************************************************************************
    ' Function  : logStr
    ' Arguments : vData     - vector data
    '             st        - start position
    '             ln        - length
    ' Return    : String    - string
    ' Common    : 
    ' Logic     : 
    ' Method    : 
    ' Remarks   : 
    '***********************************************************************************************************************
    Public Function logStr(ByVal vData() As Byte, ByVal st As Integer, ByVal ln As Integer) As String
        Dim i As Integer
        ' The buffer holds exactly ln bytes. When ln is 0, this declares an empty array and the
        ' function returns an empty string. st + ln must not exceed the length of vData, or the
        ' indexing below throws.
        Dim dat(ln - 1) As Byte

        For i = st To st + ln - 1
            ' Zero bytes are replaced with spaces (&H20), so NUL-padded fixed-width fields come
            ' out as blanks instead of embedded null characters.
            If (vData(i) = 0) Then
                dat(i - st) = &H20
            Else
                dat(i - st) = vData(i)
            End If
        Next i

        ' The copied bytes are decoded as Shift_JIS, so a multibyte character split at either end
        ' of the range decodes incorrectly.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetString(dat, 0, ln)
    End Function

    '***********************************************************************************************************************
    ' Function  : SimpleJudge
    ' Arguments : seqno     - data seq no
    '             datType   - data type
    ' Return    : Integer   - code
    ' Common    : 
    ' Logic     : 
    ' Method    : 
    ' Remarks   : 
    '***********************************************************************************************************************
    Private Function SimpleJudge(ByVal seqno As Integer, ByVal datType As Integer) As Integer
        ' A connection is opened for each call and released in Finally. A datType other than the
        ' three handled leaves retCode at its default 0.
        Dim OleDbCn As OleDbCon = Nothing
        Dim strSQL As String
        Dim Reads As OleDb.OleDbDataReader
        Dim i As Integer
        Dim cntOK, cntNG, retCode As Integer
        Dim Reads2 As OleDb.OleDbDataReader
        Dim cntBad, cntOK2, cntNG2 As Integer
        Dim Reads3 As OleDb.OleDbDataReader
        Dim errVal As Integer

        Try
            ' Each call opens its own connection using the configured data location. That
            ' connection is closed through Disconnect in Finally on every path, including
            ' exceptions.
            OleDbCn = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

            strSQL = ""
            If datType = EnumLogType.CalGas Then
                strSQL = "SELECT "
                strSQL = strSQL & " GAS1AFTER, GAS2AFTER, GAS3AFTER, GAS4AFTER, GAS5AFTER, GAS6AFTER, "
                strSQL = strSQL & " GAS1BEFORE, GAS2BEFORE, GAS3BEFORE, GAS4BEFORE, GAS5BEFORE, GAS6BEFORE, PROCESS_ERR "
                strSQL = strSQL & " FROM CHISTORY "
                strSQL = strSQL & " WHERE SEQNO = " & seqno

                ' Columns 0 to 5 are the six AFTER values and columns 6 to 11 the matching BEFORE
                ' values, so index i + 6 pairs each gas with its BEFORE column.
                Reads = OleDbCn.SelectSql(strSQL)
                cntBad = 0
                cntOK2 = 0
                cntNG2 = 0
                While Reads.Read = True
                    For i = 0 To 5
                        ' A gas is counted only when its BEFORE value is present and is not -101.
                        ' Among counted gases, a non-negative AFTER value is OK and a negative one
                        ' is NG.
                        If Not (Reads.GetValue(i + 6) Is System.DBNull.Value) Then
                            If Reads.GetValue(i + 6) <> -101 Then
                                errVal = Reads.GetValue(i)
                                If errVal >= 0 Then
                                    cntOK2 = cntOK2 + 1
                                Else
                                    cntNG2 = cntNG2 + 1
                                End If
                            End If
                        End If
                    Next i
                    ' This is overwritten on every row, so with several rows only the last row's
                    ' value at LVM_HISTORY_LOGNO_COL decides the early return below.
                    cntBad = Reads.GetValue(LVM_HISTORY_LOGNO_COL)
                End While
                If (cntBad <> 0) Then
                    retCode = cntBad
                Else
                    ' Examples: 4 OK and 0 NG gives 1, 3 OK and 1 NG gives 2, and 0 OK with any
                    ' number of NG, including none counted, gives 0.
                    If (cntOK2 > 0 And cntNG2 = 0) Then
                        retCode = 1
                    ElseIf (cntOK2 > 0 And cntNG2 > 0) Then
                        retCode = 2
                    Else
                        retCode = 0
                    End If
                End If
            ElseIf datType = EnumLogType.Bump Then
                ' BUMP is joined to LOG_HEAD through RELNO so that the MODEL column comes with the
                ' judgement columns. Only the first fourteen columns are read below.
                strSQL = "SELECT "
                strSQL = strSQL & " GAS1JUDGE, GAS2JUDGE, GAS3JUDGE, GAS4JUDGE, GAS5JUDGE, GAS6JUDGE, "
                strSQL = strSQL & " B.GAS1ENABLE, B.GAS2ENABLE, B.GAS3ENABLE, B.GAS4ENABLE, B.GAS5ENABLE, B.GAS6ENABLE, PROCESS_ERR, MODEL "
                strSQL = strSQL & " FROM BUMP B, LOG_HEAD H"
                strSQL = strSQL & " WHERE B.SEQNO = " & seqno & " AND B.RELNO = H.SEQNO"

                Reads2 = OleDbCn.SelectSql(strSQL)
                cntOK = 0
                cntNG = 0
                cntBad = 0
                While Reads2.Read = True
                    For i = 0 To 5
                        ' Columns 6 to 11 are the enable flags, so judgements of disabled gases
                        ' are ignored.
                        If Reads2.GetValue(i + 6) = True Then
                            ' Judge value 2 counts as OK and 1 as NG; any other value is skipped.
                            ' The code mapping then matches the CalGas branch: all OK gives 1, a
                            ' mix gives 2, and no OK gives 0.
                            Select Case CInt(Reads2.GetValue(i))
                                Case 2
                                    cntOK = cntOK + 1
                                Case 1
                                    cntNG = cntNG + 1
                            End Select
                        End If
                    Next i
                    cntBad = Reads2.GetValue(LVM_HISTORY_LOGNO_COL)
                End While
                If (cntBad <> 0) Then
                    retCode = cntBad
                Else
                    If (cntOK > 0 And cntNG = 0) Then
                        retCode = 1
                    ElseIf (cntOK > 0 And cntNG > 0) Then
                        retCode = 2
                    Else
                        retCode = 0
                    End If
                End If
            ElseIf datType = EnumLogType.Alm Then
                strSQL = "SELECT "
                strSQL = strSQL & " LIGHT,"
                strSQL = strSQL & " BUZZER,"
                strSQL = strSQL & " VIBRATION"
                strSQL = strSQL & " FROM ALARM_CHECK"
                strSQL = strSQL & " WHERE SEQNO = " & seqno
                ' Only the first row is read. If there is none, GetValue throws, the Catch logs
                ' it, and the function returns the Integer default 0.
                Reads3 = OleDbCn.SelectSql(strSQL)
                Reads3.Read()

                ' Any zero among the three values gives 0, raised to 2 if another value is 1. If
                ' none is zero, the result is 1. Examples: (1,0,1) gives 2, (0,0,2) gives 0, and
                ' (1,1,1) gives 1.
                If Reads3.GetValue(0) = 0 OrElse Reads3.GetValue(1) = 0 _
                    OrElse Reads3.GetValue(2) = 0 Then
                    retCode = 0
                    If Reads3.GetValue(0) = 1 OrElse Reads3.GetValue(1) = 1 _
                        OrElse Reads3.GetValue(2) = 1 Then
                        retCode = 2
                    End If
                Else
                    retCode = 1
                End If
                Reads3.Close()
            End If
            Return retCode
        Catch ex As Exception
            ' After logging, execution leaves the Try without a Return, so the caller gets 0 and
            ' cannot tell a failure from a "nothing judged" result.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            If Not OleDbCn Is Nothing Then
                OleDbCn.Disconnect()
            End If
        End Try
    End Function


    '***********************************************************************************************************************
    ' Function  : lvwHistory_DoubleClick
    ' Arguments : 
    ' Return    : 
    ' Common    : 
    ' Logic     : display trend content for selected sampling point
    ' Method    : 
    ' Remarks   : 
    '***********************************************************************************************************************
    Private Sub lvwHistory_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwHistory.DoubleClick

        ' The handler reads the clicked row late-bound through sender, which is lvwHistory. The
        ' first selected item is used throughout.
        Dim msg As String
        Dim i As Integer
        Dim nTemp As TreeNode
        Dim sLabel As String
        Dim msgCap As String
        Dim SAMTYPE As Integer
        Dim objHistoryDetailTrend As frmTrend
        Dim objHistoryDetailSnap As frmSnap
        Dim osName As String

        Try
            nTemp = tvwHistory.SelectedNode

            ' A node with children means the list shows those children, so a double-click moves
            ' into the child whose text matches the clicked row.
            If (nTemp.GetNodeCount(False) > 0) Then

                'Get selected sampling type
                i = 0
                ' If no child text matches, Item(i) eventually throws ArgumentOutOfRangeException,
                ' and the Catch reports the generic error.
                While (nTemp.Nodes.Item(i).Text <> sender.selecteditems(0).text)
                    i = i + 1
                End While
                nTemp = nTemp.Nodes.Item(i)
                tvwHistory.SelectedNode = nTemp
                nTemp.Expand()
            Else
                If rdbType.Checked = True Then
                    ' With rdbType checked, the category is the second-to-last path segment;
                    ' otherwise it is the last. For "A\B\C", InStrRev gives 4, Substring(0, 3) is
                    ' "A\B", and Mid after its last backslash gives "B". The other branch,
                    ' Substring(4), gives "C". A path with no backslash makes Substring(0, -1)
                    ' throw.
                    sLabel = nTemp.FullPath.Substring(0, InStrRev(nTemp.FullPath, "\") - 1)
                    sLabel = Mid(sLabel, InStrRev(sLabel, "\") + 1)
                Else
                    sLabel = nTemp.FullPath.Substring(InStrRev(nTemp.FullPath, "\"))
                End If
                ' The localized category caption is mapped to a sampling-type code. An unmatched
                ' caption leaves SAMTYPE at 0, which the next check rejects.
                Select Case sLabel
                    Case g_ClsAppMessage.GetMessage("String061")
                        SAMTYPE = 4
                    Case g_ClsAppMessage.GetMessage("String062")
                        SAMTYPE = 1
                    Case g_ClsAppMessage.GetMessage("String063")
                        SAMTYPE = 2
                    Case g_ClsAppMessage.GetMessage("String064")
                        SAMTYPE = 6
                    Case g_ClsAppMessage.GetMessage("String065")
                        SAMTYPE = 3
                    Case g_ClsAppMessage.GetMessage("String066")
                        SAMTYPE = 5
                    Case g_ClsAppMessage.GetMessage("String080")
                        SAMTYPE = 9
                    Case g_ClsAppMessage.GetMessage("String070")
                        SAMTYPE = 8
                End Select

                ' Only codes 4 and 1 (trend) and 8 and 9 (snapshot) open a window; every other
                ' category does nothing on double-click.
                If SAMTYPE <> 4 And SAMTYPE <> 1 And SAMTYPE <> 8 And SAMTYPE <> 9 Then Exit Sub

                If SAMTYPE = 8 Or SAMTYPE = 9 Then
                    'open screenshot frame or mad frame
                    objHistoryDetailSnap = New frmSnap

                    osName = ""
                    ' The new window is owned by g_MainForm only when getOs returns True;
                    ' otherwise it is shown unowned.
                    If g_ClsOther.getOs(osName) Then
                        g_MainForm.AddOwnedForm(objHistoryDetailSnap)
                    End If

                    If SAMTYPE = 9 Then
                        objHistoryDetailSnap.LogType = 1
                    Else
                        objHistoryDetailSnap.LogType = 0
                    End If
                    ' Subitem positions used here: the ID column, 1 for serial, the LOGNO column,
                    ' 4 for model and 5 for date. The date text is parsed with CDate under the
                    ' current culture, and an unparsable value ends in the Catch.
                    objHistoryDetailSnap.LogID = CInt(sender.SelectedItems(0).SubItems(LVM_HISTORY_ID_COL).Text)
                    objHistoryDetailSnap.LogSerialNo = sender.SelectedItems(0).SubItems(1).Text
                    objHistoryDetailSnap.LogSamID = sender.SelectedItems(0).SubItems(LVM_HISTORY_LOGNO_COL).Text
                    objHistoryDetailSnap.LogModel = sender.SelectedItems(0).SubItems(4).Text
                    objHistoryDetailSnap.LogSamDate = CDate(sender.SelectedItems(0).SubItems(5).Text)
                    objHistoryDetailSnap.Show()

                Else
                    'open trend frame
                    If CInt(lhdHeader.txtSampleCount.Text) = 0 Then
                        ' A sample count of zero blocks the trend window. Non-numeric text here
                        ' makes CInt throw, which the Catch handles.
                        msgCap = g_ClsAppMessage.GetMessage("Message035")
                        MessageBox.Show(msgCap, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    Cursor.Current = Cursors.WaitCursor

                    objHistoryDetailTrend = New frmTrend
                    osName = ""
                    If g_ClsOther.getOs(osName) Then
                        g_MainForm.AddOwnedForm(objHistoryDetailTrend)
                    End If

                    ' The same row fields as the snapshot branch are passed on. LogType is 0 for
                    ' code 4 and 1 for code 1.
                    objHistoryDetailTrend.LogID = CInt(sender.SelectedItems(0).SubItems(LVM_HISTORY_ID_COL).Text)
                    objHistoryDetailTrend.LogSerialNo = sender.SelectedItems(0).SubItems(1).Text
                    objHistoryDetailTrend.LogSamID = sender.SelectedItems(0).SubItems(LVM_HISTORY_LOGNO_COL).Text
                    objHistoryDetailTrend.LogModel = sender.SelectedItems(0).SubItems(4).Text
                    If SAMTYPE = 4 Then
                        objHistoryDetailTrend.LogType = 0
                    Else
                        objHistoryDetailTrend.LogType = 1
                    End If
                    objHistoryDetailTrend.LogSamDate = CDate(sender.SelectedItems(0).SubItems(5).Text)

                    'copy header properties
                    objHistoryDetailTrend.lhdHeader.txtSerialNo.Text = lhdHeader.txtSerialNo.Text
                    objHistoryDetailTrend.lhdHeader.txtStationID.Text = lhdHeader.txtStationID.Text
                    objHistoryDetailTrend.lhdHeader.txtUserID.Text = lhdHeader.txtUserID.Text
                    objHistoryDetailTrend.lhdHeader.lblDateTime.Text = lhdHeader.lblDateTime.Text
                    objHistoryDetailTrend.lhdHeader.txtDateTime.Text = lhdHeader.txtDateTime.Text
                    objHistoryDetailTrend.lhdHeader.txtSampleCount.Text = lhdHeader.txtSampleCount.Text
                    objHistoryDetailTrend.lhdHeader.txtSampleInterval.Text = lhdHeader.txtSampleInterval.Text
                    objHistoryDetailTrend.lhdHeader.pnlHistoryDetailTrend.Visible = lhdHeader.pnlHistoryDetailTrend.Visible
                    ' Columns and items are cloned because a ColumnHeader or ListViewItem can
                    ' belong to only one ListView. Adding the originals to the second list would
                    ' throw.
                    For Each TempColumnHeader As ColumnHeader In lhdHeader.lvwSensor.Columns
                        objHistoryDetailTrend.lhdHeader.lvwSensor.Columns.Add(TempColumnHeader.Clone())
                    Next
                    For Each SensorItem As ListViewItem In lhdHeader.lvwSensor.Items
                        objHistoryDetailTrend.lhdHeader.lvwSensor.Items.Add(SensorItem.Clone())
                    Next

                    ' Menu captions are copied so the trend window shows the same texts as this
                    ' form.
                    objHistoryDetailTrend.MenuItem1.Text = MenuItem1.Text
                    objHistoryDetailTrend.MenuItem2.Text = MenuItem2.Text
                    objHistoryDetailTrend.MenuItem4.Text = MenuItem4.Text
                    objHistoryDetailTrend.MenuItem5.Text = MenuItem5.Text
                    objHistoryDetailTrend.MenuItem6.Text = MenuItem6.Text
                    objHistoryDetailTrend.MenuItem7.Text = MenuItem7.Text
                    objHistoryDetailTrend.MenuItem8.Text = MenuItem8.Text
                    objHistoryDetailTrend.MenuItem9.Text = MenuItem9.Text

                    objHistoryDetailTrend.Show()
                End If
            End If

        Catch ex As Exception
            ' Any failure in the handler, including a null SelectedNode, is logged and reported
            ' with the generic Message000.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '***********************************************************************************************************************
    ' Procedure : lvwHistory_SelectedIndexChanged
    ' Arguments : 
    ' Return    :
    ' Common    : 
    ' Logic     : display detail screen
    ' Method    : 
    ' Remarks   : 
    '***********************************************************************************************************************

    Private Sub lvwHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHistory.SelectedIndexChanged
        ' This event also fires when a row is deselected; with a zero count nothing happens, so
        ' the last recorded selection stays in place.
        Dim msg As String
        Dim nTemp As TreeNode
        Dim sLabel, sTemp As String
        Try
            nTemp = tvwHistory.SelectedNode

            ' For a branch node, only the selection is recorded; the detail pane is not refreshed.
            If (nTemp.GetNodeCount(False) > 0) Then
                If sender.SelectedItems.Count > 0 Then
                    m_lastSelectedIndex = CShort(lvwHistory.SelectedItems(0).Index)
                    m_lastSelectedListItem = lvwHistory.SelectedItems(0)
                End If
            Else
                If sender.SelectedItems.Count > 0 Then
                    m_lastSelectedIndex = CShort(lvwHistory.SelectedItems(0).Index)
                    m_lastSelectedListItem = lvwHistory.SelectedItems(0)

                    ' The row's icon decides which detail view fills the pane: analysis, check and
                    ' bump rows use RefreshHistoryDetail_SM, and all others use
                    ' RefreshHistoryDetail.
                    Select Case m_lastSelectedListItem.ImageIndex
                        Case EnumHistoryCalibrationIcon.ID_TREE_ANALYSIS, EnumHistoryCalibrationIcon.ID_TREE_CHECK, EnumHistoryCalibrationIcon.ID_TREE_BUMP
                            RefreshHistoryDetail_SM()
                        Case Else
                            RefreshHistoryDetail()
                    End Select

                    ' The category is worked out from the tree path exactly as in the double-click
                    ' handler.
                    sTemp = tvwHistory.SelectedNode.FullPath
                    If rdbType.Checked = True Then
                        sLabel = sTemp.Substring(0, InStrRev(sTemp, "\") - 1)
                        sLabel = Mid(sLabel, InStrRev(sLabel, "\") + 1)
                    Else
                        sLabel = sTemp.Substring(InStrRev(sTemp, "\"))
                    End If
                    ' For the String063 and String064 categories (codes 2 and 6 in the
                    ' double-click mapping), the details stay shown but the row is deselected at
                    ' once. The resulting second event has no selected items and is ignored.
                    If sLabel = g_ClsAppMessage.GetMessage("String063") _
                        Or sLabel = g_ClsAppMessage.GetMessage("String064") Then
                        lvwHistory.SelectedItems(0).Selected = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and shown with the same generic message as in the double-click
            ' handler.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
