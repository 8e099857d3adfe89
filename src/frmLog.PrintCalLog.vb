' Fills the lvwPrint list with one month of calibration and test history for the node selected in
' tvwHistory, then sets per-column print widths and alignments in m_PrintAttr. prtCalLog builds a
' three-part UNION query over CHISTORY joined to LOG_HEAD and over SDMRESULT, narrowed by the
' month and by segments of the node path. It reads the query through an OleDbCon opened at the
' start and disconnected in Finally. Each record becomes a block of list rows: a header row with
' the record keys, then labelled rows of per-channel values, and the layout depends on which part
' the record came from.
#Region " Imports "

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Management
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.math
Imports DockingE2.General

#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Private Variables "

#End Region

#Region " Print Log "

    ''' <summary>
    ''' dateGroup must be empty (no month filter) or hold a four-digit year at characters 0-3 and a
    ''' two-digit month at characters 5-6; tvwHistory must have a selected node.
    ''' </summary>
    Private Sub prtCalLog(ByVal dateGroup As String)
        Dim judge As Short
        Dim Prev_dbINST As OleDbCon = Nothing
        Dim curItemNode As String = tvwHistory.SelectedNode.FullPath
        Dim dr As OleDbDataReader
        Dim li As ListViewItem
        Dim i As Short
        Dim strStation As String
        Dim fieldSearch As String
        Dim subItem As ListViewItem.ListViewSubItem
        Dim cnt As Integer
        Dim ch As String
        Dim strFmt As StringFormat
        Dim strFmtL As StringFormat
        Dim strFmtR As StringFormat
        Dim strTmp As String
        Dim Item_1, Item_2 As String
        Dim gasValue As Single
        Dim strTmp2 As String

        Try
            Prev_dbINST = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD", 1000, 10)

            strStation = ""
            fieldSearch = ""
            ' Checked filters consume the node path from the left, one segment each, always in the
            ' order serial number, station ID, user ID; with all three checked, path A\B\C filters
            ' serial A, station B and user C.
            If chkSerialNo.Checked Then
                i = InStr(curItemNode, "\")
                If i = 0 Then
                    ' With no backslash left, the whole remainder is used and the path is emptied,
                    ' so any later checked filter compares against an empty string.
                    fieldSearch = fieldSearch + " AND CH.SERIALNO = '" + curItemNode.Substring(0).Replace("'", "''") + "'"
                    curItemNode = Space(0)
                Else
                    ' InStr is 1-based, so for "A\B" it returns 2, Substring(0, 1) gives "A" and
                    ' Mid from 3 leaves "B"; single quotes are doubled before the value is quoted
                    ' into the SQL.
                    fieldSearch = fieldSearch + " AND CH.SERIALNO = '" + curItemNode.Substring(0, InStr(curItemNode, "\") - 1).Replace("'", "''") + "'"
                    curItemNode = Mid(curItemNode, InStr(curItemNode, "\") + 1)
                End If
            End If
            If chkStationID.Checked Then
                i = InStr(curItemNode, "\")
                If i = 0 Then
                    fieldSearch = fieldSearch + " AND CH.STATIONID = '" + curItemNode.Substring(0).Replace("'", "''") + "'"
                    curItemNode = Space(0)
                Else
                    fieldSearch = fieldSearch + " AND CH.STATIONID = '" + curItemNode.Substring(0, InStr(curItemNode, "\") - 1).Replace("'", "''") + "'"
                    curItemNode = Mid(curItemNode, InStr(curItemNode, "\") + 1)
                End If
            End If
            If chkUserID.Checked Then
                i = InStr(curItemNode, "\")
                If i = 0 Then
                    fieldSearch = fieldSearch + " AND CH.USERID = '" + curItemNode.Substring(0).Replace("'", "''") + "'"
                    curItemNode = Space(0)
                Else
                    fieldSearch = fieldSearch + " AND CH.USERID = '" + curItemNode.Substring(0, InStr(curItemNode, "\") - 1).Replace("'", "''") + "'"
                    curItemNode = Mid(curItemNode, InStr(curItemNode, "\") + 1)
                End If
            End If
            strTmp = ""

            ' The shared SELECT for the first two union parts fixes column positions the loops
            ' below index by: 0-4 keys and date, 5 LUNCHBREAK, then six-column gas groups starting
            ' at 6 (name), 12, 18, 24 (point), 30 (unit), 36, 42 (before), 48 (after), 54, 60, 66,
            ' 72, and 78 (enable), with SEQNO at 84.
            strStation = "SELECT"
            strStation += " CH.SERIALNO, CH.STATIONID , CH.USERID, LH.MODEL, CH.DATES AS LOGDATE, "
            strStation += " CH.LUNCHBREAK,"
            strStation += " CH.GAS1NAME, CH.GAS2NAME, CH.GAS3NAME, CH.GAS4NAME, CH.GAS5NAME, CH.GAS6NAME, "
            strStation += " CH.GAS1FULL, CH.GAS2FULL, CH.GAS3FULL, CH.GAS4FULL, CH.GAS5FULL, CH.GAS6FULL, "
            strStation += " CH.GAS1DESIT, CH.GAS2DESIT, CH.GAS3DESIT, CH.GAS4DESIT, CH.GAS5DESIT, CH.GAS6DESIT, "
            strStation += " CH.GAS1POINT, CH.GAS2POINT, CH.GAS3POINT, CH.GAS4POINT, CH.GAS5POINT, CH.GAS6POINT, "
            strStation += " CH.GAS1UNIT, CH.GAS2UNIT, CH.GAS3UNIT, CH.GAS4UNIT, CH.GAS5UNIT, CH.GAS6UNIT, "
            strStation += " CH.GAS1RATIO, CH.GAS2RATIO, CH.GAS3RATIO, CH.GAS4RATIO, CH.GAS5RATIO, CH.GAS6RATIO, "
            strStation += " CH.GAS1BEFORE, CH.GAS2BEFORE, CH.GAS3BEFORE, CH.GAS4BEFORE, CH.GAS5BEFORE, CH.GAS6BEFORE, "
            strStation += " CH.GAS1AFTER, CH.GAS2AFTER, CH.GAS3AFTER, CH.GAS4AFTER, CH.GAS5AFTER, CH.GAS6AFTER, "
            strStation += " CH.GAS1_IRHIFS, CH.GAS2_IRHIFS, CH.GAS3_IRHIFS, CH.GAS4_IRHIFS, CH.GAS5_IRHIFS, CH.GAS6_IRHIFS, "
            strStation += " CH.GAS1_IRHICHG, CH.GAS2_IRHICHG, CH.GAS3_IRHICHG, CH.GAS4_IRHICHG, CH.GAS5_IRHICHG, CH.GAS6_IRHICHG, "
            strStation += " CH.GAS1_IRHIPNT, CH.GAS2_IRHIPNT, CH.GAS3_IRHIPNT, CH.GAS4_IRHIPNT, CH.GAS5_IRHIPNT, CH.GAS6_IRHIPNT, "
            strStation += " CH.GAS1_IRHIUNIT, CH.GAS2_IRHIUNIT, CH.GAS3_IRHIUNIT, CH.GAS4_IRHIUNIT, CH.GAS5_IRHIUNIT, CH.GAS6_IRHIUNIT, "
            strStation += " CH.GAS1ENABLE, CH.GAS2ENABLE, CH.GAS3ENABLE, CH.GAS4ENABLE, CH.GAS5ENABLE, CH.GAS6ENABLE,"
            strStation += " CH.SEQNO "
            strStation += " FROM CHISTORY AS CH, LOG_HEAD AS LH"
            strStation += " WHERE "
            strStation += " CH.RELNO = LH.SEQNO AND PROCESS_ERR = 0 "
            strTmp = strStation

            ' #12/31/1899# is the zero value of an OLE date; records with that CAL_DATE_PC are
            ' placed in a month by DATES, and all other records are placed by CAL_DATE_PC in the
            ' second part.
            strTmp += " AND CH.CAL_DATE_PC = #12/31/1899#"

            If dateGroup <> "" Then
                ' The range runs from the first day of the chosen month, inclusive, to the first
                ' day of the next month, exclusive; format "s" yields yyyy-MM-ddTHH:mm:ss and the
                ' first 10 characters keep the date, and AddMonths rolls December into January of
                ' the following year.
                strTmp = strTmp & "AND CH.DATES >= #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND CH.DATES < #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            End If

            If fieldSearch <> "" Then
                strTmp = strTmp & fieldSearch
            End If
            ' UNION requires every part to return the same number of columns.
            strTmp += " UNION "
            strTmp += strStation

            strTmp += " AND CH.CAL_DATE_PC <> #12/31/1899#"

            If dateGroup <> "" Then
                strTmp = strTmp & "AND CH.CAL_DATE_PC >= #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND CH.CAL_DATE_PC < #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            End If

            If fieldSearch <> "" Then
                strTmp = strTmp & fieldSearch

            End If
            strTmp += " UNION "

            ' SDMRESULT is aliased CH so the CH.* filters in fieldSearch and the ORDER BY apply to
            ' it too; its layout is JUDGE at 5, four columns per gas from 6 (name, before, after,
            ' judge), and APPLIED repeated at 30-35.
            strTmp += "SELECT"
            strTmp += " CH.SERIALNO, STATIONID, USERID, MODEL, TIMEDATE AS LOGDATE, "
            strTmp += " JUDGE,"
            strTmp += " GAS1NAME, GAS1BEFORE, GAS1AFTER, GAS1JUDGE,"
            strTmp += " GAS2NAME, GAS2BEFORE, GAS2AFTER, GAS2JUDGE,"
            strTmp += " GAS3NAME, GAS3BEFORE, GAS3AFTER, GAS3JUDGE,"
            strTmp += " GAS4NAME, GAS4BEFORE, GAS4AFTER, GAS4JUDGE,"
            strTmp += " GAS5NAME, GAS5BEFORE, GAS5AFTER, GAS5JUDGE,"
            strTmp += " GAS6NAME, GAS6BEFORE, GAS6AFTER, GAS6JUDGE,"
            strTmp += " GAS1APPLIED,GAS1APPLIED,GAS1APPLIED,GAS1APPLIED,GAS1APPLIED,GAS1APPLIED,"

            ' These 49 empty-string columns fill positions 36-84, bringing this part to the 85
            ' columns of the first two.
            strTmp += " '','','','','','',"
            strTmp += " '','','','','','',"
            strTmp += " '','','','','','','','','','','','','',"
            strTmp += " '','','','','','','','','','',"
            strTmp += " '','','','','','','','','','',"
            strTmp += " '','','',''"

            strTmp += " FROM SDMRESULT CH"
            strTmp += " WHERE ITEM = 1"

            If dateGroup <> "" Then
                strTmp = strTmp & " AND TIMEDATE >= #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & "# AND TIMEDATE < #" & Format(New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            End If

            If fieldSearch <> "" Then
                strTmp = strTmp & fieldSearch
            End If

            ' Ordering by the LOGDATE alias interleaves rows from all three parts by serial
            ' number, then date.
            strTmp = strTmp & " ORDER BY CH.SERIALNO, LOGDATE"

            dr = Prev_dbINST.SelectSql(strTmp)
            li = Nothing

            subItem = New ListViewItem.ListViewSubItem

            With lvwPrint
                ' Preserve keeps existing entries while sizing the array to one entry per list
                ' column.
                ReDim Preserve m_PrintAttr(.Columns.Count - 1)
                .BeginUpdate()
                .Items.Clear()

                Dim Ch_Name As String

                ' Continuation rows leave columns 0-5 blank and put a label in column 6, so
                ' channel values always start at column 7.
                Do While dr.Read()
                    li = .Items.Add(dr.GetValue(0)) ' serialno
                    li.SubItems.Add(dr.GetValue(1)) ' stationid
                    li.SubItems.Add(dr.GetValue(2)) ' userid
                    li.SubItems.Add(dr.GetValue(3)) ' model
                    li.SubItems.Add(Format(dr.GetValue(4), "G")) ' logdate

                    ' A numeric column 5 selects the 85-column calibration layout; the Else branch
                    ' reads the four-column gas groups of the SDMRESULT part.
                    If IsNumericComma(CStr(dr.GetValue(5))) = True Then
                        Item_1 = ""
                        ' SimpleJudge results 0, 1 and 2 map to FAIL, PASS and PASS & FAIL; any
                        ' other result leaves the judge cell empty.
                        Select Case SimpleJudge(CInt(dr.GetValue(LVM_HISTORY_LOGNO_COL + 72)), 2)
                            Case 0 : Item_1 = "FAIL"
                            Case 1 : Item_1 = "PASS"
                            Case 2 : Item_1 = "PASS & FAIL"
                        End Select

                        li.SubItems.Add(Item_1) ' judge
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String091"))

                        i = 6
                        Do
                            ' A disabled channel, a null before-value or -101 gives an empty cell;
                            ' OrElse keeps the -101 comparison from running against a DBNull.
                            If (dr.GetValue(78 + i - 6) = False Or dr.GetValue(42 + i - 6) Is DBNull.Value) OrElse dr.GetValue(42 + i - 6) = -101 Then
                                li.SubItems.Add("")
                            Else
                                ' The header cell reads name(full-scale unit), with the full-scale
                                ' value formatted using the pattern GasValueFormat returns for the
                                ' channel's POINT column.
                                Item_2 = g_ClsOther.GasValueFormat(CInt(dr.GetValue(24 + i - 6)))
                                gasValue = CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 6))
                                strTmp2 = CStr(dr.GetValue(i) & "(" & Format(gasValue, Item_2) & dr.GetValue(30 + i - 6) & ")")
                                li.SubItems.Add(strTmp2)
                            End If

                            i += 1
                        Loop While i <= LVM_HISTORY_ID_COL

                        li = .Items.Add("")
                        For i = 1 To 5
                            li.SubItems.Add("")
                        Next
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String092"))

                        ' This code is passed to catData and UnitStr; any other column-5 value
                        ' leaves judge as set by an earlier record, or 0 on the first.
                        Select Case dr.GetValue(5)
                            Case 0 : judge = -173
                            Case 1 : judge = -174
                            Case 2 : judge = -175
                        End Select

                        Ch_Name = CStr(dr.GetValue(3))
                        ' The before-value row covers columns 42-47, and each channel takes its
                        ' settings from the matching offset in every other gas group.
                        For i = 42 To 47
                            ' cnt is reset for each channel before being handed to catFS, catData
                            ' and UnitStr.
                            cnt = 0
                            If (dr.GetValue(78 + i - 42) = False Or dr.GetValue(i) Is DBNull.Value) OrElse dr.GetValue(i) = -101 Then
                                ch = ""
                            Else
                                ' catFS derives a full-scale value, GasValueAtFormat formats the
                                ' reading with the IR settings, catData applies the judge code,
                                ' and CheckGasFullScale_ checks the result against full scale;
                                ' UnitStr then appends the unit text.
                                ch = g_ClsOther.CheckGasFullScale_(g_ClsOther.catData(judge, g_ClsOther.GasValueAtFormat(CSng(dr.GetValue(i)), _
                                CInt(dr.GetValue(24 + i - 42)), g_ClsOther.catFS(CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 42)), cnt), CSng(dr.GetValue(60 + i - 42)), CInt(dr.GetValue(66 + i - 42)), CSng(dr.GetValue(54 + i - 42)), "", False), cnt, True), _
                                g_ClsOther.catFS(CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 42)), cnt), 0)
                                ch = ch & g_ClsOther.UnitStr(judge, cnt, CSng(dr.GetValue(i)), CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 42)), CStr(dr.GetValue(72 + i - 42)), CStr(dr.GetValue(30 + i - 42)), False)
                            End If
                            li.SubItems.Add(ch)
                        Next

                        li = .Items.Add("")
                        For i = 1 To 5
                            li.SubItems.Add("")
                        Next
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String093"))
                        For i = 48 To 53 Step 1
                            cnt = 0
                            If (dr.GetValue(78 + i - 48) = False Or dr.GetValue(i) Is DBNull.Value) OrElse dr.GetValue(i) = -101 Then '' SKIP TO AVOID ERROR 102
                                ch = ""
                            Else
                                ' After-values use codes: below -101 shows "---*", -4, -5 and -6
                                ' show FLOW, COMM and ZERO, any other value below -3 shows ERROR,
                                ' and -3 or above is formatted like the before row.
                                If dr.GetValue(i) <= -101 Then
                                    ch = "---*"
                                Else
                                    If dr.GetValue(i) < -3 Then
                                        Select Case CInt(dr.GetValue(i))
                                            Case -4 : ch = "FLOW"
                                            Case -5 : ch = "COMM"
                                            Case -6 : ch = "ZERO"
                                            Case Else : ch = "ERROR"
                                        End Select
                                    Else
                                        ch = g_ClsOther.CheckGasFullScale_(g_ClsOther.catData(judge, g_ClsOther.GasValueAtFormat(CSng(dr.GetValue(i)), _
                                        CInt(dr.GetValue(24 + i - 48)), g_ClsOther.catFS(CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 48)), cnt), CSng(dr.GetValue(60 + i - 48)), CInt(dr.GetValue(66 + i - 48)), CSng(dr.GetValue(54 + i - 48)), "", False), cnt, True), _
                                        g_ClsOther.catFS(CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 48)), cnt), 0)
                                        ch = ch & g_ClsOther.UnitStr(judge, cnt, CSng(dr.GetValue(i)), CSng(dr.GetValue(LVM_HISTORY_LOGNO_COL + i - 48)), CStr(dr.GetValue(72 + i - 48)), CStr(dr.GetValue(30 + i - 48)), False)
                                    End If
                                End If
                            End If
                            li.SubItems.Add(ch)
                        Next i

                    Else
                        ' In this layout the header row shows the judge and the six gas names from
                        ' columns 6, 10, ..., 26.
                        li.SubItems.Add(g_ClsStringHandler.DBNull2NA(dr.GetValue(5)))
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String091"))

                        i = 6
                        Do
                            li.SubItems.Add(g_ClsStringHandler.DBNull2NA(dr.GetValue(i)))
                            i += 4
                        Loop While i <= 26

                        li = .Items.Add("")
                        For i = 1 To 5
                            li.SubItems.Add("")
                        Next
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String104"))

                        ' Columns 30-35 hold the APPLIED values.
                        For i = 30 To 35
                            li.SubItems.Add(g_ClsStringHandler.DBNull2NA(dr.GetValue(i)))
                        Next
                        li = .Items.Add("")
                        For i = 1 To 5
                            li.SubItems.Add("")
                        Next
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String092"))

                        ' Before-values sit at 7, 11, ..., 27 and get a trailing "*" when the
                        ' judge column two places later reads FAIL; for gas 1 that is column 9.
                        i = 7
                        Do
                            If g_ClsStringHandler.DBNull2NA(dr.GetValue(i + 2)) = "FAIL" Then
                                li.SubItems.Add(g_ClsStringHandler.DBNull2NA((dr.GetValue(i) & "*")))
                            Else
                                li.SubItems.Add(g_ClsStringHandler.DBNull2NA(dr.GetValue(i)))
                            End If
                            i += 4
                        Loop While i <= 27

                        li = .Items.Add("")
                        For i = 1 To 5
                            li.SubItems.Add("")
                        Next

                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String093"))
                        ' After-values sit at 8, 12, ..., 28 and are checked against the judge
                        ' column one place later, which for gas 1 is again column 9, the column
                        ' the before row uses.
                        For i = 8 To 28 Step 4
                            If g_ClsStringHandler.DBNull2NA(dr.GetValue(i + 1)) = "FAIL" Then
                                li.SubItems.Add(g_ClsStringHandler.DBNull2NA((dr.GetValue(i) & "*")))
                            Else
                                li.SubItems.Add(g_ClsStringHandler.DBNull2NA(dr.GetValue(i)))
                            End If
                        Next
                    End If

                Loop
                ' The reader is closed here, but the connection stays open until Finally.
                dr.Close()

                ' Init. Print Property
                strFmt = New StringFormat
                ' By the Select below, strFmt (Near) serves left-aligned columns, strFmtL (Far)
                ' right-aligned ones and strFmtR (Center) centred ones.
                strFmt.Alignment = StringAlignment.Near
                strFmtL = New StringFormat
                strFmtL.Alignment = StringAlignment.Far
                strFmtR = New StringFormat
                strFmtR.Alignment = StringAlignment.Center

                lvwPrint.Font = m_fntCalTest

                ' Columns 0-6 get fixed widths; every later column is 75 wide and titled "Channel
                ' " plus its column index, so column 7 becomes "Channel 7".
                For i = 0 To .Columns.Count - 1
                    If i > 6 Then
                        m_PrintAttr(i).ColumnName = "Channel " & i
                        m_PrintAttr(i).Width = 75
                    ElseIf i = 0 Then
                        m_PrintAttr(i).Width = 110
                    ElseIf i = 1 Then
                        m_PrintAttr(i).Width = 95
                    ElseIf i = 2 Then
                        m_PrintAttr(i).Width = 95
                    ElseIf i = 3 Then
                        m_PrintAttr(i).Width = 55
                    ElseIf i = 4 Then
                        m_PrintAttr(i).Width = 110
                    ElseIf i = 5 Then
                        m_PrintAttr(i).Width = 65
                    ElseIf i = 6 Then
                        m_PrintAttr(i).Width = 68
                    End If

                    ' A column whose TextAlign matches none of these cases keeps its existing
                    ' StrFormat.
                    Select Case .Columns.Item(i).TextAlign
                        Case HorizontalAlignment.Center
                            m_PrintAttr(i).StrFormat = strFmtR
                        Case HorizontalAlignment.Left
                            m_PrintAttr(i).StrFormat = strFmt
                        Case HorizontalAlignment.Right
                            m_PrintAttr(i).StrFormat = strFmtL
                    End Select
                Next
                .EndUpdate()
            End With

        Finally
            ' This runs even when the query or read throws; the Nothing check covers a failed
            ' OleDbCon constructor.
            If Not (Prev_dbINST Is Nothing) Then Prev_dbINST.Disconnect()
        End Try

    End Sub

#End Region

End Class
