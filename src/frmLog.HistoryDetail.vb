' Fills the history detail area (lhdHeader) for the entry selected in tvwHistory and lvwHistory.
' The log type comes from a folder caption in the tree path. That type picks the header query, the
' panels and labels to show, and a second UNION ALL query that returns one row per enabled sensor
' slot, ordered by slot number. Header fields go into lhdHeader text boxes and properties, and
' sensor rows become lvwSensor items whose columns depend on the type; for one type the current
' value is read from a binary trend file. Afterwards the columns get equal widths, one sensor item
' may be removed outside the development environment, and mnuHeaderSetup runs, with the database
' connection released in a Finally block.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports DockingE2.General
#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form


#Region "Converted Viewed ver2.1.0"

    ''' <summary>
    ''' Expects a selected node in tvwHistory and at least one selected row in lvwHistory. With no
    ''' selected node, reading FullPath throws a NullReferenceException, and SelectedItems(0) throws
    ''' when nothing is selected in the list. Each call rebuilds the detail view from scratch:
    ''' header fields are overwritten, lvwSensor is cleared, and both are refilled from the database
    ''' row whose key sits in the selected list row.
    ''' </summary>
    Private Sub RefreshHistoryDetail()
        Dim LogDate As Date
        Dim iLogType As Integer
        Dim iA1H As Integer
        Dim iRelNo As Integer
        Dim vFolderId As String
        Dim vNames As String
        Dim vSerialNo As String
        Dim sJudge As String
        Dim sListModel As String
        Dim sLogNo As String
        ' Set only in the calibration branch, from the CAL_DATE_PC column, and used to find the
        ' matching ALARM_CHECK row.
        Dim sCALDate As String = ""
        ' FullPath joins node texts with the tree's PathSeparator, which defaults to a backslash;
        ' the splitting below relies on that same backslash.
        Dim sFullPath As String = tvwHistory.SelectedNode.FullPath
        Dim sNote As String

        Dim iCount As Integer
        Dim iFULL As Integer
        Dim iUL As Integer
        Dim iWARNING As Integer
        Dim iALARM As Integer
        Dim iALARMH As Integer
        Dim iDIGIT As Integer
        Dim iPOINT As Integer
        Dim iLast As Single
        Dim iUnit As Integer
        Dim iSENSOR As Integer
        Dim iGasno As Integer
        Dim iMODE As Integer
        Dim iSTS As Integer

        Dim iRatio As Integer
        Dim iIRHIFS As Integer
        Dim iIRHICHG As Integer
        Dim iIRHIPNT As Integer
        Dim iIRHIUNIT As Integer

        Dim iAPPLIED As Integer
        Dim iAPPLIED_ZERO As Integer
        Dim iBEFORE_ZERO As Integer
        Dim iAFTER_ZERO As Integer

        Dim iJUDGE As Integer
        Dim iZERO_JUDGE As Integer

        Dim iTWA As Integer
        Dim iSTEL As Integer

        Dim iBEFORE_CAL As Integer
        Dim iAFTER_CAL As Integer
        Dim iRESULT As Integer
        Dim iCONCENTRATION As Integer

        Dim iMINVAL As Integer
        Dim iMAXVAL As Integer
        Dim iAVR As Integer
        Dim iMinDATE As Integer
        Dim iMaxDATE As Integer
        Dim iLunchBreak As Integer

        ' Chosen per calibration row from the LUNCHBREAK column (0, 1 or 2 give -173, -174 or
        ' -175) and passed to catData and UnitStr in place of the fixed -173 used by the other
        ' types. Any other LUNCHBREAK value leaves the value from the previous row, or 0 on the
        ' first row.
        Dim iReg As Short
        ' Passed to catFS, catData and UnitStr for every formatted value. The loop sets it to 0 at
        ' the start of each row for every log type except 8.
        Dim iCOU As Integer
        ' Counts failed calibration rows: error rows (negative FULLSCALE) and rows without an
        ' after-calibration value. Only a count of zero re-enables the certificate button after
        ' the loop.
        Dim iFailCnt As Integer
        Dim sResult As String
        Dim sIRHIFS As String
        Dim sSNAPVAL As String
        Dim SnapDataSts As Integer
        Dim iZeroJudge As Integer
        Dim fUpperLimit As Single
        Dim fValue As Single
        Dim fTrendValue As Single
        Dim iFileNo As Integer
        Dim iDataPos As Integer
        Dim lvwItem As ListViewItem
        Dim lvwSubItem As ListViewItem.ListViewSubItem
        Dim iCol As Integer
        Dim iItem As Integer


        ' Clears all seven warning and alarm slots (indices 0 to 6) and the SdmUsb flag first, so
        ' nothing left from the previous selection shows if this selection does not refill them.
        For iCount = 0 To 6
            lhdHeader.Warning(iCount) = ""
            lhdHeader.Alarm(iCount) = ""
        Next iCount
        lhdHeader.SdmUsb = 0

        ' With rdbType checked the folder caption is the second-to-last path segment, otherwise
        ' the last one. InStrRev gives a 1-based position, so it doubles as the 0-based index just
        ' after the backslash. For "A\B\C" the last backslash is at 4: Substring(0, 3) gives
        ' "A\B", and Mid from position 3 gives "B". Without rdbType, Substring(4) gives "C".
        If rdbType.Checked = True Then
            vFolderId = sFullPath.Substring(0, InStrRev(sFullPath, "\") - 1)
            vFolderId = Mid(vFolderId, InStrRev(vFolderId, "\") + 1)
        Else
            vFolderId = sFullPath.Substring(InStrRev(sFullPath, "\"))
        End If


        ' Maps the localized folder caption to the numeric log type used by every later branch: 4,
        ' 1, 2, 6, 5, 7, 8 or 9. Three captions leave the method at once, before any database
        ' access. A caption that matches nothing leaves iLogType at 0, and then only the generic
        ' date label below applies.
        Select Case vFolderId
            Case g_ClsAppMessage.GetMessage("String061")
                iLogType = 4

            Case g_ClsAppMessage.GetMessage("String062")
                iLogType = 1

            Case g_ClsAppMessage.GetMessage("String063")
                iLogType = 2

            Case g_ClsAppMessage.GetMessage("String064")
                iLogType = 6

            Case g_ClsAppMessage.GetMessage("String065")
                Return

            Case g_ClsAppMessage.GetMessage("String233")
                Return
            Case g_ClsAppMessage.GetMessage("String234")
                Return
            Case g_ClsAppMessage.GetMessage("String066")
                iLogType = 5

            Case g_ClsAppMessage.GetMessage("String069")
                iLogType = 7

            Case g_ClsAppMessage.GetMessage("String070")
                iLogType = 8

            Case g_ClsAppMessage.GetMessage("String080")
                iLogType = 9

        End Select

        ' The selected list row supplies the record key (LVM_HISTORY_ID_COL), names (column 1),
        ' model (column 4), date (column 5) and judge (column 6). The key is matched against SEQNO
        ' or ID in every query below. With Option Strict Off the key text converts to Integer
        ' implicitly, and text that is not numeric throws an InvalidCastException.
        iRelNo = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_ID_COL).Text
        vNames = lvwHistory.SelectedItems(0).SubItems(1).Text
        sLogNo = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_LOGNO_COL).Text
        ' This list date is a placeholder: for every type except 4 and 7 it is replaced further
        ' down by the LOG_DATE value read from the database.
        LogDate = CDateFinland(lvwHistory.SelectedItems(0).SubItems(5).Text, False)
        sListModel = lvwHistory.SelectedItems(0).SubItems(4).Text
        sJudge = lvwHistory.SelectedItems(0).SubItems(6).Text

        ' Declared outside the Try so the Finally block can see it. If the constructor throws,
        ' clsDB stays Nothing and Finally skips Disconnect.
        Dim clsDB As OleDbCon = Nothing
        Try
            ' Every query in this method runs on this one connection, which stays open until the
            ' Finally block.
            clsDB = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            Dim reader As OleDbDataReader
            Dim rsAlarm As OleDbDataReader


            Dim strSQL As String
            With lhdHeader

                strSQL = ""
                ' Builds the header query. Types 1, 4, 7, 8 and 9 all read LOG_HEAD, 2 reads
                ' CHISTORY, 6 reads BUMP, and 5 reads IDS keyed by ID instead of SEQNO. Each query
                ' renames its date column to LOG_DATE so the shared code below can read it by one
                ' name whatever the table.
                Select Case iLogType
                    Case 1, 4, 7, 8, 9
                        strSQL = "SELECT"
                        strSQL = strSQL & " SERIALNO, STATIONID, USERID, DATES AS LOG_DATE,"
                        ' INTERVAL, NAMES and LAST are bracketed so the SQL engine reads them as
                        ' column names rather than keywords.
                        strSQL = strSQL & " DCOUNT, [INTERVAL], FOLDERID, [NAMES], [LAST], A1H, MODEL"
                        strSQL = strSQL & " FROM LOG_HEAD"
                        strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo)
                    Case 2
                        strSQL = "SELECT"
                        strSQL = strSQL & " SERIALNO, STATIONID, USERID, DATES AS LOG_DATE, RELNO, CAL_DATE_PC, TEMPERATURE, HUMIDITY"
                        strSQL = strSQL & " FROM CHISTORY"
                        strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo)
                    Case 6
                        strSQL = "SELECT"
                        strSQL = strSQL & " SERIALNO, STATIONID, USERID, DATES AS LOG_DATE"
                        strSQL = strSQL & " FROM BUMP"
                        strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo)

                    Case 5
                        strSQL = "SELECT"
                        strSQL = strSQL & " SERIALNO, STATIONID, USERID, LOAD_DATE AS LOG_DATE, [NOTE], OPERATOR"
                        strSQL = strSQL & " FROM IDS "
                        strSQL = strSQL & " WHERE ID = " & CStr(iRelNo)

                End Select

                ' Date label by type: 1 uses String106, 4 and 7 use String107, 2, 6, 8 and 9 use
                ' String108, and anything else, including 5, uses String068.
                If iLogType = 1 Then
                    .lblDateTime.Text = g_ClsAppMessage.GetMessage("String106")
                ElseIf iLogType = 4 Or iLogType = 7 Then
                    .lblDateTime.Text = g_ClsAppMessage.GetMessage("String107")
                ElseIf iLogType = 2 Or iLogType = 6 Or iLogType = 8 Or iLogType = 9 Then
                    .lblDateTime.Text = g_ClsAppMessage.GetMessage("String108")
                Else
                    .lblDateTime.Text = g_ClsAppMessage.GetMessage("String068")
                End If

                ' Only the first row of the header result is read; the key selects a single
                ' record.
                reader = clsDB.SelectSql(strSQL)

                Dim vModel As String = ""
                reader.Read()
                Dim strTrendFilePath As String = ""
                Dim argvFolderId As Integer
                Dim argvNames As Integer
                Dim vReg As String
                ' Only for the trend type (1). vFolderId and vNames, which so far held the tree
                ' caption and list text, are replaced by the stored FOLDERID and NAMES. These,
                ' with SERIALNO and MODEL, make up the trend file path read per sensor in the
                ' display loop.
                If iLogType = 1 Then
                    iA1H = reader.GetValue(reader.GetOrdinal("A1H"))
                    argvFolderId = reader.GetOrdinal("FOLDERID")
                    argvNames = reader.GetOrdinal("NAMES")

                    vFolderId = reader.GetValue(argvFolderId)
                    vNames = reader.GetValue(argvNames)
                    vSerialNo = reader.GetValue(reader.GetOrdinal("SERIALNO"))
                    vModel = reader.GetValue(reader.GetOrdinal("MODEL"))
                    vReg = getSuffix(vModel)

                    ' Path layout: main file name of the data location + "_Trend\" + serial
                    ' (trimmed, passed through ValideName) + "\" + folder (through SwitchRL) + "\"
                    ' + names (through ValideName) + the suffix getSuffix returns for the model.
                    ' For main name M, serial "S1 ", folder F, names N and suffix X, the shape is
                    ' M_Trend\S1\F'\N'X, where F' and N' are what SwitchRL and ValideName return.
                    strTrendFilePath = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & _
                                           modTrendFile.ValideName(Trim(vSerialNo)) & "\" & g_ClsOther.SwitchRL(vFolderId) & _
                                           "\" & modTrendFile.ValideName(vNames) & vReg
                End If

                ' SERIALNO is assigned as read, while STATIONID and USERID go through
                ' DBNull2NullStr before reaching the text boxes.
                .txtSerialNo.Text = reader.GetValue(reader.GetOrdinal("SERIALNO"))
                .txtStationID.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(reader.GetOrdinal("STATIONID")))
                .txtUserID.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(reader.GetOrdinal("USERID")))

                ' Types 4 and 7 show a range "start to end". A LAST value of 1/1/1900 is treated
                ' as no end, so the text stops after "to ". Other types show one date and store it
                ' in LogDate. The calibration branch copies LogDate into CalDate below, so this
                ' assignment must stay ahead of that branch. Format "G" uses the current culture's
                ' general date and time pattern.
                If iLogType = 4 Or iLogType = 7 Then
                    iA1H = reader.GetValue(reader.GetOrdinal("A1H"))
                    If reader.GetValue(reader.GetOrdinal("LAST")) <> #1/1/1900# Then
                        .txtDateTime.Text = Format(reader.GetValue(reader.GetOrdinal("LOG_DATE")), "G") & " to " & Format(reader.GetValue(reader.GetOrdinal("LAST")), "G")
                    Else
                        .txtDateTime.Text = Format(reader.GetValue(reader.GetOrdinal("LOG_DATE")), "G") & " to "
                    End If
                Else
                    LogDate = reader.GetValue(reader.GetOrdinal("LOG_DATE"))
                    .txtDateTime.Text = Format(LogDate, "G")
                End If


                ' Sets panels, print state and header properties by type. LogType is set to 2 for
                ' type 7, 3 for 8, 4 for 9, 0 for 2 and 1 for 6; types 1, 4 and 5 leave LogType at
                ' whatever it held before. Print is hidden for 1, 4 and 5.
                Select Case iLogType
                    Case 1, 4
                        .pnlOperator.Visible = False
                        .pnlPrint.Visible = False
                        .pnlHistoryDetailTrend.Visible = True
                        .lblSampleInterval.Text = g_ClsAppMessage.GetMessage("String113")
                        ' These two text boxes are read back as numbers when the trend branch
                        ' builds its sensor query, so they must be filled here first.
                        .txtSampleCount.Text = reader.GetValue(reader.GetOrdinal("DCOUNT"))
                        .lblSampleCount.Visible = True
                        .txtSampleCount.Visible = True
                        .txtSampleInterval.Text = reader.GetValue(reader.GetOrdinal("INTERVAL"))
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True

                    Case 7
                        .pnlOperator.Visible = False
                        .pnlPrint.Visible = True
                        .btnPrint.Enabled = True
                        .LogType = 2
                        .pnlHistoryDetailTrend.Visible = True
                        .lblSampleCount.Visible = False
                        .txtSampleCount.Visible = False
                        .lblSampleInterval.Text = g_ClsAppMessage.GetMessage("String110")
                        .txtSampleInterval.Text = reader.GetValue(reader.GetOrdinal("INTERVAL"))
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True

                    Case 8
                        .pnlOperator.Visible = False
                        .pnlPrint.Visible = True
                        .btnPrint.Enabled = True
                        .LogType = 3
                        .pnlHistoryDetailTrend.Visible = False
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True
                    Case 9
                        .pnlOperator.Visible = False
                        .pnlPrint.Visible = True
                        .btnPrint.Enabled = True
                        .LogType = 4
                        .pnlHistoryDetailTrend.Visible = False
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True

                    ' Calibration record: copies the record identifiers, judge, date (the LOG_DATE
                    ' read above), temperature and humidity onto the header. The certificate
                    ' button starts enabled here; an error row in the sensor loop can switch it
                    ' off, and the end of the loop switches it on again when nothing failed.
                    Case 2

                        .pnlOperator.Visible = False
                        .pnlHistoryDetailTrend.Visible = False
                        .pnlPrint.Visible = True
                        .btnPrint.Enabled = True
                        .LogType = 0
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True
                        .btnCertificate.Enabled = True
                        .RELNO = reader.GetValue(reader.GetOrdinal("RELNO"))
                        .SEQNO = iRelNo
                        .GeneralJudge = sJudge
                        .CalDate = LogDate
                        .Temperature = reader.GetValue(reader.GetOrdinal("TEMPERATURE"))
                        .Humidity = reader.GetValue(reader.GetOrdinal("HUMIDITY"))

                        'alarm light judge
                        sCALDate = reader.GetValue(reader.GetOrdinal("CAL_DATE_PC"))
                        ' The alarm and buzzer check is matched by serial number and by the PC
                        ' calibration date stored with this record.
                        vSerialNo = reader.GetValue(reader.GetOrdinal("SERIALNO"))
                        ' Apostrophes in the serial are doubled to fit inside the quoted literal,
                        ' e.g. AB'1 becomes 'AB''1'. The date is parsed by CDateFinland and
                        ' written between # delimiters in LocaleDateFormat, the date literal form
                        ' this SQL dialect expects.
                        strSQL = " SELECT LIGHT, BUZZER " & _
                                "FROM ALARM_CHECK " & _
                                "WHERE SERIALNO = '" & Replace(vSerialNo, "'", "''") & "' " & _
                                "AND DATE_PC = #" & Format(CDateFinland(sCALDate, True), LocaleDateFormat) & "#"
                        rsAlarm = clsDB.SelectSql(strSQL)
                        ' Only the first matching ALARM_CHECK row counts. A true LIGHT or BUZZER
                        ' value shows PASS and a false one FAIL. With no matching row both judges
                        ' show "*****".
                        If rsAlarm.Read() Then
                            .AlarmJudge = IIf(rsAlarm.GetValue(0), "PASS", "FAIL")
                            .BuzzerJudge = IIf(rsAlarm.GetValue(1), "PASS", "FAIL")
                        Else
                            .AlarmJudge = "*****"
                            .BuzzerJudge = "*****"
                        End If
                        rsAlarm.Close()

                    Case 6
                        .pnlOperator.Visible = False
                        .pnlHistoryDetailTrend.Visible = False
                        .pnlPrint.Visible = True
                        .btnPrint.Enabled = True
                        .LogType = 1
                        .txtMemo.Visible = False
                        .lvwSensor.Visible = True

                    ' IDS entry: there are no sensors to list, so operator and note are shown
                    ' instead. lvwSensor gets one column and is hidden. That column also keeps the
                    ' width loop at the end from dividing by zero, since the second query is
                    ' skipped for this type and adds no columns.
                    Case 5 'Ids History
                        .pnlPrint.Visible = False
                        .pnlHistoryDetailTrend.Visible = False
                        .pnlOperator.Visible = True
                        .txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(reader.GetOrdinal("OPERATOR")))
                        sNote = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(reader.GetOrdinal("NOTE")))
                        reader.Close()

                        .lvwSensor.Clear()
                        .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String067"), 500, HorizontalAlignment.Center)
                        .txtMemo.Visible = True
                        .lvwSensor.Visible = False
                        .txtMemo.Text = sNote
                End Select
                ' The header reader is closed before the variable is reused for the sensor query.
                reader.Close()
                ' Every type except 5 fetches per-sensor rows with a second query and lists them
                ' in lvwSensor.
                If (iLogType <> 5) Then
                    '---------------------------------------------------------------------------------------
                    Select Case iLogType
                        ' One SELECT per sensor slot 1..MAX_SENSOR_CNT, joined with UNION ALL.
                        ' Each renames its GASn columns to shared aliases so all branches have
                        ' matching columns, and adds its slot number as GASNO. The ENABLE test
                        ' drops disabled slots, so only enabled sensors yield rows. With two slots
                        ' and key 7 the text reads "SELECT ... 1 AS GASNO FROM LOG_HEAD WHERE
                        ' SEQNO = 7 AND GAS1ENABLE <> 0  UNION ALL SELECT ... 2 AS GASNO ... ORDER
                        ' BY GASNO".
                        Case 4, 7
                            sSNAPVAL = ""
                            strSQL = ""
                            For iCount = 1 To MAX_SENSOR_CNT
                                ' sSNAPVAL is empty on the first pass and " UNION ALL "
                                ' afterwards, so the separator lands only between SELECTs, never
                                ' before the first one.
                                strSQL = strSQL & sSNAPVAL
                                strSQL = strSQL & "SELECT"
                                strSQL = strSQL & " GAS" & iCount & "NAME AS SENSOR ,"
                                strSQL = strSQL & " GAS" & iCount & "FULL AS FULLSCALE ,"
                                strSQL = strSQL & " GAS" & iCount & "UPPERLIMIT AS UPPERLIMIT ,"
                                strSQL = strSQL & " GAS" & iCount & "DESIT AS DIGIT ,"
                                strSQL = strSQL & " GAS" & iCount & "POINT AS POINT ,"
                                strSQL = strSQL & " GAS" & iCount & "UNIT AS UNIT ,"
                                strSQL = strSQL & " GAS" & iCount & "AVR AS AVR ,"
                                strSQL = strSQL & " GAS" & iCount & "MAX AS MAXVAL ,"
                                strSQL = strSQL & " GAS" & iCount & "MIN AS MINVAL ,"
                                strSQL = strSQL & " GAS" & iCount & "WARNING AS WARNING ,"
                                strSQL = strSQL & " GAS" & iCount & "ALARM AS ALARM ,"
                                strSQL = strSQL & " GAS" & iCount & "THIRD AS ALARM_H ,"
                                strSQL = strSQL & " GAS" & iCount & "TWA AS TWA ,"
                                strSQL = strSQL & " GAS" & iCount & "STEL AS STEL ,"
                                strSQL = strSQL & " GAS" & iCount & "MAXDATE AS MAXDATE ,"
                                strSQL = strSQL & " GAS" & iCount & "MINDATE AS MINDATE ,"
                                strSQL = strSQL & " GAS" & iCount & "RATIO AS RATIO ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIFS AS IRHIFS ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHICHG AS IRHICHG ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIPNT AS IRHIPNT ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIUNIT AS IRHIUNIT ,"
                                strSQL = strSQL & iCount & " AS GASNO"
                                strSQL = strSQL & " FROM LOG_HEAD"
                                ' The WHERE clause ends with a space, which keeps the ORDER BY
                                ' appended after the loop from running into the last condition.
                                strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo) & " AND GAS" & CStr(iCount) & "ENABLE <> 0 "
                                sSNAPVAL = " UNION ALL "
                            Next iCount
                            strSQL = strSQL & "ORDER BY GASNO"
                        ' Snapshot rows come from SNAPSHOT, keyed by RELNO rather than SEQNO. They
                        ' carry the stored value (VALD) and status (STS) instead of thresholds.
                        Case 8
                            sSNAPVAL = ""
                            strSQL = ""
                            For iCount = 1 To MAX_SENSOR_CNT
                                strSQL = strSQL & sSNAPVAL
                                strSQL = strSQL & "SELECT"
                                strSQL = strSQL & " GAS" & iCount & "NAME AS SENSOR ,"
                                strSQL = strSQL & " GAS" & iCount & "FULL AS FULLSCALE ,"
                                strSQL = strSQL & " GAS" & iCount & "DESIT AS DIGIT ,"
                                strSQL = strSQL & " GAS" & iCount & "POINT AS POINT ,"
                                strSQL = strSQL & " GAS" & iCount & "UNIT AS UNIT ,"
                                strSQL = strSQL & " GAS" & iCount & "ENABLE AS ENABLE ,"
                                strSQL = strSQL & " GAS" & iCount & "VAL AS VALD ,"
                                strSQL = strSQL & " GAS" & iCount & "STS AS STS ,"
                                strSQL = strSQL & iCount & " AS GASNO"
                                strSQL = strSQL & " FROM SNAPSHOT"
                                strSQL = strSQL & " WHERE RELNO = " & CStr(iRelNo) & " AND GAS" & CStr(iCount) & "ENABLE <> 0 "
                                sSNAPVAL = " UNION ALL "
                            Next iCount
                            strSQL = strSQL & "ORDER BY GASNO"
                        ' Leak records use gas slot 1 only, with no ENABLE filter. They also
                        ' return MODE, which becomes the second column header in the display loop.
                        Case 9
                            strSQL = ""
                            strSQL = strSQL & "SELECT"
                            strSQL = strSQL & " GAS1NAME AS SENSOR ,"
                            strSQL = strSQL & " GAS1FULL AS FULLSCALE ,"
                            strSQL = strSQL & " GAS1DESIT AS DIGIT ,"
                            strSQL = strSQL & " GAS1POINT AS POINT ,"
                            strSQL = strSQL & " GAS1UNIT AS UNIT ,"
                            strSQL = strSQL & " GAS1ENABLE AS ENABLE ,"
                            strSQL = strSQL & " GAS1VAL AS VALD ,"
                            strSQL = strSQL & " GAS1STS AS STS ,"
                            strSQL = strSQL & " MODE ,"
                            strSQL = strSQL & " 1 AS GASNO"
                            strSQL = strSQL & " FROM LEAK"
                            strSQL = strSQL & " WHERE RELNO = " & CStr(iRelNo)

                        ' Trend type: like the 4/7 query but without average, min, max and their
                        ' dates, because the current value for each sensor comes from the trend
                        ' file instead.
                        Case 1
                            Dim count As Integer
                            Dim interval As Integer

                            count = .txtSampleCount.Text
                            interval = .txtSampleInterval.Text
                            sSNAPVAL = ""
                            strSQL = ""
                            For iCount = 1 To MAX_SENSOR_CNT
                                strSQL = strSQL & sSNAPVAL
                                strSQL = strSQL & "SELECT"
                                strSQL = strSQL & " GAS" & iCount & "NAME AS SENSOR ,"
                                strSQL = strSQL & " GAS" & iCount & "FULL AS FULLSCALE ,"
                                strSQL = strSQL & " GAS" & iCount & "UPPERLIMIT AS UPPERLIMIT ,"
                                strSQL = strSQL & " GAS" & iCount & "DESIT AS DIGIT ,"
                                strSQL = strSQL & " GAS" & iCount & "POINT AS POINT ,"
                                strSQL = strSQL & " GAS" & iCount & "UNIT AS UNIT ,"
                                strSQL = strSQL & " GAS" & iCount & "WARNING AS WARNING ,"
                                strSQL = strSQL & " GAS" & iCount & "ALARM AS ALARM ,"
                                strSQL = strSQL & " GAS" & iCount & "THIRD AS ALARM_H ,"
                                strSQL = strSQL & " GAS" & iCount & "TWA AS TWA ,"
                                strSQL = strSQL & " GAS" & iCount & "STEL AS STEL ,"
                                strSQL = strSQL & " GAS" & iCount & "RATIO AS RATIO ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIFS AS IRHIFS ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHICHG AS IRHICHG ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIPNT AS IRHIPNT ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIUNIT AS IRHIUNIT ,"

                                strSQL = strSQL & iCount & " AS GASNO"
                                strSQL = strSQL & " FROM LOG_HEAD"
                                strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo) & " AND GAS" & CStr(iCount) & "ENABLE <> 0 "
                                sSNAPVAL = " UNION ALL "
                            Next iCount
                            strSQL = strSQL & "ORDER BY GASNO"

                        ' Calibration: CHISTORY (c) is joined to LOG_HEAD (h) through c.RELNO =
                        ' h.SEQNO. Sensor rows are kept only for enabled slots whose BEFORE value
                        ' is not -101 and when PROCESS_ERR is 0. A single query therefore yields
                        ' either sensor rows or, through the extra SELECT after the loop, the
                        ' error row, never both.
                        Case 2
                            '-------------------------------------------------------------------------------
                            sSNAPVAL = ""
                            strSQL = ""
                            For iCount = 1 To MAX_SENSOR_CNT
                                strSQL = strSQL & sSNAPVAL
                                strSQL = strSQL & "SELECT"
                                strSQL = strSQL & " c.GAS" & iCount & "NAME AS SENSOR ,"
                                strSQL = strSQL & " c.GAS" & iCount & "FULL AS FULLSCALE ,"
                                strSQL = strSQL & " c.GAS" & iCount & "DESIT AS DIGIT ,"
                                strSQL = strSQL & " c.GAS" & iCount & "POINT AS POINT ,"
                                strSQL = strSQL & " c.GAS" & iCount & "UNIT AS UNIT ,"
                                strSQL = strSQL & " c.GAS" & iCount & "RATIO AS RATIO ,"
                                strSQL = strSQL & " c.GAS" & iCount & "BEFORE AS BEFORE_CAL ,"
                                strSQL = strSQL & " c.GAS" & iCount & "AFTER AS AFTER_CAL ,"
                                strSQL = strSQL & iCount & " AS GASNO ,"
                                strSQL = strSQL & " c.GAS" & iCount & "_IRHIFS AS IRHIFS ,"
                                strSQL = strSQL & " c.GAS" & iCount & "_IRHICHG AS IRHICHG ,"
                                strSQL = strSQL & " c.GAS" & iCount & "_IRHIPNT AS IRHIPNT ,"
                                strSQL = strSQL & " c.GAS" & iCount & "_IRHIUNIT AS IRHIUNIT ,"
                                strSQL = strSQL & " c.LUNCHBREAK,"
                                strSQL = strSQL & " c.GAS" & iCount & "WARNING AS WARNING ,"
                                strSQL = strSQL & " c.GAS" & iCount & "ALARM AS ALARM, "
                                strSQL = strSQL & " c.GAS" & iCount & "THIRD AS THIRD, "
                                strSQL = strSQL & " c.GAS" & iCount & "APPLIED AS APPLIED, "
                                strSQL = strSQL & " c.GAS" & iCount & "JUDGE AS JUDGE, "
                                strSQL = strSQL & " c.GAS" & iCount & "APPLIED_ZERO AS APPLIED_ZERO, "
                                strSQL = strSQL & " c.GAS" & iCount & "ZERO_JUDGE AS ZERO_JUDGE, "
                                strSQL = strSQL & " c.GAS" & iCount & "BEFORE_ZERO AS BEFORE_ZERO, "
                                strSQL = strSQL & " c.GAS" & iCount & "AFTER_ZERO AS AFTER_ZERO "
                                strSQL = strSQL & " FROM CHISTORY c, LOG_HEAD h"
                                ' Comparing against exactly -101 means only other values reach the
                                ' display loop. That loop also shows "---" for BEFORE values below
                                ' -101.
                                strSQL = strSQL & " WHERE c.RELNO = h.SEQNO AND c.SEQNO = " & CStr(iRelNo) & " AND c.GAS" & CStr(iCount) & "ENABLE <> 0 AND GAS" & CStr(iCount) & "BEFORE <>" & CStr(-101) & _
                                        " AND PROCESS_ERR = 0 "

                                sSNAPVAL = " UNION ALL "
                            Next iCount

                            ' Extra branch for a failed process: it returns a row only when
                            ' PROCESS_ERR is negative. UNION ALL matches columns by position, so
                            ' this SELECT must keep the same number and order of columns as the
                            ' sensor SELECTs above. Any column added to one must be added to the
                            ' other.
                            strSQL = strSQL & sSNAPVAL
                            strSQL = strSQL & "SELECT"
                            strSQL = strSQL & " '' AS SENSOR,"
                            ' The error code travels in the FULLSCALE column. The display loop
                            ' treats a negative FULLSCALE as an error row and maps the code to a
                            ' message, and GASNO 0 sorts this row first.
                            strSQL = strSQL & " PROCESS_ERR AS FULLSCALE,"
                            strSQL = strSQL & " '' AS DIGIT ,"
                            strSQL = strSQL & " '' AS POINT ,"
                            strSQL = strSQL & " '' AS UNIT ,"
                            strSQL = strSQL & " '' AS RATIO ,"
                            strSQL = strSQL & " '' AS BEFORE_CAL ,"
                            strSQL = strSQL & " '' AS AFTER_CAL ,"
                            strSQL = strSQL & " 0 AS GASNO,"
                            strSQL = strSQL & " 0 AS IRHIFS ,"
                            strSQL = strSQL & " 0 AS IRHICHG ,"
                            strSQL = strSQL & " 0 AS IRHIPNT ,"
                            strSQL = strSQL & " 0 AS IRHIUNIT ,"
                            strSQL = strSQL & " LUNCHBREAK,"
                            strSQL = strSQL & " 0 AS WARNING ,"
                            strSQL = strSQL & " 0 AS ALARM, "
                            strSQL = strSQL & " 0 AS THIRD, "
                            strSQL = strSQL & " 0 AS APPLIED, "
                            strSQL = strSQL & " 0 AS JUDGE, "
                            strSQL = strSQL & " 0 AS APPLIED_ZERO, "
                            strSQL = strSQL & " 0 AS ZERO_JUDGE, "
                            strSQL = strSQL & " 0 AS BEFORE_ZERO, "
                            strSQL = strSQL & " 0 AS AFTER_ZERO "
                            strSQL = strSQL & " FROM CHISTORY"
                            strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo) & " AND PROCESS_ERR < 0 "

                            strSQL = strSQL & "ORDER BY GASNO"

                        ' Bump test: same pattern as calibration, on table BUMP without a join.
                        ' BEFORE is exposed as CONCENTRATION and AFTER as TEST_RESULT, and the
                        ' error row fills JUDGE with an empty string.
                        Case 6
                            '-------------------------------------------------------------------------------
                            sSNAPVAL = ""
                            strSQL = ""
                            For iCount = 1 To MAX_SENSOR_CNT
                                strSQL = strSQL & sSNAPVAL
                                strSQL = strSQL & "SELECT"
                                strSQL = strSQL & " GAS" & iCount & "NAME AS SENSOR ,"
                                strSQL = strSQL & " GAS" & iCount & "FULL AS FULLSCALE ,"
                                strSQL = strSQL & " GAS" & iCount & "DESIT AS DIGIT ,"
                                strSQL = strSQL & " GAS" & iCount & "POINT AS POINT ,"
                                strSQL = strSQL & " GAS" & iCount & "UNIT AS UNIT ,"
                                strSQL = strSQL & " GAS" & iCount & "RATIO AS RATIO ,"
                                strSQL = strSQL & " GAS" & iCount & "BEFORE AS CONCENTRATION ,"
                                strSQL = strSQL & " GAS" & iCount & "AFTER AS TEST_RESULT ,"
                                strSQL = strSQL & iCount & " AS GASNO ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIFS AS IRHIFS ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHICHG AS IRHICHG ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIPNT AS IRHIPNT ,"
                                strSQL = strSQL & " GAS" & iCount & "_IRHIUNIT AS IRHIUNIT ,"
                                strSQL = strSQL & " GAS" & iCount & "JUDGE AS JUDGE "
                                strSQL = strSQL & " FROM BUMP"
                                strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo) & " AND GAS" & CStr(iCount) & "ENABLE <> 0 AND GAS" & CStr(iCount) & "BEFORE <>" & CStr(-101) & _
                                        " AND PROCESS_ERR = 0 "

                                sSNAPVAL = " UNION ALL "
                            Next iCount

                            strSQL = strSQL & sSNAPVAL
                            strSQL = strSQL & "SELECT"
                            strSQL = strSQL & " '' AS SENSOR,"
                            strSQL = strSQL & " PROCESS_ERR AS FULLSCALE,"
                            strSQL = strSQL & " '' AS DIGIT ,"
                            strSQL = strSQL & " '' AS POINT ,"
                            strSQL = strSQL & " '' AS UNIT ,"
                            strSQL = strSQL & " '' AS RATIO ,"
                            strSQL = strSQL & " '' AS CONCENTRATION ,"
                            strSQL = strSQL & " '' AS TEST_RESULT ,"
                            strSQL = strSQL & " 0 AS GASNO,"
                            strSQL = strSQL & " 0 AS IRHIFS ,"
                            strSQL = strSQL & " 0 AS IRHICHG ,"
                            strSQL = strSQL & " 0 AS IRHIPNT ,"
                            strSQL = strSQL & " 0 AS IRHIUNIT ,"
                            strSQL = strSQL & " '' AS JUDGE "
                            strSQL = strSQL & " FROM BUMP"
                            strSQL = strSQL & " WHERE SEQNO = " & CStr(iRelNo) & " AND PROCESS_ERR < 0 "

                            strSQL = strSQL & "ORDER BY GASNO"
                    End Select

                    ' The same reader variable now holds the sensor rows; the ordinals below are
                    ' looked up once, before the loop reads them.
                    reader = clsDB.SelectSql(strSQL)

                    ' ListView.Clear removes columns as well as items, so each selection rebuilds
                    ' its own set of columns below.
                    .lvwSensor.Clear()
                    iSENSOR = reader.GetOrdinal("SENSOR")
                    iUnit = reader.GetOrdinal("UNIT")
                    iDIGIT = reader.GetOrdinal("DIGIT")
                    iPOINT = reader.GetOrdinal("POINT")

                    Select Case iLogType
                        Case 4, 7
                            ' Initial column width is form width / 6.05, e.g. 1210 gives 200. The
                            ' loop after the sensor rows sets every column to an equal share of
                            ' the client width, so these widths only last until then.
                            Dim FormWidth As Short = CShort(.Width / 6.05)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String081"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String082"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String083"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String084"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String085"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String086"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String183"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String184"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String186"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String045"), FormWidth, HorizontalAlignment.Center)

                            ' The last header depends on the A1H flag read from the header row: 1
                            ' selects String144, any other value String044. These 11 columns
                            ' match, in order, the item text plus the ten subitems the loop adds
                            ' for types 4 and 7.
                            If iA1H = 1 Then
                                .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String144"), FormWidth, HorizontalAlignment.Center)
                            Else
                                .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String044"), FormWidth, HorizontalAlignment.Center)
                            End If
                            iAVR = reader.GetOrdinal("AVR")
                            iMINVAL = reader.GetOrdinal("MINVAL")
                            iMAXVAL = reader.GetOrdinal("MAXVAL")
                            iMinDATE = reader.GetOrdinal("MINDATE")
                            iMaxDATE = reader.GetOrdinal("MAXDATE")

                            iWARNING = reader.GetOrdinal("WARNING")
                            iALARM = reader.GetOrdinal("ALARM")
                            iALARMH = reader.GetOrdinal("ALARM_H")
                            iSTEL = reader.GetOrdinal("STEL")
                            iTWA = reader.GetOrdinal("TWA")

                            iFULL = reader.GetOrdinal("FULLSCALE")
                            iUL = reader.GetOrdinal("UPPERLIMIT")
                            iRatio = reader.GetOrdinal("RATIO")

                            iIRHIFS = reader.GetOrdinal("IRHIFS")
                            iIRHICHG = reader.GetOrdinal("IRHICHG")
                            iIRHIPNT = reader.GetOrdinal("IRHIPNT")
                            iIRHIUNIT = reader.GetOrdinal("IRHIUNIT")

                            iGasno = reader.GetOrdinal("GASNO")

                        ' Seven columns: sensor, current trend value, then warning, alarm, high
                        ' alarm, STEL and TWA, matching the six subitems added per row in the
                        ' trend branch.
                        Case 1
                            Dim FormWidth As Short = CShort(.Width / 6.05)

                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String181"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String185"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String183"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String184"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String186"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String045"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String044"), FormWidth, HorizontalAlignment.Center)

                            iFULL = reader.GetOrdinal("FULLSCALE")
                            iUL = reader.GetOrdinal("UPPERLIMIT")

                            iWARNING = reader.GetOrdinal("WARNING")
                            iALARM = reader.GetOrdinal("ALARM")
                            iALARMH = reader.GetOrdinal("ALARM_H")
                            iSTEL = reader.GetOrdinal("STEL")
                            iTWA = reader.GetOrdinal("TWA")
                            iRatio = reader.GetOrdinal("RATIO")

                            iIRHIFS = reader.GetOrdinal("IRHIFS")
                            iIRHICHG = reader.GetOrdinal("IRHICHG")
                            iIRHIPNT = reader.GetOrdinal("IRHIPNT")
                            iIRHIUNIT = reader.GetOrdinal("IRHIUNIT")

                            iGasno = reader.GetOrdinal("GASNO")

                        ' Only four columns: sensor, before, after and PASS/FAIL. Each calibration
                        ' row adds further subitems (thresholds, zero values, zero judge, applied
                        ' value), which are stored in the item but have no column to show them in.
                        Case 2
                            Dim FormWidth As Short
                            FormWidth = CShort(.Width / 4.05)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String091"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String092"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String093"), FormWidth, HorizontalAlignment.Center)

                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String098"), FormWidth, HorizontalAlignment.Center)

                            iFULL = reader.GetOrdinal("FULLSCALE")

                            iBEFORE_CAL = reader.GetOrdinal("BEFORE_CAL")
                            iAFTER_CAL = reader.GetOrdinal("AFTER_CAL")

                            iLunchBreak = reader.GetOrdinal("LUNCHBREAK")
                            iGasno = reader.GetOrdinal("GASNO")

                            iRatio = reader.GetOrdinal("RATIO")
                            iIRHIFS = reader.GetOrdinal("IRHIFS")
                            iIRHICHG = reader.GetOrdinal("IRHICHG")
                            iIRHIPNT = reader.GetOrdinal("IRHIPNT")
                            iIRHIUNIT = reader.GetOrdinal("IRHIUNIT")

                            iWARNING = reader.GetOrdinal("WARNING")
                            iALARM = reader.GetOrdinal("ALARM")
                            ' In the calibration query the high alarm column is named THIRD, not
                            ' ALARM_H as in the log queries, so the same iALARMH variable points
                            ' to it here.
                            iALARMH = reader.GetOrdinal("THIRD")
                            iAPPLIED = reader.GetOrdinal("APPLIED")
                            iJUDGE = reader.GetOrdinal("JUDGE")
                            iAPPLIED_ZERO = reader.GetOrdinal("APPLIED_ZERO")
                            iZERO_JUDGE = reader.GetOrdinal("ZERO_JUDGE")
                            iBEFORE_ZERO = reader.GetOrdinal("BEFORE_ZERO")
                            iAFTER_ZERO = reader.GetOrdinal("AFTER_ZERO")

                        ' Four columns, in the order the bump rows fill them: sensor, test result,
                        ' concentration, judge.
                        Case 6
                            Dim FormWidth As Short
                            FormWidth = CShort(.Width / 4.05)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String101"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String103"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String104"), FormWidth, HorizontalAlignment.Center)

                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String105"), FormWidth, HorizontalAlignment.Center)

                            iFULL = reader.GetOrdinal("FULLSCALE")
                            iRatio = reader.GetOrdinal("RATIO")

                            iRESULT = reader.GetOrdinal("TEST_RESULT")
                            iCONCENTRATION = reader.GetOrdinal("CONCENTRATION")
                            iJUDGE = reader.GetOrdinal("JUDGE")

                        Case 8
                            Dim FormWidth As Short = CShort(.Width / 3.05)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String101"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String116"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String117"), FormWidth, HorizontalAlignment.Center)
                            iFULL = reader.GetOrdinal("FULLSCALE")
                            ' iLast is a Single holding the VALD ordinal; the loop turns it back
                            ' into an index with CInt.
                            iLast = reader.GetOrdinal("VALD")
                            iSTS = reader.GetOrdinal("STS")

                        ' The third header is left blank, and the second is replaced in the loop
                        ' by the record's MODE value.
                        Case 9
                            Dim FormWidth As Short = CShort(.Width / 3.05)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String101"), FormWidth, HorizontalAlignment.Left)
                            .lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String116"), FormWidth, HorizontalAlignment.Center)
                            .lvwSensor.Columns.Add("", FormWidth, HorizontalAlignment.Center)
                            iFULL = reader.GetOrdinal("FULLSCALE")
                            iLast = reader.GetOrdinal("VALD")
                            iMODE = reader.GetOrdinal("MODE")

                    End Select


                    ' Reset before the loop, so only failures in this record count toward the
                    ' certificate decision after it.
                    iFailCnt = 0


                    While reader.Read
                        ' iCOU starts each row at 0 for every type except 8.
                        If iLogType <> 8 Then iCOU = 0

                        Select Case iLogType

                            Case 4, 7
                                ' CSng cannot convert DBNull, so a missing upper limit becomes
                                ' -101 first. That value is then passed to CheckGasFullScale_ and
                                ' MinusOverCheck for every reading in this row.
                                fUpperLimit = CSng(IIf(reader.GetValue(iUL) Is System.DBNull.Value, -101, reader.GetValue(iUL)))
                                ' When the row has IR high range data (IRHIFS not -101), the
                                ' sensor title gets a suffix "/change unit(full scale unit)". With
                                ' IRHICHG 5, IRHIFS 100 and unit "%", formatted without decimals,
                                ' it reads "/5%(100%)".
                                If reader.GetValue(iIRHIFS) <> -101 Then
                                    sIRHIFS = "/" & Format(reader.GetValue(iIRHICHG), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iIRHIPNT)))) & reader.GetValue(iIRHIUNIT) & "(" & Format(reader.GetValue(iIRHIFS), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iIRHIPNT)))) & reader.GetValue(iIRHIUNIT) & ")"
                                Else
                                    sIRHIFS = ""
                                End If

                                ' In types 4 and 7 a Temperature row gets no list item: Exit
                                ' Select leaves this row's branch and the loop moves on to the
                                ' next row. Types 1, 8 and 9 list Temperature under its plain
                                ' name.
                                If reader.GetValue(iSENSOR) <> "Temperature" Then
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")" & sIRHIFS)
                                Else
                                    Exit Select
                                End If

                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iAVR
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(-173, g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iAVR)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), fUpperLimit)
                                ' The average goes through GasValueAtFormat (decimal point, full
                                ' scale from catFS, IR high range arguments), then catData, then
                                ' CheckGasFullScale_ against the full scale and upper limit. The
                                ' unit is appended only when the result is still numeric, so any
                                ' non-numeric text CheckGasFullScale_ returns is shown without a
                                ' unit.
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iAVR)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iMINVAL
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(-173, g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iMINVAL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), fUpperLimit)
                                ' Unlike the average, minimum and maximum also pass through
                                ' MinusOverCheck with the row's upper limit before the unit is
                                ' added.
                                sResult = CStr(g_ClsOther.MinusOverCheck(sResult, fUpperLimit))
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iMINVAL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iMAXVAL
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(-173, g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iMAXVAL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), fUpperLimit)
                                sResult = CStr(g_ClsOther.MinusOverCheck(sResult, fUpperLimit))
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iMAXVAL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iMinDATE, iMaxDATE
                                '--------------------------------------------------------------------------------------------------------------------------

                                If reader.GetValue(iMinDATE) Is System.DBNull.Value Then
                                    ' Time of the minimum, and below of the maximum: DBNull shows
                                    ' "---", the 1/1/1900 value shows "*****", and any other date
                                    ' uses the general "G" pattern.
                                    lvwItem.SubItems.Add("---")
                                ElseIf reader.GetValue(iMinDATE) = #1/1/1900# Then
                                    lvwItem.SubItems.Add("*****")
                                Else
                                    lvwItem.SubItems.Add(Format(reader.GetValue(iMinDATE), "G"))
                                End If


                                If reader.GetValue(iMaxDATE) Is System.DBNull.Value Then
                                    lvwItem.SubItems.Add("---")
                                ElseIf reader.GetValue(iMaxDATE) = #1/1/1900# Then
                                    lvwItem.SubItems.Add("*****")
                                Else
                                    lvwItem.SubItems.Add(Format(reader.GetValue(iMaxDATE), "G"))
                                End If


                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iWARNING
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iWARNING)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                ' Thresholds (warning, alarm, high alarm, STEL, TWA) skip the full
                                ' scale check. They are formatted by GasValueAtFormat alone, and
                                ' get a unit when the result is numeric.
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iWARNING)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)
                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iALARM
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iALARM)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iALARM)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)
                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iALARMH
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iALARMH)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iALARMH)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)
                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iSTEL
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iSTEL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iSTEL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)
                                '--------------------------------------------------------------------------------------------------------------------------
                                ' iTWA
                                '--------------------------------------------------------------------------------------------------------------------------
                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iTWA)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iTWA)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                            ' Snapshot rows: Temperature keeps its plain name, and other sensors
                            ' show name, formatted full scale and unit.
                            Case 8
                                If reader.GetValue(iSENSOR) <> "Temperature" Then
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")")
                                Else
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR))
                                End If
                                ' Without this, ListView draws every subitem in the item's own
                                ' style and the BackColor set on the status cell below would not
                                ' appear.
                                lvwItem.UseItemStyleForSubItems = False

                                ' The stored value is checked against the full scale with upper
                                ' limit 0. If it stays numeric it is reformatted with -101 for
                                ' full scale and every IR argument, and the unit is appended with
                                ' no space between.
                                sResult = g_ClsOther.CheckGasFullScale_(CStr(reader.GetValue(CInt(iLast))), CSng(reader.GetValue(iFULL)), 0)
                                If IsNumericComma(sResult) Then
                                    sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(CInt(iLast))), CInt(reader.GetValue(iPOINT)), -101, -101, -101, -101, "", False)
                                    sResult = sResult & reader.GetValue(iUnit)
                                End If
                                lvwItem.SubItems.Add(sResult)

                                ' STS is mapped through SnapDataSts. The mapped value is shown as
                                ' a number, and EventColor turns it into the cell's background.
                                SnapDataSts = g_ClsOther.SnapDataSts(CInt(reader.GetValue(iSTS)))
                                lvwSubItem = lvwItem.SubItems.Add(g_ClsOther.GasValueAtFormat(CSngComma(SnapDataSts), CInt(reader.GetValue(iPOINT)), -101, -101, -101, -101, "", False))
                                lvwSubItem.BackColor = g_ClsOther.EventColor(SnapDataSts)

                            Case 9
                                ' Each leak row writes its MODE value into the second column
                                ' header, so with several rows the last one read decides it.
                                .lvwSensor.Columns(1).Text = CStr(reader.GetValue(iMODE))

                                If reader.GetValue(iSENSOR) <> "Temperature" Then
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")")
                                Else
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR))
                                End If

                                lvwItem.UseItemStyleForSubItems = False

                                sResult = g_ClsOther.CheckGasFullScale_(CStr(reader.GetValue(CInt(iLast))), CSng(reader.GetValue(iFULL)), 0)
                                If IsNumericComma(sResult) Then
                                    sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(CInt(iLast))), CInt(reader.GetValue(iPOINT)), -101, -101, -101, -101, "", False)
                                    sResult = sResult & reader.GetValue(iUnit)
                                Else
                                    ' A result of OVER, in any letter case, gets the full scale
                                    ' and unit in brackets: full scale 100 with unit ppm gives
                                    ' "OVER (100ppm)".
                                    If UCase(sResult) = "OVER" Then sResult = sResult & (" (" & reader.GetValue(iFULL) & reader.GetValue(iUnit) & ")")
                                End If
                                lvwItem.SubItems.Add(sResult)

                            ' Trend rows take their current value from the trend file rather than
                            ' from the query, and that value is then formatted the same way as the
                            ' 4/7 minimum and maximum.
                            Case 1
                                fUpperLimit = CSng(IIf(reader.GetValue(iUL) Is System.DBNull.Value, -101, reader.GetValue(iUL)))
                                ' DBNull2Zero turns a missing IRHIFS into 0, which differs from
                                ' -101, so the IR suffix is still built in that case.
                                If Not (g_ClsStringHandler.DBNull2Zero(reader.GetValue(iIRHIFS)) = -101) Then
                                    sIRHIFS = "/" & Format(reader.GetValue(iIRHICHG), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iIRHIPNT)))) & reader.GetValue(iIRHIUNIT) & "(" & Format(reader.GetValue(iIRHIFS), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iIRHIPNT)))) & reader.GetValue(iIRHIUNIT) & ")"
                                Else
                                    sIRHIFS = ""
                                End If

                                If reader.GetValue(iSENSOR) <> "Temperature" Then
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")" & sIRHIFS)
                                Else
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR))
                                End If

                                ' The trend file is opened read-only in binary mode for each
                                ' sensor row and closed right after the read, under a file number
                                ' FreeFile hands out. A missing file makes FileOpen throw, which
                                ' leaves the method through the Finally block.
                                iFileNo = FreeFile()
                                FileOpen(iFileNo, strTrendFilePath, OpenMode.Binary, OpenAccess.Read)
                                ' Start offset for GetData: 181 when isGW3 accepts the model read
                                ' from the header, otherwise 361.
                                If isGW3(vModel) Then
                                    iDataPos = 181
                                Else
                                    iDataPos = 361
                                End If
                                ' GetData gets the offset, the open file, this row's slot number
                                ' (GASNO) and fTrendValue; the lines after it format fTrendValue
                                ' as the current value.
                                modTrendFile.GetData(iDataPos, iFileNo, CInt(reader.GetValue(iGasno)), fTrendValue)
                                FileClose(iFileNo)

                                sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(-173, g_ClsOther.GasValueAtFormat(fTrendValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), fUpperLimit)
                                ' Same MinusOverCheck step as for the 4/7 minimum and maximum,
                                ' using the row's upper limit.
                                sResult = CStr(g_ClsOther.MinusOverCheck(sResult, fUpperLimit))
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fTrendValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iWARNING)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iWARNING)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iALARM)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iALARM)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iALARMH)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iALARMH)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iSTEL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iSTEL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                                sResult = g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iTWA)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, CSng(reader.GetValue(iTWA)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                lvwItem.SubItems.Add(sResult)

                            ' A negative FULLSCALE marks the process error row built by the extra
                            ' SELECT. It counts as a failure, turns the certificate button off,
                            ' and shows "---" in the first three cells followed by a message.
                            Case 2
                                If reader.GetValue(iFULL) < 0 Then
                                    iFailCnt = iFailCnt + 1

                                    .btnCertificate.Enabled = False

                                    lvwItem = .lvwSensor.Items.Add("---")
                                    lvwItem.SubItems.Add("---")
                                    lvwItem.SubItems.Add("---")
                                    ' Error code to message: -4 flow, -5 communication, -6 zero
                                    ' calibration, -7 timeout, -8 N2 calibration. Any other
                                    ' negative code shows SYSTEM ERROR, e.g. -7 shows "TIMEOUT".
                                    Select Case CInt(reader.GetValue(iFULL))
                                        Case -4
                                            lvwItem.SubItems.Add("INSUFFICIENT FLOW")
                                        Case -5
                                            lvwItem.SubItems.Add("COMMUNICATION ERROR")
                                        Case -6
                                            lvwItem.SubItems.Add("ZERO CALIBRATION FAIL")
                                        Case -7
                                            lvwItem.SubItems.Add("TIMEOUT")
                                        Case -8
                                            lvwItem.SubItems.Add("N2 CALIBRATION FAIL")
                                        Case Else
                                            lvwItem.SubItems.Add("SYSTEM ERROR")
                                    End Select

                                Else
                                    ' LUNCHBREAK picks the mode value handed to catData and
                                    ' UnitStr for the before and after readings. The thresholds
                                    ' and zero values below keep using -173.
                                    Select Case reader.GetValue(iLunchBreak)
                                        Case 0
                                            iReg = -173
                                        Case 1
                                            iReg = -174
                                        Case 2
                                            iReg = -175
                                    End Select

                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")")

                                    ' A before value of -101 or lower shows "---". Exactly -101 is
                                    ' already excluded by the query, so only lower values arrive
                                    ' here.
                                    If reader.GetValue(iBEFORE_CAL) <= -101 Then
                                        lvwItem.SubItems.Add("---")
                                    Else
                                        sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(iReg, g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iBEFORE_CAL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), 0)
                                        If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(iReg, iCOU, CSng(reader.GetValue(iBEFORE_CAL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                        lvwItem.SubItems.Add(sResult)
                                    End If

                                    ' PASS or FAIL here depends on the after value alone: -101 or
                                    ' lower shows "---" and FAIL and counts a failure, and any
                                    ' higher value shows the reading and PASS.
                                    If reader.GetValue(iAFTER_CAL) <= -101 Then
                                        lvwItem.SubItems.Add("---")
                                        lvwItem.SubItems.Add("FAIL")
                                        iFailCnt = iFailCnt + 1
                                    Else
                                        sResult = g_ClsOther.CheckGasFullScale_(CStr(g_ClsOther.catData(iReg, g_ClsOther.GasValueAtFormat(CSng(reader.GetValue(iAFTER_CAL)), CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False), iCOU, True)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), 0)
                                        If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(iReg, iCOU, CSng(reader.GetValue(iAFTER_CAL)), CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                        lvwItem.SubItems.Add(sResult)
                                        lvwItem.SubItems.Add("PASS")
                                    End If

                                    ' iWARNING
                                    fValue = CSng(IIf(reader.GetValue(iWARNING) Is System.DBNull.Value, -101, reader.GetValue(iWARNING)))
                                    ' Each of these values treats DBNull as -101 before
                                    ' formatting. A non-numeric result has its "-----" placeholder
                                    ' replaced with "*****"; a numeric one gets the unit.
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        sResult = Replace(sResult, "-----", "*****")
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iALARM
                                    fValue = CSng(IIf(reader.GetValue(iALARM) Is System.DBNull.Value, -101, reader.GetValue(iALARM)))
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        sResult = Replace(sResult, "-----", "*****")
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iALARMH
                                    fValue = CSng(IIf(reader.GetValue(iALARMH) Is System.DBNull.Value, -101, reader.GetValue(iALARMH)))
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        sResult = Replace(sResult, "-----", "*****")
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iAPPLIED_ZERO
                                    fValue = CSng(IIf(reader.GetValue(iAPPLIED_ZERO) Is System.DBNull.Value, -101, reader.GetValue(iAPPLIED_ZERO)))
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        ' For the applied zero gas, a CO2 sensor that reports OVER
                                        ' shows "N2(100vol%)" instead. Other sensors keep OVER
                                        ' unchanged, and other non-numeric results get the "*****"
                                        ' placeholder.
                                        If sResult = "OVER" Then
                                            If reader.GetValue(iSENSOR) = "CO2" Then sResult = "N2(100vol%)"
                                        Else
                                            sResult = Replace(sResult, "-----", "*****")
                                        End If
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iBEFORE_ZERO
                                    fValue = CSng(IIf(reader.GetValue(iBEFORE_ZERO) Is System.DBNull.Value, -101, reader.GetValue(iBEFORE_ZERO)))
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        sResult = Replace(sResult, "-----", "*****")
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iAFTER_ZERO
                                    fValue = CSng(IIf(reader.GetValue(iAFTER_ZERO) Is System.DBNull.Value, -101, reader.GetValue(iAFTER_ZERO)))
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then
                                        sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    Else
                                        sResult = Replace(sResult, "-----", "*****")
                                    End If
                                    lvwItem.SubItems.Add(sResult)

                                    ' iZERO_JUDGE
                                    iZeroJudge = CInt(IIf(reader.GetValue(iZERO_JUDGE) Is System.DBNull.Value, -101, reader.GetValue(iZERO_JUDGE)))
                                    ' Zero judge codes: 1 is FAIL and 2 is PASS. Any other value,
                                    ' including DBNull (mapped to -101), shows "*****".
                                    If iZeroJudge = 1 Then
                                        lvwItem.SubItems.Add("FAIL")
                                    ElseIf iZeroJudge = 2 Then
                                        lvwItem.SubItems.Add("PASS")
                                    Else
                                        lvwItem.SubItems.Add("*****")
                                    End If

                                    ' iAPPLIED
                                    fValue = CSng(IIf(reader.GetValue(iAPPLIED) Is System.DBNull.Value, -101, reader.GetValue(iAPPLIED)))
                                    ' The applied concentration gets the unit when numeric, but
                                    ' unlike the values above its non-numeric text is not
                                    ' rewritten.
                                    sResult = g_ClsOther.GasValueAtFormat(fValue, CInt(reader.GetValue(iPOINT)), g_ClsOther.catFS(CSng(reader.GetValue(iFULL)), iCOU), CSng(reader.GetValue(iIRHICHG)), CInt(reader.GetValue(iIRHIPNT)), CSng(reader.GetValue(iIRHIFS)), "", False)
                                    If IsNumericComma(sResult) Then sResult = sResult & g_ClsOther.UnitStr(-173, iCOU, fValue, CSng(reader.GetValue(iFULL)), CStr(reader.GetValue(iIRHIUNIT)), CStr(reader.GetValue(iUnit)), False)
                                    lvwItem.SubItems.Add(sResult)
                                    ' Each valid calibration row copies the model from the
                                    ' selected list row onto the header.
                                    .Model = sListModel
                                End If

                            Case 6 '--- Bump
                                ' Bump error rows use the same code-to-message table as
                                ' calibration. Unlike calibration, they do not count failures or
                                ' touch the certificate button.
                                If reader.GetValue(iFULL) < 0 Then
                                    lvwItem = .lvwSensor.Items.Add("---")
                                    lvwItem.SubItems.Add("---")
                                    lvwItem.SubItems.Add("---")
                                    Select Case CInt(reader.GetValue(iFULL))
                                        Case -4
                                            lvwItem.SubItems.Add("INSUFFICIENT FLOW")
                                        Case -5
                                            lvwItem.SubItems.Add("COMMUNICATION ERROR")
                                        Case -6
                                            lvwItem.SubItems.Add("ZERO CALIBRATION FAIL")
                                        Case -7
                                            lvwItem.SubItems.Add("TIMEOUT")
                                        Case -8
                                            lvwItem.SubItems.Add("N2 CALIBRATION FAIL")
                                        Case Else
                                            lvwItem.SubItems.Add("SYSTEM ERROR")
                                    End Select
                                Else
                                    lvwItem = .lvwSensor.Items.Add(reader.GetValue(iSENSOR) & "(" & Format(reader.GetValue(iFULL), g_ClsOther.GasValueFormat(CInt(reader.GetValue(iPOINT)))) & reader.GetValue(iUnit) & ")")

                                    ' A test result of -101 or lower shows "---". Otherwise it is
                                    ' formatted by DigitToFormat2 with the row's DIGIT value and
                                    ' checked against the full scale. Bump values get their unit
                                    ' after a space, unlike the other types.
                                    If reader.GetValue(iRESULT) <= -101 Then
                                        lvwItem.SubItems.Add("---")
                                    Else
                                        sResult = g_ClsOther.CheckGasFullScale_(g_ClsOther.DigitToFormat2(CSng(reader.GetValue(iRESULT)), CSng(reader.GetValue(iDIGIT))), CSng(reader.GetValue(iFULL)), 0)
                                        If IsNumericComma(sResult) Then sResult = sResult & (" " & reader.GetValue(iUnit))
                                        lvwItem.SubItems.Add(sResult)
                                    End If

                                    If reader.GetValue(iCONCENTRATION) <= -101 Then
                                        lvwItem.SubItems.Add("---")
                                    Else
                                        sResult = g_ClsOther.DigitToFormat2(CSng(reader.GetValue(iCONCENTRATION)), CSng(reader.GetValue(iDIGIT)))
                                        If IsNumericComma(sResult) Then sResult = sResult & (" " & reader.GetValue(iUnit))
                                        lvwItem.SubItems.Add(sResult)
                                        ' JUDGE 2 shows PASS and any other value FAIL. The judge
                                        ' cell is added only when a concentration exists, so a row
                                        ' without one ends one cell short.
                                        If reader.GetValue(iJUDGE) = 2 Then
                                            lvwItem.SubItems.Add("PASS")
                                        Else
                                            lvwItem.SubItems.Add("FAIL")
                                        End If
                                    End If
                                End If

                        End Select
                    End While
                    reader.Close()

                    ' The button was enabled when the header was filled, and only an error row
                    ' switches it off. Here it is switched on again when no failure of either kind
                    ' was counted.
                    If iLogType = 2 AndAlso iFailCnt = 0 Then
                        .btnCertificate.Enabled = True
                    End If

                End If

                ' Every column gets the same share of the list's client width, e.g. 600 pixels
                ' over 4 columns gives 150 each. This replaces the widths passed to Columns.Add
                ' above.
                Dim szClient As Size = .lvwSensor.ClientSize
                Dim ColumnWidth As Integer = szClient.Width \ .lvwSensor.Columns.Count
                For iCol = 0 To .lvwSensor.Columns.Count - 1
                    .lvwSensor.Columns(iCol).Width = ColumnWidth
                Next iCol

                '------------------------------------------------------------------------------------
                ' RemoveH2_COH2
                '------------------------------------------------------------------------------------
                If iLogType <> 2 Then
                    ' Calibration lists are left as they are. For other types, outside the
                    ' development environment, the first item whose text contains "H2_CO-H2" is
                    ' removed. Exit For stops the loop after that one removal, so the shifted
                    ' indices never matter. With Option Strict Off, the position InStr returns
                    ' combines bitwise with Not g_DevEnv, and any nonzero result counts as a
                    ' match.
                    For iItem = 0 To .lvwSensor.Items.Count - 1
                        If (Not g_DevEnv) And InStr(.lvwSensor.Items(iItem).Text, "H2_CO-H2") Then
                            .lvwSensor.Items(iItem).Remove()
                            Exit For
                        End If
                    Next iItem
                End If
            End With

            ' Runs after the detail is filled and while the connection is still open.
            mnuHeaderSetup()

        Finally
            ' Runs on success and on any exception; with no Catch, exceptions still reach the
            ' caller after the connection is released.
            If Not clsDB Is Nothing Then clsDB.Disconnect()
        End Try

    End Sub
#End Region

End Class
