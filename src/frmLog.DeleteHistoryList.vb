' Deletes log history from the OLE DB database for whatever the user has selected in the history
' tree and list, then rebuilds the view. It works in one of two modes. If the list's first column
' header is the String121 caption, the list shows individual records, and one record is deleted by
' its sequence number. Otherwise a whole category, month or branch is deleted, with filters built
' from the tree path and the tree and list image indices. The steps run in a fixed order: read the
' UI state, open a connection, begin a transaction, and call getTrendFolder before each LOG_HEAD
' delete it is used with. Then commit, delete the trend files, and refresh the tree or list.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports JRO
Imports System.Data.OleDb
Partial Public Class frmLog
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Requires m_lastSelectedIndex to be a valid index into lvwHistory.Items, because that item is
	''' read in both modes before anything else. tvwHistory.SelectedNode supplies the path. No
	''' exception is caught here: any failure leaves the method through the Finally block, which
	''' only disconnects and restores the cursor.
	''' </summary>
	Private Sub deleteHistoryList()
        Dim liSeqNo As Integer
        Dim lsFrom As Date
        Dim liRelNo As Integer
        Dim liLogNo As Short
        Dim lsTo As Date
        Dim lsFrom2 As Date
        Dim lsTo2 As Date
        ' Stays Nothing unless getTrendFolder fills it. When it is still Nothing after the commit,
        ' the file-removal loop is skipped entirely.
        Dim lsTrendFolders() As String = Nothing
        Dim lsFromDate As String
        Dim lsEventName As String = ""
        Dim liResult As Integer
        Dim liImg As Short

        Dim lsSql As String = ""
        Dim lsSql0 As String = ""
        Dim lsWhereClause As String = ""
        Dim lsLogIds As String
        Dim lsSN As String = ""
        Dim lsLogNoCol As String = ""
        Dim lsLogNo As String = ""
        Dim lvType As Short
        Dim liSelType As Integer
        Dim lsFilePath As String
        Dim liCount As Integer
        ' Starts at 0 and is set only in single-record mode. There it decides whether a record
        ' lives in SDMRESULT (images 24, 27, 30) or in its own event table.
        Dim lvImgIndex As Integer = 0
        Dim liDeletedCount As Integer

        Dim liListIndex As Integer
        Dim lbFound As Boolean
        Dim lbCheckUser As Boolean
        Dim lsSeqList As String
        Dim ldrSeq As OleDbDataReader
        Dim lsComma As String
        Dim liImgIdx As Short

        ' Starts as Nothing so the Finally block can tell whether a connection was opened before a
        ' failure and needs Disconnect.
        Dim tmpOleDbCon As General.OleDbCon = Nothing

        ' Set before the Try so that the Finally block restores the default cursor on every exit
        ' path, including exceptions.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' The first column's caption decides the mode. When it equals the localized String121
            ' text, the list holds single records and the selected row's cells are read now.
            ' Otherwise the row is a category or branch entry and only its image and text are used
            ' later.
            If lvwHistory.Columns.Item(0).Text = g_ClsAppMessage.GetMessage("String121") Then
                ' With Option Strict Off, the ID cell's text is converted to Integer implicitly,
                ' so a non-numeric cell throws here before any database work starts. This number
                ' is later concatenated directly into "WHERE SEQNO = " statements.
                liSeqNo = lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(CInt(LVM_HISTORY_ID_COL)).Text
                lsSN = lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(1).Text
                lsLogNo = lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(4).Text
                lsLogNoCol = lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(CInt(LVM_HISTORY_LOGNO_COL)).Text
                ' Parsed with CDateFinland. lsFrom is only consumed by PonPoff in the liSelType 8
                ' and 9 cases.
                lsFrom = CDateFinland(lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(5).Text, True)
                ' Only the liSelType 3 case uses this. There, text in the eighth cell chooses
                ' between the TROUBLE_EVENT, POWER_EVENT and ALARM_EVENT tables.
                lsEventName = lvwHistory.Items(CInt(m_lastSelectedIndex)).SubItems(8).Text
                ' Kept separately from liImg below. Only the single-record cases 2, 6 and 11 test
                ' it, to send SDMRESULT-backed rows to SDMRESULT.
                lvImgIndex = lvwHistory.Items(CInt(m_lastSelectedIndex)).ImageIndex
                lbFound = True
            Else
                ' lbFound False selects the bulk path. That path builds lsWhereClause and
                ' lsSeqList from the tree path instead of using a single sequence number.
                lbFound = False
            End If

            ' FullPath joins node texts with the tree's PathSeparator. All the parsing below
            ' splits on a backslash, so that separator and the node texts must not contain stray
            ' backslashes.
            lsFilePath = tvwHistory.SelectedNode.FullPath
            ' This copy is needed because lsFilePath is consumed segment by segment while the
            ' WHERE clause is built. The unchanged path is used after the commit to re-select and
            ' expand the same branch.
            lsFromDate = lsFilePath
            ' uNode is the selected tree node. Its ImageIndex and whether it has a Parent decide
            ' lvType below.
            Dim uNode As System.Windows.Forms.TreeNode = tvwHistory.SelectedNode
            ' Read from the selected list item in both modes. In bulk mode this image identifies
            ' the category (2, 3–21, or 22/25/28) that drives the lvType choice.
            liImg = lvwHistory.Items(CInt(m_lastSelectedIndex)).ImageIndex
            lsLogIds = ""
            If lbFound = False Then
                ' lsLogIds is the text the month-range filters slice later. Where those filters
                ' run, it must begin with a four-digit year, one separator character, then a
                ' two-digit month.
                If rdbType.Checked Then
                    If liImg = 2 Then ' log head (trend log)
                        lsLogIds = lvwHistory.Items(CInt(m_lastSelectedIndex)).Text
                    Else
                        ' Takes the last path segment. For example, "X\Y\Z" gives "Z". The list
                        ' item's own text is used instead when its image is 2.
                        lsLogIds = Mid(lsFilePath, InStrRev(lsFilePath, "\") + 1)
                    End If
                Else
                    ' Without rdbType, everything before the last backslash is kept. For example,
                    ' "X\Y\Z" gives "X\Y". A path with no backslash is used whole.
                    If InStr(lsFilePath, "\") > 0 Then
                        lsLogIds = Mid(lsFilePath, 1, InStrRev(lsFilePath, "\") - 1)
                    Else
                        lsLogIds = lsFilePath
                    End If
                End If
                ' lvType chooses which delete group runs after the transaction starts.
                ' Combinations not listed here leave lvType at its default 0, which matches no
                ' branch. In that case nothing is deleted, but the commit and the tree refresh
                ' still happen.
                Select Case liImg
                    ' Images 22, 25 and 28 give lvType 1, the group that removes every table's
                    ' rows tied to the matched LOG_HEAD sequence numbers.
                    Case 22, 25, 28
                        lvType = 1
                    ' For list image 2, the selected tree node decides the result. No node gives
                    ' 6, which is a month across all tables. A category-image node without a
                    ' parent gives 5. A category-image node with a parent gives 3. Any other node
                    ' image leaves lvType at 0.
                    Case 2
                        If uNode Is Nothing Then
                            lvType = 6
                        Else
                            Select Case uNode.ImageIndex
                                Case 3, 4, 5, 6, 7, 12, 14, 16, 18, 20, 21
                                    Dim parent As System.Windows.Forms.TreeNode = uNode.Parent
                                    If parent Is Nothing Then
                                        lvType = 5
                                    Else
                                        lvType = 3
                                    End If
                            End Select
                        End If


                    ' For category list images, no tree node gives lvType 4, which deletes the
                    ' whole category without filters. A node with image 22/25/28 gives 2, a
                    ' category within the matched sequence numbers. A node with image 2 gives 7, a
                    ' category within one month.
                    Case 3, 4, 5, 6, 7, 12, 14, 16, 18, 20, 21
                        If uNode Is Nothing Then
                            lvType = 4
                        Else
                            Select Case uNode.ImageIndex
                                Case 22, 25, 28
                                    lvType = 2
                                Case 2
                                    lvType = 7
                                Case Else
                            End Select
                        End If
                End Select
                ' Starts True. It is cleared only when the station filter has to take its value
                ' from the list item's text, so that the user filter cannot reuse that same text.
                lbCheckUser = True

                ' Each checked filter consumes one leading path segment, in the order serial,
                ' station, user. For example, "A\B\C" with all three boxes checked gives SERIALNO
                ' = 'A', STATIONID = 'B', USERID = 'C'. The tree's levels must therefore match the
                ' checked boxes in this order.
                If chkSerialNo.Checked Then
                    lsWhereClause = "WHERE"
                    If InStr(lsFilePath, "\") > 0 Then
                        ' Single quotes are doubled inside the literal, so a segment a'b becomes
                        ' 'a''b'. The rest of the path after the first backslash is kept for the
                        ' next filter.
                        lsWhereClause = lsWhereClause & " SERIALNO = '" & Replace(lsFilePath.Substring(0, (InStr(lsFilePath, "\") - 1)), "'", "''") & "'"
                        lsFilePath = Mid(lsFilePath, InStr(lsFilePath, "\") + 1)
                    Else
                        lsWhereClause = lsWhereClause & " SERIALNO = '" & Replace(lsFilePath, "'", "''") & "'"
                        ' The last segment has been used, so later filters find an empty path and
                        ' fall back to the list item's text.
                        lsFilePath = ""
                    End If
                End If
                If chkStationID.Checked Then
                    ' Starts the clause with WHERE when it is the first filter, or joins it with
                    ' AND after the serial filter.
                    If lsWhereClause = "" Then
                        lsWhereClause = "WHERE"
                    Else
                        lsWhereClause = lsWhereClause & " AND"
                    End If
                    If (InStr(lsFilePath, "\") > 0) Then
                        lsWhereClause = lsWhereClause & " STATIONID = '" & Replace(lsFilePath.Substring(0, InStr(lsFilePath, "\") - 1), "'", "''") & "'"
                        lsFilePath = Mid(lsFilePath, (InStr(lsFilePath, "\") + 1))
                    ElseIf lsFilePath = "" Then
                        ' When the path has already been consumed, the selected list item's text
                        ' is taken as the station ID.
                        lsWhereClause = lsWhereClause & " STATIONID = '" & Replace(lvwHistory.Items(CInt(m_lastSelectedIndex)).Text, "'", "''") & "'"
                        ' Prevents the user filter from also reading the list item's text. The
                        ' result is that a row showing a station is filtered by station only.
                        lbCheckUser = False
                    Else
                        lsWhereClause = lsWhereClause & " STATIONID = '" & Replace(lsFilePath, "'", "''") & "'"
                        lsFilePath = ""
                    End If
                End If
                ' Runs only when its box is checked and the station filter did not already use the
                ' list item's text.
                If (chkUserID.Checked) And (lbCheckUser) Then
                    If lsWhereClause = "" Then
                        lsWhereClause = "WHERE"
                    Else
                        lsWhereClause = lsWhereClause & " AND"
                    End If
                    If InStr(lsFilePath, "\") > 0 Then
                        lsWhereClause = lsWhereClause & " USERID = '" & Replace(lsFilePath.Substring(0, (InStr(lsFilePath, "\") - 1)), "'", "''") & "'"
                        lsFilePath = Mid(lsFilePath, (InStr(lsFilePath, "\") + 1))
                    ElseIf lsFilePath = "" Then
                        ' When the path is exhausted, the selected list item's text supplies the
                        ' user ID, mirroring the station fallback.
                        lsWhereClause = lsWhereClause & " USERID = '" & Replace(lvwHistory.Items(CInt(m_lastSelectedIndex)).Text, "'", "''") & "'"
                    Else
                        lsWhereClause = lsWhereClause & " USERID = '" & Replace(lsFilePath, "'", "''") & "'"
                        lsFilePath = ""
                    End If
                End If
            Else
                ' In single-record mode, the category comes from a path segment rather than from
                ' the image indices.
                Dim sSeq As String
                If rdbType.Checked Then
                    ' With rdbType, the second-to-last segment is used. For "A\B\C", InStrRev
                    ' gives 4, Substring(0, 3) gives "A\B", and Mid after its last backslash gives
                    ' "B".
                    sSeq = lsFilePath.Substring(0, InStrRev(lsFilePath, "\") - 1)
                    sSeq = Mid(sSeq, InStrRev(sSeq, "\") + 1)
                Else
                    ' Without rdbType, the last segment is used. For "A\B\C", Substring(4) gives
                    ' "C".
                    sSeq = lsFilePath.Substring(InStrRev(lsFilePath, "\"))
                End If

                ' sSeq is compared with localized category captions, and the first equal caption
                ' sets liSelType. If no caption matches, liSelType stays 0. Values 0, 5 and 10
                ' have no Case in the single-record Select, so no DELETE runs for them, yet the
                ' commit and the list refresh still follow.
                Select Case sSeq
                    Case g_ClsAppMessage.GetMessage("String061")
                        liSelType = 4
                    Case g_ClsAppMessage.GetMessage("String062")
                        liSelType = 1
                    Case g_ClsAppMessage.GetMessage("String063")
                        liSelType = 2
                    Case g_ClsAppMessage.GetMessage("String064")
                        liSelType = 6
                    Case g_ClsAppMessage.GetMessage("String065")
                        liSelType = 3
                    Case g_ClsAppMessage.GetMessage("String066")
                        liSelType = 5
                    Case g_ClsAppMessage.GetMessage("String069")
                        liSelType = 7
                    Case g_ClsAppMessage.GetMessage("String070")
                        liSelType = 8
                    Case g_ClsAppMessage.GetMessage("String234")
                        liSelType = LVM_HISTORY_ID_COL
                    Case g_ClsAppMessage.GetMessage("String080")
                        liSelType = 9
                    Case g_ClsAppMessage.GetMessage("String233")
                        liSelType = 10
                End Select
            End If

            ' A new connection to g_Setting.DataLocation, owned only by this method. The Finally
            ' block disconnects it, whether the deletes succeed or throw.
            tmpOleDbCon = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

            ' Every DELETE below runs inside this one transaction. If any statement throws,
            ' CommitTrans is never reached and the trend files are not touched.
            tmpOleDbCon.BeginTrans()

            If lbFound = False Then
                lsSeqList = ""
                ' With no checkbox filter, the clause is empty. The sequence-number query is then
                ' skipped and lsSeqList stays empty.
                If lsWhereClause <> "" Then
                    lsSql0 = "SELECT DISTINCT SERIALNO FROM LOG_HEAD " & lsWhereClause
                    ' Collects the distinct LOG_HEAD sequence numbers that pass the filters. Child
                    ' tables are later matched to them through RELNO.
                    lsSql = "SELECT DISTINCT SEQNO FROM LOG_HEAD " & lsWhereClause
                    ldrSeq = tmpOleDbCon.SelectSql(lsSql)
                    lsComma = ""
                    While ldrSeq.Read()
                        ' Builds a comma-separated list. Readers returning 7, 9 and 12 give
                        ' "7,9,12", which the IN clauses below splice in directly.
                        lsSeqList = lsSeqList & (lsComma & ldrSeq.GetValue(0))
                        lsComma = ","
                    End While
                    ldrSeq.Close()
                End If
                ' lvType 1 removes the matched heads and every table's rows whose RELNO points at
                ' them.
                If lvType = 1 Then
                    ' When no head matched, all the RELNO deletes are skipped, but the SDMRESULT
                    ' delete below still runs with the same filter.
                    If lsSeqList <> "" Then
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM LOG_HEAD"
                        lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ")"
                        ' getTrendFolder receives the DELETE text before it executes, while the
                        ' LOG_HEAD rows it names still exist. After the commit, the file loop
                        ' walks lsTrendFolders.
                        getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                        ' LOG_HEAD is deleted first. The following statements clear each child
                        ' table by RELNO within the same transaction, so a failure in any of them
                        ' prevents the commit.
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM INTERVAL_EVENT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM INTERVAL_DATA"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM ALARM_DATA"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM CHISTORY"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM BUMP"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM ALARM_EVENT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM TROUBLE_EVENT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM POWER_EVENT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM SNAPSHOT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM LEAK"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM ALARM_CHECK"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM SETTING_EVENT"
                        lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                        tmpOleDbCon.ExecuteSql(lsSql)
                    End If
                    ' SDMRESULT is filtered by the serial/station/user clause rather than by
                    ' RELNO. When no box is checked, the clause is empty and this statement has no
                    ' WHERE, so every SDMRESULT row is deleted.
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM SDMRESULT "
                    lsSql = lsSql & lsWhereClause
                    tmpOleDbCon.ExecuteSql(lsSql)
                ElseIf lvType = 2 Then
                    ' lvType 2 deletes only the category named by the list image, limited to the
                    ' matched sequence numbers. Heads are narrowed further by the leading letters
                    ' of NAMES.
                    Select Case liImg
                        Case 4
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            ' Only heads whose NAMES starts with AL are deleted here. IV, SS and
                            ' LK play the same role in the cases for images 3, 16 and 18.
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'AL%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 3
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'IV%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM INTERVAL_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 5
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM CHISTORY"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            ' SDMRESULT rows are told apart by ITEM. Image 5 uses 1, image 6 uses
                            ' 0 and image 20 uses 2, and each is appended to the
                            ' serial/station/user clause.
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 1"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 6
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM BUMP"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 0"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        ' Image 7 covers three event tables at once (alarm, trouble and power),
                        ' all tied to the matched heads by RELNO.
                        Case 7
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM TROUBLE_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM POWER_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 16
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'SS%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SNAPSHOT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 18
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'LK%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LEAK"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 20
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM ALARM_CHECK"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 2"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 21
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SETTING_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            tmpOleDbCon.ExecuteSql(lsSql)
                    End Select
                ElseIf lvType = 3 Then
                    ' lvType 3 takes its category from the tree node's image, not the list item's.
                    ' Each delete is limited to the matched sequence numbers and to the calendar
                    ' month parsed from lsLogIds.
                    Select Case uNode.ImageIndex
                        Case 4
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'AL%'"
                            ' The month bounds come from lsLogIds: characters 0–3 are the year and
                            ' 5–6 the month. A first-of-month date formatted with "s" is cut to
                            ' yyyy-MM-dd. For month 12 of year Y, the range is Y-12-01 inclusive
                            ' to (Y+1)-01-01 exclusive, because AddMonths rolls the year over.
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            ' As in the other groups, getTrendFolder sees the exact month-limited
                            ' statement before it runs, so only files of heads in that month are
                            ' collected.
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 3
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'IV%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM INTERVAL_EVENT"
                            ' INTERVAL_EVENT rows are removed by RELNO only, with no month
                            ' condition.
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ") "
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 5
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM CHISTORY"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                                ' CHISTORY is cleared in two disjoint statements. Rows whose
                                ' CAL_DATE_PC equals the fixed literal are judged by DATES, and
                                ' all other rows by CAL_DATE_PC itself. Together they place each
                                ' row in the month by exactly one column.
                                lsSql = lsSql & " AND CAL_DATE_PC = #12/31/1899#"
                                tmpOleDbCon.ExecuteSql(lsSql)
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM CHISTORY"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                lsSql = lsSql & " AND CAL_DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND CAL_DATE_PC < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                                lsSql = lsSql & " AND CAL_DATE_PC <> #12/31/1899#"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            ' The SDMRESULT month test uses TIMEDATE, together with ITEM = 1 and
                            ' the serial/station/user clause.
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 1"
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 6
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM BUMP"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                                ' BUMP follows the same two-statement split as CHISTORY, using
                                ' DATE_PC in place of CAL_DATE_PC.
                                lsSql = lsSql & " AND DATE_PC = #12/31/1899#"
                                tmpOleDbCon.ExecuteSql(lsSql)
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM BUMP"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                lsSql = lsSql & " AND DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATE_PC < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                                lsSql = lsSql & " AND DATE_PC <> #12/31/1899#"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 0"
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 7
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            ' The three event tables are each limited by RELNO and by DATES within
                            ' the month.
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM TROUBLE_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM POWER_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 16
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'SS%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SNAPSHOT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ") "
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 18
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE SEQNO IN (" & lsSeqList & ") AND [NAMES] LIKE 'LK%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LEAK"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ") "
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 20
                            ' ALARM_CHECK is cleared only when heads matched. The SDMRESULT ITEM =
                            ' 2 delete after it runs in either case.
                            If lsSeqList <> "" Then
                                lsSql = "DELETE"
                                lsSql = lsSql & " FROM ALARM_CHECK"
                                lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                                lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & lsWhereClause
                            lsSql = lsSql & " AND ITEM = 2"
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 21
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SETTING_EVENT"
                            lsSql = lsSql & " WHERE RELNO IN (" & lsSeqList & ")"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                    End Select
                ElseIf lvType = 4 Then
                    ' lvType 4 has no sequence, filter or date limit. Each case removes every row
                    ' of its category, for example the whole of CHISTORY for image 5.
                    Select Case liImg
                        Case 4
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'AL%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 3
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'IV%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM INTERVAL_EVENT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 5
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM CHISTORY"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 6
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM BUMP"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 7
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_EVENT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM TROUBLE_EVENT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM POWER_EVENT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 16
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'SS%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SNAPSHOT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 18
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'LK%'"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LEAK"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 20
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_CHECK"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            ' For image 20, SDMRESULT is limited only by ITEM = 2, so all
                            ' alarm-check results go together with ALARM_CHECK.
                            lsSql = lsSql & " FROM SDMRESULT WHERE ITEM = 2"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 21
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SETTING_EVENT"
                            tmpOleDbCon.ExecuteSql(lsSql)
                    End Select
                ElseIf lvType = 5 Or lvType = 7 Then
                    ' lvType 5 reads the category from the tree node's image, and lvType 7 from
                    ' the list item's. Both then delete one month with no sequence or filter
                    ' limit.
                    If lvType = 5 Then
                        liImgIdx = uNode.ImageIndex
                    Else
                        liImgIdx = liImg
                    End If
                    Select Case liImgIdx
                        Case 4
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'AL%'"
                            ' Heads are selected by NAMES prefix and by DATES within the month
                            ' built from lsLogIds, with no sequence list.
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 3
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'IV%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM INTERVAL_EVENT"
                            lsSql = lsSql & " WHERE "
                            ' INTERVAL_EVENT is limited by its DATETIMES column rather than DATES.
                            lsSql = lsSql & " DATETIMES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATETIMES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 5
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM CHISTORY"
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            ' This is the same two-statement CHISTORY split as in lvType 3, only
                            ' without RELNO. Rows holding the fixed CAL_DATE_PC literal go by
                            ' DATES.
                            lsSql = lsSql & " AND CAL_DATE_PC = #12/31/1899#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM CHISTORY"
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " CAL_DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND CAL_DATE_PC < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            lsSql = lsSql & " AND CAL_DATE_PC <> #12/31/1899#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " ITEM = 1"
                            ' The month limit on SDMRESULT uses TIMEDATE with ITEM = 1. Images 6
                            ' and 20 use ITEM 0 and 2 in the same way.
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 6
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM BUMP"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            lsSql = lsSql & " AND DATE_PC = #12/31/1899#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM BUMP"
                            lsSql = lsSql & " WHERE DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATE_PC < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            lsSql = lsSql & " AND DATE_PC <> #12/31/1899#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT "
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " ITEM = 0"
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 7
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_EVENT"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM TROUBLE_EVENT"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM POWER_EVENT"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 16
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'SS%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SNAPSHOT"
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 18
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LOG_HEAD"
                            lsSql = lsSql & " WHERE [NAMES] LIKE 'LK%'"
                            lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM LEAK"
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 20
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_CHECK"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT"
                            lsSql = lsSql & " WHERE "
                            lsSql = lsSql & " ITEM = 2"
                            lsSql = lsSql & " AND TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Case 21
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SETTING_EVENT"
                            lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                            tmpOleDbCon.ExecuteSql(lsSql)
                    End Select
                ElseIf lvType = 6 Then
                    ' lvType 6 clears one month across all tables, starting with LOG_HEAD so that
                    ' getTrendFolder can collect that month's files first.
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM LOG_HEAD"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM INTERVAL_EVENT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM CHISTRORY"
                    lsSql = lsSql & " WHERE "
                    lsSql = lsSql & " AND DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    lsSql = lsSql & " AND CAL_DATE_PC = #12/31/1899#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM CHISTRORY"
                    lsSql = lsSql & " WHERE "
                    lsSql = lsSql & " AND CAL_DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND CAL_DATE_PC < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    lsSql = lsSql & " AND CAL_DATE_PC <> #12/31/1899#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM BUMP"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TEST_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    lsSql = lsSql & " AND DATE_PC = #12/31/1899#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM BUMP"
                    lsSql = lsSql & " WHERE DATE_PC >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TEST_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    lsSql = lsSql & " AND DATE_PC <> #12/31/1899#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM ALARM_EVENT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM TROUBLE_EVENT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM POWER_EVENT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM SNAPSHOT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM LEAK"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM ALARM_CHECK"
                    lsSql = lsSql & " WHERE "
                    lsSql = lsSql & " DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM SDMRESULT"
                    lsSql = lsSql & " WHERE "
                    lsSql = lsSql & " TIMEDATE >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                    lsSql = "DELETE"
                    lsSql = lsSql & " FROM SETTING_EVENT"
                    lsSql = lsSql & " WHERE DATES >= #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND EVENT_DATE < #" & Format(New Date(CInt(lsLogIds.Substring(0, 4)), CInt(lsLogIds.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    tmpOleDbCon.ExecuteSql(lsSql)
                End If
            Else
                ' Single-record mode deletes by the selected row's sequence number. The table is
                ' chosen from liSelType and, for some cases, from the row image or event name.
                Select Case liSelType
                    Case 1, 4
                        lsSql = "DELETE "
                        lsSql = lsSql & " FROM LOG_HEAD "
                        ' liSeqNo is an Integer, so only digits reach the SQL text here.
                        lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                        getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                        tmpOleDbCon.ExecuteSql(lsSql)
                        If liSelType = 4 Then ' additional delete sql to avoid LKs is seen in Event Detail page
                            lsSql = "DELETE "
                            lsSql = lsSql & " FROM INTERVAL_EVENT "
                            lsSql = lsSql & " WHERE RELNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        End If
                    Case 2
                        ' List images 24, 27 and 30 mark rows that live in SDMRESULT. Any other
                        ' image means the row is in CHISTORY, BUMP or ALARM_CHECK, depending on
                        ' the case.
                        If lvImgIndex = 24 Or lvImgIndex = 30 Or lvImgIndex = 27 Then
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Else
                            Dim lsRelNo As String = ""

                            ' The related head number is looked up before the CHISTORY row is
                            ' deleted, because the row holds the link. An empty result skips the
                            ' LOG_HEAD delete.
                            lsRelNo = getRelNo("CHISTORY", liSeqNo)

                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM CHISTORY"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                            ' When the record was linked to a head, that LOG_HEAD row is removed
                            ' too. The head number string is concatenated as returned by getRelNo.
                            If lsRelNo <> "" Then
                                lsSql = "DELETE "
                                lsSql = lsSql & " FROM LOG_HEAD "
                                lsSql = lsSql & " WHERE SEQNO = " & lsRelNo
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                        End If
                    Case 6
                        If lvImgIndex = 24 Or lvImgIndex = 30 Or lvImgIndex = 27 Then
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Else
                            Dim lsRelNo As String = ""

                            ' Same pattern as the CHISTORY case: the related head is fetched
                            ' first, then the BUMP row and its head are removed.
                            lsRelNo = getRelNo("BUMP", liSeqNo)

                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM BUMP"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                            If lsRelNo <> "" Then
                                lsSql = "DELETE "
                                lsSql = lsSql & " FROM LOG_HEAD "
                                lsSql = lsSql & " WHERE SEQNO = " & lsRelNo
                                tmpOleDbCon.ExecuteSql(lsSql)
                            End If
                        End If
                    Case 3
                        Dim lsLogHead As String = ""
                        ' InStr compares in binary mode by default, so "Fail" and "POWER" must
                        ' match case exactly. A name containing both goes to TROUBLE_EVENT,
                        ' because that check comes first. Names with neither go to ALARM_EVENT.
                        If (InStr(lsEventName, "Fail") <> 0) Then
                            lsLogHead = getRelNo("TROUBLE_EVENT", liSeqNo)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM TROUBLE_EVENT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            liResult = tmpOleDbCon.ExecuteSql(lsSql)
                        ElseIf (InStr(lsEventName, "POWER") <> 0) Then
                            lsLogHead = getRelNo("POWER_EVENT", liSeqNo)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM POWER_EVENT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Else
                            lsLogHead = getRelNo("ALARM_EVENT", liSeqNo)
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_EVENT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            liResult = tmpOleDbCon.ExecuteSql(lsSql)
                        End If
                        ' The head linked to the deleted event row is removed afterwards, when
                        ' getRelNo found one.
                        If lsLogHead <> "" Then
                            lsSql = "DELETE "
                            lsSql = lsSql & " FROM LOG_HEAD "
                            lsSql = lsSql & " WHERE SEQNO = " & lsLogHead
                            tmpOleDbCon.ExecuteSql(lsSql)
                        End If

                    Case 7
                        ' Case 7 removes only the selected LOG_HEAD row. getTrendFolder is not
                        ' called for it, so no files are collected here.
                        lsSql = "DELETE "
                        lsSql = lsSql & " FROM LOG_HEAD "
                        lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                        tmpOleDbCon.ExecuteSql(lsSql)

                    Case 8
                        ' lsFrom2 and lsTo2 are not assigned anywhere else in this method, so the
                        ' range below is whatever PonPoff leaves in them.
                        PonPoff(lsLogNo, lsSN, lsFrom, lsFrom2, lsTo2)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM LOG_HEAD"
                        lsSql = lsSql & " WHERE [NAMES] LIKE 'SS%'"
                        ' Unlike the month ranges, both bounds are inclusive (>= and <=) and are
                        ' formatted with LocaleDateFormat rather than the "s" pattern.
                        lsSql = lsSql & " AND DATES >= #" & Format(lsFrom2, LocaleDateFormat) & "# AND DATES <= #" & Format(lsTo2, LocaleDateFormat) & "#"
                        getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                        liResult = tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM SNAPSHOT"
                        lsSql = lsSql & " WHERE "
                        lsSql = lsSql & " DATES >= #" & Format(lsFrom2, LocaleDateFormat) & "# AND DATES <= #" & Format(lsTo2, LocaleDateFormat) & "#"
                        liResult = tmpOleDbCon.ExecuteSql(lsSql)
                    Case 9
                        ' This call mirrors case 8, but fills lsTo and lsTo2. The LK heads and
                        ' LEAK rows between them are deleted, bounds included.
                        PonPoff(lsLogNo, lsSN, lsFrom, lsTo, lsTo2)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM LOG_HEAD"
                        lsSql = lsSql & " WHERE [NAMES] LIKE 'LK%'"
                        lsSql = lsSql & " AND DATES >= #" & Format(lsTo, LocaleDateFormat) & "# AND DATES <= #" & Format(lsTo2, LocaleDateFormat) & "#"
                        getTrendFolder(tmpOleDbCon, lsSql, lsTrendFolders)
                        liResult = tmpOleDbCon.ExecuteSql(lsSql)
                        lsSql = "DELETE"
                        lsSql = lsSql & " FROM LEAK"
                        lsSql = lsSql & " WHERE "
                        lsSql = lsSql & " DATES >= #" & Format(lsTo, LocaleDateFormat) & "# AND DATES <= #" & Format(lsTo2, LocaleDateFormat) & "#"
                        liResult = tmpOleDbCon.ExecuteSql(lsSql)
                    Case 11
                        ' Case 11 deletes an SDMRESULT row for images 24, 27 and 30, or otherwise
                        ' the single ALARM_CHECK row with that sequence number.
                        If lvImgIndex = 24 Or lvImgIndex = 30 Or lvImgIndex = 27 Then
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM SDMRESULT"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        Else
                            lsSql = "DELETE"
                            lsSql = lsSql & " FROM ALARM_CHECK"
                            lsSql = lsSql & " WHERE SEQNO = " & liSeqNo
                            tmpOleDbCon.ExecuteSql(lsSql)
                        End If
                End Select
            End If

            ' Reached only if every statement succeeded. All the deletes above become permanent
            ' together.
            tmpOleDbCon.CommitTrans()

            ' Files are removed only after the commit, so a failed database delete never leaves
            ' heads whose trend files are already gone.
            If lsTrendFolders IsNot Nothing Then
                Dim sI As Integer = 0
                For sI = sI To lsTrendFolders.GetUpperBound(0)
                    ' Dir returns an empty string for a missing path, so files already gone are
                    ' skipped instead of making Kill throw.
                    If VB.Dir(lsTrendFolders(sI)) <> "" Then Kill(lsTrendFolders(sI))
                Next
            End If
            ' Bulk deletes change the tree itself, so it is rebuilt and the original path is
            ' re-selected. A single-record delete only reloads the list and clears the detail
            ' pane.
            If lbFound = False Then
                ' The flag is held True only while RefreshHistoryTree runs, and reset immediately
                ' after it returns.
                m_DoNotExec = True
                RefreshHistoryTree()
                m_DoNotExec = False
                Dim tvwNodes As System.Windows.Forms.TreeNodeCollection
                Dim sNodeToExpand As String
                Dim liNodeIdx As Integer
                tvwNodes = tvwHistory.Nodes
                ' Walks the saved path one segment per level, selecting and expanding each match.
                ' For "A\B\C", node A is found among the roots, then B among A's children, then C
                ' among B's.
                Do
                    If lsFromDate = "" Then Exit Do
                    If InStr(lsFromDate, "\") > 0 Then
                        sNodeToExpand = lsFromDate.Substring(0, InStr(lsFromDate, "\") - 1)
                        lsFromDate = lsFromDate.Substring(InStr(lsFromDate, "\"))
                    Else
                        sNodeToExpand = lsFromDate
                        lsFromDate = ""
                    End If
                    liNodeIdx = g_ClsOther.GetTreeViewNodeIndex(tvwNodes, sNodeToExpand)
                    ' A negative index is treated as "segment not found", for example when the
                    ' deleted branch no longer exists. The list is cleared and expansion stops at
                    ' the deepest node that still exists.
                    If liNodeIdx < 0 Then
                        lvwHistory.Clear()
                        Exit Do
                    End If
                    ' Setting SelectedNode at each level leaves the deepest surviving node
                    ' selected when the loop ends.
                    tvwHistory.SelectedNode = tvwNodes(liNodeIdx)
                    tvwHistory.SelectedNode.Expand()
                    tvwNodes = tvwHistory.SelectedNode.Nodes
                Loop
            Else
                ' The tree is left as it is. Only the list and the detail area are reloaded to
                ' drop the deleted record.
                RefreshHistoryList()
                ClearHistoryDetail()
            End If
        Finally
            ' Clean up
            If Not tmpOleDbCon Is Nothing Then
                ' Runs on success and on failure alike. When an exception skipped CommitTrans,
                ' this is the only cleanup done here for the open transaction.
                tmpOleDbCon.Disconnect()
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub
End Class
