' Deletes history records for the node selected in the history tree, then rebuilds the tree and
' reselects the same path. The node's full path is parsed twice: once into serial, station and
' user filters, which pick the LOG_HEAD sequence numbers to act on, and once into a month string
' for date-bounded deletes. The image indexes of the node, its parent and its grandparent choose
' one of several delete modes, and every DELETE runs inside one transaction. Files collected by
' getTrendFolder are removed from disk only after the commit, and the Finally block disconnects
' whenever a connection was created. Option Strict Off lets the Object values read from the data
' reader be appended to strings without casts.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class frmLog
	Inherits System.Windows.Forms.Form
#Region "Delete History tree"
	
	''' <summary>
	''' Runs on whatever tvwHistory.SelectedNode is, and reads rdbType, chkSerialNo, chkStationID
	''' and chkUserID to decide how that node's path maps to months and filters. It returns nothing.
	''' Any exception propagates to the caller after the Finally block runs, because there is no
	''' Catch. No explicit RollbackTrans is issued here.
	''' </summary>
	Private Sub deleteHistoryTree()
		
		Dim historyType As Short
		Dim varFiles As String()
		Dim ItemID As Integer
		Dim delOLEDBOpenConnection As General.OleDbCon = Nothing
		Dim I As Integer
		Dim sSql As String
		Dim objResultSet As OleDbDataReader
		Dim pReturn As String
		Dim nodes As TreeNodeCollection
		Dim nodeStr As String
		
		Dim selectedNodeFullPath As String
		Dim selectedNodeStartDate As String
		
		Dim sMonth As String
		Dim selectedNode As TreeNode
		
		Dim nodeID As Short
		
		' Stays Nothing unless a getTrendFolder call assigns it. The file-removal loop after the
		' commit is skipped while it is Nothing.
		varFiles = Nothing
		
		Dim stemp As String = ""
		
		' The wait cursor is set before the Try, so the Finally block restores the default cursor
		' even when the very first line inside the Try throws.
		Cursor.Current = Cursors.WaitCursor
		
		Try
			
			' A selected node is required. If SelectedNode is Nothing, this line throws before any
			' connection exists, so the Finally block only resets the cursor.
			selectedNodeFullPath = tvwHistory.SelectedNode.FullPath
			' This untouched copy is needed for the reselection loop at the end.
			' selectedNodeFullPath itself is cut down segment by segment while the serial, station
			' and user filters are built.
			selectedNodeStartDate = selectedNodeFullPath
			' The image index of the selected node is the key for every branch below. Together
			' with the parent's and grandparent's indexes, it decides which tables are cleared and
			' how they are filtered.
			nodeID = tvwHistory.SelectedNode.ImageIndex
			' The parent is Nothing for a root node, and several branches below test for exactly
			' that.
			selectedNode = tvwHistory.SelectedNode.Parent
			sMonth = ""
			' With rdbType checked, the month is taken from the last path segment. For example,
			' "X\Y\Z" yields "Z". A path with no backslash leaves sMonth empty.
			If rdbType.Checked Then
				If InStr(selectedNodeFullPath, "\") > 0 Then
					sMonth = Mid(selectedNodeFullPath, InStrRev(selectedNodeFullPath, "\") + 1)
				End If
			Else
				' Otherwise the month is everything before the last backslash, for example "X\Y\Z"
				' yields "X\Y", and a root path is used whole. The month code below reads
				' characters 0-3 as the year and 5-6 as the month, so the chosen text must begin
				' that way, or Substring or CInt throws.
				If InStr(selectedNodeFullPath, "\") > 0 Then
					sMonth = Mid(selectedNodeFullPath, 1, InStrRev(selectedNodeFullPath, "\") - 1)
				Else
					sMonth = selectedNodeFullPath
					
				End If
			End If

			
			' Maps the node kind to a delete mode. historyType is a Short that starts at 0, so an
			' index combination not listed here leaves it at 0. In that case no DELETE branch
			' runs, but the transaction still commits and the success message is still shown.
			Select Case nodeID
				' These node indexes select mode 1, which deletes every related table by the
				' collected sequence numbers.
				Case 22, 25, 28
					historyType = 1
				Case 2
					' A root node with index 2 selects mode 6, which clears one whole month across
					' all tables.
					If selectedNode Is Nothing Then
						historyType = 6
					Else
						' When the parent has one of these indexes, the grandparent decides the
						' mode. With no grandparent the mode is 5, a month bounded by type only.
						' With a grandparent it is mode 3, a month bounded by both type and
						' sequence numbers. Any other parent index leaves historyType at 0.
						Select Case selectedNode.ImageIndex
							Case 3, 4, 5, 6, 7, 12, 14, 16, 18, 20, 21
								Dim tempNode As TreeNode = selectedNode.Parent
								If tempNode Is Nothing Then
									'node is all
									historyType = 5
								Else
									'node is year
									historyType = 3
								End If
						End Select
					End If
				' These are the per-type indexes. The same list is used as the Case labels in the
				' delete branches below.
				Case 3, 4, 5, 6, 7, 12, 14, 16, 18, 20, 21
					' A per-type node at the root selects mode 4, which deletes every row of that
					' type with no sequence or date filter.
					If selectedNode Is Nothing Then
						historyType = 4
					Else
						Dim imgIdx As Integer
						imgIdx = selectedNode.ImageIndex
						' Under a parent with index 22, 25 or 28 the type is limited to the
						' collected sequence numbers (mode 2). Under a parent with index 2 the
						' type is limited to that month (mode 7).
						Select Case imgIdx
							Case 22, 25, 28
								historyType = 2
							Case 2
								historyType = 7
						End Select
					End If
			End Select

			
			' Becomes False once the path has been fully consumed by a filter, so later filters do
			' not add a clause for a segment that does not exist.
			Dim isInRange As Boolean = True
			Dim tmpSelectedNodeString As String = ""
			' Path segments are consumed in the order serial, station, user, and only for the
			' checkboxes that are ticked. For example, with all three ticked, "S1\ST2\U3" produces
			' WHERE SERIALNO = 'S1' AND STATIONID = 'ST2' AND USERID = 'U3'.
			If chkSerialNo.Checked Then
				tmpSelectedNodeString = "WHERE"
				If InStr(selectedNodeFullPath, "\") > 0 Then
					' InStr is 1-based and Substring is 0-based, so a length of InStr - 1 keeps
					' exactly the text before the first backslash. Single quotes are doubled so
					' the value stays inside the quoted literal.
					tmpSelectedNodeString &= " SERIALNO = '" & Replace(selectedNodeFullPath.Substring(0, InStr(selectedNodeFullPath, "\") - 1), "'", "''") & "'"
					' Mid starting at InStr + 1 drops the consumed segment and its backslash,
					' leaving the rest of the path for the next filter.
					selectedNodeFullPath = Mid(selectedNodeFullPath, InStr(selectedNodeFullPath, "\") + 1)
				Else
					' The node is itself a serial node, so the whole remaining path is the value
					' and nothing is left for station or user.
					tmpSelectedNodeString &= " SERIALNO = '" & Replace(selectedNodeFullPath, "'", "''") & "'"
					selectedNodeFullPath = ""
					isInRange = False
				End If
			End If
			
			' Chooses "WHERE" or " AND" depending on whether the serial filter already started the
			' clause, so the pieces join into one valid condition.
			If chkStationID.Checked And isInRange Then
				If tmpSelectedNodeString = "" Then
					tmpSelectedNodeString = "WHERE"
				Else
					tmpSelectedNodeString = tmpSelectedNodeString & " AND"
				End If
				If InStr(selectedNodeFullPath, "\") > 0 Then
					tmpSelectedNodeString &= " STATIONID = '" & Replace(selectedNodeFullPath.Substring(0, InStr(selectedNodeFullPath, "\") - 1), "'", "''") & "'"
					selectedNodeFullPath = Mid(selectedNodeFullPath, InStr(selectedNodeFullPath, "\") + 1)
				Else
					tmpSelectedNodeString &= " STATIONID = '" & Replace(selectedNodeFullPath, "'", "''") & "'"
					selectedNodeFullPath = ""
					isInRange = False
				End If
			End If
			
			' The user filter is the last one, so when it uses up the path there is no need to
			' clear isInRange.
			If chkUserID.Checked And isInRange Then
				If tmpSelectedNodeString = "" Then
					tmpSelectedNodeString = "WHERE"
				Else
					tmpSelectedNodeString = tmpSelectedNodeString & " AND"
				End If
				If InStr(selectedNodeFullPath, "\") > 0 Then
					tmpSelectedNodeString &= " USERID = '" & Replace(selectedNodeFullPath.Substring(0, InStr(selectedNodeFullPath, "\") - 1), "'", "''") & "'"
					selectedNodeFullPath = Mid(selectedNodeFullPath, InStr(selectedNodeFullPath, "\") + 1)
				Else
					tmpSelectedNodeString &= " USERID = '" & Replace(selectedNodeFullPath, "'", "''") & "'"
					selectedNodeFullPath = ""
				End If
			End If
			
			' ****** create the connection ******
			delOLEDBOpenConnection = New General.OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)
			
			' sSql is reused for every statement below, and each branch overwrites it starting
			' from "DELETE".
			sSql = ""

			Dim seqString As String = ""
			' This parses as (tmpSelectedNodeString = "") = False, meaning the filter is not
			' empty. Without any filter no sequence numbers are collected, and seqString stays
			' empty.
			If tmpSelectedNodeString = "" = False Then
				stemp = "SELECT DISTINCT SERIALNO FROM LOG_HEAD " & tmpSelectedNodeString
				
				' Collects the LOG_HEAD sequence numbers that match the path filter. The
				' RELNO-keyed deletes below use this list to find the child rows that belong to
				' those headers.
				sSql = "SELECT DISTINCT SEQNO FROM LOG_HEAD " & tmpSelectedNodeString
				objResultSet = delOLEDBOpenConnection.SelectSql(sSql)
				Dim tmpStr As String = ""
				' Builds a comma list. The first value is prefixed with the empty tmpStr, and
				' every later value with a comma, so readings of 7, 9 and 12 give "7,9,12".
				While objResultSet.Read
					seqString &= tmpStr & objResultSet.GetValue(0)
					tmpStr = ","
				End While
				' The reader is closed before BeginTrans, so no open reader is left on the
				' connection when the transaction starts and the DELETEs run.
				objResultSet.Close()
			End If
			
			' ****** create the transaction ******
			delOLEDBOpenConnection.BeginTrans()
			
			' Mode 1 clears all child tables only when sequence numbers were found. SDMRESULT is
			' then cleared with the path filter alone.
			If historyType = 1 Then
				If seqString = "" = False Then
					
					sSql = "DELETE"
					sSql = sSql & " FROM LOG_HEAD"
					sSql = sSql & " WHERE SEQNO IN (" & seqString & ")"
					
					' getTrendFolder receives the DELETE text and varFiles before the statement
					' runs, while the matching LOG_HEAD rows still exist. The paths it leaves in
					' varFiles are deleted from disk after the commit.
					getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM INTERVAL_DATA"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					' Child tables link to the header through RELNO, which holds the LOG_HEAD
					' SEQNO. The same seqString list therefore selects every dependent row.
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM INTERVAL_EVENT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM ALARM_DATA"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					
					sSql = "DELETE"
					sSql = sSql & " FROM CHISTORY"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM BUMP"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM ALARM_EVENT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM TROUBLE_EVENT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM POWER_EVENT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM SNAPSHOT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM LEAK"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM SETTING_EVENT"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
					
					sSql = "DELETE"
					sSql = sSql & " FROM ALARM_CHECK"
					sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
					
					delOLEDBOpenConnection.ExecuteSql(sSql)
				End If
				
				' SDMRESULT is filtered by the path WHERE clause itself rather than by sequence
				' numbers. When no checkbox produced a filter, this statement has no WHERE and
				' empties the table.
				sSql = "DELETE"
				sSql = sSql & " FROM SDMRESULT "
				sSql = sSql & tmpSelectedNodeString
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				
			ElseIf historyType = 2 Then
				' Mode 2 deletes one record type, limited to the collected sequence numbers. For
				' header-based types, the TYPES value narrows LOG_HEAD, and any dependent table is
				' cleared by RELNO.
				Select Case nodeID
					Case 4
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						' Both conditions must hold: the header must be in the collected list and
						' have the TYPES value tied to node index 4.
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 2
						
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 3
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 1

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM INTERVAL_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 14
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 9

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 5
						' The CHISTORY rows are cleared only when sequence numbers exist. The
						' SDMRESULT delete below runs regardless, limited by the path filter and
						' ITEM.
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM CHISTORY"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						' ITEM is appended to the existing path WHERE clause with AND, so the
						' filter text built above must not be empty here.
						sSql = sSql & " AND ITEM = 1"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 6
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM BUMP"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						sSql = sSql & " AND ITEM = 0"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					' The TYPES value for this kind comes from the LVM_HISTORY_ID_COL constant.
					' Here, unlike cases 3, 4 and 14, getTrendFolder is not called before the
					' header delete.
					Case 16
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & LVM_HISTORY_ID_COL

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM SNAPSHOT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"

						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 18
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 13
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM LEAK"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					' This kind has no LOG_HEAD delete. Only the three event tables are cleared by
					' RELNO.
					Case 7
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM TROUBLE_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM POWER_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"

						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 20
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM ALARM_CHECK"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						sSql = sSql & " AND ITEM = 2"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 21
						sSql = "DELETE"
						sSql = sSql & " FROM SETTING_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
				End Select
			ElseIf historyType = 3 Then
				' In mode 3 the selected node has index 2, so the record type is read from its
				' parent. Each statement adds a one-month bound on top of the sequence-number
				' filter.
				Select Case selectedNode.ImageIndex
					Case 4
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 2
						
						' The month bound runs from the first of the month up to, but not
						' including, the first of the next month. Format "s" yields
						' yyyy-MM-ddTHH:mm:ss and Substring(0, 10) keeps yyyy-MM-dd, placed
						' between # marks as a date literal. Month 12 of year Y makes AddMonths
						' roll the upper bound to month 1 of Y + 1.
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 3
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 1

						sSql = sSql & " AND DATES >= #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
						"# AND DATES < #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM INTERVAL_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 14
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 9

						sSql = sSql & " AND DATES >= #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
						"# AND DATES < #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 5
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM CHISTORY"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							sSql = sSql & " AND DATES >= #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
								"# AND DATES < #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							' The two CHISTORY deletes split rows on CAL_DATE_PC. Rows holding
							' exactly this fixed date literal are matched on DATES, and all other
							' rows are matched on CAL_DATE_PC itself. Each row is therefore tested
							' against one date column only.
							sSql = sSql & " AND CAL_DATE_PC = #12/31/1899#"
							delOLEDBOpenConnection.ExecuteSql(sSql)
							
							sSql = "DELETE"
							sSql = sSql & " FROM CHISTORY"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							sSql = sSql & " AND CAL_DATE_PC >= #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
								"# AND CAL_DATE_PC < #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							' This is the complementary condition to the previous statement, so no
							' row is matched by both CHISTORY deletes.
							sSql = sSql & " AND CAL_DATE_PC <> #12/31/1899#"
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						sSql = sSql & " AND ITEM = 1"
						' In SDMRESULT the month is tested on TIMEDATE, alongside the path filter
						' and the ITEM value for this kind.
						sSql = sSql & " AND TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					' In this mode BUMP is bounded on DATES only. The split on DATE_PC appears
					' only in the month modes without sequence numbers.
					Case 6
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM BUMP"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							sSql = sSql & " AND DATES >= #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
								"# AND DATES < #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						sSql = sSql & " AND ITEM = 0"
						sSql = sSql & " AND TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 16
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & LVM_HISTORY_ID_COL
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SNAPSHOT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 18
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE SEQNO IN (" & seqString & ")" & " AND TYPES =" & 13
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM LEAK"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 7
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						sSql = sSql & " AND DATES >= #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
						"# AND DATES < #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM TROUBLE_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						sSql = sSql & " AND DATES >= #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
						"# AND DATES < #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM POWER_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						sSql = sSql & " AND DATES >= #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
						"# AND DATES < #" & _
						Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 20
						If seqString = "" = False Then
							sSql = "DELETE"
							sSql = sSql & " FROM ALARM_CHECK"
							sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
							sSql = sSql & " AND DATES >= #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
								"# AND DATES < #" & _
								Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							
							delOLEDBOpenConnection.ExecuteSql(sSql)
						End If
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT "
						sSql = sSql & tmpSelectedNodeString
						sSql = sSql & " AND ITEM = 2"
						sSql = sSql & " AND TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 21
						sSql = "DELETE"
						sSql = sSql & " FROM SETTING_EVENT"
						sSql = sSql & " WHERE RELNO IN (" & seqString & ")"
						' SETTING_EVENT uses CHANGE_DATE for its month bound, not DATES.
						sSql = sSql & " AND CHANGE_DATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND CHANGE_DATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
							 
						delOLEDBOpenConnection.ExecuteSql(sSql)
				End Select
			ElseIf historyType = 4 Then
				' Mode 4 has no sequence or date filter at all. Each case removes every row of its
				' type from LOG_HEAD and empties the dependent tables.
				Select Case nodeID
					Case 4
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 2
						
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 3
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 1

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						' This statement has no WHERE clause, so the entire INTERVAL_EVENT table
						' is emptied.
						sSql = sSql & " FROM INTERVAL_EVENT"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 14
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 9

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					' CHISTORY is emptied completely, while SDMRESULT loses only its ITEM = 1
					' rows.
					Case 5
						sSql = "DELETE"
						sSql = sSql & " FROM CHISTORY"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT WHERE ITEM = 1"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 6
						sSql = "DELETE"
						sSql = sSql & " FROM BUMP"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT WHERE ITEM = 0"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 16
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & LVM_HISTORY_ID_COL

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM SNAPSHOT"

						delOLEDBOpenConnection.ExecuteSql(sSql)
				
					Case 18
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 13
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM LEAK"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 7
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_EVENT"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM TROUBLE_EVENT"

						delOLEDBOpenConnection.ExecuteSql(sSql)

						sSql = "DELETE"
						sSql = sSql & " FROM POWER_EVENT"

						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 20
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_CHECK"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT WHERE ITEM = 2"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 21
						sSql = "DELETE"
						sSql = sSql & " FROM SETTING_EVENT"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
				End Select
			ElseIf historyType = 5 Or historyType = 7 Then
				' Mode 5 takes the type from the parent, because the selected node is index 2.
				' Mode 7 takes it from the selected node, which is itself a type node. Both then
				' apply only a month bound.
				If historyType = 5 Then
					ItemID = selectedNode.ImageIndex
				Else
					ItemID = nodeID
				End If
				Select Case ItemID
					Case 4
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 2
						
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 3
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 1

						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM INTERVAL_EVENT"
						' INTERVAL_EVENT is bounded on DATETIMES, not DATES. It is not tied to
						' LOG_HEAD by RELNO in this mode.
						sSql = sSql & " WHERE "
						
						sSql = sSql & " DATETIMES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATETIMES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)

					Case 14
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 9

						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"

						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					' As in mode 3, CHISTORY rows carrying the fixed date literal in CAL_DATE_PC
					' are matched on DATES, and the rest are matched on CAL_DATE_PC.
					Case 5
						sSql = "DELETE"
						sSql = sSql & " FROM CHISTORY"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND CAL_DATE_PC = #12/31/1899#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM CHISTORY"
						sSql = sSql & " WHERE "
						sSql = sSql & " CAL_DATE_PC >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND CAL_DATE_PC < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND CAL_DATE_PC <> #12/31/1899#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT"
						sSql = sSql & " WHERE "
						sSql = sSql & " TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND ITEM = 1"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 6
						sSql = "DELETE"
						sSql = sSql & " FROM BUMP"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						' BUMP uses the same split on DATE_PC: rows holding the fixed date literal
						' are matched on DATES, and others on DATE_PC.
						sSql = sSql & " AND DATE_PC = #12/31/1899#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM BUMP"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATE_PC >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATE_PC < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND DATE_PC <> #12/31/1899#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT"
						sSql = sSql & " WHERE "
						sSql = sSql & " TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND ITEM = 0"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 7
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_EVENT"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM TROUBLE_EVENT"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM POWER_EVENT"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
					Case 16
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & LVM_HISTORY_ID_COL
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						' In this mode the LVM_HISTORY_ID_COL and 13 headers also go through
						' getTrendFolder, unlike in modes 2, 3 and 4.
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SNAPSHOT"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 18
						sSql = "DELETE"
						sSql = sSql & " FROM LOG_HEAD"
						sSql = sSql & " WHERE TYPES =" & 13
						sSql = sSql & " AND DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM LEAK"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					Case 20
						sSql = "DELETE"
						sSql = sSql & " FROM ALARM_CHECK"
						sSql = sSql & " WHERE "
						sSql = sSql & " DATES >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND DATES < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
						sSql = "DELETE"
						sSql = sSql & " FROM SDMRESULT"
						sSql = sSql & " WHERE "
						sSql = sSql & " TIMEDATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND TIMEDATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						sSql = sSql & " AND ITEM = 2"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
						
					' SETTING_EVENT is again bounded on CHANGE_DATE.
					Case 21
						sSql = "DELETE"
						sSql = sSql & " FROM SETTING_EVENT"
						sSql = sSql & " WHERE "
						sSql = sSql & " CHANGE_DATE >= #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
							"# AND CHANGE_DATE < #" & _
							Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
						
						delOLEDBOpenConnection.ExecuteSql(sSql)
				End Select
			ElseIf historyType = 6 Then
				' Mode 6 clears one whole month in every table, with no type or sequence filter.
				' It applies the same date columns and fixed-date splits as the per-type month
				' cases.
				sSql = "DELETE"
				sSql = sSql & " FROM LOG_HEAD"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				getTrendFolder(delOLEDBOpenConnection, sSql, varFiles)
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM INTERVAL_EVENT"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATETIMES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATETIMES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM CHISTORY"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				sSql = sSql & " AND CAL_DATE_PC = #12/31/1899#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM CHISTORY"
				sSql = sSql & " WHERE "
				sSql = sSql & " CAL_DATE_PC >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND CAL_DATE_PC < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				sSql = sSql & " AND CAL_DATE_PC <> #12/31/1899#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM BUMP"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				sSql = sSql & " AND DATE_PC = #12/31/1899#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM BUMP"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATE_PC >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATE_PC < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				sSql = sSql & " AND DATE_PC <> #12/31/1899#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM ALARM_EVENT"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM TROUBLE_EVENT"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM POWER_EVENT"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM SNAPSHOT"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM LEAK"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM ALARM_CHECK"
				sSql = sSql & " WHERE "
				sSql = sSql & " DATES >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND DATES < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				' Without an ITEM condition, all SDMRESULT rows of the month go, whatever their
				' ITEM value.
				sSql = "DELETE"
				sSql = sSql & " FROM SDMRESULT"
				sSql = sSql & " WHERE "
				sSql = sSql & " TIMEDATE >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND TIMEDATE < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
				
				sSql = "DELETE"
				sSql = sSql & " FROM SETTING_EVENT"
				sSql = sSql & " WHERE "
				sSql = sSql & " CHANGE_DATE >= #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1), "s").Substring(0, 10) & _
					"# AND CHANGE_DATE < #" & _
					Format(New DateTime(CInt(sMonth.Substring(0, 4)), CInt(sMonth.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
				
				delOLEDBOpenConnection.ExecuteSql(sSql)
			End If
			
			' All DELETEs become durable together here. Files are removed only after this point,
			' so an exception before the commit leaves them on disk.
			delOLEDBOpenConnection.CommitTrans()
			
			If Not varFiles Is Nothing Then
				For I = 0 To varFiles.GetUpperBound(0)
					' Dir returns an empty string for a missing file, so paths that are already
					' gone are skipped instead of making Kill raise.
					If Dir(varFiles(I), FileAttribute.Normal) <> "" Then
						Kill(varFiles(I))
					End If
				Next I
			End If

			' The flag is True only while the tree is rebuilt from the database. The reselection
			' loop below runs with it back at False.
			m_DoNotExec = True
			RefreshHistoryTree()
			m_DoNotExec = False
			
			nodes = tvwHistory.Nodes
			
			' Walks the original path one segment at a time, at each tree level finding the node
			' with that text, then selecting and expanding it. For example, "A\B" selects root "A"
			' and then child "B".
			Do While selectedNodeStartDate <> ""
				
				If InStr(selectedNodeStartDate, "\") > 0 Then
					nodeStr = selectedNodeStartDate.Substring(0, InStr(selectedNodeStartDate, "\") - 1)
					' InStr's 1-based position equals the 0-based index of the character after the
					' backslash, so this Substring keeps exactly the remaining path.
					selectedNodeStartDate = selectedNodeStartDate.Substring(InStr(selectedNodeStartDate, "\"))
				Else
					nodeStr = selectedNodeStartDate
					selectedNodeStartDate = ""
				End If
				
				' A negative result means that segment no longer exists after the rebuild, for
				' example because its last rows were deleted. The list view is then cleared and
				' the walk stops at the deepest node still found.
				ItemID = g_ClsOther.GetTreeViewNodeIndex(nodes, nodeStr)
				If ItemID < 0 Then
					lvwHistory.Clear()
					Exit Do
				End If
				
				' Each found node becomes the selection, so the deepest surviving node on the old
				' path ends up selected and expanded.
				tvwHistory.SelectedNode = nodes(ItemID)
				tvwHistory.SelectedNode.Expand()
				nodes = tvwHistory.SelectedNode.Nodes
			Loop 
			
			
			
			' The completion text is looked up by key through g_ClsAppMessage and shown only after
			' the commit, file removal and tree refresh have all succeeded.
			pReturn = g_ClsAppMessage.GetMessage("Message593")
			MessageBox.Show(pReturn, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			
		Finally
			
			' Runs on success and on failure alike. The connection is Nothing only when the
			' failure happened before it was created.
			If Not delOLEDBOpenConnection Is Nothing Then
				delOLEDBOpenConnection.Disconnect()
			End If
			
			' Pairs with the wait cursor set before the Try, so the default cursor returns even
			' when an exception escapes.
			Cursor.Current = Cursors.Default
		End Try
	End Sub
#End Region

End Class
