' Reads the trouble-event and power on/off areas from a binary flash dump file and stores them in
' the log database. TroubleEventFileRead walks the trouble sectors block by block. For each marked
' block it rebuilds the shared header and event buffers and passes them to InsertTroubleEvent,
' which finds or creates a Log_Head row and adds any Trouble_Event rows not already present.
' PowerOnOffEventFileRead instead gathers every non-blank power block into GasDatas through
' SetPowerData and flushes them once through InsertPowerEvent. Both share mDataCount, GasBase and
' GasDatas, and return 0 after committing or -9 after logging and rolling back.
Imports DockingE2.BaseCommunication
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

    Private Function TroubleEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim fn As Integer
        Try
            logOleDB.Begin()
            fn = FreeFile()
            ' Opened read-only in binary mode so getFlashDump can fetch byte ranges by address;
            ' Finally closes it on both the success and failure paths.
            FileOpen(fn, fpath, OpenMode.Binary, OpenAccess.Read)

            Dim b As Byte()
            Dim num As Long
            ' TroubleEventSectorCurrent='==HEADER AREA==
            'TroubleEventSectorCurrent    ===CONTENT AREA===
            'TroubleEventSectorNext

            b = getFlashDump(fn, EventTroubleSectorEp, 2)
            Dim TroubleEventSectorCurrent As Long
            If b(0) = 255UL And b(1) = 255UL Then
                TroubleEventSectorCurrent = EventTroubleSectorSp
            Else
                TroubleEventSectorCurrent = EventTroubleSectorEp
            End If

            Dim blockaddr As Long
            Dim ptr As Integer
            'TroubleEventSectorCurrent
            For blockaddr = EventTroubleSectorSp To EventTroubleSectorEp + EventTroubleSectorSz - 1 Step LG_TROUBLE_EVENT_SZ

                ' Every LG_TROUBLE_EVENT_SZ-byte block from the start of the first trouble sector
                ' through the last byte of the end sector is read, but only blocks whose first two
                ' bytes are both 238 are parsed.
                b = getFlashDump(fn, blockaddr, LG_TROUBLE_EVENT_SZ)
                If b(0) = 238 And b(1) = 238 Then
                    num = CLng(b(2)) * &H100 + b(3) '紀錄數目
                    ' Buffers are cleared for each block, so each block becomes its own batch and
                    ' nothing from the previous block carries over.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    ptr = 0
                    ' SetHeader reads the header from the block, then ptr is moved on by two
                    ' before SetEventData fills GasDatas and mDataCount from the same bytes.
                    SetHeader(b, ptr, logOleDB, 2) 'ID At here
                    ptr += 2
                    SetEventData(b, ptr, logOleDB)
                    ' Inserting and resetting mDataCount here keeps the next block's events from
                    ' being appended to this block's header.
                    If mDataCount > 0 Then
                        InsertTroubleEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next


            ' Flushes anything still counted in mDataCount that the per-block inserts left behind.
            If mDataCount > 0 Then
                InsertTroubleEvent(logOleDB)
                mDataCount = 0
            End If

            ' An exception anywhere above skips this commit and reaches RollbackSubTrans instead.
            logOleDB.CommitSubTrans()
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9

        Finally
            FileClose(fn)
        End Try

    End Function

    ''' <summary>
    ''' Writes GasDatas(0) to GasDatas(mDataCount-1) under one Log_Head row. A non-negative value
    ''' from CheckDuplicate is reused as that row's SeqNo, and a negative one causes a new header to
    ''' be built from GasBase and GasLists. Event rows are added only when no row with the same
    ''' RelNo, GasNo, Dates and Alarm_Type exists, so repeating an event under the same header adds
    ''' nothing.
    ''' </summary>
    Private Sub InsertTroubleEvent(ByVal logOleDB As OleDbCon)
        Dim i As Integer
        Dim seqno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadTrouble)
        Dim sql As String
        Dim mscn As Object
        If seqno < 0 Then
            ' The next header number is MAX(SEQNO)+1, or 1 when Log_Head is empty and the
            ' aggregate returns DBNull; a highest SeqNo of 41 gives 42.
            sql = "SELECT MAX(SEQNO)+1"
            sql = sql & " FROM Log_Head"
            mscn = logOleDB.SelectSqlScalar(sql)
            If mscn Is System.DBNull.Value Then
                seqno = 1
            Else
                seqno = CLng(mscn)
            End If

            ' Values are concatenated into the statement. Text goes through SqlText or
            ' ChkNullsQuotes, with length arguments 16, 16 and 20 for the identity fields, and
            ' dates are written between # delimiters using LocaleDateFormat.
            sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sql = sql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sql = sql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sql = sql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sql = sql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sql = sql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sql = sql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sql = sql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sql = sql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sql = sql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sql = sql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sql = sql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sql = sql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sql = sql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sql = sql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            sql = sql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sql = sql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sql = sql & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            sql = sql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            sql = sql & ") Values ("
            sql = sql & seqno & ","
            ' This header is named 'Trouble Events', and FolderID gets the literal '-----'.
            sql = sql & "'Trouble Events',"
            sql = sql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sql = sql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sql = sql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sql = sql & "'" & SqlText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            sql = sql & DeviceModels.Eagle2 & ","
            sql = sql & "'" & SqlText(Model) & "',"
            sql = sql & "'" & SqlText(RomNumber.Read) & "',"
            sql = sql & GasBase.Interval & ","
            sql = sql & GasBase.Sampling & ","
            sql = sql & "'-----'," 'FolderID
            sql = sql & GasBase.Dcount & ","
            sql = sql & GasBase.LunchBreak & ","
            sql = sql & GasBase.LEL_lo & ","
            sql = sql & GasBase.LEL_hi & ","
            sql = sql & GasBase.ppm_lo & ","
            sql = sql & GasBase.ppm_hi & ","
            sql = sql & GasBase.vol_lo & ","
            sql = sql & GasBase.vol_hi & ","
            sql = sql & GasBase.A1H & ","
            ' The column list names six gas groups of 19 fields each, one per sensor (SensorCount = 6),
            ' so the column and value counts match.
            For i = 0 To SensorCount - 1
                ' Empty gas names and units are written as a single space rather than an empty
                ' string, and Enabled becomes the literal True or False.
                sql = sql & "'" & SqlText(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & SqlText(GasLists(i).FullScale) & "','" & SqlText(GasLists(i).Digit) & "'," & IIf(GasLists(i).Enabled, "True", "False") & ","
                sql = sql & GasLists(i).Points & ",'" & SqlText(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                sql = sql & SqlText(GasLists(i).Max) & "','" & SqlText(GasLists(i).Avr) & "','" & SqlText(GasLists(i).Min) & "',"
                sql = sql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sql = sql & SqlText(GasLists(i).Warning) & "','" & SqlText(GasLists(i).Alarm) & "','" & SqlText(GasLists(i).Stel) & "','" & SqlText(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ",'" & SqlText(GasLists(i).AlarmH) & "',"
                sql = sql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & SqlText(GasLists(i).IR_Hi_Unit) & "'" '增加4間硬體
                ' The last sensor closes the Values list with ");", while every earlier one adds
                ' the separating comma.
                sql = sql & IIf(i = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sql)
        End If
        Dim d As Long = 0
        Dim rno As Long
        ' Each event is checked and inserted on its own, so the SeqNo lookup below sees the rows
        ' added earlier in this loop.
        For d = 0 To mDataCount - 1 Step 1
            sql = "SELECT count(*)"
            sql = sql & " FROM Trouble_Event"
            sql = sql & " Where RelNo=" & seqno
            sql = sql & " And GasNo=" & GasDatas(d).GasNo
            sql = sql & " And Dates=#" & Format(GasDatas(d).Dates, LocaleDateFormat) & "#"
            sql = sql & " And Alarm_Type = " & GasDatas(d).Events & ";"
            mscn = logOleDB.SelectSqlScalar(sql)
            ' A zero count means this header has no identical event yet. rno is then the next
            ' Trouble_Event SeqNo, or 1 if the table is empty.
            If mscn = 0 Then
                sql = "SELECT MAX(SEQNO)+1"
                sql = sql & " FROM Trouble_Event"
                mscn = logOleDB.SelectSqlScalar(sql)
                If mscn Is System.DBNull.Value Then
                    rno = 1
                Else
                    rno = mscn
                End If
                sql = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sql = sql & rno & "," ' SeqNo
                sql = sql & seqno & "," ' RelNo
                sql = sql & GasDatas(d).GasNo & "," 'GasNo
                ' GasNo 15 is stored as 'Body'. Any other GasNo indexes GasLists to build the name
                ' from its name, units, full scale and points, so it must be a valid sensor index.
                If GasDatas(d).GasNo = 15 Then
                    sql = sql & "'Body'," 'GasName
                Else
                    sql = sql & "'" & SqlText(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(d).GasNo).Names, GasLists(GasDatas(d).GasNo).Units, GasLists(GasDatas(d).GasNo).FullScale, GasLists(GasDatas(d).GasNo).Points)) & "',"
                End If
                sql = sql & GasDatas(d).Events & "," 'Alarm_type
                sql = sql & "#" & Format(GasDatas(d).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sql)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the trouble reader, this clears the buffers once and collects every non-blank power
    ''' block before a single InsertPowerEvent call. The return codes match: 0 after committing, -9
    ''' after rollback.
    ''' </summary>
    Private Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        Dim fn As Integer
        Try
            logOleDB.Begin()
            fn = FreeFile()
            FileOpen(fn, fpath, OpenMode.Binary, OpenAccess.Read)

            Dim b As Byte()
            '  4K =4096 =128*32
            'Power 區
            'FristSector,EndSector
            ' 起訖只有一個 code FD FD FD FD
            ' 一筆 16byte  0機型,1序號 ,User,Stationballic , CurrentID(4:EndSector) ,size 5byte 
            'Block寫法FD FD 上開機  FD FC 關機  FD FE ->中間資料

            b = getFlashDump(fn, PowerSectorEp, 2)
            Dim powerStartAddr As Long

            If b(0) = 255UL And b(1) = 255UL Then
                powerStartAddr = PowerSectorSp
            Else
                powerStartAddr = PowerSectorEp
            End If

            Dim blockaddr As Long
            Dim num1 As Long
            ClearHeaderBuffer()
            ClearEventBuffer()

            ' Identity fields come from m_lastinterval. Only when all three are blank after
            ' trimming does it fall back to User, Station and SerialNumber.Read.
            GasBase.UserID = m_lastinterval.UserID
            GasBase.StationID = m_lastinterval.StationID
            GasBase.SerialNo = m_lastinterval.SerialNo
            If (Trim(GasBase.UserID) = "") And (Trim(GasBase.StationID) = "") And (Trim(GasBase.SerialNo) = "") Then
                GasBase.UserID = User
                GasBase.StationID = Station
                GasBase.SerialNo = SerialNumber.Read
            End If

            ' LG_POWER_SZ-byte blocks span the first power sector through the end of the last. A
            ' block whose first two bytes are both 0xFF counts as blank and is skipped; any other
            ' block goes whole to SetPowerData.
            For blockaddr = PowerSectorSp To PowerSectorEp + PowerSectorSz - 1 Step LG_POWER_SZ
                b = getFlashDump(fn, blockaddr, LG_POWER_SZ)
                If (b(0) = &HFFUL) And (b(1) = &HFFUL) Then
                Else
                    num1 = CLng(b(0)) * &H100 + b(1) '紀錄數目
                    SetPowerData(b)
                End If
            Next
            ' Nothing is written when no block held data.
            If mDataCount > 0 Then
                InsertPowerEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9

        Finally
            FileClose(fn)
        End Try
    End Function

    ''' <summary>
    ''' Appends one entry at GasDatas(mDataCount) and advances the count, so GasDatas needs a free
    ''' slot for each call. It returns True in every case.
    ''' </summary>
    Public Function SetPowerData(ByVal vData As Byte()) As Boolean

        With GasDatas(mDataCount)
            ' GasNo is the big-endian 16-bit value of bytes 0 and 1; for example, 0x01,0x02 gives
            ' 258.
            .GasNo = CInt(CLng(vData(0)) * &H100 + vData(1))
            ' logDate reads the timestamp starting at byte 2.
            .Dates = logDate(vData, 2)
            ' Events is True only when byte 8 equals 1; any other value gives False.
            .Events = IIf(vData(8) = 1, True, False)
        End With
        mDataCount += 1

        SetPowerData = True
    End Function

End Class
