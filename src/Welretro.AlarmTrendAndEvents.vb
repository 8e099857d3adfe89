Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports DockingE2.General
Imports DockingE2.Setting

Partial Public Class Welretro
    Inherits BaseDevice

#Region "Alarm Log"

    ''' <summary>
    ''' Looks up a Log_Head row with the same model, serial, user and station, narrowed by header
    ''' type. It returns that row's SEQNO, or -1 when none exists. As a side effect, it sets mError
    ''' according to whether the trend file for GasBase.Names can be opened.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As OleDbCon, ByVal typ As HeaderTypeEnums) As Long
        mError = False
        Dim rs As OleDb.OleDbDataReader
        Dim lNo As Long = 0
        Dim sSql As String = "Select SEQNO From Log_Head Where "
        sSql &= " Model='" & Model & "'"
        sSql &= " And SerialNo='" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "'"
        sSql &= " And UserID='" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'"
        sSql &= " And StationID ='" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'"
        ' Types 0, 4, 8 and 9 add no filter, so they match on the identity columns alone. Types 1,
        ' 2 and 11 also require the same start date.
        Select Case typ
            Case 0
            Case 1
                sSql &= " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                ' The type-1 header is stored as Types 1 when Sampling is 0 and as Types 9
                ' otherwise. For example, Sampling 5 searches for Types=9.
                If GasBase.Sampling = 0 Then
                    sSql &= " And Types=" & 1 & ";"
                Else
                    sSql &= " And Types=" & 9 & ";"
                End If
            Case 2
                sSql &= " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sSql &= " And Types=" & 2 & ";"
            Case 3
                sSql &= " And Types=" & 3 & ";"
            Case 10
                sSql &= " And Types=" & 10 & ";"
            Case 4
            Case 5
                sSql &= " And Types=" & 5 & ";"
            Case 6
                sSql &= " And Types=" & 6 & ";"
            Case 7
                sSql &= " And Types=" & 7 & ";"
            Case 14
                sSql &= " And Types=" & 14 & ";"
            Case 11
                sSql &= " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sSql &= " And Types=" & 11 & ";"
            Case 8
            Case 9
        End Select

        rs = logOleDB.SelectSql(sSql)
        ' Only the first matching row is used, and any further duplicates are ignored.
        If rs.Read = True Then
            lNo = rs.GetValue(0)
        Else
            lNo = -1
        End If
        rs.Close()
        ' The trend path is built from the data location, serial number, folder and header name.
        ' An exception while opening it, such as a folder that does not exist, sets mError. No
        ' header name skips this check and leaves mError False.
        If Not GasBase.Names = "" Then
            Dim sFile5 As String
            Try
                sFile5 = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim$(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix

                Dim filenumber As Integer = FreeFile()
                FileOpen(filenumber, sFile5, OpenMode.Binary, OpenAccess.ReadWrite)
                FileClose(filenumber)
                mError = False

            Catch ex As Exception
                mError = True
            End Try
        End If
        Return lNo
    End Function

    ''' <summary>
    ''' Walks the alarm header sectors of a flash dump file from st to en, one AlarmHeadSectorSz
    ''' step at a time. Each header marked EE EE is followed by its trend records, which go to the
    ''' trend file. A header row is then written to Log_Head when the next header starts or the walk
    ''' ends. The database work runs in one sub-transaction, which is rolled back on any exception,
    ''' and -9 is returned.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim filenum As Integer
        Try
            Dim st As Long
            Dim en As Long
            Dim atype As Integer
            getAlarmSp(fpath, st, en, atype)
            ' Under Option Strict Off, False becomes 0, the same value a completed read returns.
            If st = -1L Or atype = 0 Then
                Return False
            End If

            logOleDB.Begin()

            filenum = FreeFile()
            FileOpen(filenum, fpath, OpenMode.Binary, OpenAccess.Read)
            Dim first As Boolean = True
            Dim sp As Long = st
            Dim i As Integer
            Dim apnt As Long
Start:
            Dim vData() As Byte = getFlashDump(filenum, sp, AlarmHeadSectorSz)
            Dim st1 As Integer = 0
            ' The trend block number is big-endian in bytes 2 and 3. For example, 0x01 and 0x02
            ' give 258.
            If vData(st1) = &HEE And vData(st1 + 1) = &HEE Then
                apnt = vData(st1 + 2) * 256& + vData(st1 + 3)
                ' first is False while a header has been read but not yet inserted. The previous
                ' header is flushed here, before SetHeader overwrites the header buffer with the
                ' new one.
                If Not (first) Then
                    InsertAlarmTrend(logOleDB)
                    first = True
                End If
                ClearHeaderBuffer()
                SetHeader(vData, st1, logOleDB, 1)
                first = False
                Dim sFile5 As String
                sFile5 = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim$(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                Dim trendfilenum As Integer = FreeFile()
                FileOpen(trendfilenum, sFile5, OpenMode.Binary, OpenAccess.Write)
                Try
                    ' Trend block apnt sits at AlarmTrendSectorSp plus apnt whole sectors plus
                    ' AlarmTrendSectorGap.
                    vData = getFlashDump(filenum, AlarmTrendSectorSp + apnt * AlarmTrendSectorSz + AlarmTrendSectorGap, LG_ALARM_TREND_SZ)
                    st1 = 0
                    ' pointNo is passed as the record's offset in sampling intervals from the
                    ' header date. With Interval 10, the first record is dated 3600 seconds before
                    ' GasBase.Dates, and each later record 10 seconds after the one before.
                    Dim pointNo As Integer = -360
                    For i = 1 To LG_ALARM_RECORD
                        SetAlarmData(vData, st1, logOleDB, trendfilenum, pointNo)
                        pointNo += 1
                    Next
                Finally
                    FileClose(trendfilenum)
                End Try
            End If
            ' A non-3 atype reads linearly up to en. For atype 3, the reader runs to
            ' AlarmHeadSectorEp, then wraps to AlarmHeadSectorSp. Setting atype to -1 there
            ' switches to the linear rule, so the walk stops at en after wrapping once.
            If atype <> 3 Then
                If sp < en Then
                    sp += AlarmHeadSectorSz
                    GoTo Start
                End If
            Else
                If sp < AlarmHeadSectorEp Then
                    sp += AlarmHeadSectorSz
                    GoTo Start
                Else
                    sp = AlarmHeadSectorSp
                    atype = -1
                    GoTo Start
                End If
            End If

            ' Flushes the header read last, which no following header has triggered.
            If Not first Then
                InsertAlarmTrend(logOleDB)
                first = True
            End If


            logOleDB.CommitSubTrans()

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(filenum)
        End Try
    End Function
    ''' <summary>
    ''' Decodes one trend record of three gas readings, starting at st, and writes each through
    ''' PutData. It advances the caller's st past the record, 16 bytes in all.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Long,
                                 ByVal logOleDB As OleDbCon, ByVal Tfno As Integer, ByVal Apnt As Integer) As Boolean
        Dim gData As Single
        Dim GasNo As Integer
        Dim id As Integer
        Dim aData As Long

        Dim signFlag() As Integer = New Integer(2) {}
        Dim icount As Integer = vData(st + 1)
        icount += 4
        st += 2
        ' Bit id of the flag byte makes gas id negative. For example, a flag of 0x05 negates gases
        ' 0 and 2.
        For id = 0 To 2
            signFlag(id) = IIf(vData(st + 6) And 2 ^ id, -1, 1)
        Next
        GasNo = 0
        ' Steps through three big-endian 2-byte values, one per gas, in gas order.
        For i As Integer = st To st + 6 - 1 Step 2
            ' TimeCount keeps a separate running point count for each gas, and it is incremented
            ' before PutData uses it.
            TimeCount(GasNo) += 1
            Dim Dates As DateTime = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)
            Dim gcode As Integer = isConcentration(vData(i), vData(i + 1))
            ' A nonzero code from isConcentration is stored as the value itself instead of a
            ' concentration. A gas with Points -101 always gets -101.
            If gcode = 0 Then
                If Not (GasLists(GasNo).Points = -101) Then
                    ' The converted value is scaled by the gas's decimal places. For example, 1234
                    ' with Points 1 gives 123.4, and -123.4 if the gas's sign bit is set.
                    aData = g_ClsOther.code2ppm((vData(i) * 256& + vData(i + 1)))
                    gData = aData / (10 ^ GasLists(GasNo).Points) * signFlag(GasNo)
                Else
                    gData = -101
                End If
            Else
                gData = gcode
            End If

            PutData(TimeCount(GasNo), Tfno, GasNo + 1, gData, Dates)
            GasNo += 1
        Next

        ' Together with the 2 bytes skipped at the start, this moves st to the next record.
        st += 7 * 2
        Return True
    End Function

    ''' <summary>
    ''' Writes a Types 2 Log_Head row for the current header buffer, unless CheckDuplicate finds one
    ''' already. Dcount comes from the trend file size and the event counts.
    ''' </summary>
    Private Sub InsertAlarmTrend(ByVal logOleDB As OleDbCon)

        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarm) < 0 Then
            If Not GasBase.Names = "" Then
                Dim sFile5 As String
                Dim Fno5 As Integer
                sFile5 = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim$(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix

                Fno5 = FreeFile()
                FileOpen(Fno5, sFile5, OpenMode.Binary, OpenAccess.Read)
                ' Each trend point takes 32 bytes. For example, a 6400-byte file with 5 events and
                ' 2 unit events gives 200+5-2=203.
                GasBase.Dcount = (LOF(Fno5) / 32) + mEventCount - mUnitEventCount
                FileClose(Fno5)
            End If

            Dim sSql As String
            sSql = "SELECT MAX(SEQNO)+1"
            sSql &= " FROM Log_Head"
            Dim lObj As Object = logOleDB.SelectSqlScalar(sSql)
            Dim lSeqno As Long
            ' MAX over an empty table is NULL, so the first row gets SeqNo 1. Otherwise the
            ' highest SeqNo plus one is used.
            If lObj Is DBNull.Value Then
                lSeqno = 1
            Else
                lSeqno = CLng(lObj)
            End If

            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSql &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            sSql &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSql &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            sSql &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSql &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSql &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            sSql &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sSql &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit "
            sSql &= ") Values ("
            sSql &= lSeqno & ","
            sSql &= "'" & IIf(Len(GasBase.Names) > 0, EscapeSqlText(GasBase.Names), " ") & "',"
            sSql &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"
            sSql &= 2 & ","
            sSql &= "'" & Model & "',"
            sSql &= "'" & EscapeSqlText(RomNumber.Read) & "',"
            sSql &= GasBase.Interval & ","
            sSql &= GasBase.Sampling & ","
            sSql &= "'" & IIf(Len(GasBase.FolderID) > 0, EscapeSqlText(GasBase.FolderID), " ") & "',"
            sSql &= GasBase.Dcount & ","
            sSql &= GasBase.LunchBreak & ","
            sSql &= GasBase.LEL_lo & ","
            sSql &= GasBase.LEL_hi & ","
            sSql &= GasBase.ppm_lo & ","
            sSql &= GasBase.ppm_hi & ","
            sSql &= GasBase.vol_lo & ","
            sSql &= GasBase.vol_hi & ","
            sSql &= GasBase.A1H & ","
            ' Writes SensorCount+1 gas groups of 24 values each. These match the three gas column
            ' groups only when SensorCount is 2. The closing parenthesis is added on the last
            ' pass.
            For i As Integer = 0 To SensorCount - 1 + 1
                sSql &= "'" & IIf(Len(GasLists(i).Names) > 0, EscapeSqlText(GasLists(i).Names), " ") & "','"
                sSql &= GasLists(i).FullScale & "','"
                sSql &= GasLists(i).Digit & "',"
                sSql &= IIf(GasLists(i).Enabled, "True", "False") & ","
                sSql &= GasLists(i).Points & ",'"
                sSql &= IIf(Len(GasLists(i).Units) > 0, EscapeSqlText(GasLists(i).Units), " ") & "','"
                sSql &= GasLists(i).Upper_Limit & "','"
                sSql &= GasLists(i).Max & "','"
                sSql &= GasLists(i).Avr & "','"
                sSql &= GasLists(i).Min & "',"
                sSql &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#"
                sSql &= Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sSql &= GasLists(i).Warning & "','"
                sSql &= GasLists(i).Alarm & "','"
                sSql &= GasLists(i).Stel & "','"
                sSql &= GasLists(i).Twa & "',"
                sSql &= GasLists(i).Ratio & ",'"
                ' AlarmH fills the GasNThird column, quoted as text.
                sSql &= GasLists(i).AlarmH & "',"
                sSql &= GasLists(i).IR_Hi_FullScale & ","
                sSql &= GasLists(i).IR_Hi_Chg & ","
                sSql &= GasLists(i).IR_Hi_Point & ",'"
                sSql &= EscapeSqlText(GasLists(i).IR_Hi_Unit) & "'"
                sSql &= IIf(i = SensorCount - 1 + 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sSql)
        End If

    End Sub

    ''' <summary>
    ''' Returns text ready to sit inside a single-quoted literal. Nothing and DBNull give an empty
    ''' string, and O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then Return ""
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Scans the event sector in blocks of LG_ALARM_EVENT_SZ bytes. Each block that starts with EE
    ''' EE holds a header and its events. The events are buffered, then inserted for that block
    ''' before the next block is read. All inserts share one sub-transaction, which is rolled back
    ''' on error, and -9 is returned.
    ''' </summary>
    Private Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim filenum As Integer
        Try
            logOleDB.Begin()
            filenum = FreeFile()
            FileOpen(filenum, fpath, OpenMode.Binary, OpenAccess.Read)
            For i As Long = EventAlarmSectorSp To EventAlarmSectorSp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                Dim vData() As Byte = getFlashDump(filenum, i, LG_ALARM_EVENT_SZ)
                Dim st As Integer = 0
                ' Blocks without the EE EE marker are skipped entirely.
                If (vData(st) = &HEE And vData(st + 1) = &HEE) Then
                    Dim apnt As Long = vData(st + 2) * 256& + vData(st + 3)
                    ' The header and event buffers are cleared for each block, so events never
                    ' carry over between headers.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    st = 0
                    SetHeader(vData, st, logOleDB, 2)

                    st += 2
                    ' Events are 2-byte entries ending at a 0xFF byte. A block with no terminator
                    ' stops at its end.
                    While vData(st) <> &HFF
                        SetEventData(vData, st, logOleDB)
                        If st = LG_ALARM_EVENT_SZ Then Exit While

                    End While

                    If mDataCount > 0 Then
                        'insert the alarm events
                        InsertAlarmEvent(logOleDB)
                        mDataCount = 0
                    End If

                End If
            Next

            If mDataCount > 0 Then
                'insert the alarm events
                InsertAlarmEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(filenum)
        End Try

    End Function

    ''' <summary>
    ''' Appends one event, a gas byte and an event byte, at index mDataCount and advances st by 2.
    ''' On an exception the function returns the default False, and mDataCount does not grow.
    ''' </summary>
    Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Try
            ' The gas byte is offset by 0x70. For example, 0x71 gives gas number 1.
            GasDatas(mDataCount).GasNo = vData(st) - &H70
            st += 1

            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(vData(st))
            st += 1

            ' Every event in a block gets the header's start date, not a time of its own.
            GasDatas(mDataCount).Dates = GasBase.Dates

            mDataCount += 1
            Return (True)

        Catch ex As Exception
        End Try

    End Function
#End Region

End Class
