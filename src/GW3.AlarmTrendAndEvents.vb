Imports System.IO
Imports System.Timers
Imports DockingE2.General


Partial Public Class GW3
    Inherits BaseDevice

#Region " Start Training "

#Region " Get Head & Data "

#Region " Trend "

    ''' <summary>
    ''' Looks up an existing Log_Head row for the current device header and returns its SEQNO, or -1
    ''' when none matches. Model, serial number, user and station always filter the query; the Types
    ''' and Dates filters depend on typ. Types with no case here (enumHeadBasic,
    ''' enumHeadCalibration, and any type not listed, such as enumHeadAlarm passed by
    ''' InsertAlarmTrend) add no extra filter. It also sets mError as a side effect of probing the
    ''' trend file.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As OleDbCon, ByVal typ As HeaderTypeEnums) As Long
        mError = False
        Dim dataReader As OleDb.OleDbDataReader
        Dim sSql As String
        Dim id As Long = 0

        sSql = "Select SEQNO From Log_Head Where "
        sSql = sSql & " Model='" & Model & "'"
        sSql = sSql & " And SerialNo='" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "'"
        sSql = sSql & " And UserID='" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'"
        sSql = sSql & " And StationID ='" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'"
        Select Case typ
            Case HeaderTypeEnums.enumHeadBasic
            Case HeaderTypeEnums.enumHeadAlarmTrend
                sSql = sSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                ' Sampling chooses the stored type: 0 matches plain alarm-trend headers, any other
                ' value matches alarm-event-trend headers.
                If GasBase.Sampling = 0 Then
                    sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadAlarmTrend) & ";"
                Else
                    sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadAlarmEventTrend) & ";"
                End If
            Case HeaderTypeEnums.enumHeadAlarmEvntCt
                sSql = sSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadAlarmEvntCt) & ";"
            Case HeaderTypeEnums.enumHeadAlarmEvent
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadAlarmEvent) & ";"
            Case HeaderTypeEnums.enumHeadCalibrationTrend
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadCalibrationTrend) & ";"
            Case HeaderTypeEnums.enumHeadSTELTrend
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadSTELTrend) & ";"
            Case HeaderTypeEnums.enumHeadTWATrend
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadTWATrend) & ";"
            Case HeaderTypeEnums.enumHeadAlarmMinuteTrend
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadAlarmMinuteTrend) & ";"
            Case HeaderTypeEnums.enumHeadSTELTWA
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadSTELTWA) & ";"
            Case HeaderTypeEnums.enumHeadCalibration
            Case HeaderTypeEnums.enumHeadPumpControl
                sSql = sSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sSql = sSql & " And Types=" & Val(HeaderTypeEnums.enumHeadPumpControl) & ";"
        End Select



        ' Only the first matching row is read, and its first column is taken as the id.
        dataReader = logOleDB.SelectSql(sSql)
        If dataReader.Read Then
            id = dataReader.GetValue(0)
        Else
            id = -1
        End If
        dataReader.Close()
        ' This probe opens and immediately closes the trend file that AlarmTrendFileRead writes,
        ' since the path is built the same way. A failure only sets mError and does not change the
        ' returned id.
        If Not GasBase.Names = "" Then
            Try
                Dim TrendFile As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                Dim TrendFid As Integer = FreeFile()
                FileOpen(TrendFid, TrendFile, OpenMode.Binary, OpenAccess.ReadWrite)
                FileClose(TrendFid)
                mError = False
            Catch ex As Exception
                mError = True

            End Try
        End If
        Return id
    End Function

    ''' <summary>
    ''' Walks the alarm header sector of the dump file at fpath. For each header it loads the header
    ''' fields, decodes the matching trend sector into the trend file, and inserts a Log_Head row.
    ''' Every insert runs in one sub-transaction: the whole walk commits, or it rolls back and
    ''' returns -9.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim dataAddr, retAddr As Long
        Dim start, endDate As Integer
        Dim dcount As Long
        Dim mark As Integer
        Dim fTrend As Integer
        Dim tDatas() As Byte
        Dim date_number As Long
        Dim AlarmPoint, i, t As Integer

        Dim dataFid As Integer
        Dim result As Boolean
        Dim dataStr As String

        Try
            ' getAlarmSp supplies the first header address (dcount), the address where the walk
            ' ends (retAddr) and a mode flag (mark).
            getAlarmSp(fpath, dcount, retAddr, mark)

            ' With no start address or mark 0, it leaves before opening the file or starting a
            ' transaction.
            If dcount = -1 Or mark = 0 Then
                result = False
                Exit Function
            End If
            logOleDB.Begin()
            dataFid = FreeFile()
            FileOpen(dataFid, fpath, OpenMode.Binary, OpenAccess.Read)
            Dim IsDateChange As Boolean
            ' IsDateChange False means a header has been loaded into the buffers but not yet
            ' inserted.
            IsDateChange = True
            dataAddr = dcount
            Do While 1
                tDatas = getFlashDump(dataFid, dataAddr, AlarmHeadSectorSz)
                t = 0
                ' A header slot starts with 0xEE 0xEE. Bytes 2 and 3 are a big-endian sector
                ' number, e.g. 0x01,0x02 gives 258.
                If (tDatas(t) = &HEE And tDatas(t + 1) = &HEE) Then
                    date_number = tDatas(t + 2) * 256 + tDatas(t + 3)
                    ' The previous header must be inserted before ClearHeaderBuffer and SetHeader
                    ' overwrite its values.
                    If Not IsDateChange Then
                        InsertAlarmTrend(logOleDB)
                        IsDateChange = True
                    End If
                    ClearHeaderBuffer()

                    SetHeader(tDatas, t, logOleDB, 1)
                    IsDateChange = False
                    fTrend = FreeFile()
                    dataStr = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                    FileOpen(fTrend, dataStr, OpenMode.Binary, OpenAccess.Write)

                    Try
                        ' Each header owns one trend sector. For example, sector number 2 is read
                        ' from AlarmTrendSectorSp + 2*AlarmTrendSectorSz + AlarmTrendSectorGap.
                        ' Within the buffer, records are indexed from AlarmTrendSectorGap, the
                        ' same start validPeriod uses.
                        tDatas = getFlashDump(dataFid, AlarmTrendSectorSp + date_number * AlarmTrendSectorSz + AlarmTrendSectorGap, AlarmTrendSectorSz)
                        t = AlarmTrendSectorGap
                        validPeriod(tDatas, start, endDate)
                        ' AlarmPoint is the record's time offset in intervals. With Interval 10,
                        ' the first record is stamped 1800 seconds before GasBase.Dates, and
                        ' record 181 is stamped at Dates itself.
                        AlarmPoint = -180
                        For i = 1 To LG_ALARM_RECORD ' maximum = left + records + right
                            ' Records outside the valid window from validPeriod are blanked to
                            ' 0xFF across all 9 bytes. They are still passed on so every slot
                            ' keeps its time position.
                            If i < start Or i > endDate Then
                                For j As Integer = 0 To 8
                                    tDatas(t + j) = &HFF
                                Next
                            End If

                            ' SetAlarmData consumes one 9-byte record and advances t through its
                            ' ByRef parameter.
                            Me.SetAlarmData(tDatas, t, logOleDB, fTrend, AlarmPoint)
                            AlarmPoint += 1
                        Next
                    Finally
                        FileClose(fTrend)
                    End Try
                End If
                ' When mark is not 3, the walk steps linearly until it reaches retAddr. When mark
                ' is 3, it runs to AlarmHeadSectorEp, wraps once to AlarmHeadSectorSp, and sets
                ' mark to -1 so the linear rule then stops it at retAddr.
                If Not mark = 3 Then
                    If dataAddr < retAddr Then
                        dataAddr = dataAddr + AlarmHeadSectorSz
                    Else
                        Exit Do
                    End If
                Else
                    If dataAddr < AlarmHeadSectorEp Then
                        dataAddr = dataAddr + AlarmHeadSectorSz
                    Else
                        dataAddr = AlarmHeadSectorSp
                        mark = -1
                    End If
                End If
            Loop
            ' The last loaded header has no following header to trigger its insert, so it is
            ' flushed here.
            If Not IsDateChange Then
                InsertAlarmTrend(logOleDB)
                IsDateChange = True
            End If
            logOleDB.CommitSubTrans()
            AlarmTrendFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            AlarmTrendFileRead = -9
        Finally
            FileClose(dataFid)
        End Try
    End Function


    ''' <summary>
    ''' Finds the valid record window in a trend sector of 9-byte records starting at
    ''' AlarmTrendSectorGap. In the first half, sd becomes one past the last record whose bytes 5 to
    ''' 8 are all 0xFF; if records 3 and 7 are blank, sd is 8. In the second half, ed becomes one
    ''' before the first record whose bytes 0 to 3 are all 0xFF, and stays LG_ALARM_RECORD if there
    ''' is none. On an exception it shows a message and keeps whatever sd and ed were set so far.
    ''' </summary>
    Public Sub validPeriod(ByRef bt() As Byte, ByRef sd As Integer, ByRef ed As Integer)
        Dim index, SaveIndex As Integer
        Try
            index = AlarmTrendSectorGap
            sd = 1
            For SaveIndex = 1 To LG_ALARM_RECORD / 2
                If (bt(index + 5) = &HFF And bt(index + 6) = &HFF And bt(index + 7) = &HFF And bt(index + 8) = &HFF) Then
                    sd = SaveIndex + 1
                End If
                ' index runs on without reset, so the second loop resumes at the first record of
                ' the second half.
                index = index + 9
            Next
            ed = LG_ALARM_RECORD
            For SaveIndex = LG_ALARM_RECORD / 2 + 1 To LG_ALARM_RECORD
                If (bt(index) = &HFF And bt(index + 1) = &HFF And bt(index + 2) = &HFF And bt(index + 3) = &HFF) Then
                    ed = SaveIndex - 1
                    Exit Sub
                End If
                index = index + 9
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Decodes one 9-byte trend record at st and writes one sample per gas for three gases through
    ''' PutData, then advances st by 9. Byte 1 holds event bits, bytes 2 to 7 hold three big-endian
    ''' values, and byte 8 holds per-gas sign bits. It always returns True; errors are shown in a
    ''' message box.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Long, ByVal logOleDB As OleDbCon, _
            ByVal Tfno As Integer, ByVal Apnt As Integer) As Boolean
        Dim [EVENT] As Integer
        Dim FullScale() As Integer = New Integer(2) {}
        Dim i, GasNode As Integer
        Dim Gsa As Long
        Dim SaveData As Single
        Dim SaveDate As DateTime
        Dim concentration As Integer
        Try
            [EVENT] = vData(st + 1)
            ' The 4 is added before the bit tests, so a raw 0x01 becomes 0x05, which marks gases 0
            ' and 2.
            [EVENT] = [EVENT] + 4
            st = st + 2
            For i = 0 To 2
                ' When bit i of the flag byte (original offset 8) is set, gas i is negated;
                ' otherwise it keeps its sign.
                FullScale(i) = IIf((vData(st + 6) And CInt(2 ^ i)) <> 0, -1, 1)
            Next

            GasNode = 0
            ' i takes st, st+2 and st+4, giving one 2-byte value for each gas in GasNode 0 to 2.
            For i = st To st + 6 - 1 Step 2
                ' TimeCount is a running sample counter per gas across every record, and PutData
                ' receives it as the sample's position.
                TimeCount(GasNode) += 1
                SaveDate = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)

                ' A value is decoded only when the gas is enabled and its bit in [EVENT] is set.
                ' Otherwise -101.0 is written for that slot.
                If (GasLists(GasNode).Enabled = True And IIf(([EVENT] And CType(2 ^ GasNode, Long)) = CType(2 ^ GasNode, Long), True, False) = True) Then
                    ' isConcentration returns 0 for an ordinary reading; any other code it returns
                    ' is stored directly as the value.
                    concentration = isConcentration(vData(i), vData(i + 1))
                    Select Case concentration
                        Case 0
                            If GasLists(GasNode).Points <> -101 Then
                                Gsa = g_ClsOther.code2ppm(vData(i) * 256 + vData(i + 1))
                                ' The converted value is scaled by the gas's decimal points and
                                ' sign. For example, if code2ppm gives 250, Points is 1 and the
                                ' sign bit is set, the stored value is -25.0.
                                SaveData = Gsa / 10 ^ GasLists(GasNode).Points * FullScale(GasNode)
                            Else
                                SaveData = -101.0
                            End If
                        Case Else
                            SaveData = concentration
                    End Select
                Else
                    SaveData = -101.0
                End If
                'Data insert 
                PutData(TimeCount(GasNode), Tfno, GasNode + 1, SaveData, SaveDate)
                GasNode += 1
            Next
            ' st now points to the next record: 2 header bytes + 6 value bytes + 1 flag byte.
            st = st + 6 + 1
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Inserts a Log_Head row for the current header unless CheckDuplicate finds one. The row is
    ''' stored with type enumHeadAlarmEvntCt and filled from GasBase and GasLists.
    ''' </summary>
    Private Sub InsertAlarmTrend(ByVal logOleDB As OleDbCon)
        Dim dataCount As Long
        Dim trendfid As Integer
        Dim dataStr As String
        Dim temp As String
        Dim sqlcmd As String
        Dim tmpVal As Object
        Dim idx As Integer
        If (CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarm) < 0) Then
            If Not GasBase.Names = "" Then
                dataStr = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                trendfid = FreeFile()
                FileOpen(trendfid, dataStr, OpenMode.Binary, OpenAccess.Read)
                ' Dcount combines trend-file length in 32-byte units with the event counters. For
                ' example, a 6400-byte file with mEventCount 5 and mUnitEventCount 2 gives 200 + 5
                ' - 2 = 203.
                GasBase.Dcount = LOF(trendfid) / 32 + mEventCount - mUnitEventCount
                FileClose(trendfid)
            End If
            temp = "SELECT MAX(SEQNO)+1"
            temp = temp & " FROM Log_Head"
            tmpVal = logOleDB.SelectSqlScalar(temp)

            ' MAX over an empty table yields DBNull, so the first row gets SEQNO 1.
            If tmpVal Is DBNull.Value Then
                dataCount = 1
            Else
                dataCount = CLng(tmpVal)
            End If
            sqlcmd = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlcmd = sqlcmd & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            sqlcmd = sqlcmd & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlcmd = sqlcmd & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlcmd = sqlcmd & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            sqlcmd = sqlcmd & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlcmd = sqlcmd & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sqlcmd = sqlcmd & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            sqlcmd = sqlcmd & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sqlcmd = sqlcmd & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit "
            sqlcmd = sqlcmd & ") Values ("
            sqlcmd = sqlcmd & dataCount & ","
            ' Single quotes in Names are doubled for the SQL literal. An empty Names, like an
            ' empty FolderID below, is written as a single space.
            sqlcmd = sqlcmd & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            sqlcmd = sqlcmd & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlcmd = sqlcmd & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlcmd = sqlcmd & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlcmd = sqlcmd & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlcmd = sqlcmd & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sqlcmd = sqlcmd & Val(HeaderTypeEnums.enumHeadAlarmEvntCt) & ","
            sqlcmd = sqlcmd & "'" & Model & "',"
            sqlcmd = sqlcmd & "'" & RomNumber.Read & "',"
            sqlcmd = sqlcmd & GasBase.Interval & ","
            sqlcmd = sqlcmd & GasBase.Sampling & ","
            sqlcmd = sqlcmd & "'" & IIf(Len(GasBase.FolderID) > 0, GasBase.FolderID, " ") & "',"
            sqlcmd = sqlcmd & GasBase.Dcount & ","
            sqlcmd = sqlcmd & GasBase.LunchBreak & ","
            sqlcmd = sqlcmd & GasBase.LEL_lo & ","
            sqlcmd = sqlcmd & GasBase.LEL_hi & ","
            sqlcmd = sqlcmd & GasBase.ppm_lo & ","
            sqlcmd = sqlcmd & GasBase.ppm_hi & ","
            sqlcmd = sqlcmd & GasBase.vol_lo & ","
            sqlcmd = sqlcmd & GasBase.vol_hi & ","
            sqlcmd = sqlcmd & GasBase.A1H & ","
            ' Writes SensorCount + 1 gas blocks. Each block ends with a comma except the last,
            ' which closes the statement with ");".
            For idx = 0 To SensorCount - 1 + 1
                sqlcmd = sqlcmd & "'" & IIf(Len(GasLists(idx).Names) > 0, GasLists(idx).Names, " ") & "','" & GasLists(idx).FullScale & "','" & GasLists(idx).Digit & "'," & IIf(GasLists(idx).Enabled, "True", "False") & ","
                sqlcmd = sqlcmd & GasLists(idx).Points & ",'" & IIf(Len(GasLists(idx).Units) > 0, GasLists(idx).Units, " ") & "','" & GasLists(idx).Upper_Limit & "','"
                sqlcmd = sqlcmd & GasLists(idx).Max & "','" & GasLists(idx).Avr & "','" & GasLists(idx).Min & "',"
                sqlcmd = sqlcmd & "#" & Format(GasLists(idx).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(idx).MinDate, LocaleDateFormat) & "#,'"
                sqlcmd = sqlcmd & GasLists(idx).Warning & "','" & GasLists(idx).Alarm & "','" & GasLists(idx).Stel & "','" & GasLists(idx).Twa & "'," & GasLists(idx).Ratio & ",'" & GasLists(idx).AlarmH & "',"
                sqlcmd = sqlcmd & GasLists(idx).IR_Hi_FullScale & "," & GasLists(idx).IR_Hi_Chg & "," & GasLists(idx).IR_Hi_Point & ",'" & GasLists(idx).IR_Hi_Unit & "'"
                sqlcmd = sqlcmd & IIf(idx = SensorCount - 1 + 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sqlcmd)
        End If
    End Sub

#End Region

#Region " Event "

    ''' <summary>
    ''' Set Alarm Event File
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="logOleDB"></param>
    ''' <param name="fpath"></param>
    ''' <returns></returns>
    Private Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        ' Scans the event sector in fixed LG_ALARM_EVENT_SZ blocks. Each block that starts with
        ' 0xEE 0xEE is a header followed by 2-byte event entries, which are buffered in GasDatas
        ' and inserted together. All inserts share one sub-transaction that commits or rolls back
        ' as a whole.
        Dim fEvent As Integer
        Dim tDatas() As Byte
        Dim date_number As Long
        Dim i As Integer
        Dim dataAddr As Long
        Try

            logOleDB.Begin()
            fEvent = FreeFile()
            FileOpen(fEvent, fpath, OpenMode.Binary, OpenAccess.Read)

            ' The scan covers the whole event sector regardless of content; blocks without the
            ' header marker are skipped.
            For dataAddr = EventAlarmSectorSp To EventAlarmSectorSp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                tDatas = getFlashDump(fEvent, dataAddr, LG_ALARM_EVENT_SZ)
                If ((tDatas(0) = &HEE) And (tDatas(1) = &HEE)) Then
                    date_number = tDatas(2) * 256 + tDatas(3)
                    ' Both buffers are cleared so a block never inherits header fields or events
                    ' from the previous one.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    i = 0

                    SetHeader(tDatas, i, logOleDB, 2)

                    i = i + 2
                    ' Entries are read until a 0xFF byte, until SetEventData fails, or until the
                    ' index reaches the end of the block.
                    Do While 1
                        If ((tDatas(i) = &HFF)) Then
                            Exit Do
                        End If
                        If Not SetEventData(tDatas, i, logOleDB) Then Exit Do
                        If (i = LG_ALARM_EVENT_SZ) Then
                            Exit Do
                        End If
                    Loop

                    ' Each block's events are inserted as soon as the block ends, and the count is
                    ' reset for the next header.
                    If (mDataCount) > 0 Then
                        InsertAlarmEvent(logOleDB)
                        mDataCount = 0
                    End If

                End If
            Next
            ' Flushes any events still buffered after the scan.
            If (mDataCount) > 0 Then
                InsertAlarmEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()
            AlarmEventFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            AlarmEventFileRead = -9
        Finally
            FileClose(fEvent)
        End Try

    End Function

    ''' <summary>
    ''' Appends one event to GasDatas at mDataCount and advances st by 2. The first byte minus 0x70
    ''' is the gas number (0x71 gives 1), and the second byte goes through CheckToEventValue. Every
    ''' event takes its date from the current header. An exception, such as an index beyond
    ''' GasDatas, is logged and returns False, which ends the block's entry loop.
    ''' </summary>
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Try
            GasDatas(mDataCount).GasNo = vData(st) - &H70
            st += 1
            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(vData(st))
            st += 1
            GasDatas(mDataCount).Dates = GasBase.Dates
            mDataCount += 1

            Return True
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return False
        End Try
    End Function

#End Region

#End Region

#End Region

End Class
