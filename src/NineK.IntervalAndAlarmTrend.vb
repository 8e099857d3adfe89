' Loads an instrument's interval log into a log database and reads alarm trend records from a
' flash dump file into trend files. InsertInterval calls CheckDuplicate first, then inserts one
' Log_Head row and one Interval_Event row per event, each event row linked back through RelNo.
' CheckDuplicate looks up an existing Log_Head row and also resets mError, setting it when the
' trend file cannot be opened for read/write, so it must run before mError is read.
' AlarmTrendFileRead walks header sectors inside one sub-transaction, parses each header with
' SetHeader and writes that header's samples through SetAlarmData before InsertAlarmTrend records
' the header.
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.Station
Imports DockingE2.General
Imports DockingE2.BaseCommunication


Partial Public Class NineK
    Inherits DockingE2.BaseDevice

    Private Sub InsertInterval(ByVal logOleDB As DockingE2.General.OleDbCon)
        Dim i, j As Int32
        Dim tfname As String
        Dim tfno As Int64, seqno As Int64
        Dim tSql As String
        Dim bIrHi, bLowO2 As Boolean
        Dim tRs As Object
        Dim tStr As String
        Dim tmp, tmp1, tmp2, tmp3, tmp4, tmpevt As Integer
        Dim tStrg As String
        Dim SN() As String
        Dim T() As Int32
        Dim LocalRamNum As StructureCommandResponse9
        Dim iLoop As Int32       'Loop index
        Dim iStop As Int32               'Index Stop value
        ' When Sampling is 1 and BarHole is False, nothing is inserted and m_lastinterval is left
        ' unchanged.
        If GasBase.Sampling = 1 And GasBase.BarHole = False Then
            Return
        End If
        ' Or does not short-circuit but evaluates left to right, so CheckDuplicate runs (and
        ' resets or sets mError) before mError is read; a result of zero or more is an existing
        ' SEQNO, so the insert is skipped.
        If Not (CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadInterval) >= 0 Or mError = True) Then

            ' Counts events that have an IR-high code on some gas and no low reading on gases 2 to
            ' 4; these are later subtracted from Dcount.
            mUnitEventCount = 0
            For i = 0 To mEventCount - 1
                bIrHi = False : bLowO2 = False
                tmpevt = GasEvents(i).Gas1Event
                ' These hex literals fit in 32 bits, so they are negative Integer values and the
                ' comparisons are signed.
                If tmpevt = &HFFFFFF53 Then
                    bIrHi = True
                ElseIf tmpevt = &HFFFFFF52 Then
                    bIrHi = True
                ElseIf tmpevt = &HFFFFFF51 Then
                    bIrHi = True
                ElseIf tmpevt = &HFFFFFF77 Then
                    bIrHi = True
                End If
                tmp2 = GasEvents(i).Gas2Event
                ' The equality test must come before the less-than test: &HFFFFFF77 is also below
                ' &HFFFFFF9B, so reversing the order would flag it as low instead of IR-high.
                If tmp2 = &HFFFFFF77 Then
                    bIrHi = True
                ElseIf tmp2 < &HFFFFFF9B Then
                    bLowO2 = True
                End If
                tmp3 = GasEvents(i).Gas3Event
                If tmp3 = &HFFFFFF77 Then
                    bIrHi = True
                ElseIf tmp3 < &HFFFFFF9B Then
                    bLowO2 = True
                End If
                tmp4 = GasEvents(i).Gas4Event
                If tmp4 = &HFFFFFF77 Then
                    bIrHi = True
                ElseIf tmp4 < &HFFFFFF9B Then
                    bLowO2 = True
                End If
                If bIrHi = True And bLowO2 = False Then
                    mUnitEventCount = mUnitEventCount + 1
                End If
            Next i
            If GasBase.Names <> "" Then
                ' This path is built the same way in CheckDuplicate and AlarmTrendFileRead; all
                ' three must stay identical, or the count is taken from a different file than the
                ' one that was probed and written.
                tfname = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                tfno = FreeFile()
                FileOpen(tfno, tfname, OpenMode.Binary, OpenAccess.Read)
                ' Treats the trend file as 32-byte records, then adds the events that were not
                ' excluded. Example: a 3200-byte file, 10 events and 2 excluded events give 100 +
                ' 8 = 108. LOF / 32 is a floating-point division, so CLng rounds when the size is
                ' not a multiple of 32.
                GasBase.Dcount = CLng(LOF(tfno) / 32 + mEventCount - mUnitEventCount)
                ' FileClose takes a ParamArray of file numbers, so the single number is wrapped in
                ' an array.
                T = New Int32() {tfno}
                FileClose(T)
            Else
                GasBase.Dcount = mEventCount - mUnitEventCount
            End If
            ' The next head key is one past the current maximum; on an empty table MAX returns
            ' DBNull and numbering starts at 1.
            tSql = "SELECT MAX(SEQNO)+1"
            tSql = tSql & " FROM Log_Head"
            tRs = logOleDB.SelectSqlScalar(tSql)
            If tRs Is DBNull.Value Then
                seqno = 1
            Else
                seqno = CType(tRs, Int64)
            End If


            tSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            tSql = tSql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            tSql = tSql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            tSql = tSql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            tSql = tSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            tSql = tSql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            tSql = tSql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            tSql = tSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            tSql = tSql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            tSql = tSql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            tSql = tSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit,"
            tSql = tSql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            tSql = tSql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            tSql = tSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit,"
            tSql = tSql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            tSql = tSql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            tSql = tSql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,Gas6UpperLimit,"
            tSql = tSql & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            tSql = tSql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            tSql = tSql & ") Values ("
            tSql = tSql & seqno & ","

            ' Empty text becomes a single space, and embedded quotes are doubled so the value
            ' stays inside its SQL string literal.
            tSql = tSql & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            ' Dates are written between # marks as date literals, in LocaleDateFormat, the same
            ' format CheckDuplicate uses to match Dates.
            tSql = tSql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            tSql = tSql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            ' The same ChkNullsQuotes/ChkNulls helpers and lengths are used in CheckDuplicate's
            ' WHERE clause, so a stored row compares equal on a later run.
            tSql = tSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            tSql = tSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            tSql = tSql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' This Sampling-to-Types mapping (0 to 1, else 9) must stay the same as the
            ' interval branch of CheckDuplicate.
            If GasBase.Sampling = 0 Then
                tSql = tSql & 1 & ","
            Else
                tSql = tSql & 9 & ","
            End If
            tSql = tSql & "'" & Replace(Model, "'", "''") & "',"
            tSql = tSql & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            tSql = tSql & GasBase.Interval & ","
            tSql = tSql & GasBase.Sampling & ","

            tSql = tSql & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            tSql = tSql & GasBase.Dcount & ","
            tSql = tSql & GasBase.LunchBreak & ","
            tSql = tSql & GasBase.LEL_lo & ","
            tSql = tSql & GasBase.LEL_hi & ","
            tSql = tSql & GasBase.ppm_lo & ","
            tSql = tSql & GasBase.ppm_hi & ","
            tSql = tSql & GasBase.vol_lo & ","
            tSql = tSql & GasBase.vol_hi & ","
            tSql = tSql & GasBase.A1H & ","
            ' Values are emitted for indexes 0 to SensorCount - 1, one group per sensor for the six
            ' gas column groups listed above.
            For i = 0 To SensorCount - 1
                ' Each line ends with the closing quote of its value and the opening quote of the
                ' next, so the quoting of every field depends on its neighbour; a column's quoting
                ' can only be changed together with the adjacent line.
                tSql = tSql & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                tSql = tSql & GasLists(i).FullScale & "','"
                tSql = tSql & GasLists(i).Digit & "',"
                tSql = tSql & IIf(GasLists(i).Enabled, "True", "False") & ","
                tSql = tSql & GasLists(i).Points & ",'"
                tSql = tSql & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                tSql = tSql & GasLists(i).Upper_Limit & "','"
                tSql = tSql & GasLists(i).Max & "','"
                tSql = tSql & GasLists(i).Avr & "','"
                tSql = tSql & GasLists(i).Min & "',"
                ' MaxDate and MinDate are both written as date literals; the trailing quote opens
                ' the Warning string.
                tSql = tSql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                tSql = tSql & GasLists(i).Warning & "','"
                tSql = tSql & GasLists(i).Alarm & "','"
                tSql = tSql & GasLists(i).Stel & "','"
                tSql = tSql & GasLists(i).Twa & "',"
                tSql = tSql & GasLists(i).Ratio & ",'"
                tSql = tSql & GasLists(i).AlarmH & "',"
                ' The four IR-high fields are written unquoted except the unit string, which has
                ' its quotes doubled.
                tSql = tSql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' Only the last sensor closes the VALUES list; every earlier one adds a comma
                ' before the next gas group.
                tSql = tSql & IIf(i = SensorCount - 1, ");", ",")
            Next i
            ' The head row is written before the event rows so that seqno, used as their RelNo,
            ' already exists.
            logOleDB.ExecuteSql(tSql)

            ' tfno is reused here as the running SeqNo for Interval_Event rows; it no longer holds
            ' a file number.
            tSql = "SELECT MAX(SEQNO)+1"
            tSql = tSql & " FROM INTERVAL_EVENT"
            tRs = logOleDB.SelectSqlScalar(tSql)
            If tRs Is DBNull.Value Then
                tfno = 1
            Else
                tfno = CType(tRs, Int64)
            End If

            ' Each event gets the next SeqNo, and all of them share RelNo = seqno of the head just
            ' inserted.
            For i = 0 To mEventCount - 1
                tSql = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                tSql = tSql & "Gas1Event,Gas2Event,Gas3Event,Gas4Event,COMMONDATA) Values ("
                tSql = tSql & tfno & "," & seqno & ","
                tSql = tSql & "#" & Format(GasEvents(i).Dates, LocaleDateFormat) & "#,"
                tSql = tSql & "#" & Format(GasEvents(i).BaseDate, LocaleDateFormat) & "#,"
                tSql = tSql & GasEvents(i).Gas1Event & ","
                tSql = tSql & GasEvents(i).Gas2Event & ","
                tSql = tSql & GasEvents(i).Gas3Event & ","
                tSql = tSql & GasEvents(i).Gas4Event & ","

                ' CommonData is stored as text with quotes doubled, and the statement is executed
                ' once per event.
                tSql = tSql & "'" & Replace(GasEvents(i).CommonData, "'", "''") & "');"
                logOleDB.ExecuteSql(tSql)
                tfno = tfno + 1
            Next i
        End If

        ' This runs even when a duplicate skipped the insert, as long as the trend file probe did
        ' not fail.
        If mError = False Then
            'set latest born header info.
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Returns the first matching SEQNO from Log_Head or -1 when none matches. As a side effect it
    ''' sets mError when a named trend file cannot be opened for read/write.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As DockingE2.General.OleDbCon, ByVal typ As HeaderTypeEnums) As Int64
        Dim tmpfno As Int64
        Dim tmpSql As String
        Dim tmpName As String
        Dim T() As Int32
        Dim oRecordSet As System.Data.OleDb.OleDbDataReader

        ' Cleared on every call so that a failure from an earlier probe does not carry over; it
        ' stays False when GasBase.Names is empty.
        mError = False
        CheckDuplicate = 0
        ' Model, serial, user and station are always compared. The cases below add Dates and/or
        ' Types; a type with no case (the alarm check) falls to Case Else, which adds nothing.
        tmpSql = "Select SEQNO From Log_Head Where "
        tmpSql = tmpSql & " Model='" & Replace(Model, "'", "''") & "'"
        tmpSql = tmpSql & " And SerialNo='" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "'"
        tmpSql = tmpSql & " And UserID='" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'"
        tmpSql = tmpSql & " And StationID ='" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'"

        Select Case typ
            Case HeaderTypeEnums.enumHeadInstrument
                'do nothing
            Case HeaderTypeEnums.enumHeadInterval
                tmpSql = tmpSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                If GasBase.Sampling = 0 Then
                    tmpSql = tmpSql & " And Types=" & 1 & ";"
                Else
                    tmpSql = tmpSql & " And Types=" & 9 & ";"
                End If
            Case HeaderTypeEnums.enumHeadFn
                'Minute buffer
                tmpSql = tmpSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                'minute-interval sampling header
                tmpSql = tmpSql & " And Types=" & 2 & ";"
            Case HeaderTypeEnums.enumHeadHistory
                tmpSql = tmpSql & " And Types=" & 3 & ";"
            Case HeaderTypeEnums.enumHeadUserEvent
                tmpSql = tmpSql & " And Types=" & 10 & ";"
            Case HeaderTypeEnums.enumHeadPumpStd
                tmpSql = tmpSql & " And Types=" & 5 & ";"
            Case HeaderTypeEnums.enumSiteCalibration
                tmpSql = tmpSql & " And Types=" & 6 & ";"
            Case HeaderTypeEnums.enumHeadPower
                tmpSql = tmpSql & " And Types=" & 7 & ";"
            Case HeaderTypeEnums.enumHeadMaintenance
                tmpSql = tmpSql & " And Types=" & 14 & ";"
            Case HeaderTypeEnums.enumHeadSiteFn
                tmpSql = tmpSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                tmpSql = tmpSql & " And Types=" & 11 & ";"
            Case HeaderTypeEnums.enumHeadSiteZero
                tmpSql = tmpSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                tmpSql = tmpSql & " And Types=" & 13 & ";"
            Case Else
        End Select
        ' Only the first returned row is read; further matches are ignored.
        oRecordSet = logOleDB.SelectSql(tmpSql)
        If oRecordSet.Read Then
            ' GetValue returns an Object, which is converted implicitly to the Int64 result.
            CheckDuplicate = oRecordSet.GetValue(0)
        Else
            CheckDuplicate = -1
        End If

        oRecordSet.Close()
        ' Probes the trend file by opening it for read/write and closing it at once; nothing is
        ' read, and only an exception counts as failure.
        If GasBase.Names <> "" Then
            Try
                tmpName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                tmpfno = FreeFile()
                FileOpen(tmpfno, tmpName, OpenMode.Binary, OpenAccess.ReadWrite)
                T = New Int32() {tmpfno}
                FileClose(T)
                mError = False
            Catch e As Exception
                mError = True
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns 0 on success or when there is no valid data, and -9 when any exception occurs; in
    ''' that case the sub-transaction is rolled back.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Int32, ByVal logOleDB As DockingE2.General.OleDbCon, ByVal fpath As String) As Int32
        Dim tfno As Int32
        Dim trdcnt As Int64
        Dim trdsp As Int64, i As Int32, j As Int32
        Dim trendsp As Int64
        Dim tmpbuf() As Byte
        Dim trdhead As Boolean
        Dim n As Int32
        Dim tfname As String
        Dim tfno4write As Int32
        Dim ep, sp, tmpsp As Long
        Dim ty As Int32

        Try
            ' getAlarmSp is expected to fill sp, ep and ty; an sp of -1 or a ty of 0 means there
            ' is nothing to read, and the database is not touched.
            getAlarmSp(fpath, sp, ep, ty)
            If sp = -1 Or ty = 0 Then
                'no valid data presented
                Return 0
            End If

            ' The transaction starts before the file is opened, so every header and sample row
            ' from this dump is either committed together or rolled back together.
            logOleDB.Begin()
            tfno = FreeFile()
            FileOpen(tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            'parse trend data
            trdhead = True
            ' trdhead True means no parsed header is waiting to be inserted; after SetHeader it
            ' becomes False, and the header is inserted when the next marker is found or the loop
            ' ends.
            tmpsp = sp
            Do
                tmpbuf = getFlashDump(tfno, tmpsp, AlarmHeadSectorSz)
                n = 0
                ' A header sector begins with the bytes EE EE; bytes 2 and 3 form a big-endian
                ' trend sector index. Example: 01 02 gives 258.
                If tmpbuf(n) = &HEE And tmpbuf(n + 1) = &HEE Then
                    trdsp = (CLng(tmpbuf(n + 2)) * 256) + CLng(tmpbuf(n + 3))
                    If trdhead = False Then
                        ' The previous header is inserted only after its samples were written, and
                        ' before ClearHeaderBuffer overwrites it.
                        Me.InsertAlarmTrend(logOleDB)
                        trdhead = True
                    End If
                    'parse header info before insert trend data
                    ClearHeaderBuffer()
                    SetHeader(tmpbuf, n, logOleDB, 1)
                    trdhead = False
                    tfname = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                    tfno4write = FreeFile()
                    FileOpen(tfno4write, tfname, OpenMode.Binary, OpenAccess.Write)

                    Try
                        ' The trend block is located by sector index: the start offset, plus index
                        ' times sector size, plus the fixed gap.
                        tmpbuf = getFlashDump(tfno, AlarmTrendSectorSp + trdsp * AlarmTrendSectorSz + AlarmTrendSectorGap, LG_ALARM_TREND_SZ)
                        n = 0
                        ' Apnt starts negative and rises by one per record, so the record
                        ' timestamps run up towards GasBase.Dates, one Interval apart.
                        j = &HFFFFFE98
                        For i = 1 To LG_ALARM_RECORD
                            ' SetAlarmData advances n by reference, so each call reads the next
                            ' record in tmpbuf.
                            SetAlarmData(tmpbuf, n, logOleDB, tfno4write, j)
                            j = j + 1
                        Next i
                    Finally
                        ' The trend file is closed even if parsing a record fails; the outer Catch
                        ' then rolls back.
                        FileClose(tfno4write)
                    End Try
                End If
                ' For any ty other than 3 the header sectors are walked straight from sp to ep.
                ' For ty 3 the walk runs to AlarmHeadSectorEp, wraps to AlarmHeadSectorSp and sets
                ' ty to -1, so after the wrap it continues linearly and stops at ep.
                If ty <> 3 Then
                    If tmpsp < ep Then
                        tmpsp = tmpsp + AlarmHeadSectorSz
                    Else
                        Exit Do
                    End If
                Else
                    If tmpsp < AlarmHeadSectorEp Then
                        tmpsp = tmpsp + AlarmHeadSectorSz
                    Else
                        tmpsp = AlarmHeadSectorSp
                        ty = -1
                    End If
                End If
            Loop
            ' Inserts the last parsed header, which no later marker has flushed.
            If trdhead = False Then
                Me.InsertAlarmTrend(logOleDB)
                trdhead = True
            End If
            logOleDB.CommitSubTrans()
            AlarmTrendFileRead = 0
        Catch e As Exception
            ' The message and stack trace are logged before the rollback, so the cause stays on
            ' record.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, e.Message + ControlChars.CrLf + e.StackTrace)
            logOleDB.RollbackSubTrans()
            AlarmTrendFileRead = -9
        Finally
            FileClose(tfno)
        End Try
    End Function

    ''' <summary>
    ''' Decodes one 16-byte alarm record that starts at st and appends one sample for each of five
    ''' gases through PutData; st is returned advanced to the next record.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Int64, ByVal logOleDB As DockingE2.General.OleDbCon, ByVal Tfno As Int32, ByVal Apnt As Int32) As Boolean
        Dim V As Single
        Dim Xt As Int32
        Dim gasIndex As Int32
        Dim aa As Integer, Gas As Integer, i As Integer, j As Integer
        Dim tValue(4) As Integer
        Dim t As Int64
        Dim b As Int32
        Dim tDate As DateTime

        Xt = vData(st + 1)
        gasIndex = 0
        For i = 0 To 4
            ' Bit i of the record's byte 12 marks gas i as negative. Example: 05 makes gases 0 and
            ' 2 negative and the others positive.
            tValue(i) = IIf(vData(st + 4 * 3) And 2 ^ i, -1, 1)
        Next i
        st = st + 2
        ' Reads five big-endian 2-byte values at record offsets 2 to 11, one for each gas index 0
        ' to 4.
        For j = st To st + 5 * 2 - 1 Step 2
            ' TimeCount keeps a separate running row number per gas, which PutData uses as the
            ' sample position.
            TimeCount(gasIndex) = TimeCount(gasIndex) + 1
            ' All five gases in a record share one timestamp: Apnt × Interval seconds from
            ' GasBase.Dates.
            tDate = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)
            'Put Data to TFNO file
            b = isConcentration(vData(j), vData(j + 1))
            'set not available as NA
            If b = 0 Then
                If GasLists(gasIndex).Points <> IGNORE_DATA Then
                    ' The raw code is converted by code2ppm, divided by 10^Points and given its
                    ' sign. Example: t = 1234 with Points 2 and a sign bit set gives -12.34.
                    t = g_ClsOther.code2ppm(vData(j) * &H100 + vData(j + 1))
                    V = t / 10 ^ GasLists(gasIndex).Points * tValue(gasIndex)
                Else
                    V = IGNORE_DATA
                End If
            Else
                V = b
            End If
            ' Channel numbers passed to PutData are one-based, while gasIndex is zero-based.
            PutData(TimeCount(gasIndex), Tfno, gasIndex + 1, V, tDate)
            gasIndex = gasIndex + 1
        Next j
        ' Together with the earlier +2 this advances st by 16, the record length the caller's loop
        ' relies on.
        st = st + 14

        ' Always returns True; decoding errors surface only as exceptions.
        Return True
    End Function

End Class
