' Fills the history list view for the node selected in tvwHistory, whose path names a month folder
' and a record-kind folder, optionally below serial, station and user levels. RefreshHistoryList
' turns the kind name into a numeric l_type and builds one SQL text with #-delimited date limits
' for that month. For some kinds that text is a UNION ALL of device-side rows, PC-side rows and
' SDMRESULT, trouble or power rows. It runs the text through OleDbCon.SelectSql, rebuilds the
' columns of lvwHistory, and fills the rows in one of three read loops that pick icons, colors and
' result text. The list sits between BeginUpdate and EndUpdate with a flag, so an exception still
' ends the update before Finally closes the connection.
Imports System.Data.OleDb
Imports DockingE2.General

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads tvwHistory.SelectedNode outside the Try, so a node must be selected before this runs;
    ''' with no selection the exception is not caught here.
    ''' </summary>
    Private Sub RefreshHistoryList()
        Dim l_type%
        ' FullPath joins node texts with the tree's path separator; all parsing below splits on a
        ' backslash.
        Dim l_FolderName$ = tvwHistory.SelectedNode.FullPath
        Dim l_SubFolderName$
        Dim l_RootFolderName$

        Dim l_Sql$
        Dim l_Sql2$
        Dim l_Rs As OleDbDataReader

        ' rdbType sets the order of the last two path levels. Checked, the path ends in
        ' kind\month; unchecked, it ends in month\kind. For example, with the box unchecked,
        ' 'S1\YYYY-MM\Kind' gives root 'YYYY-MM' and sub 'Kind'.
        If rdbType.Checked Then
            ' InStrRev and Mid are 1-based, so Mid from InStrRev + 1 starts just after the last
            ' backslash and yields the final segment.
            l_RootFolderName = Mid(l_FolderName, InStrRev(l_FolderName, "\") + 1)
            ' Substring(0, InStrRev - 1) drops the last backslash and everything after it; for
            ' 'P\Q', InStrRev returns 2 and only 'P' is kept.
            l_SubFolderName = l_FolderName.Substring(0, InStrRev(l_FolderName, "\") - 1)
            l_SubFolderName = Mid(l_SubFolderName, InStrRev(l_SubFolderName, "\") + 1)
        Else
            l_RootFolderName = Mid(l_FolderName, 1, InStrRev(l_FolderName, "\") - 1)
            l_RootFolderName = Mid(l_RootFolderName, InStrRev(l_RootFolderName, "\") + 1)
            l_SubFolderName = l_FolderName.Substring(InStrRev(l_FolderName, "\"))
        End If
        ' Spaces are removed because the month text is later read by fixed position: characters 0
        ' to 3 are the year and 5 to 6 the month, so one separator must sit at index 4.
        l_RootFolderName = l_RootFolderName.Replace(" ", "")

        ' These are the defaults for panel height and context menu; some kinds below shrink the
        ' panel to 25 or drop the menu.
        pnlDetail.Height = 250
        lvwHistory.ContextMenu = mnuList
        ' The kind folder name is matched against localized message texts, so tree labels must
        ' come from the same g_ClsAppMessage strings. A name that matches none leaves l_type at 0,
        ' and no query text is built for it.
        Select Case l_SubFolderName
            Case g_ClsAppMessage.GetMessage("String061")
                l_type = 4
            Case g_ClsAppMessage.GetMessage("String062")
                l_type = 1
            Case g_ClsAppMessage.GetMessage("String063")
                l_type = 2
            Case g_ClsAppMessage.GetMessage("String064")
                l_type = 6
            Case g_ClsAppMessage.GetMessage("String065")
                l_type = 3
                pnlDetail.Height = 25
            Case g_ClsAppMessage.GetMessage("String066")
                l_type = 5
                ' Notes get no context menu on the list.
                lvwHistory.ContextMenu = Nothing
            Case g_ClsAppMessage.GetMessage("String069")
                l_type = 7
            Case g_ClsAppMessage.GetMessage("String070")
                l_type = 8
            Case g_ClsAppMessage.GetMessage("String080")
                l_type = 9
            Case g_ClsAppMessage.GetMessage("String233")
                l_type = 10
                pnlDetail.Height = 25
                lvwHistory.ContextMenu = Nothing
            Case g_ClsAppMessage.GetMessage("String234")
                ' This kind uses the constant LVM_HISTORY_ID_COL as its type code. Every later
                ' test of l_type = LVM_HISTORY_ID_COL keys off this value: the extra union
                ' branches, the alarm-check read loop and the hidden column 6.
                l_type = LVM_HISTORY_ID_COL
                pnlDetail.Height = 25
            Case g_ClsAppMessage.GetMessage("String238")
                l_type = 15
        End Select

        Dim l_OleDb As OleDbCon = Nothing
        Dim l_inUpdate As Boolean = False
        Try
            ' The connection is created inside the Try so Finally can disconnect it if it was
            ' opened; l_OleDb stays Nothing if the constructor throws.
            l_OleDb = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            l_Sql = ""
            ' Each query returns SERIALNO, STATIONID, USERID, MODEL, LOGDATE, ID and LOGNO,
            ' because the read loops look these up by name; kind-specific columns sit in between.
            Select Case l_type
                Case 4
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATES AS LOGDATE, DCOUNT, '' AS OPT2, SEQNO AS ID, [NAMES] AS LOGNO"
                    l_Sql = l_Sql & " FROM LOG_HEAD"
                    ' The window runs from the first day of the folder month up to, but not
                    ' including, the first day of the next month. Format 's' gives
                    ' 'yyyy-MM-ddTHH:mm:ss', and Substring(0, 10) keeps the date part. For month
                    ' 12, AddMonths(1) gives month 1 of the next year, so December is covered. The
                    ' same window expression is repeated in every SELECT below.
                    l_Sql = l_Sql & " WHERE DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    ' Kinds 4, 7, 8, 9 and 1 all read LOG_HEAD and differ only in the TYPES
                    ' filter: 1, 9, LVM_HISTORY_ID_COL, 13 and 2 respectively.
                    l_Sql = l_Sql & " AND TYPES =" & 1
                Case 7 'Sampling trend
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATES AS LOGDATE, DCOUNT, '' AS OPT2, SEQNO AS ID, [NAMES] AS LOGNO"
                    l_Sql = l_Sql & " FROM LOG_HEAD"
                    l_Sql = l_Sql & " WHERE DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND TYPES =" & 9
                Case 8 'Snapshot
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATES AS LOGDATE, DCOUNT, '' AS OPT2, SEQNO AS ID, [NAMES] AS LOGNO"
                    l_Sql = l_Sql & " FROM LOG_HEAD"
                    l_Sql = l_Sql & " WHERE DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND TYPES =" & LVM_HISTORY_ID_COL
                Case 9
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATES AS LOGDATE, DCOUNT, '' AS OPT2, SEQNO AS ID, [NAMES] AS LOGNO"
                    l_Sql = l_Sql & " FROM LOG_HEAD"
                    l_Sql = l_Sql & " WHERE DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND TYPES =" & 13
                Case 1
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATES AS LOGDATE, DCOUNT, '' AS OPT2, SEQNO AS ID, [NAMES] AS LOGNO"
                    l_Sql = l_Sql & " FROM LOG_HEAD"
                    l_Sql = l_Sql & " WHERE DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND TYPES =" & 2
                Case 2 'Calibration
                    l_Sql = "SELECT DISTINCT"
                    ' Calibration rows are padded to the same column list as the two union
                    ' branches added later; PC = 0 marks this first, device-side branch.
                    l_Sql = l_Sql & " CH.SERIALNO, CH.STATIONID , CH.USERID, LH.MODEL, CH.DATES AS LOGDATE, 0 AS JUDGE, 0 AS PC, CH.SEQNO AS ID, 0 AS LOGNO"
                    l_Sql = l_Sql & " FROM CHISTORY AS CH, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE CH.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND CH.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    ' Here, rows whose CAL_DATE_PC equals the literal #12/31/1899# are taken by
                    ' their device date. Rows with any other CAL_DATE_PC are taken by that PC date
                    ' in the second branch, so each CHISTORY row can appear in only one of the
                    ' two.
                    l_Sql = l_Sql & " AND CH.CAL_DATE_PC = #12/31/1899#"
                    ' RELNO links each detail row to its LOG_HEAD row, which supplies MODEL.
                    l_Sql = l_Sql & " AND CH.RELNO = LH.SEQNO "
                Case 6 'Bump Test
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " B.SERIALNO, B.STATIONID, B.USERID, LH.MODEL, B.DATES AS LOGDATE, 0 AS JUDGE, 0 AS PC, B.SEQNO AS ID, 0 AS LOGNO"
                    l_Sql = l_Sql & " FROM BUMP AS B, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE B.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND B.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    ' Bump tests use the same device/PC split as calibration, keyed on DATE_PC.
                    l_Sql = l_Sql & " AND B.DATE_PC = #12/31/1899#"
                    l_Sql = l_Sql & " AND B.RELNO = LH.SEQNO "
                ' This alarm-check query is used when l_type is 11. It adds VIBRATION, LIGHT and
                ' BUZZER, marks rows PC = 0, and splits on DATE_PC like the two kinds above.
                Case 11 'Alarm Check
                    l_Sql = "SELECT DISTINCT"
                    l_Sql = l_Sql & " AC.SERIALNO, AC.STATIONID, AC.USERID, LH.MODEL, AC.DATES AS LOGDATE, VIBRATION, LIGHT, BUZZER, 0 AS PC, AC.SEQNO AS ID, 0 AS LOGNO"
                    l_Sql = l_Sql & " FROM ALARM_CHECK AS AC, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE AC.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND AC.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND AC.DATE_PC = #12/31/1899#"
                    l_Sql = l_Sql & " AND AC.RELNO = LH.SEQNO "
                Case 3 'Alarm
                    l_Sql = "SELECT"
                    ' GASNO comes last here, and the trouble and power branches appended later use
                    ' the same column order, so the UNION ALL lines up column by column.
                    l_Sql = l_Sql & " LH.SERIALNO, LH.STATIONID, LH.USERID, LH.MODEL, AE.DATES AS LOGDATE, AE.GASNAME, AE.ALARM_TYPE, AE.SEQNO AS ID, 0 AS LOGNO, AE.GASNO"
                    l_Sql = l_Sql & " FROM ALARM_EVENT AS AE, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE AE.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND AE.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    ' LH.TYPES 5 here, 6 for trouble events and 7 for power events limit each
                    ' branch to its own kind of log header.
                    l_Sql = l_Sql & " AND LH.TYPES =" & 5
                    l_Sql = l_Sql & " AND AE.RELNO = LH.SEQNO "
                Case 5 'Note
                    l_Sql = "SELECT "
                    ' Notes come straight from IDS and are windowed on DATE_TIME; rows with an
                    ' empty NOTE are left out.
                    l_Sql = l_Sql & " SERIALNO, STATIONID, USERID, MODEL, DATE_TIME AS LOGDATE, NOTE, ID, 0 AS LOGNO"
                    l_Sql = l_Sql & " FROM IDS"
                    l_Sql = l_Sql & " WHERE DATE_TIME >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND DATE_TIME < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND NOTE <> '' "
                Case 10 'Setting Event
                    l_Sql = "SELECT"
                    ' Setting events are windowed on CHANGE_DATE, which is also returned as
                    ' LOGDATE.
                    l_Sql = l_Sql & " LH.SERIALNO, LH.STATIONID, LH.USERID, LH.MODEL, SE.CHANGE_DATE AS LOGDATE, SE.SETTINGDATA, SE.SEQNO AS ID, 0 AS LOGNO"
                    l_Sql = l_Sql & " FROM SETTING_EVENT AS SE, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE SE.CHANGE_DATE >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND SE.CHANGE_DATE < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND LH.TYPES =" & 14
                    l_Sql = l_Sql & " AND SE.RELNO = LH.SEQNO "
            End Select

            ' l_Sql2 collects the optional serial, station and user filters. Each checked level
            ' takes the first segment of the remaining path and then cuts it off, so the tree must
            ' nest those levels at its top in the order serial, station, user. Single quotes are
            ' doubled so a value containing ' stays inside its string literal.
            l_Sql2 = ""
            If l_type = 2 Then
                If chkSerialNo.Checked Then
                    ' Example: for path 'S1\ST2\...' with only chkSerialNo checked, this adds "
                    ' AND CH.SERIALNO = 'S1'" and leaves 'ST2\...'. Each taken segment must be
                    ' followed by a backslash; with none, InStr returns 0, Substring gets length
                    ' -1 and throws into the Catch.
                    l_Sql2 = l_Sql2 & " AND CH.SERIALNO = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkStationID.Checked Then
                    l_Sql2 = l_Sql2 & " AND CH.STATIONID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkUserID.Checked Then
                    l_Sql2 = l_Sql2 & " AND CH.USERID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
            ElseIf l_type = 6 Then 'Bump
                If chkSerialNo.Checked Then
                    l_Sql2 = l_Sql2 & " AND B.SERIALNO = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkStationID.Checked Then
                    l_Sql2 = l_Sql2 & " AND B.STATIONID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkUserID.Checked Then
                    l_Sql2 = l_Sql2 & " AND B.USERID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
            ElseIf l_type = LVM_HISTORY_ID_COL Then
                If chkSerialNo.Checked Then
                    l_Sql2 = l_Sql2 & " AND AC.SERIALNO = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkStationID.Checked Then
                    l_Sql2 = l_Sql2 & " AND AC.STATIONID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkUserID.Checked Then
                    l_Sql2 = l_Sql2 & " AND AC.USERID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
            Else
                If chkSerialNo.Checked Then
                    l_Sql2 = l_Sql2 & " AND SERIALNO = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkStationID.Checked Then
                    l_Sql2 = l_Sql2 & " AND STATIONID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
                If chkUserID.Checked Then
                    l_Sql2 = l_Sql2 & " AND USERID = '" & l_FolderName.Substring(0, InStr(l_FolderName, "\") - 1).Replace("'", "''") & "'"
                    l_FolderName = Mid(l_FolderName, InStr(l_FolderName, "\") + 1)
                End If
            End If
            ' The filters are appended to the first SELECT here. For kinds with union branches
            ' they are appended again after each branch, because each SELECT needs its own WHERE
            ' conditions.
            l_Sql = l_Sql & l_Sql2
            ' Calibration gets two more branches: PC-side rows (PC = 1) and SDMRESULT rows with
            ' ITEM = 1 (PC = 2). SDMRESULT is aliased CH so the CH.-prefixed filters in l_Sql2
            ' still resolve there.
            If l_type = 2 Then
                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " CH.SERIALNO, CH.STATIONID, CH.USERID, LH.MODEL, CH.DATES AS LOGDATE, 0 AS JUDGE, 1 AS PC, CH.SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM CHISTORY AS CH, LOG_HEAD AS LH"
                l_Sql = l_Sql & " WHERE CH.CAL_DATE_PC >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND CH.CAL_DATE_PC < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND CH.CAL_DATE_PC <> #12/31/1899#"
                l_Sql = l_Sql & " AND CH.RELNO = LH.SEQNO "
                l_Sql = l_Sql & l_Sql2

                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " CH.SERIALNO, STATIONID, USERID, MODEL, TIMEDATE AS LOGDATE, JUDGE, 2 AS PC, SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM SDMRESULT AS CH"
                l_Sql = l_Sql & " WHERE TIMEDATE >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND ITEM = 1"
                l_Sql = l_Sql & l_Sql2

            ElseIf l_type = 6 Then 'Bump
                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " B.SERIALNO, B.STATIONID, B.USERID, LH.MODEL, B.DATES AS LOGDATE, 0 AS JUDGE, 1 AS PC, B.SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM BUMP AS B, LOG_HEAD AS LH"
                l_Sql = l_Sql & " WHERE B.DATE_PC >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND B.DATE_PC < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND B.DATE_PC <> #12/31/1899#"
                l_Sql = l_Sql & " AND B.RELNO = LH.SEQNO "
                l_Sql = l_Sql & l_Sql2

                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " B.SERIALNO, STATIONID, USERID, MODEL, TIMEDATE AS LOGDATE, JUDGE, 2 AS PC, SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM SDMRESULT B"
                l_Sql = l_Sql & " WHERE TIMEDATE >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND ITEM = 0"
                l_Sql = l_Sql & l_Sql2

            ElseIf l_type = LVM_HISTORY_ID_COL Then
                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " AC.SERIALNO, AC.STATIONID, AC.USERID, LH.MODEL, AC.DATES AS LOGDATE, VIBRATION, LIGHT, BUZZER, 1 AS PC, AC.SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM ALARM_CHECK AS AC, LOG_HEAD AS LH"
                l_Sql = l_Sql & " WHERE AC.DATE_PC >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND AC.DATE_PC < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND AC.DATE_PC <> #12/31/1899#"
                l_Sql = l_Sql & " AND AC.RELNO = LH.SEQNO "
                l_Sql = l_Sql & l_Sql2

                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT DISTINCT"
                l_Sql = l_Sql & " AC.SERIALNO, STATIONID, USERID, MODEL, TIMEDATE AS LOGDATE, GAS3JUDGE AS VIBRATION, GAS1JUDGE AS LIGHT, GAS2JUDGE AS BUZZER, 2 AS PC, SEQNO AS ID, 0 AS LOGNO"
                l_Sql = l_Sql & " FROM SDMRESULT AC"
                l_Sql = l_Sql & " WHERE TIMEDATE >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND ITEM = 2"
                l_Sql = l_Sql & l_Sql2

            ElseIf l_type = 3 Then 'Alarm
                l_Sql = l_Sql & " UNION ALL"
                l_Sql = l_Sql & " SELECT"
                l_Sql = l_Sql & " LH.SERIALNO, LH.STATIONID, LH.USERID, LH.MODEL, TE.DATES AS LOGDATE, TE.GASNAME, TE.ALARM_TYPE, TE.SEQNO AS ID, 0 AS LOGNO, TE.GASNO"
                l_Sql = l_Sql & " FROM TROUBLE_EVENT AS TE, LOG_HEAD AS LH"
                l_Sql = l_Sql & " WHERE TE.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND TE.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                l_Sql = l_Sql & " AND LH.TYPES =" & 6
                l_Sql = l_Sql & " AND TE.RELNO = LH.SEQNO "
                l_Sql = l_Sql & l_Sql2

                ' Power events are added only when the setting allows. They are shaped to the
                ' alarm column layout: GASNAME 'Body', POWER_TYPE as ALARM_TYPE, LOGNO -1 and
                ' GASNO 15. The read loop uses LOGNO -1 to draw them as power rows and GASNO 15 to
                ' show '-'.
                If g_Setting.VisiblePowerEvent Then '=> add power event.
                    l_Sql = l_Sql & " UNION ALL"
                    l_Sql = l_Sql & " SELECT"
                    l_Sql = l_Sql & " LH.SERIALNO, LH.STATIONID, LH.USERID, LH.MODEL, PE.DATES AS LOGDATE , 'Body' AS GASNAME, POWER_TYPE AS ALARM_TYPE, PE.SEQNO AS ID, -1 AS LOGNO, 15 AS GASNO"
                    l_Sql = l_Sql & " FROM POWER_EVENT AS PE, LOG_HEAD AS LH"
                    l_Sql = l_Sql & " WHERE PE.DATES >= #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1), "s").Substring(0, 10) & "# AND PE.DATES < #" & Format(New Date(l_RootFolderName.Substring(0, 4), l_RootFolderName.Substring(5, 2), 1).AddMonths(1), "s").Substring(0, 10) & "#"
                    l_Sql = l_Sql & " AND LH.TYPES =" & 7
                    l_Sql = l_Sql & " AND PE.RELNO = LH.SEQNO "
                    l_Sql = l_Sql & l_Sql2
                End If
            End If

            ' Rows are sorted by serial and then by time. Union queries sort on names from their
            ' first SELECT, such as LOGDATE, while the single-table kinds name their own date
            ' column.
            Select Case l_type
                Case 1, 4, 7, 8, 9
                    l_Sql = l_Sql & " ORDER BY SERIALNO, DATES"
                Case 2
                    l_Sql = l_Sql & " ORDER BY CH.SERIALNO, LOGDATE"
                Case 6
                    l_Sql = l_Sql & " ORDER BY B.SERIALNO, LOGDATE"
                Case 11
                    l_Sql = l_Sql & " ORDER BY AC.SERIALNO, LOGDATE"
                Case 3
                    l_Sql = l_Sql & " ORDER BY SERIALNO, LOGDATE"
                Case 5
                    l_Sql = l_Sql & " ORDER BY SERIALNO, DATE_TIME"
                Case 10
                    l_Sql = l_Sql & " ORDER BY SERIALNO, CHANGE_DATE"
            End Select
            ' The list is cleared only after SelectSql returns a reader, so a query that throws
            ' leaves the previous list contents on screen.
            l_Rs = l_OleDb.SelectSql(l_Sql)
            lvwHistory.BeginUpdate()
            ' The flag is set right after BeginUpdate and cleared right after the normal
            ' EndUpdate, so Finally calls EndUpdate only when an exception left the list
            ' mid-update.
            l_inUpdate = True
            ' ListView.Clear removes columns as well as items, which is why all columns are added
            ' again for each kind.
            lvwHistory.Clear()
            ' There are six common columns; columns 1 to 5 receive the serial, station, user,
            ' model and formatted date subitems of each row.
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String121"), 100, HorizontalAlignment.Left) 'No
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String072"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String073"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String074"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String075"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String076"), 200, HorizontalAlignment.Left)

            ' These columns depend on the kind. Rows carry more subitems than there are columns,
            ' and the extra ones, such as the trailing ID and LOGNO, are not shown but can still
            ' be read by index.
            Select Case l_type
                Case 1, 4
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String180"), 200, HorizontalAlignment.Right)
                Case 2, 6 'calibration, bump
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String105"), 200, HorizontalAlignment.Center)
                Case 11 'Alarm Check
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String235"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String236"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String237"), 200, HorizontalAlignment.Left)
                Case 3
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String079"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String077"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String078"), 200, HorizontalAlignment.Left)
                Case 5 'Note
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String067"), 200, HorizontalAlignment.Left)
                Case 8, 9
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String118"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String119"), 200, HorizontalAlignment.Left)
                Case 10
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String141"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String142"), 200, HorizontalAlignment.Left)
            End Select
            Dim l_lvw As ListViewItem = Nothing
            Dim l_lvwData As New ListViewItem.ListViewSubItem
            Dim l_count As Integer, l_count2 As Integer

            l_lvwData.Text = "PASS & FAIL"
            l_count = 0
            Dim l_PreviousModel As String = ""
            ' Column positions are found by name once before reading, so the loops do not depend
            ' on each query's column order.
            Dim l_serialNoCol As Integer = l_Rs.GetOrdinal("SERIALNO")
            Dim l_stationID As Integer = l_Rs.GetOrdinal("STATIONID")
            Dim l_userID As Integer = l_Rs.GetOrdinal("USERID")
            Dim l_ModelCol As Integer = l_Rs.GetOrdinal("MODEL")
            Dim l_DateCol As Integer = l_Rs.GetOrdinal("LOGDATE")
            Dim l_PreviousSerialNo As String = Nothing
            Dim l_PreviousDateTime As DateTime = Nothing
            Dim l_isEnd As Boolean = False
            Dim l_Model As String = Nothing
            Dim l_OldDescription As String = ""
            Dim l_changePC() As String = {""}

            Dim l_DCountCol As Integer, l_PcCol As Integer, l_JudgeCol As Integer
            Dim l_vibrationcol As Integer, l_lightcol As Integer, l_buzzercol As Integer 'Alarm Check
            Dim l_gasnoCol As Integer, l_gasNameCol As Integer, l_AlarmType As Integer
            Dim l_NoteCol As Integer, l_SettingDataCol As Integer
            Dim l_IDCol As Integer, l_LogNoCol As Integer
            Dim l_ItemNo As Integer
            Dim l_Description$
            Dim l_isFirst As Boolean
            Dim l_BumpDateTime As DateTime
            Dim l_PonDateTime As DateTime
            Dim l_PoffDateTime As DateTime
            Dim l_nCount As Integer, l_nTotalFailure As Integer
            Dim l_countPC As Integer
            Dim i As Integer
            Dim l_col As Short

            ' Only ordinals the kind's query provides are looked up; GetOrdinal throws for a
            ' column name the reader lacks.
            Select Case l_type
                Case 1, 4, 7, 8, 9
                    l_DCountCol = l_Rs.GetOrdinal("DCOUNT")
                Case 2
                    l_PcCol = l_Rs.GetOrdinal("PC")
                    l_JudgeCol = l_Rs.GetOrdinal("JUDGE")
                Case 6
                    l_PcCol = l_Rs.GetOrdinal("PC")
                    l_JudgeCol = l_Rs.GetOrdinal("JUDGE")
                Case 11
                    l_PcCol = l_Rs.GetOrdinal("PC")
                    l_vibrationcol = l_Rs.GetOrdinal("VIBRATION")
                    l_lightcol = l_Rs.GetOrdinal("LIGHT")
                    l_buzzercol = l_Rs.GetOrdinal("BUZZER")
                Case 3
                    l_gasnoCol = l_Rs.GetOrdinal("GASNO")
                    l_gasNameCol = l_Rs.GetOrdinal("GASNAME")
                    l_AlarmType = l_Rs.GetOrdinal("ALARM_TYPE")
                Case 5
                    l_NoteCol = l_Rs.GetOrdinal("NOTE")
                Case 10
                    l_SettingDataCol = l_Rs.GetOrdinal("SETTINGDATA")
            End Select
            l_IDCol = l_Rs.GetOrdinal("ID")
            l_LogNoCol = l_Rs.GetOrdinal("LOGNO")
            ' Row numbers start at 1 and are shown with four digits, so 7 becomes '0007'.
            l_ItemNo = 1

            ' In calibration and bump rows, PC tells which union branch a row came from: 1 is
            ' PC-side, 0 is device-side, anything else is SDMRESULT. Together with the model
            ' family (GX-Force, is04, isGW3), it picks the row's image index.
            If l_type = 2 Or l_type = 6 Then
                While l_Rs.Read
                    If l_Rs.GetValue(l_PcCol) = 1 Then ' PC change
                        If Trim(l_Rs.GetValue(l_ModelCol)) = "GX-Force" Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 23)
                        ElseIf is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 29)
                        ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 26)
                        End If

                    ElseIf l_Rs.GetValue(l_PcCol) = 0 Then ' CH
                        If Trim(l_Rs.GetValue(l_ModelCol)) = "GX-Force" Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 22)
                        ElseIf is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 28)
                        ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 25)
                        End If

                    Else  'SDM RESULT
                        If Trim(l_Rs.GetValue(l_ModelCol)) = "GX-Force" Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 24)
                        ElseIf is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 30)
                        ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 27)
                        End If

                    End If
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_serialNoCol))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_stationID))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_userID))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_ModelCol))
                    ' Dates are shown with format 'G', the culture's short date plus long time.
                    l_lvw.SubItems.Add(Format(l_Rs.GetValue(l_DateCol), "G"))

                    l_PreviousSerialNo = l_Rs.GetValue(l_serialNoCol)
                    l_PreviousDateTime = l_Rs.GetValue(l_DateCol)
                    l_Model = l_Rs.GetValue(l_ModelCol)

                    Dim l_status As String = ""
                    Dim l_res As Integer = 0

                    ' SDMRESULT rows are recognized by the image index chosen above (24, 30 or 27)
                    ' and judged from their JUDGE text. All other rows are judged by SimpleJudge,
                    ' using the record ID and the kind.
                    If Not (l_lvw.ImageIndex = 24 Or l_lvw.ImageIndex = 30 Or l_lvw.ImageIndex = 27) Then

                        l_res = SimpleJudge(l_Rs.GetValue(l_IDCol), l_type)

                        ' Each ResultStatus maps to a fixed English text for the status column,
                        ' while l_res keeps the number for the color choice below.
                        Select Case l_res
                            Case ResultStatus.InsufficientFlow
                                l_status = "INSUFFICIENT FLOW"
                            Case ResultStatus.CommError
                                l_status = "COMMUNICATION ERROR"
                            Case ResultStatus.ZeroCalibrationFail
                                l_status = "ZERO CALIBRATION FAIL"
                            Case ResultStatus.N2CalibrationFail
                                l_status = "N2 CALIBRATION FAIL"
                            Case ResultStatus.SystemError
                                l_status = "SYSTEM ERROR"
                            Case ResultStatus.Fail
                                l_status = "FAIL"
                            Case ResultStatus.Pass
                                l_status = "PASS"
                            Case ResultStatus.PassFail
                                l_status = "PASS & FAIL"
                        End Select
                    Else
                        l_status = l_Rs.GetValue(l_JudgeCol)
                        ' JUDGE text that contains both words counts as mixed (2), only FAIL as 0,
                        ' only PASS as 1, and neither as -1. For example, 'PASS,FAIL' gives 2 and
                        ' an orange row.
                        If InStr(l_status, "FAIL") > 0 And InStr(l_status, "PASS") > 0 Then
                            l_res = 2 ' Pass & Fail
                        ElseIf InStr(l_status, "FAIL") > 0 Then
                            l_res = 0 ' Fail
                        ElseIf InStr(l_status, "PASS") > 0 Then
                            l_res = 1 'Pass
                        Else
                            l_res = -1
                        End If
                    End If

                    l_lvw.SubItems.Add(l_status)

                    ' Color follows l_res: zero or below is red, exactly 1 keeps the default
                    ' color, and anything higher is orange.
                    If l_res <= 0 Then
                        l_lvw.BackColor = Color.Red
                    ElseIf l_res = 1 Then
                        l_lvw.BackColor = Color.Empty
                    Else
                        l_lvw.BackColor = Color.Orange
                    End If

                    ' Four blank subitems pad the row so ID lands in subitem 11 and LOGNO in 12,
                    ' the same positions the padded kinds below use.
                    l_lvw.SubItems.Add("")
                    l_lvw.SubItems.Add("")
                    l_lvw.SubItems.Add("")
                    l_lvw.SubItems.Add("")

                    l_lvw.SubItems.Add(l_Rs.GetValue(l_IDCol))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_LogNoCol))
                    l_ItemNo = l_ItemNo + 1
                End While
                l_Rs.Close()

            ElseIf l_type = LVM_HISTORY_ID_COL Then 'Alarm check
                ' In alarm-check rows, PC = 1 selects the first set of icons, and any other PC
                ' value, including 0, selects the second set.
                While l_Rs.Read
                    l_PreviousModel = l_Rs.GetValue(l_ModelCol)
                    If l_Rs.GetValue(l_PcCol) = 1 Then
                        If Trim(l_Rs.GetValue(l_ModelCol)) = "GX-Force" Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 23)
                        ElseIf is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 29)
                        ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 26)
                        End If
                    Else
                        If Trim(l_Rs.GetValue(l_ModelCol)) = "GX-Force" Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 24)
                        ElseIf is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 30)
                        ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 27)
                        End If
                    End If
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_serialNoCol))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_stationID))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_userID))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_ModelCol))
                    l_lvw.SubItems.Add(Format(l_Rs.GetValue(l_DateCol), "G"))

                    l_nCount = 0

                    ' The vibration cell is shown as '---'; only light and buzzer are judged and
                    ' counted.
                    l_lvw.SubItems.Add("---")

                    ' A numeric value maps 1 to PASS, 0 to FAIL and anything else to '----';
                    ' non-numeric text is shown unchanged.
                    If IsNumericComma(CStr(l_Rs.GetValue(l_lightcol))) Then
                        l_Description = CStr(IIf(l_Rs.GetValue(l_lightcol) = 1, "PASS", IIf(l_Rs.GetValue(l_lightcol) = 0, "FAIL", "----")))
                    Else
                        l_Description = CStr(l_Rs.GetValue(l_lightcol))
                    End If
                    l_lvw.SubItems.Add(l_Description)

                    If l_Description = "PASS" Then l_nCount = l_nCount + 1
                    If IsNumericComma(CStr(l_Rs.GetValue(l_buzzercol))) Then
                        l_Description = CStr(IIf(l_Rs.GetValue(l_buzzercol) = 1, "PASS", IIf(l_Rs.GetValue(l_buzzercol) = 0, "FAIL", "----")))
                    Else
                        l_Description = CStr(l_Rs.GetValue(l_buzzercol))
                    End If
                    l_lvw.SubItems.Add(l_Description)

                    If l_Description = "PASS" Then l_nCount = l_nCount + 1
                    ' Two checks are counted: no PASS gives red, two PASS keep the default color,
                    ' and one PASS gives orange.
                    l_nTotalFailure = 2
                    If l_nCount = 0 Then
                        l_lvw.BackColor = Color.Red
                    ElseIf l_nCount = l_nTotalFailure Then
                        l_lvw.BackColor = Color.Empty
                    Else
                        l_lvw.BackColor = Color.Orange
                    End If
                    ' Two blanks bring ID to subitem 11 and LOGNO to 12.
                    l_lvw.SubItems.Add("")
                    l_lvw.SubItems.Add("")

                    l_lvw.SubItems.Add(l_Rs.GetValue(l_IDCol))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_LogNoCol))
                    l_ItemNo = l_ItemNo + 1
                End While
                l_Rs.Close()

            Else
                ' The remaining kinds share this loop. l_count2 counts setting events for row
                ' shading, and l_isFirst marks the first row so the setting-event baseline is set
                ' once.
                l_count2 = 0
                l_isFirst = True

                While l_Rs.Read
                    If l_isFirst AndAlso l_type = 10 Then
                        ' Before the first setting event, the previous data is a run of 'F'
                        ' characters as long as that event's SETTINGDATA, so the first event is
                        ' compared against it rather than against an empty string.
                        l_OldDescription = "".PadLeft(Len(g_ClsStringHandler.DBNull2NullStr(l_Rs.GetValue(l_SettingDataCol))), "F"c)
                    End If
                    l_isFirst = False

                    l_PreviousSerialNo = l_Rs.GetValue(l_serialNoCol)
                    l_PreviousDateTime = l_Rs.GetValue(l_DateCol)
                    l_Model = l_Rs.GetValue(l_ModelCol)
                    Select Case l_type
                        ' Kinds 4, 7, 1, 3 and 5 make exactly one item per row, with a fixed icon
                        ' for each kind.
                        Case 4
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 8)
                            l_ItemNo = l_ItemNo + 1

                        Case 7
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 15)
                            l_ItemNo = l_ItemNo + 1

                        Case 8
                            ' PonPoff gets the row's model, serial and date along with
                            ' l_PonDateTime and l_PoffDateTime, which are read back below. A new
                            ' item is made only when the power-on time differs from the one last
                            ' listed, so rows sharing a power-on time are listed once.
                            ' l_BumpDateTime starts at the default DateTime, so the first row
                            ' normally makes an item.
                            PonPoff(l_Model, l_PreviousSerialNo, l_PreviousDateTime, l_PonDateTime, l_PoffDateTime)

                            If Not l_BumpDateTime = l_PonDateTime Then
                                l_BumpDateTime = l_PonDateTime
                                l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 17)
                                l_ItemNo = l_ItemNo + 1
                            End If

                        Case 9
                            PonPoff(l_Model, l_PreviousSerialNo, l_PreviousDateTime, l_PonDateTime, l_PoffDateTime)

                            If Not l_BumpDateTime = l_PonDateTime Then
                                l_BumpDateTime = l_PonDateTime
                                l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 19)
                                l_ItemNo = l_ItemNo + 1
                            End If

                        Case 1
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 9)
                            l_ItemNo = l_ItemNo + 1

                        Case 3 'Alarm
                            ' Alarm items use LVM_HISTORY_ID_COL as their image index.
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), LVM_HISTORY_ID_COL)
                            l_ItemNo = l_ItemNo + 1

                        Case 5 'Note
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 13)
                            l_ItemNo = l_ItemNo + 1

                        ' Setting events (10) create their items inside the change loop further
                        ' down, so no item is made here for them.
                        Case Else
                            If Not l_type = 10 Then
                                l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 10)
                                l_ItemNo = l_ItemNo + 1
                            End If

                    End Select
                    ' Setting events fill these common columns per changed item in their own loop
                    ' below.
                    If Not l_type = 10 Then
                        l_lvw.SubItems.Add(l_Rs.GetValue(l_serialNoCol))
                        l_lvw.SubItems.Add(l_Rs.GetValue(l_stationID))
                        l_lvw.SubItems.Add(l_Rs.GetValue(l_userID))
                        l_lvw.SubItems.Add(l_Rs.GetValue(l_ModelCol))
                        l_lvw.SubItems.Add(Format(l_Rs.GetValue(l_DateCol), "G"))
                    End If


                    If l_type = 4 Or l_type = 1 Then
                        ' DCOUNT goes into subitem 6 and four blanks follow, keeping ID at subitem
                        ' 11.
                        l_lvw.SubItems.Add(l_Rs.GetValue(l_DCountCol))

                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")

                    ElseIf l_type = 7 Then
                        ' The trend kind has no extra data, so five blanks fill subitems 6 to 10.
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")

                    ElseIf l_type = 8 Or l_type = 9 Then
                        ' Power-on and power-off times go into subitems 6 and 7, followed by three
                        ' blanks.
                        l_lvw.SubItems.Add(Format(l_PonDateTime, "G"))
                        l_lvw.SubItems.Add(Format(l_PoffDateTime, "G"))

                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")

                    ElseIf l_type = 3 Then 'Alarm
                        ' GASNO is shown one higher, so 0 appears as '1'. The value 15, which the
                        ' power-event branch sets, is shown as '-'.
                        l_Description = g_ClsStringHandler.DBNull2NullStr(l_Rs.GetValue(l_gasnoCol))
                        If l_Description = "15" Then
                            l_lvw.SubItems.Add("-")
                        Else
                            l_lvw.SubItems.Add(CStr(CInt(l_Description) + 1))
                        End If
                        ' With UseItemStyleForSubItems True the whole row takes the item's back
                        ' color, which power rows use. Other rows turn it off so only the
                        ' alarm-type cell takes its color from EventColor.
                        l_lvw.UseItemStyleForSubItems = True
                        l_Description = g_ClsStringHandler.DBNull2NullStr(l_Rs.GetValue(l_gasNameCol))
                        ' When DecimalComma() is true, dots in the gas name become commas.
                        If DecimalComma() Then
                            l_Description = Replace(l_Description, ".", ",")
                        End If
                        l_lvw.SubItems.Add(l_Description)
                        ' LOGNO -1 marks the power-event branch, where ALARM_TYPE holds
                        ' POWER_TYPE: 0 shows as POWER OFF on light gray, and any other value as
                        ' POWER ON on lime green.
                        If l_Rs.GetValue(l_LogNoCol) = -1 Then ' Power On/Off
                            If l_Rs.GetValue(l_AlarmType) = 0 Then
                                l_Description = "POWER OFF"
                                l_lvw.BackColor = Color.LightGray
                            Else
                                l_Description = "POWER ON"
                                l_lvw.BackColor = Color.LimeGreen
                            End If

                            l_lvw.SubItems.Add(l_Description)
                        Else
                            l_lvw.UseItemStyleForSubItems = False
                            ' GasValueAtFormat gives the alarm-type text and EventColor gives its
                            ' cell color, both from ALARM_TYPE.
                            l_lvwData = l_lvw.SubItems.Add(g_ClsOther.GasValueAtFormat(l_Rs.GetValue(l_AlarmType), 0, -101, -101, -101, -101, "", False))
                            l_lvwData.BackColor = g_ClsOther.EventColor(l_Rs.GetValue(l_AlarmType))
                        End If

                        ' Two blanks after the gas number, name and alarm type keep ID at subitem
                        ' 11.
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")

                    ElseIf l_type = 10 Then 'Setting Event

                        ' The current SETTINGDATA and the previous event's data go to the
                        ' model-specific getChangeData routine. It fills l_changePC with l_countPC
                        ' entries, each two texts separated by a tab.
                        l_Description = g_ClsStringHandler.DBNull2NullStr(l_Rs.GetValue(l_SettingDataCol))

                        Select Case Trim(l_Rs.GetValue(l_ModelCol))
                            Case "GX-Force"
                                getChangeDataForce(l_OldDescription, l_Description, l_changePC, l_countPC)
                            Case Else
                                If is04(Trim(l_Rs.GetValue(l_ModelCol))) = True Then
                                    getChangeData04(l_OldDescription, l_Description, l_changePC, l_countPC)
                                ElseIf isGW3(Trim(l_Rs.GetValue(l_ModelCol))) Then
                                    getChangeDataGW3(l_OldDescription, l_Description, l_changePC, l_countPC)
                                End If
                        End Select

                        ' Each change becomes its own item with icon 21. All items of one event
                        ' share the same shading, and odd-numbered events (l_count2 = 1, 3, ...)
                        ' are LightCyan, so neighbouring events alternate.
                        For i = 0 To l_countPC - 1
                            l_lvw = lvwHistory.Items.Add(Format(l_ItemNo, "0000"), 21)
                            If l_count2 Mod 2 <> 0 Then
                                l_lvw.BackColor = Color.LightCyan
                            End If
                            l_ItemNo = l_ItemNo + 1
                            l_lvw.SubItems.Add(l_Rs.GetValue(l_serialNoCol))
                            l_lvw.SubItems.Add(l_Rs.GetValue(l_stationID))
                            l_lvw.SubItems.Add(l_Rs.GetValue(l_userID))
                            l_lvw.SubItems.Add(l_Rs.GetValue(l_ModelCol))
                            l_lvw.SubItems.Add(Format(l_Rs.GetValue(l_DateCol), "G"))
                            ' Mid up to InStr - 1 takes the text before the first tab, and Mid
                            ' from InStr + 1 takes the rest. For 'A<Tab>B', InStr is 2, giving 'A'
                            ' and 'B' in subitems 6 and 7.
                            l_lvw.SubItems.Add(Mid(l_changePC(i), 1, InStr(l_changePC(i), vbTab) - 1))
                            l_lvw.SubItems.Add(Mid(l_changePC(i), InStr(l_changePC(i), vbTab) + 1))
                        Next

                        ' The current data becomes the baseline for the next row in sort order,
                        ' which continues across serial numbers.
                        l_OldDescription = l_Description
                        l_count2 = l_count2 + 1
                    ElseIf l_type = 5 Then
                        l_Description = g_ClsStringHandler.DBNull2NullStr(l_Rs.GetValue(l_NoteCol))
                        ' Notes longer than 30 characters are cut to 30 and marked with '*'; a
                        ' 45-character note shows its first 30 characters followed by '*'.
                        If Len(l_Description) > 30 Then
                            l_Description = Mid(l_Description, 1, 30) & "*"
                        End If

                        l_lvw.SubItems.Add(l_Description)
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")
                        l_lvw.SubItems.Add("")

                    End If

                    ' ID and LOGNO are appended last. For the padded kinds they land at subitems
                    ' 11 and 12; for setting events they go onto the item l_lvw last pointed to.
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_IDCol))
                    l_lvw.SubItems.Add(l_Rs.GetValue(l_LogNoCol))

                End While
                l_Rs.Close()
            End If

            ' A width of -2 makes the ListView size each column to fit its header and contents.
            For l_col = 0 To lvwHistory.Columns.Count - 1
                lvwHistory.Columns(l_col).Width = -2
            Next
            ' For kinds 8 and 9, columns 2, 3 and 5 are hidden with zero width. The alarm-check
            ' kind hides column 6, whose cells only hold '---'.
            If l_type = 8 Or l_type = 9 Then
                lvwHistory.Columns(2).Width = 0
                lvwHistory.Columns(3).Width = 0
                lvwHistory.Columns(5).Width = 0

            ElseIf l_type = LVM_HISTORY_ID_COL Then
                lvwHistory.Columns(6).Width = 0
            End If
            lvwHistory.EndUpdate()
            l_inUpdate = False
            ' m_lastSelectedIndex is set to the item count, one past the last valid index.
            m_lastSelectedIndex = lvwHistory.Items.Count
            ' lhdHeader is hidden for alarms, setting events and the alarm-check kind, and shown
            ' for all other kinds.
            If l_type = 3 Or l_type = 10 Or l_type = LVM_HISTORY_ID_COL Then
                lhdHeader.Visible = False
            Else
                lhdHeader.Visible = True
            End If
        Catch ex As Exception
            ' Errors from path parsing, query building, the query itself or row reading are shown
            ' with their stack trace and are not rethrown.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            If l_inUpdate Then
                lvwHistory.EndUpdate()
            End If
            ' The connection is disconnected whether or not an error occurred, as long as it was
            ' created.
            If Not l_OleDb Is Nothing Then
                l_OleDb.Disconnect()
            End If
        End Try
    End Sub
End Class
