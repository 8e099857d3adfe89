' Reads alarm data from a device flash-dump file and writes it into the Log_Head and Alarm_Event
' tables of a log database through OleDbCon. AlarmEventFileRead opens the dump inside a
' transaction and walks it in fixed-size records. It hands each marked record to SetHeader and
' then to SetEventData, which fill the shared GasBase, GasLists and GasDatas buffers and the
' mDataCount counter. InsertAlarmEvent then turns that buffer into rows, and the counter must be
' reset after each flush. InsertAlarmTrend separately writes a trend header whose Dcount comes
' from the size of the trend file. All SQL is built by concatenation, with single quotes doubled
' in text values.
Imports System
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice



    '儲存Trend
    Private Sub InsertAlarmTrend(ByVal logOleDB As OleDbCon)

        ' A non-negative result means a header of this type already exists, so nothing is written.
        ' The header is stored at most once.
        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarm) >= 0 Then Exit Sub

        Dim TrendFile As String
        Dim FileNo As Integer


        ' When Names is empty, the trend file is not opened and Dcount keeps whatever value
        ' GasBase already holds.
        If GasBase.Names <> "" Then

            TrendFile = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & _
                                "_Trend\" & _
                                ValideName(Trim(GasBase.SerialNo)) & _
                                "\" & _
                                g_ClsOther.SwitchRL(GasBase.FolderID) & _
                                "\" & _
                                ValideName(GasBase.Names) & _
                                m_TrendSuffix
            ' FileOpen raises if the file is missing. This sub has no handler, so the error
            ' reaches the caller.
            FileNo = FreeFile()
            FileOpen(FileNo, TrendFile, OpenMode.Binary, OpenAccess.Read)
            ' Dcount counts the 32-byte records in the file plus mEventCount minus
            ' mUnitEventCount. For example, a 3200-byte file with mEventCount 5 and
            ' mUnitEventCount 2 gives 100 + 5 - 2 = 103. The division is floating point, so CLng
            ' rounds any partial record.
            GasBase.Dcount = CLng(LOF(FileNo) / 32 + mEventCount - mUnitEventCount)
            FileClose(FileNo)
        End If

        Dim sqlstr As String = ""
        Dim MaxId As Object
        Dim HeadSeqNo As Long



        sqlstr = "SELECT MAX(SEQNO)+1"
        sqlstr &= " FROM Log_Head"

        ' MAX(SEQNO)+1 returns DBNull on an empty table, so the first header gets 1. Otherwise it
        ' gets one more than the current maximum, for example 42 after 41.
        MaxId = logOleDB.SelectSqlScalar(sqlstr)
        If MaxId Is DBNull.Value Then
            HeadSeqNo = 1
        Else
            HeadSeqNo = CLng(MaxId)
        End If

        sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
        sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit," & _
                  "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," & _
                  "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
        sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit," & _
                  "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," & _
                  "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
        sqlstr &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit," & _
                  "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," & _
                  "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
        sqlstr &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit," & _
                  "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," & _
                  "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
        sqlstr &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit," & _
                  "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," & _
                  "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
        sqlstr &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,Gas6UpperLimit," & _
                  "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third," & _
                  "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
        sqlstr &= ") Values ("


        sqlstr &= HeadSeqNo & ","


        ' An empty name is stored as a single space rather than an empty string.
        sqlstr &= "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"


        ' Dates are written as #...# literals in LocaleDateFormat, so the database must read that
        ' format.
        sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"

        sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
        sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
        sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
        sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"

        ' The Types column stores the numeric value of the alarm header type. InsertAlarmEvent
        ' later uses this value to tell the two kinds of header apart.
        sqlstr &= CStr(HeaderTypeEnums.enumHeadAlarm) & ","

        sqlstr &= "'" & SqlText(Model) & "',"
        sqlstr &= "'" & SqlText(RomNumber.Read) & "',"

        sqlstr &= GasBase.Interval & ","
        sqlstr &= GasBase.Sampling & ","

        sqlstr &= "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
        sqlstr &= GasBase.Dcount & ","
        sqlstr &= GasBase.LunchBreak & ","
        sqlstr &= GasBase.LEL_lo & ","
        sqlstr &= GasBase.LEL_hi & ","
        sqlstr &= GasBase.ppm_lo & ","
        sqlstr &= GasBase.ppm_hi & ","
        sqlstr &= GasBase.vol_lo & ","
        sqlstr &= GasBase.vol_hi & ","
        sqlstr &= GasBase.A1H & ","

        Dim J As Integer
        ' This loop runs SensorCount (6) times, one per gas group of the column list above. Each
        ' group holds 22 values after the 22 fixed ones.
        For J = 0 To SensorCount - 1
            sqlstr &= "'" & IIf(Len(GasLists(J).Names) > 0, Replace(GasLists(J).Names, "'", "''"), " ") & "',"
            sqlstr &= "'" & SqlText(GasLists(J).FullScale) & "',"
            sqlstr &= "'" & SqlText(GasLists(J).Digit) & "',"
            sqlstr &= IIf(GasLists(J).Enabled, "True", "False") & ","
            sqlstr &= GasLists(J).Points & ","
            sqlstr &= "'" & IIf(Len(GasLists(J).Units) > 0, Replace(GasLists(J).Units, "'", "''"), " ") & "',"
            ' The string ends with an opening quote, so Max, Avr and Min are written as one chain
            ' of quoted values. Each of those lines closes the previous quote and opens the next.
            sqlstr &= "'" & SqlText(GasLists(J).Upper_Limit) & "','"

            sqlstr &= SqlText(GasLists(J).Max) & "','"
            sqlstr &= SqlText(GasLists(J).Avr) & "','"
            sqlstr &= SqlText(GasLists(J).Min) & "',"

            sqlstr &= "#" & Format(GasLists(J).MaxDate, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasLists(J).MinDate, LocaleDateFormat) & "#,"
            sqlstr &= "'" & SqlText(GasLists(J).Warning) & "',"
            sqlstr &= "'" & SqlText(GasLists(J).Alarm) & "',"
            sqlstr &= "'" & SqlText(GasLists(J).Stel) & "',"
            sqlstr &= "'" & SqlText(GasLists(J).Twa) & "',"
            sqlstr &= GasLists(J).Ratio & ","
            sqlstr &= "'" & SqlText(GasLists(J).AlarmH) & "',"

            sqlstr &= GasLists(J).IR_Hi_FullScale & ","
            sqlstr &= GasLists(J).IR_Hi_Chg & ","
            sqlstr &= GasLists(J).IR_Hi_Point & ","
            ' Unlike Names and Units, an empty IR_Hi_Unit is written as '' and not as a space.
            sqlstr &= "'" & Replace(GasLists(J).IR_Hi_Unit, "'", "''") & "'"

            ' The last gas group closes the VALUES list. Every earlier group ends with a comma.
            sqlstr &= IIf(J = SensorCount - 1, ");", ",")
        Next J
        logOleDB.ExecuteSql(sqlstr)

    End Sub

    '儲存AlarmEvent
    Private Function AlarmEventFileRead(ByVal id As Integer, _
                ByVal logOleDB As OleDbCon, _
                ByVal fpath As String) As Integer

        Dim FileNo As Integer
        Dim vData() As Byte
        Dim i As Long

        Dim EventE As Long

        Dim EventCount As Long

        Dim st As Integer

        Try
            ' Every insert made during the scan belongs to this transaction. It is committed only
            ' if the whole file is processed, and rolled back on any exception.
            logOleDB.Begin()

            FileNo = FreeFile()
            FileOpen(FileNo, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Reads the first two bytes at the end-sector address. Two 0xFF bytes there mean that
            ' area is still erased.
            vData = getFlashDump(FileNo, EventAlarmSectorEp, 2)

            '判定應從頭開始讀取或從某一段讀取
            If vData(0) = &HFF And vData(1) = &HFF Then
                EventE = EventAlarmSectorSp
            Else
                EventE = EventAlarmSectorEp
            End If
            'Header和Event在同一區塊
            For i = EventAlarmSectorSp To EventAlarmSectorEp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                ' Each step reads one LG_ALARM_EVENT_SZ record. Only records that start with 0xEE
                ' 0xEE are parsed, and all others are skipped.
                vData = getFlashDump(FileNo, i, LG_ALARM_EVENT_SZ)
                If vData(0) = &HEE And vData(1) = &HEE Then
                    EventCount = CLng(vData(2)) * 256 + CLng(vData(3))

                    ' Clearing the buffers first stops values from the previous record from
                    ' leaking into this header and its events.
                    ClearHeaderBuffer()
                    ClearEventBuffer()

                    st = 0
                    SetHeader(vData, st, logOleDB, HeaderTypeEnums.enumHeadAlarm) '0~1
                    st += 2

                    ' Event pairs are read until an erased 0xFF byte is found, SetEventData fails,
                    ' or the offset reaches the end of the record. Each pair advances st by 2.
                    Do While True
                        If vData(st) = &HFF Then Exit Do
                        If Not SetEventData(vData, st, logOleDB) Then Exit Do
                        If st = LG_ALARM_EVENT_SZ Then Exit Do
                    Loop

                    ' Each record's events are flushed under its own header state. The counter is
                    ' then reset so the next record starts an empty buffer.
                    If mDataCount > 0 Then
                        InsertAlarmEvent(logOleDB)
                        mDataCount = 0

                    End If


                End If


            Next i
            ' Writes any events still pending after the scan before the commit.
            If mDataCount > 0 Then
                InsertAlarmEvent(logOleDB)
                mDataCount = 0
            End If
            logOleDB.CommitSubTrans()
            ' Returns 0 on success. Any exception is logged, the inserts are rolled back, and -9
            ' is returned.
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            ' The dump file is closed whether the scan succeeded or failed.
            FileClose(FileNo)
        End Try

    End Function


    '設定Event資料
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Try
            ' The first byte holds the gas number offset by 0x70. For example, 0x72 gives gas 2.
            GasDatas(mDataCount).GasNo = CInt(vData(st)) - &H70
            st += 1

            ' The second byte is passed as its decimal text, so 0x15 becomes "21" before it is
            ' mapped to an event value.
            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(CStr(vData(st)))
            st += 1

            ' Events carry no time of their own, so each one takes the header's Dates.
            GasDatas(mDataCount).Dates = GasBase.Dates
            mDataCount += 1

            Return True
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ' On failure the counter is not advanced. st may already be past the first byte, and
            ' the caller stops reading this record.
            Return False
        End Try
    End Function


    '儲存Event
    Private Sub InsertAlarmEvent(ByVal logOleDB As OleDbCon)

        Dim i As Long

        ' Looks up an existing alarm-event header. If one is found, its sequence number becomes
        ' the RelNo that links the event rows to it.
        Dim EventCheck As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)

        Dim sqlstr As String
        Dim MaxId As Object
        Dim seqno As Long

        ' With no such header, a new one is inserted, and the sequence number it gets becomes the
        ' RelNo.
        If EventCheck < 0 Then '不存在Lod_Head          
            '後續、寫入Log_Head
            sqlstr = "SELECT MAX(SEQNO)+1"
            sqlstr &= " FROM Log_Head"

            MaxId = logOleDB.SelectSqlScalar(sqlstr)
            If MaxId Is DBNull.Value Then
                EventCheck = 1
            Else
                EventCheck = CLng(MaxId)
            End If


            sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit," & _
                      "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," & _
                      "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit," & _
                      "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," & _
                      "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sqlstr &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit," & _
                      "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," & _
                      "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sqlstr &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit," & _
                      "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," & _
                      "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sqlstr &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit," & _
                      "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," & _
                      "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sqlstr &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit," & _
                      "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third," & _
                      "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            sqlstr &= ") Values ("

            sqlstr &= EventCheck & ","

            ' This header has the fixed name 'Alarm Events' and FolderID '-----' instead of the
            ' device values.
            sqlstr &= "'Alarm Events',"

            sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"

            sqlstr &= HeaderTypeEnums.enumHeadAlarmEvent & ","

            sqlstr &= "'" & SqlText(Model) & "',"
            sqlstr &= "'" & SqlText(RomNumber.Read) & "',"

            sqlstr &= GasBase.Interval & ","
            sqlstr &= GasBase.Sampling & ","

            sqlstr &= "'-----',"

            sqlstr &= GasBase.Dcount & ","
            sqlstr &= GasBase.LunchBreak & ","
            sqlstr &= GasBase.LEL_lo & ","
            sqlstr &= GasBase.LEL_hi & ","
            sqlstr &= GasBase.ppm_lo & ","
            sqlstr &= GasBase.ppm_hi & ","
            sqlstr &= GasBase.vol_lo & ","
            sqlstr &= GasBase.vol_hi & ","
            sqlstr &= GasBase.A1H & ","

            Dim J As Integer
            ' Six gas groups are listed here, one per sensor (SensorCount = 6). Each group has 21
            ' values, because this header has no UpperLimit column.
            For J = 0 To SensorCount - 1
                sqlstr &= "'" & IIf(Len(GasLists(J).Names) > 0, Replace(GasLists(J).Names, "'", "''"), " ") & "',"
                sqlstr &= "'" & SqlText(GasLists(J).FullScale) & "',"
                sqlstr &= "'" & SqlText(GasLists(J).Digit) & "',"
                sqlstr &= IIf(GasLists(J).Enabled, "True", "False") & ","
                sqlstr &= GasLists(J).Points & ","
                ' Ends with an opening quote so that the Max, Avr and Min lines can chain their
                ' quoted values.
                sqlstr &= "'" & IIf(Len(GasLists(J).Units) > 0, Replace(GasLists(J).Units, "'", "''"), " ") & "','"

                sqlstr &= SqlText(GasLists(J).Max) & "','"
                sqlstr &= SqlText(GasLists(J).Avr) & "','"
                sqlstr &= SqlText(GasLists(J).Min) & "',"

                sqlstr &= "#" & Format(GasLists(J).MaxDate, LocaleDateFormat) & "#,"
                sqlstr &= "#" & Format(GasLists(J).MinDate, LocaleDateFormat) & "#,"
                sqlstr &= "'" & SqlText(GasLists(J).Warning) & "',"
                sqlstr &= "'" & SqlText(GasLists(J).Alarm) & "',"
                sqlstr &= "'" & SqlText(GasLists(J).Stel) & "',"
                sqlstr &= "'" & SqlText(GasLists(J).Twa) & "',"
                sqlstr &= GasLists(J).Ratio & ","
                sqlstr &= "'" & SqlText(GasLists(J).AlarmH) & "',"

                sqlstr &= GasLists(J).IR_Hi_FullScale & ","
                sqlstr &= GasLists(J).IR_Hi_Chg & ","
                sqlstr &= GasLists(J).IR_Hi_Point & ","
                sqlstr &= "'" & Replace(GasLists(J).IR_Hi_Unit, "'", "''") & "'"

                sqlstr &= IIf(J = SensorCount - 1, ");", ",")
            Next J
            logOleDB.ExecuteSql(sqlstr)
        End If

        For i = 0 To mDataCount - 1

            ' An event counts as a duplicate when it matches on header, gas number, date and alarm
            ' type. Reading the same dump again therefore adds no rows.
            sqlstr = "SELECT count(*)"
            sqlstr &= " FROM Alarm_Event"
            sqlstr &= " Where RelNo=" & EventCheck
            sqlstr &= " And GasNo=" & GasDatas(i).GasNo
            sqlstr &= " And Dates=#" & Format(GasDatas(i).Dates, LocaleDateFormat) & "#"
            sqlstr &= " And Alarm_Type = " & GasDatas(i).Events & ";"

            MaxId = logOleDB.SelectSqlScalar(sqlstr)
            If MaxId = 0 Then

                ' As with Log_Head, an empty table gives DBNull and the first event gets SeqNo 1.
                sqlstr = "SELECT MAX(SEQNO)+1"
                sqlstr &= " FROM Alarm_Event"
                MaxId = logOleDB.SelectSqlScalar(sqlstr)
                If MaxId Is DBNull.Value Then
                    seqno = 1
                Else
                    seqno = CLng(MaxId)
                End If

                sqlstr = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sqlstr &= seqno & ","
                sqlstr &= EventCheck & ","
                sqlstr &= GasDatas(i).GasNo & ","

                ' Gas number 15 is stored under the name 'Body'. Every other number is used
                ' directly as an index into GasLists, so it must be a valid index there.
                If GasDatas(i).GasNo = 15 Then
                    sqlstr &= "'Body',"
                Else
                    sqlstr &= "'" & Replace(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(i).GasNo).Names, _
                    GasLists(GasDatas(i).GasNo).Units, GasLists(GasDatas(i).GasNo).FullScale, GasLists(GasDatas(i).GasNo).Points), "'", "''") & "',"
                End If

                sqlstr &= GasDatas(i).Events & ","
                sqlstr &= "#" & Format(GasDatas(i).Dates, LocaleDateFormat) & "#)"

                logOleDB.ExecuteSql(sqlstr)

            End If


        Next i


    End Sub


    '字串常值中的單引號加倍
    Private Shared Function SqlText(ByVal value As Object) As String
        ' CStr turns the value into text, then each single quote is doubled so the value can sit
        ' inside a quoted SQL literal. For example, 5'A becomes 5''A.
        Return Replace(CStr(value), "'", "''")
    End Function


End Class
