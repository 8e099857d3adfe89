' Reads trouble-event and power on/off records from a binary flash dump file and writes them to
' the log database, one transaction per read. Each reader walks fixed-size records over a sector
' range with getFlashDump, decodes the usable records into the shared GasDatas buffer counted by
' mDataCount, and passes that buffer to an insert routine. The trouble insert finds or creates a
' Log_Head row, then adds each buffered event unless an identical row already exists. Buffers are
' cleared before decoding, and mDataCount goes back to zero after each insert so the next batch
' starts at slot zero. On any exception the error is logged, the sub-transaction is rolled back
' and -9 is returned; success returns 0.
Option Strict Off
Option Explicit On

Imports DockingE2.BaseCommunication

Partial Public Class GX6100
	Inherits BaseDevice
	
	'Base Data Information
	
	'GasList Information
	
	'Gas Data Information
	
    Private Function TroubleEventFileRead(id As Integer, logOleDB As General.OleDbCon, fpath As String) As Integer
        Dim fp As Integer
        Dim block1 As Long
        Dim db() As Byte
        Dim k As Long
        Dim gasNum As Long
        Dim offs As Integer
        Dim r As Integer

        Try
            ' Begin is paired with CommitSubTrans on success and RollbackSubTrans in the Catch, so
            ' the records from one file are committed or rolled back together.
            logOleDB.Begin()
            ' FreeFile gives an unused file number, and the Finally closes it however the Try
            ' exits.
            fp = FreeFile()
            FileOpen(fp, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Two 0xFF bytes at the EventTroubleSectorEp address select EventTroubleSectorSp for
            ' block1; any other pair selects EventTroubleSectorEp.
            db = getFlashDump(fp, EventTroubleSectorEp, 2)
            If ((db(0) = &HFF) And (db(1) = &HFF)) Then
                block1 = EventTroubleSectorSp
            Else
                block1 = EventTroubleSectorEp
            End If

            ' The scan covers both sector areas in record-sized steps; for example, if Sp were
            ' &H1000, Ep &H2000, Sz &H1000 and the record size 16, k would take &H1000, &H1010 and
            ' so on up to &H2FF0.
            For k = EventTroubleSectorSp To (EventTroubleSectorEp + EventTroubleSectorSz - 1) Step LG_TROUBLE_EVENT_SZ
                db = getFlashDump(fp, k, LG_TROUBLE_EVENT_SZ)

                ' Only slots that begin with the marker bytes &HEE &HEE are decoded; every other
                ' slot is skipped.
                If ((db(0) = &HEE) And (db(1) = &HEE)) Then
                    gasNum = db(2) * &H100L + db(3)
                    'データのヘッダをセット
                    ClearHeaderBuffer()
                    ' Clearing both buffers for each marked record means one record leads to at
                    ' most one insert call.
                    ClearEventBuffer()

                    offs = 0
                    ' The header is read from the start of the record, then offs moves past two
                    ' bytes so SetEventData starts at index 2.
                    SetHeader(db, offs, logOleDB, 2)
                    offs = offs + 2
                    SetEventData(db, offs, logOleDB)
                    ' Inserting only when SetEventData buffered entries, then resetting the count,
                    ' keeps each record's events starting at GasDatas(0).
                    If (mDataCount > 0) Then
                        InsertTroubleEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next

            ' Flushes any entries still counted in mDataCount once the scan ends.
            If (mDataCount > 0) Then
                InsertTroubleEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()

            r = 0

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            r = -9
        Finally
            FileClose(fp)
        End Try

        TroubleEventFileRead = r
    End Function

    Private Sub InsertTroubleEvent(logOleDB As General.OleDbCon)
        Dim n_relno As Long
        Dim sql As String
        Dim rs As Object
        Dim n_seq As Long
        Dim w As String
        Dim j As Integer
        Dim k As Long

        '増加したalarmレコードについて、LOGヘッダ情報が登録されていない場合は登録する
        n_relno = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadTrouble)
        ' A negative result from CheckDuplicate means no matching header exists; a new Log_Head
        ' row is then created, and its SeqNo becomes n_relno, which links every event row inserted
        ' below.
        If (n_relno < 0) Then
            'Seqnoの発行
            sql = "SELECT MAX(SEQNO)+1"
            sql = sql & " FROM Log_Head"
            rs = logOleDB.SelectSqlScalar(sql)
            ' MAX over an empty table returns NULL, so the first header gets 1; if the highest
            ' SeqNo is 41, the scalar is 42.
            If (rs Is System.DBNull.Value) Then
                n_relno = 1
            Else
                n_relno = CLng(rs)
            End If

            ' The values appended below must follow this column order exactly: the name is fixed
            ' as 'Trouble Events', Types as 6 and FolderID as '-----'.
            w = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            w = w & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            w = w & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            w = w & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            w = w & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            w = w & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            w = w & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            w = w & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            w = w & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            w = w & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            w = w & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            w = w & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            w = w & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            w = w & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            w = w & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            w = w & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            w = w & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            w = w & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            w = w & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            w = w & ") Values ("
            w = w & CStr(n_relno) & ","
            w = w & "'Trouble Events',"
            w = w & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            w = w & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            w = w & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            w = w & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            w = w & "'" & EscapeSqlLiteral(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            w = w & CStr(6) & ","
            w = w & "'" & EscapeSqlLiteral(Model) & "',"
            w = w & "'" & EscapeSqlLiteral(RomNumber.Read) & "',"
            w = w & CStr(GasBase.Interval) & ","
            w = w & CStr(GasBase.Sampling) & ","
            w = w & "'-----',"
            w = w & CStr(GasBase.Dcount) & ","
            w = w & CStr(GasBase.LunchBreak) & ","
            w = w & CStr(GasBase.LEL_lo) & ","
            w = w & CStr(GasBase.LEL_hi) & ","
            w = w & CStr(GasBase.ppm_lo) & ","
            w = w & CStr(GasBase.ppm_hi) & ","
            w = w & CStr(GasBase.vol_lo) & ","
            w = w & CStr(GasBase.vol_hi) & ","
            w = w & CStr(GasBase.A1H) & ","

            ' The column list names six gas blocks, one per sensor (SensorCount = 6).
            For j = 0 To SensorCount - 1
                ' Each pass appends 21 values in the order of one GasN column block, so the loop
                ' count must match the six blocks named in the column list; an empty name or unit
                ' is stored as a single space.
                w = w & "'" & EscapeSqlLiteral(IIf(Len(GasLists(j).Names) > 0, GasLists(j).Names, " ")) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).FullScale) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Digit) & "',"
                w = w & IIf(GasLists(j).Enabled = True, "True", "False") & ","
                w = w & GasLists(j).Points & ",'" & EscapeSqlLiteral(IIf(Len(GasLists(j).Units) > 0, GasLists(j).Units, " ")) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Max) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Avr) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Min) & "',"
                w = w & "#" & Format(GasLists(j).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(j).MinDate, LocaleDateFormat) & "#,'"
                w = w & EscapeSqlLiteral(GasLists(j).Warning) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Alarm) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Stel) & "','"
                w = w & EscapeSqlLiteral(GasLists(j).Twa) & "',"
                w = w & GasLists(j).Ratio & ",'"
                w = w & EscapeSqlLiteral(GasLists(j).AlarmH) & "',"
                w = w & GasLists(j).IR_Hi_FullScale & ","
                w = w & GasLists(j).IR_Hi_Chg & ","
                w = w & GasLists(j).IR_Hi_Point & ",'"
                w = w & EscapeSqlLiteral(GasLists(j).IR_Hi_Unit) & "'"
                ' The last sensor closes the value list, and every earlier one adds the separating
                ' comma.
                w = w & IIf(j = (SensorCount - 1), ");", ",")
            Next

            logOleDB.ExecuteSql(w)
        End If

        '増加したalarmレコードの登録
        For k = 0 To mDataCount - 1
            ' A row counts as a duplicate when RelNo, GasNo, Dates and Alarm_Type all match, so
            ' reading the same dump again adds no second copy of an event.
            sql = "SELECT count(*)"
            sql = sql & " FROM Trouble_Event"
            sql = sql & " Where RelNo=" & CStr(n_relno)
            sql = sql & " And GasNo=" & CStr(GasDatas(k).GasNo)
            sql = sql & " And Dates=#" & Format(GasDatas(k).Dates, LocaleDateFormat) & "#"
            sql = sql & " And Alarm_Type = " & CStr(GasDatas(k).Events) & ";"

            rs = logOleDB.SelectSqlScalar(sql)

            ' Under Option Strict Off the scalar is compared late-bound, so a count of zero is the
            ' only case that inserts.
            If (rs = 0) Then
                'Seqnoの発行
                sql = "SELECT MAX(SEQNO)+1"
                sql = sql & " FROM Trouble_Event"
                ' SeqNo is issued the same way as for Log_Head, starting at 1 when Trouble_Event
                ' is empty.
                rs = logOleDB.SelectSqlScalar(sql)
                If (rs Is System.DBNull.Value) Then
                    n_seq = 1
                Else
                    n_seq = CLng(rs)
                End If

                w = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                w = w & CStr(n_seq) & ","
                w = w & CStr(n_relno) & ","
                w = w & CStr(GasDatas(k).GasNo) & ","
                ' GasNo 15 is stored as 'Body'; any other number indexes GasLists directly, so it
                ' must be a valid GasLists index.
                If (GasDatas(k).GasNo = 15) Then
                    w = w & "'Body',"
                Else
                    w = w & "'" & EscapeSqlLiteral(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(k).GasNo).Names, GasLists(GasDatas(k).GasNo).Units, GasLists(GasDatas(k).GasNo).FullScale, GasLists(GasDatas(k).GasNo).Points)) & "',"
                End If
                w = w & CStr(GasDatas(k).Events) & ","
                w = w & "#" & Format(GasDatas(k).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(w)
            End If
        Next k

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Function PowerOnOffEventFileRead(id As Integer, logOleDB As General.OleDbCon, fpath As String) As Integer
        Dim fp As Integer
        Dim block1 As Long
        Dim db() As Byte
        Dim k As Long
        Dim gasNum As Long

        Try
            logOleDB.Begin()
            fp = FreeFile()

            FileOpen(fp, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Chooses block1 by the same two-byte &HFF test used for trouble events, here on the
            ' power sector addresses.
            db = getFlashDump(fp, PowerSectorEp, 2)
            If ((db(0) = &HFF) And (db(1) = &HFF)) Then
                block1 = PowerSectorSp
            Else
                block1 = PowerSectorEp
            End If

            'データのヘッダをセット
            ClearHeaderBuffer()
            ClearEventBuffer()

            ' The identity fields come from m_lastinterval, and if all three are blank after
            ' trimming, they fall back to User, Station and SerialNumber.Read.
            GasBase.UserID = m_lastinterval.UserID
            GasBase.StationID = m_lastinterval.StationID
            GasBase.SerialNo = m_lastinterval.SerialNo

            If ((Trim(GasBase.UserID) = "") And (Trim(GasBase.StationID) = "") And (Trim(GasBase.SerialNo) = "")) Then
                GasBase.UserID = User
                GasBase.StationID = Station
                GasBase.SerialNo = SerialNumber.Read
            End If


            ' Unlike the trouble path, every slot not starting with &HFF &HFF is appended to one
            ' buffer, and all of them go to a single InsertPowerEvent call after the scan, so
            ' GasDatas must hold every such slot.
            For k = PowerSectorSp To (PowerSectorEp + PowerSectorSz - 1) Step LG_POWER_SZ
                db = getFlashDump(fp, k, LG_POWER_SZ)
                If Not ((db(0) = &HFF) And (db(1) = &HFF)) Then
                    gasNum = db(0) * &H100L + db(1)
                    SetPowerData(db)
                End If
            Next

            If (mDataCount > 0) Then
                InsertPowerEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()

            PowerOnOffEventFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            PowerOnOffEventFileRead = -9
        Finally
            FileClose(fp)
        End Try
    End Function

    Public Function SetPowerData(ByVal vData() As Byte) As Boolean
        ' Record layout: bytes 0 and 1 form GasNo high byte first (for example &H00 &H0F gives
        ' 15), the date is decoded by logDate starting at byte 2, and Events is True only when
        ' byte 8 equals 1.
        With GasDatas(mDataCount)
            .GasNo = CInt(vData(0) * &H100L + vData(1))
            .Dates = logDate(vData, 2)
            .Events = IIf(vData(8) = 1, True, False)
            'vData(9),vData(10),vData(11)are Reserve for Trouble logging
        End With
        ' Advancing the count after filling the slot is what makes the next record land in the
        ' following GasDatas entry.
        mDataCount += 1
        SetPowerData = True
    End Function

End Class
