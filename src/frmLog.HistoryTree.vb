' Rebuilds the log form's history tree from the database. It sets the window title, resets the
' detail panes and buttons, and builds one large SQL statement that unions every kind of history
' record into rows. Each row holds the chosen grouping columns, MODEL, a numeric TYPE code and a
' year/month DATE_GROUP. The check boxes decide which of SERIALNO, STATIONID and USERID lead each
' row, and rdbType decides whether TYPE comes before or after DATE_GROUP; the same choices drive
' both the column list and the ORDER BY. Each row is then walked column by column, reusing or
' creating one tree node per level, so the column order becomes the nesting order of the tree.
Imports DockingE2.General.OleDbCon
Imports DockingE2.General.U
Imports System.Data.OleDb
Imports DockingE2.General.OleDbCon.OleDbUtil
Imports JRO
Imports System.Security.Cryptography
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads m_SerialNo, m_Model, the check boxes, rdbType and g_Setting, and replaces all of
    ''' tvwHistory. No Catch is present, so a failing query or read reaches the caller after the
    ''' Finally block has run.
    ''' </summary>
    Private Sub RefreshHistoryTree()
        Dim ocnExpress As General.OleDbCon = Nothing
        Dim oTreeNode As TreeNode
        Dim orsView As OleDbDataReader
        Dim oItem As String
        Dim j As Integer
        Dim sNodeText As String
        Dim oParentNode As TreeNode
        Dim sSql As String
        Dim intParentIndex As Integer
        Dim intModelIndex As Integer
        Dim strTemp As String
        Dim sSqlSerialNo As String
        Dim sSqlModel As String
        Try
            'get equipment info
            If m_SerialNo <> "" Then
                Me.Text = g_ClsAppMessage.GetMessage("String109") & "( " & m_SerialNo & " ) " & m_Model
            Else
                Me.Text = g_ClsAppMessage.GetMessage("String109")
            End If

            ' The old list, the details and the buttons are reset before rebuilding, because no
            ' tree node is selected once the tree is replaced.
            lvwHistory.Clear()
            pnlButton.Enabled = False
            btnReport.Enabled = False

            ClearHistoryDetail()

            ' ocnExpress starts as Nothing, so if this constructor throws, the Finally block skips
            ' Disconnect.
            ocnExpress = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

            ' Single quotes are doubled so that a serial or model containing an apostrophe stays
            ' inside the quoted SQL literals built below; for example O'Neil becomes O''Neil.
            sSqlSerialNo = Replace(m_SerialNo, "'", "''")
            sSqlModel = Replace(m_Model, "'", "''")

            sSql = ""

            ' Every branch of the union must give the same columns in the same order, so each
            ' branch repeats the same three optional columns and the same rdbType switch. The
            ' reader takes its column names from this first SELECT. The constant after MODEL is
            ' the TYPE code that later picks the node label, and it differs from the
            ' LOG_HEAD.TYPES value filtered on: rows with TYPES = 2 are tagged 1.
            sSql = "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                ' FORMAT with yyyy/MM turns each date into text with a four-digit year first and a
                ' two-digit month. All records of one month therefore share one node, and sorting
                ' the text also sorts by time.
                sSql = sSql & " MODEL, " & 1 & " AS TYPE, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP, " & 1 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD"
            sSql = sSql & " WHERE TYPES =" & 2
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If

            ' Branches are joined with UNION ALL because each has its own DISTINCT and TYPE code.
            ' A grouping row repeated across branches only leads to the same tree path again,
            ' which the node lookup below reuses.
            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 4 & " AS TYPE, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP, " & 4 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD"
            ' Rows with TYPES = 1 are tagged 4, which maps to String061.
            sSql = sSql & " WHERE TYPES =" & 1
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 7 & " AS TYPE, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP, " & 7 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD"
            ' Rows with TYPES = 9 are tagged 7, which maps to String069.
            sSql = sSql & " WHERE TYPES =" & 9
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 2 & " AS TYPE, FORMAT(CH.DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(CH.DATES,'yyyy/MM') AS DATE_GROUP, " & 2 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, CHISTORY AS CH"
            ' CHISTORY rows are split on CAL_DATE_PC. When it equals the literal #12/31/1899#, the
            ' month comes from CH.DATES; otherwise it comes from CAL_DATE_PC. Both halves carry
            ' code 2 and are merged with UNION, so a month produced by both halves appears once.
            sSql = sSql & " WHERE LH.SEQNO = CH.RELNO AND CH.CAL_DATE_PC = #12/31/1899#"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If

            sSql = sSql & " UNION"

            sSql = sSql & " SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 2 & " AS TYPE, FORMAT(CH.CAL_DATE_PC,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(CH.CAL_DATE_PC,'yyyy/MM') AS DATE_GROUP, " & 2 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, CHISTORY AS CH"
            sSql = sSql & " WHERE LH.SEQNO = CH.RELNO AND CH.CAL_DATE_PC <> #12/31/1899#"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT "
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & "MODEL, " & 2 & " AS TYPE, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP"
            Else
                sSql = sSql & "MODEL, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP, " & 2 & " AS TYPE"
            End If
            ' SDMRESULT rows with ITEM = 1 also get code 2, so they land under the same type node
            ' as the CHISTORY records. This table is read without LOG_HEAD and is dated by
            ' TIMEDATE.
            sSql = sSql & " FROM SDMRESULT"
            sSql = sSql & " WHERE ITEM = 1"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 6 & " AS TYPE, FORMAT(B.DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(B.DATES,'yyyy/MM') AS DATE_GROUP, " & 6 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, BUMP AS B"
            ' BUMP rows follow the same split as CHISTORY, on DATE_PC, and both halves are tagged
            ' 6.
            sSql = sSql & " WHERE LH.SEQNO = B.RELNO AND B.DATE_PC = #12/31/1899#"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If

            sSql = sSql & " UNION "

            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 6 & " AS TYPE, FORMAT(B.DATE_PC,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(B.DATE_PC,'yyyy/MM') AS DATE_GROUP, " & 6 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, BUMP AS B"
            sSql = sSql & " WHERE LH.SEQNO = B.RELNO AND B.DATE_PC <> #12/31/1899#"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT "
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & "MODEL, " & 6 & " AS TYPE, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP"
            Else
                sSql = sSql & "MODEL, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP, " & 6 & " AS TYPE"
            End If
            sSql = sSql & " FROM SDMRESULT"
            ' SDMRESULT rows with ITEM = 0 share code 6 with the BUMP records, so both show under
            ' one type node.
            sSql = sSql & " WHERE ITEM = 0"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 8 & " AS TYPE, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP, " & 8 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD"
            ' Here LVM_HISTORY_ID_COL is a LOG_HEAD.TYPES value, and rows matching it are tagged
            ' 8. Further down, the same constant is used as a TYPE code itself.
            sSql = sSql & " WHERE TYPES =" & LVM_HISTORY_ID_COL
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 9 & " AS TYPE, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(DATES,'yyyy/MM') AS DATE_GROUP, " & 9 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD"
            ' Rows with TYPES = 13 are tagged 9, which maps to String080.
            sSql = sSql & " WHERE TYPES =" & 13
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 3 & " AS TYPE, FORMAT(AE.DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(AE.DATES,'yyyy/MM') AS DATE_GROUP, " & 3 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, ALARM_EVENT AS AE"
            ' Alarm events, trouble events and, when enabled, power events are all tagged 3, so
            ' they merge under one type node. UNION among them drops duplicate grouping rows.
            sSql = sSql & " WHERE LH.SEQNO = AE.RELNO"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & " UNION "
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 3 & " AS TYPE, FORMAT(TE.DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(TE.DATES,'yyyy/MM') AS DATE_GROUP, " & 3 & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, TROUBLE_EVENT AS TE"
            sSql = sSql & " WHERE LH.SEQNO = TE.RELNO"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If

            ' When VisiblePowerEvent is off, power event rows are left out of the query entirely,
            ' and their months add no nodes.
            If g_Setting.VisiblePowerEvent Then
                sSql = sSql & " UNION "
                sSql = sSql & "SELECT DISTINCT"
                If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
                If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
                If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
                If rdbType.Checked Then
                    sSql = sSql & " MODEL, " & 3 & " AS TYPE, FORMAT(TE.DATES,'yyyy/MM') AS DATE_GROUP"
                Else
                    sSql = sSql & " MODEL, FORMAT(TE.DATES,'yyyy/MM') AS DATE_GROUP, " & 3 & " AS TYPE"
                End If
                sSql = sSql & " FROM LOG_HEAD AS LH, POWER_EVENT AS TE"
                sSql = sSql & " WHERE LH.SEQNO = TE.RELNO"
                If m_SerialNo <> "" Then
                    sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                    sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
                End If
            End If

            ' Setting change events get their own code 10 and are dated by CHANGE_DATE. Like power
            ' events, they are queried only when the setting enables them.
            If g_Setting.VisibleSettingChangeEvent Then
                sSql = sSql & " UNION "
                sSql = sSql & "SELECT DISTINCT"
                If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
                If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
                If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
                If rdbType.Checked Then
                    sSql = sSql & " MODEL, " & 10 & " AS TYPE, FORMAT(SE.CHANGE_DATE,'yyyy/MM') AS DATE_GROUP"
                Else
                    sSql = sSql & " MODEL, FORMAT(SE.CHANGE_DATE,'yyyy/MM') AS DATE_GROUP, " & 10 & " AS TYPE"
                End If
                sSql = sSql & " FROM LOG_HEAD AS LH, SETTING_EVENT AS SE"
                sSql = sSql & " WHERE LH.SEQNO = SE.RELNO"
                If m_SerialNo <> "" Then
                    sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                    sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
                End If
            End If
            ' Closes the group opened before the alarm events. The ALARM_CHECK branch that follows
            ' is joined with plain UNION, not UNION ALL.
            sSql = sSql & ")"
            sSql = sSql & " UNION "
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " LH.SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " LH.STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " LH.USERID,"
            If rdbType.Checked Then
                ' ALARM_CHECK rows use LVM_HISTORY_ID_COL itself as the TYPE code, and SDMRESULT
                ' rows with ITEM = 2 share that code below.
                sSql = sSql & " MODEL, " & LVM_HISTORY_ID_COL & " AS TYPE, FORMAT(AC.DATES,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(AC.DATES,'yyyy/MM') AS DATE_GROUP, " & LVM_HISTORY_ID_COL & " AS TYPE"
            End If
            sSql = sSql & " FROM LOG_HEAD AS LH, ALARM_CHECK AS AC"
            sSql = sSql & " WHERE LH.SEQNO = AC.RELNO"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND LH.SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND LH.MODEL = '" & sSqlModel & "'"
            End If

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT "
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & "MODEL, " & LVM_HISTORY_ID_COL & " AS TYPE, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP"
            Else
                sSql = sSql & "MODEL, FORMAT(TIMEDATE,'yyyy/MM')  AS DATE_GROUP, " & LVM_HISTORY_ID_COL & " AS TYPE"
            End If
            sSql = sSql & " FROM SDMRESULT"
            sSql = sSql & " WHERE ITEM = 2"
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            sSql = sSql & " UNION ALL"
            sSql = sSql & " ("
            sSql = sSql & "SELECT DISTINCT"
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                sSql = sSql & " MODEL, " & 5 & " AS TYPE, FORMAT(LOAD_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sSql = sSql & " MODEL, FORMAT(LOAD_DATE,'yyyy/MM') AS DATE_GROUP, " & 5 & " AS TYPE"
            End If
            sSql = sSql & " FROM IDS "
            ' IDS rows are filtered on NOTE, tagged 5 and dated by LOAD_DATE.
            sSql = sSql & " WHERE [NOTE] <> '' "
            If m_SerialNo <> "" Then
                sSql = sSql & " AND SERIALNO = '" & sSqlSerialNo & "'"
                sSql = sSql & " AND MODEL = '" & sSqlModel & "'"
            End If
            sSql = sSql & ")"

            ' ORDER BY follows the tree-level column order, with MODEL last because it is not a
            ' level, so rows arrive already grouped. Nodes are
            ' appended in read order, so this is also the display order. TYPE sorts by its number,
            ' not by its label.
            sSql = sSql & " ORDER BY "
            If chkSerialNo.Checked Then sSql = sSql & " SERIALNO,"
            If chkStationID.Checked Then sSql = sSql & " STATIONID,"
            If chkUserID.Checked Then sSql = sSql & " USERID,"
            If rdbType.Checked Then
                ' For example, with only chkSerialNo and rdbType checked, the select gives
                ' SERIALNO, MODEL, TYPE, DATE_GROUP and the sort is SERIALNO, TYPE, DATE_GROUP,
                ' MODEL. Apart from the skipped MODEL, the two orders agree.
                sSql = sSql & " TYPE, DATE_GROUP, MODEL"
            Else
                sSql = sSql & " DATE_GROUP, TYPE, MODEL"
            End If

            ' SelectSql returns a reader that is read forward once, and the tree is filled during
            ' that single pass.
            orsView = ocnExpress.SelectSql(sSql)

            'Begin Update
            tvwHistory.BeginUpdate()
            'Clear tree list
            tvwHistory.Nodes.Clear()

            ' MODEL's ordinal is looked up once, before the loop. Every branch selects MODEL, and
            ' here it serves only to pick the icon for serial-number nodes.
            intModelIndex = orsView.GetOrdinal("MODEL")
            'For each row
            While orsView.Read()
                'First model node
                oTreeNode = Nothing

                ' Fields are visited in select order, and each non-MODEL column is one level
                ' deeper than the one before. oTreeNode is reset for each row and holds the node
                ' at the current level. Example, with serial and rdbType checked: a row S1, 3,
                ' month M goes to root S1, then its child labelled String065, then leaf M. A next
                ' row S1, 3, M2 reuses both upper nodes and adds M2 beside M.
                For j = 0 To orsView.FieldCount - 1

                    'Get column name
                    oItem = orsView.GetName(j)

                    If oItem <> "MODEL" Then

                        ' For TYPE, the numeric code is replaced by its message text, so type
                        ' nodes are both named and found by their label.
                        sNodeText = orsView.GetValue(j)
                        If oItem = "TYPE" Then
                            strTemp = sNodeText
                            ' Select Case takes the first matching Case, so codes 1 to 10 are
                            ' tested before LVM_HISTORY_ID_COL. A code with no matching Case keeps
                            ' its number as the node text.
                            Select Case strTemp
                                Case 4
                                    sNodeText = g_ClsAppMessage.GetMessage("String061")
                                Case 1
                                    sNodeText = g_ClsAppMessage.GetMessage("String062")
                                Case 2
                                    sNodeText = g_ClsAppMessage.GetMessage("String063")
                                Case 6
                                    sNodeText = g_ClsAppMessage.GetMessage("String064")
                                Case 3
                                    sNodeText = g_ClsAppMessage.GetMessage("String065")
                                Case 5
                                    sNodeText = g_ClsAppMessage.GetMessage("String066")
                                Case 7
                                    sNodeText = g_ClsAppMessage.GetMessage("String069")
                                Case 8
                                    sNodeText = g_ClsAppMessage.GetMessage("String070")
                                Case 9
                                    sNodeText = g_ClsAppMessage.GetMessage("String080")
                                Case 10
                                    sNodeText = g_ClsAppMessage.GetMessage("String233")
                                Case LVM_HISTORY_ID_COL
                                    sNodeText = g_ClsAppMessage.GetMessage("String234")
                                Case 15
                                    sNodeText = g_ClsAppMessage.GetMessage("String238")
                            End Select
                        End If

                        ' GetTreeViewNodeIndex gets the root collection at the first level and the
                        ' current node's children below it. The code treats -1 as not found and
                        ' any other result as the index of the node with that text.
                        If oTreeNode Is Nothing Then
                            'Check string Type that we find
                            intParentIndex = g_ClsOther.GetTreeViewNodeIndex(tvwHistory.Nodes, sNodeText)

                        Else
                            intParentIndex = g_ClsOther.GetTreeViewNodeIndex(oTreeNode.Nodes, sNodeText)

                        End If

                        ' A node gets its icon only here, from the first row that creates it.
                        ' Later rows that reuse the node leave its image unchanged.
                        If intParentIndex = -1 Then
                            'None found
                            If oTreeNode Is Nothing Then
                                oParentNode = tvwHistory.Nodes.Add(sNodeText)

                            Else
                                oParentNode = oTreeNode.Nodes.Add(sNodeText)

                            End If

                            If oItem = "TYPE" Then
                                strTemp = sNodeText
                                ' Type icons are chosen by comparing the label just computed, not
                                ' the numeric code, so each message text has its own image index.
                                Select Case strTemp
                                    Case g_ClsAppMessage.GetMessage("String061")
                                        oParentNode.ImageIndex = 3
                                    Case g_ClsAppMessage.GetMessage("String062")
                                        oParentNode.ImageIndex = 4
                                    Case g_ClsAppMessage.GetMessage("String063")
                                        oParentNode.ImageIndex = 5
                                    Case g_ClsAppMessage.GetMessage("String064")
                                        oParentNode.ImageIndex = 6
                                    Case g_ClsAppMessage.GetMessage("String065")
                                        oParentNode.ImageIndex = 7
                                    Case g_ClsAppMessage.GetMessage("String066")
                                        oParentNode.ImageIndex = LVM_HISTORY_LOGNO_COL
                                    Case g_ClsAppMessage.GetMessage("String069")
                                        oParentNode.ImageIndex = 14
                                    Case g_ClsAppMessage.GetMessage("String070")
                                        oParentNode.ImageIndex = 16
                                    Case g_ClsAppMessage.GetMessage("String080")
                                        oParentNode.ImageIndex = 18
                                    Case g_ClsAppMessage.GetMessage("String233")
                                        oParentNode.ImageIndex = 21
                                    Case g_ClsAppMessage.GetMessage("String234")
                                        oParentNode.ImageIndex = 20
                                End Select
                            ElseIf oItem = "SERIALNO" Then
                                ' A serial node's icon depends on the trimmed MODEL value of the
                                ' same row. The literal GX-Force gets 22; otherwise is04 and then
                                ' isGW3 decide. If neither matches, the image index is left
                                ' unchanged.
                                Select Case Trim(orsView.GetValue(intModelIndex))
                                    Case "GX-Force"
                                        oParentNode.ImageIndex = 22
                                    Case Else
                                        If is04(Trim(orsView.GetValue(intModelIndex))) Then
                                            oParentNode.ImageIndex = 28
                                        ElseIf isGW3(Trim(orsView.GetValue(intModelIndex))) Then
                                            oParentNode.ImageIndex = 25
                                        End If
                                End Select

                            ElseIf oItem = "STATIONID" Then
                                ' Station nodes use image 0 and user nodes image 1.
                                oParentNode.ImageIndex = 0
                            ElseIf oItem = "USERID" Then
                                oParentNode.ImageIndex = 1
                            Else
                                ' DATE_GROUP is the only other column that reaches this branch, so
                                ' month nodes use image 2.
                                oParentNode.ImageIndex = 2
                            End If
                            ' The selected image is copied from the normal image, so a node's icon
                            ' stays the same when it is clicked.
                            oParentNode.SelectedImageIndex = oParentNode.ImageIndex
                        Else
                            If oTreeNode Is Nothing Then
                                ' A node found at this level is reused and becomes the parent for
                                ' the next column of the same row.
                                oParentNode = tvwHistory.Nodes(intParentIndex)
                            Else
                                oParentNode = oTreeNode.Nodes(intParentIndex)
                            End If
                        End If

                        ' Descends one level, so the next column's lookup searches this node's
                        ' children.
                        oTreeNode = oParentNode
                    End If
                Next j
            End While

            'Close
            orsView.Close()

            'End Update
            tvwHistory.EndUpdate()

        Finally
            ' Disconnect runs whether the tree was filled or an exception left the Try block
            ' early.
            If Not ocnExpress Is Nothing Then ocnExpress.Disconnect()
        End Try

    End Sub

End Class
