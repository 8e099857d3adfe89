' Reads trouble-event and power on/off records from a binary flash dump and stores them, together
' with buffered alarm events, in the Log_Head table and the per-kind event tables through an OleDb
' connection. The file readers fill the shared class buffers: GasBase and GasLists hold header
' data, and GasDatas plus mDataCount hold the event count. The matching Insert routine then drains
' those buffers and the reader resets mDataCount. Each Insert routine reuses the Log_Head row
' found by CheckDuplicate or creates one, then adds only event rows not already stored under it.
' File reads run inside a sub-transaction and return 0 on success or -9 after rollback.
#Region "Imports"


#End Region

Partial Public Class GW3
    Inherits BaseDevice


#Region "Declares - GasInterval"

    ' Base Info

    ' List Gas Info

#End Region

#Region "Declares - Alarm Event"

#End Region

#Region "Declares - Last Interval Data Type Read"

#End Region


#Region " Alarm Event "
    ''' <summary>
    ''' Text is put between single quotes in the SQL, so each embedded quote is doubled to stay
    ''' inside the literal; for example O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlQuoteText(ByVal value As Object) As String
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Needs GasBase, GasLists, SensorCount, GasDatas and mDataCount already filled. Writes one
    ''' header row of type 5 when no matching header exists, then one Alarm_Event row per buffered
    ''' event that is not yet stored. It does not reset mDataCount.
    ''' </summary>
    Private Sub InsertAlarmEvent(ByVal logOleDB As General.OleDbCon)
        ' A negative result means no matching alarm header exists yet, so one is created below;
        ' otherwise its SeqNo becomes the RelNo for the events.
        Dim relno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)
        Dim sSql As String
        If relno < 0 Then
            Dim objTmp As Object
            ' The new key is MAX(SEQNO)+1; on an empty table MAX returns NULL, which comes back as
            ' DBNull and gives 1. If the largest SeqNo is 41, the new header gets 42.
            sSql = "SELECT MAX(SEQNO)+1"
            sSql = sSql & " FROM Log_Head"
            objTmp = logOleDB.SelectSqlScalar(sSql)
            If objTmp Is DBNull.Value Then
                relno = 1
            Else
                relno = CLng(objTmp)
            End If

            '// Header Info.
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSql &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSql &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSql &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSql &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sSql &= ") Values ("
            sSql &= relno & ","
            sSql &= "'Alarm Events',"
            sSql &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & SqlQuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            ' Types code 5 marks an alarm-event header, and the trouble header below uses 6.
            ' CheckDuplicate is called with the matching header enum for each kind.
            sSql &= 5 & ","
            sSql &= "'" & SqlQuoteText(Model) & "',"
            sSql &= "'" & SqlQuoteText(RomNumber.Read) & "',"
            sSql &= GasBase.Interval & ","
            sSql &= GasBase.Sampling & ","
            ' FolderID gets a fixed placeholder string rather than a real folder value.
            sSql &= "'-----',"
            sSql &= GasBase.Dcount & ","
            sSql &= GasBase.LunchBreak & ","
            sSql &= GasBase.LEL_lo & ","
            sSql &= GasBase.LEL_hi & ","
            sSql &= GasBase.ppm_lo & ","
            sSql &= GasBase.ppm_hi & ","
            sSql &= GasBase.vol_lo & ","
            sSql &= GasBase.vol_hi & ","
            sSql &= GasBase.A1H & ","
            ' Appends one group of gas columns per sensor. The last group closes the VALUES list
            ' with ");" and earlier groups end with a comma, so the value count has to match the
            ' Gas1/Gas2 column groups listed above.
            For gCnt As Integer = 0 To SensorCount - 1
                ' Blank names and units are written as a single space, not an empty string.
                sSql &= "'" & SqlQuoteText(IIf(Len(GasLists(gCnt).Names) > 0, GasLists(gCnt).Names, " ")) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).FullScale) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Digit) & "',"
                sSql &= IIf(GasLists(gCnt).Enabled = True, "True", "False") & ","

                sSql &= GasLists(gCnt).Points & ",'"
                sSql &= SqlQuoteText(IIf(Len(GasLists(gCnt).Units) > 0, GasLists(gCnt).Units, " ")) & "','"

                sSql &= SqlQuoteText(GasLists(gCnt).Max) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Avr) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Min) & "',"
                sSql &= "#" & Format(GasLists(gCnt).MaxDate, LocaleDateFormat) & "#,"
                sSql &= "#" & Format(GasLists(gCnt).MinDate, LocaleDateFormat) & "#,'"
                sSql &= SqlQuoteText(GasLists(gCnt).Warning) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Alarm) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Stel) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Twa) & "',"
                sSql &= GasLists(gCnt).Ratio & ",'"
                sSql &= SqlQuoteText(GasLists(gCnt).AlarmH) & "',"
                sSql &= GasLists(gCnt).IR_Hi_FullScale & ","
                sSql &= GasLists(gCnt).IR_Hi_Chg & ","
                sSql &= GasLists(gCnt).IR_Hi_Point & ",'"
                sSql &= SqlQuoteText(GasLists(gCnt).IR_Hi_Unit) & "'"
                sSql &= IIf(gCnt = SensorCount - 1, ");", ",")
            Next gCnt

            logOleDB.ExecuteSql(sSql)
        End If

        ' Events are matched on RelNo, GasNo, Dates and Alarm_Type. Re-reading the same dump
        ' therefore adds no second copy of an event, while a new event under the same header is
        ' still appended.
        For gasevt As Long = 0 To mDataCount - 1
            'Gas Event
            sSql = "SELECT count(*)"
            sSql &= " FROM Alarm_Event"
            sSql &= " Where RelNo=" & relno
            sSql &= " And GasNo=" & GasDatas(gasevt).GasNo
            sSql &= " And Dates=#" & Format(GasDatas(gasevt).Dates, LocaleDateFormat) & "#"
            sSql &= " And Alarm_Type = " & GasDatas(gasevt).Events & ";"

            Dim objTmp As Object = logOleDB.SelectSqlScalar(sSql)
            ' The count comes back as a boxed Object and is compared late-bound; zero means no
            ' identical row exists.
            If objTmp = 0 Then
                Dim idx As Long
                ' The SeqNo for Alarm_Event is taken from that table's own maximum and is
                ' independent of the Log_Head key.
                sSql = "SELECT MAX(SEQNO)+1"
                sSql &= " FROM Alarm_Event"
                objTmp = logOleDB.SelectSqlScalar(sSql)
                If objTmp Is DBNull.Value Then
                    idx = 1
                Else
                    idx = CLng(objTmp)
                End If

                sSql = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sSql &= idx & ","
                sSql &= relno & ","
                sSql &= GasDatas(gasevt).GasNo & ","
                ' A GasNo equal to LOGA_POINTER_SIZE is stored with the fixed name 'Body'. Any
                ' other GasNo is used directly as an index into GasLists, so it must be below the
                ' list size.
                If GasDatas(gasevt).GasNo = LOGA_POINTER_SIZE Then
                    sSql &= "'Body',"
                Else
                    Debug.Print(gasevt & " - " & GasDatas(gasevt).GasNo)
                    sSql &= "'" & SqlQuoteText(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(gasevt).GasNo).Names, GasLists(GasDatas(gasevt).GasNo).Units, GasLists(GasDatas(gasevt).GasNo).FullScale, GasLists(GasDatas(gasevt).GasNo).Points)) & "',"
                End If
                sSql &= GasDatas(gasevt).Events & ","
                sSql &= "#" & Format(GasDatas(gasevt).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sSql)
            End If
        Next gasevt
    End Sub

#End Region

#Region " Trouble Event "
    ''' <summary>
    ''' Walks the trouble-event sector of the dump at fpath one fixed-size record at a time and
    ''' flushes each record's events to the database as soon as it is parsed. The id argument is not
    ''' read here.
    ''' </summary>
    Private Function TroubleEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        Dim mFilePointer As Integer
        Dim mPos As Long
        Dim mTmpBuffer() As Byte
        Dim mDataTotal As Long
        Dim mDataRecords As Integer


        Try
            ' Every database write below happens inside this sub-transaction, so a failure partway
            ' through leaves no partial headers or events behind.
            logOleDB.Begin()

            mFilePointer = FreeFile()
            FileOpen(mFilePointer, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)

            ' The loop covers offsets EventTroubleSectorSp up to
            ' EventTroubleSectorSp+EventTroubleSectorSz-1 in steps of LG_TROUBLE_EVENT_SZ, so it
            ' visits Sz / size record slots.
            For mPos = EventTroubleSectorSp To EventTroubleSectorSp + EventTroubleSectorSz - 1 Step LG_TROUBLE_EVENT_SZ
                mTmpBuffer = getFlashDump(mFilePointer, mPos, LG_TROUBLE_EVENT_SZ)
                ' Only slots that start with the marker bytes EE EE are parsed; every other slot
                ' is skipped.
                If mTmpBuffer(0) = &HEE And mTmpBuffer(1) = &HEE Then
                    ' Bytes 2 and 3 form a big-endian 16-bit value; for example, 01 2C gives
                    ' 1*256+44 = 300.
                    mDataTotal = mTmpBuffer(2) * 256& + mTmpBuffer(3)
                    ' Each record starts from cleared buffers, so header and event data never
                    ' carry over from the previous record.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    mDataRecords = 0
                    ' SetHeader is given the record buffer starting at offset 0, and the offset is
                    ' then moved 2 bytes forward before SetEventData parses the event part.
                    SetHeader(mTmpBuffer, mDataRecords, logOleDB, 2)
                    mDataRecords = mDataRecords + 2
                    SetEventData(mTmpBuffer, mDataRecords, logOleDB)
                    ' Each record with events gets its own insert, so records whose header values
                    ' differ can end up under separate Log_Head rows.
                    If mDataCount > 0 Then
                        InsertTroubleEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next
            ' Flushes any events still buffered after the last slot, which keeps mDataCount at
            ' zero on a normal exit.
            If mDataCount > 0 Then
                InsertTroubleEvent(logOleDB)
                mDataCount = 0
            End If
            logOleDB.CommitSubTrans()
            Return 0

        Catch ex As Exception
            ' Any exception from the file reads or SQL is logged with its stack trace, and the
            ' caller only sees -9.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)

            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            ' The file handle is released on both the success path and the failure path.
            FileClose(mFilePointer)
        End Try
    End Function

    ''' <summary>
    ''' Works the same way as InsertAlarmEvent but writes a type 6 'Trouble Events' header and
    ''' targets Trouble_Event; the duplicate check, SeqNo allocation and 'Body' naming follow the
    ''' same rules.
    ''' </summary>
    Private Sub InsertTroubleEvent(ByVal logOleDB As General.OleDbCon)
        Dim relno As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadTrouble)
        Dim sSql As String
        If relno < 0 Then
            Dim objTmp As Object
            sSql = "SELECT MAX(SEQNO)+1"
            sSql = sSql & " FROM Log_Head"
            objTmp = logOleDB.SelectSqlScalar(sSql)
            If objTmp Is DBNull.Value Then
                relno = 1
            Else
                relno = CLng(objTmp)
            End If

            '// Header Info.
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSql &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSql &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSql &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSql &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sSql &= ") Values ("
            sSql &= relno & ","
            sSql &= "'Trouble Events',"
            sSql &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & SqlQuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            sSql &= 6 & ","
            sSql &= "'" & SqlQuoteText(Model) & "',"
            sSql &= "'" & SqlQuoteText(RomNumber.Read) & "',"
            sSql &= GasBase.Interval & ","
            sSql &= GasBase.Sampling & ","
            sSql &= "'-----',"
            sSql &= GasBase.Dcount & ","
            sSql &= GasBase.LunchBreak & ","
            sSql &= GasBase.LEL_lo & ","
            sSql &= GasBase.LEL_hi & ","
            sSql &= GasBase.ppm_lo & ","
            sSql &= GasBase.ppm_hi & ","
            sSql &= GasBase.vol_lo & ","
            sSql &= GasBase.vol_hi & ","
            sSql &= GasBase.A1H & ","
            For gCnt As Integer = 0 To SensorCount - 1
                sSql &= "'" & SqlQuoteText(IIf(Len(GasLists(gCnt).Names) > 0, GasLists(gCnt).Names, " ")) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).FullScale) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Digit) & "',"
                sSql &= IIf(GasLists(gCnt).Enabled = True, "True", "False") & ","

                sSql &= GasLists(gCnt).Points & ",'"
                sSql &= SqlQuoteText(IIf(Len(GasLists(gCnt).Units) > 0, GasLists(gCnt).Units, " ")) & "','"

                sSql &= SqlQuoteText(GasLists(gCnt).Max) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Avr) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Min) & "',"
                sSql &= "#" & Format(GasLists(gCnt).MaxDate, LocaleDateFormat) & "#,"
                sSql &= "#" & Format(GasLists(gCnt).MinDate, LocaleDateFormat) & "#,'"
                sSql &= SqlQuoteText(GasLists(gCnt).Warning) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Alarm) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Stel) & "','"
                sSql &= SqlQuoteText(GasLists(gCnt).Twa) & "',"
                sSql &= GasLists(gCnt).Ratio & ",'"
                sSql &= SqlQuoteText(GasLists(gCnt).AlarmH) & "',"
                sSql &= GasLists(gCnt).IR_Hi_FullScale & ","
                sSql &= GasLists(gCnt).IR_Hi_Chg & ","
                sSql &= GasLists(gCnt).IR_Hi_Point & ",'"
                sSql &= SqlQuoteText(GasLists(gCnt).IR_Hi_Unit) & "'"
                sSql &= IIf(gCnt = SensorCount - 1, ");", ",")
            Next gCnt

            logOleDB.ExecuteSql(sSql)
        End If

        For gasevt As Long = 0 To mDataCount - 1
            'Gas Event
            sSql = "SELECT count(*)"
            sSql &= " FROM Trouble_Event"
            sSql &= " Where RelNo=" & relno
            sSql &= " And GasNo=" & GasDatas(gasevt).GasNo
            sSql &= " And Dates=#" & Format(GasDatas(gasevt).Dates, LocaleDateFormat) & "#"
            sSql &= " And Alarm_Type = " & GasDatas(gasevt).Events & ";"

            Dim objTmp As Object = logOleDB.SelectSqlScalar(sSql)
            If objTmp = 0 Then
                Dim idx As Long
                sSql = "SELECT MAX(SEQNO)+1"
                sSql &= " FROM Trouble_Event"
                objTmp = logOleDB.SelectSqlScalar(sSql)
                If objTmp Is DBNull.Value Then
                    idx = 1
                Else
                    idx = CLng(objTmp)
                End If

                sSql = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sSql &= idx & ","
                sSql &= relno & ","
                sSql &= GasDatas(gasevt).GasNo & ","
                If GasDatas(gasevt).GasNo = LOGA_POINTER_SIZE Then
                    sSql &= "'Body',"
                Else
                    sSql &= "'" & SqlQuoteText(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(gasevt).GasNo).Names, GasLists(GasDatas(gasevt).GasNo).Units, GasLists(GasDatas(gasevt).GasNo).FullScale, GasLists(GasDatas(gasevt).GasNo).Points)) & "',"
                End If
                sSql &= GasDatas(gasevt).Events & ","
                sSql &= "#" & Format(GasDatas(gasevt).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sSql)
            End If
        Next gasevt
    End Sub

#End Region

#Region " Power On/Off Event "
    ''' <summary>
    ''' Collects every power record in the power sector into one batch and inserts it with a single
    ''' InsertPowerEvent call at the end. The id argument is not read here.
    ''' </summary>
    Private Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        Dim mFilePointer As Integer
        Dim mPos As Long
        Dim mTmpBuffer() As Byte
        Dim mDataTotal As Long


        Try
            logOleDB.Begin()

            mFilePointer = FreeFile()
            FileOpen(mFilePointer, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
            ' The buffers are cleared only once, before the scan, so GasDatas accumulates entries
            ' from all slots and mDataCount grows with each one.
            ClearHeaderBuffer()
            ClearEventBuffer()
            ' Power records carry no identity fields, so the header takes UserID, StationID and
            ' SerialNo from the last interval data read.
            GasBase.UserID = m_lastinterval.UserID
            GasBase.StationID = m_lastinterval.StationID
            GasBase.SerialNo = m_lastinterval.SerialNo

            ' The device's own User, Station and serial number are used only when all three copied
            ' values are blank after trimming.
            If Trim(GasBase.UserID) = "" And Trim(GasBase.StationID) = "" And Trim(GasBase.SerialNo) = "" Then
                GasBase.UserID = User
                GasBase.StationID = Station
                GasBase.SerialNo = SerialNumber.Read
            End If

            ' Offsets run from PowerSectorSp in steps of LG_POWER_SZ across PowerSectorSz bytes.
            For mPos = PowerSectorSp To PowerSectorSp + PowerSectorSz - 1 Step LG_POWER_SZ
                mTmpBuffer = getFlashDump(mFilePointer, mPos, LG_POWER_SZ)
                ' A slot is skipped only when both of its first two bytes are FF; every other slot
                ' is stored as a power entry.
                If Not (mTmpBuffer(0) = &HFF And mTmpBuffer(1) = &HFF) Then
                    mDataTotal = mTmpBuffer(0) * 256& + mTmpBuffer(1)
                    SetPowerData(mTmpBuffer)
                End If
            Next
            ' A sector with no stored slots leaves mDataCount at zero, so nothing is inserted, but
            ' the transaction is still committed.
            If mDataCount > 0 Then
                InsertPowerEvent(logOleDB)
                mDataCount = 0
            End If
            logOleDB.CommitSubTrans()
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)

            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(mFilePointer)
        End Try
    End Function

    ''' <summary>
    ''' Appends one power entry at index mDataCount of GasDatas and always returns True. The caller
    ''' must keep mDataCount within the GasDatas bounds.
    ''' </summary>
    Public Function SetPowerData(ByVal vData() As Byte) As Boolean
        With GasDatas(mDataCount)
            ' GasNo is the big-endian value of bytes 0 and 1; for example, 00 03 gives 3.
            .GasNo = vData(0) * 256& + vData(1)
            ' The timestamp is decoded by logDate starting at byte 2 of the record.
            .Dates = logDate(vData, 2)
            ' Events becomes True only when byte 8 is exactly 1; any other value gives False.
            .Events = IIf(vData(8) = 1, True, False)
        End With

        ' Advancing the count makes the next call write to the following slot and tells the insert
        ' routine how many entries to store.
        mDataCount = mDataCount + 1
        Return True
    End Function
#End Region

End Class
