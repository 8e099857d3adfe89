' Reads trouble-event and power on/off records from a binary flash dump file and writes them,
' along with alarm events, into an OLE DB log database. Each alarm or trouble batch is linked to a
' Log_Head row: CheckDuplicate either returns an existing header number or the next SeqNo is used
' to insert a new header. The event rows then go into Alarm_Event or Trouble_Event. The readers
' fill shared class state (GasBase, GasLists, GasDatas and mDataCount) through SetHeader,
' SetEventData and SetPowerData, and the insert routines build SQL text from that state. Both
' readers open a transaction with Begin, commit and return 0 on success, roll back and return -9
' on any exception, and always close the dump file in Finally.
Imports System.Data.OleDb
Imports DockingE2.General
Imports DockingE2.BaseCommunication

Partial Public Class Welretro
    Inherits BaseDevice

#Region "Structure"

#End Region

    'Alarm Events
    Private Sub InsertAlarmEvent(ByVal logOleDB As OleDbCon)

        Dim disStr As String = ""
        Dim sqlstr As String = ""
        Dim RelNo As Long

        'Insert None Check
        RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)

        ' A negative result from CheckDuplicate leads to a new Log_Head row. Otherwise the
        ' returned header number is reused, and only the event rows below are added under it.
        If RelNo < 0 Then
            Dim newRelNo As Object
            Dim i As Integer

            '최대값 구하기
            disStr = "SELECT MAX(SEQNO)+1"
            disStr &= " FROM Log_Head"

            newRelNo = logOleDB.SelectSqlScalar(disStr)

            ' MAX over an empty table gives NULL, so the first header gets SeqNo 1. If the current
            ' maximum is 41, the new header gets 42.
            If newRelNo Is DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(newRelNo)
            End If

            '====================================================================================================================================
            sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlstr &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlstr &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sqlstr &= ") Values ("
            sqlstr &= RelNo & ","
            ' Types
            sqlstr &= "'Alarm Events',"

            '====================================================================================================================================
            sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"

            sqlstr &= "'" & EscapeQuotes(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

            ' Types code 5 marks an alarm-event header; InsertTroubleEvent writes 6 in the same
            ' column.
            sqlstr &= 5 & ","

            sqlstr &= "'" & EscapeQuotes(Model) & "',"
            sqlstr &= "'" & EscapeQuotes(RomNumber.Read) & "',"

            sqlstr &= GasBase.Interval & ","
            sqlstr &= GasBase.Sampling & ","

            ' FolderID is filled with a fixed placeholder string.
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
            For i = 0 To SensorCount - 1
                ' An empty name or unit is written as a single space. Digit goes into the DESIT
                ' column, and Enabled is written as a bare True/False literal rather than a quoted
                ' string.
                sqlstr &= "'" & EscapeQuotes(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & EscapeQuotes(GasLists(i).FullScale) & "','" & EscapeQuotes(GasLists(i).Digit) & "'," & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                sqlstr = sqlstr & GasLists(i).Points & ",'" & EscapeQuotes(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                '' change data
                sqlstr &= EscapeQuotes(GasLists(i).Max) & "','" & EscapeQuotes(GasLists(i).Avr) & "','" & EscapeQuotes(GasLists(i).Min) & "',"
                ' Dates are wrapped in # as Access-style date literals, formatted with
                ' LocaleDateFormat; AlarmH fills the Third column two lines below.
                sqlstr &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sqlstr &= EscapeQuotes(GasLists(i).Warning) & "','" & EscapeQuotes(GasLists(i).Alarm) & "','" & EscapeQuotes(GasLists(i).Stel) & "','"
                sqlstr &= EscapeQuotes(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ",'" & EscapeQuotes(GasLists(i).AlarmH) & "',"

                ' __IRHi
                sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & EscapeQuotes(GasLists(i).IR_Hi_Unit) & "'"


                ' The IR unit value ends without a separator, so every sensor group except the
                ' last adds a comma, and the last one closes the VALUES list.
                sqlstr &= IIf(i = SensorCount - 1, ");", ",")

            Next
            logOleDB.ExecuteSql(sqlstr)

        End If


        '==========================================================================================
        '
        ' AlarmEvent Insert
        Dim index As Long

        ' Each collected event in GasDatas(0) to GasDatas(mDataCount - 1) is inserted only if no
        ' row already has the same RelNo, GasNo, Dates and Alarm_Type. Because of this check,
        ' reading the same dump twice adds no duplicate rows.
        For index = 0 To mDataCount - 1


            disStr = "SELECT count(*)"
            disStr &= " FROM Alarm_Event"
            disStr &= " Where RelNo=" & RelNo
            disStr &= " And GasNo=" & GasDatas(index).GasNo
            disStr &= " And Dates=#" & Format(GasDatas(index).Dates, LocaleDateFormat) & "#"
            disStr &= " And Alarm_Type = " & GasDatas(index).Events & ";"
            Dim rtncnt As Object
            rtncnt = logOleDB.SelectSqlScalar(disStr)
            ' rtncnt is an Object holding the COUNT result, so this comparison with 0 is
            ' late-bound.
            If rtncnt = 0 Then
                Dim newidx As Object
                'Insert
                '최대값 구하기
                disStr = "SELECT MAX(SEQNO)+1"
                disStr &= " FROM Alarm_Event"

                ' SeqNo is recomputed for every inserted row. Each insert therefore relies on the
                ' previous one being visible on the same connection.
                newidx = logOleDB.SelectSqlScalar(disStr)
                Dim newindex As Long
                If newidx Is DBNull.Value Then
                    newindex = 1
                Else
                    newindex = CLng(newidx)
                End If
                sqlstr = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sqlstr &= newindex & "," & RelNo & ","
                sqlstr &= GasDatas(index).GasNo & ","
                ' GasNo 15 gets the fixed name 'Body'. Any other GasNo is used directly as an
                ' index into GasLists, so it must be within that list's bounds.
                If GasDatas(index).GasNo = 15 Then
                    sqlstr &= "'Body',"
                Else
                    sqlstr &= "'" & EscapeQuotes(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(index).GasNo).Names, GasLists(GasDatas(index).GasNo).Units, GasLists(GasDatas(index).GasNo).FullScale, GasLists(GasDatas(index).GasNo).Points)) & "',"
                End If
                sqlstr &= GasDatas(index).Events & ","
                sqlstr &= "#" & Format(GasDatas(index).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sqlstr)
            End If
        Next

    End Sub

    'Trouble Events
    Private Function TroubleEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        Dim FileNumber As Integer
        Dim j As Integer
        Dim sAddress As Long
        Dim Buf() As Byte
        Dim SIndex As Long

        Try
            ' Begin is paired with CommitSubTrans on success and RollbackSubTrans in the Catch
            ' block, so a failing record discards every insert from this file.
            logOleDB.Begin()
            FileNumber = FreeFile()
            FileOpen(FileNumber, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Steps through the trouble sector one fixed-size record at a time. With a start S, a
            ' size Z and a record length L, records are read at S, S+L, S+2L and so on, while the
            ' start is at most S+Z-1.
            For sAddress = EventTroubleSectorSp To EventTroubleSectorSp + EventTroubleSectorSz - 1 Step LG_TROUBLE_EVENT_SZ
                Buf = getFlashDump(FileNumber, sAddress, LG_TROUBLE_EVENT_SZ)
                ' Only records that begin with the two marker bytes 0xEE 0xEE are parsed; every
                ' other slot is skipped.
                If (Buf(0) = &HEE And Buf(1) = &HEE) Then
                    ' The record index is big-endian in bytes 2 and 3, so 0x01 0x2C gives 1*256+44
                    ' = 300.
                    SIndex = Buf(2) * 256 + Buf(3)

                    'Temp Buffer Clear
                    ClearHeaderBuffer()
                    ClearEventBuffer()

                    ' j starts at 0 for SetHeader and is advanced by 2 before SetEventData reads
                    ' the event part of the same buffer.
                    j = 0
                    'Default Gas Info
                    SetHeader(Buf, j, logOleDB, 2)
                    j = j + 2

                    'Gas Values
                    SetEventData(Buf, j, logOleDB)

                    ' Each record's events are inserted immediately under the header just parsed.
                    ' Resetting mDataCount makes the next record start filling GasDatas from index
                    ' 0.
                    If mDataCount > 0 Then
                        InsertTroubleEvent(logOleDB)
                        mDataCount = 0
                    End If

                End If
            Next

            ' Flushes any events still counted after the loop ends.
            If mDataCount > 0 Then
                InsertTroubleEvent(logOleDB)
                mDataCount = 0
            End If


            logOleDB.CommitSubTrans()
            TroubleEventFileRead = 0
        Catch ex As Exception
            ' The error is logged with its stack trace, and the -9 return lets the caller tell
            ' failure apart from the 0 success value.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            TroubleEventFileRead = -9
        Finally
            FileClose(FileNumber)
        End Try

    End Function
    ''' <summary>
    ''' Follows the same steps as InsertAlarmEvent, but labels the header 'Trouble Events' with type
    ''' code 6 and writes its detail rows to Trouble_Event.
    ''' </summary>
    Private Sub InsertTroubleEvent(ByVal logOleDB As OleDbCon)

        Dim disStr As String = ""
        Dim sqlstr As String = ""
        Dim RelNo As Long


        'Insert None Check
        RelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadTrouble)

        ' A negative RelNo from CheckDuplicate means a new header is inserted; otherwise trouble
        ' rows are attached to the existing one.
        If RelNo < 0 Then
            Dim newRelNo As Object
            Dim i As Integer

            '최대값 구하기
            disStr = "SELECT MAX(SEQNO)+1"
            disStr &= " FROM Log_Head"

            newRelNo = logOleDB.SelectSqlScalar(disStr)

            If newRelNo Is DBNull.Value Then
                RelNo = 1
            Else
                RelNo = CLng(newRelNo)
            End If
            sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlstr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sqlstr &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sqlstr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlstr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sqlstr &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sqlstr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sqlstr &= ") Values ("
            sqlstr &= RelNo & ","
            ' Types
            sqlstr &= "'Trouble Events',"
            sqlstr &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlstr &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlstr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"

            sqlstr &= "'" & EscapeQuotes(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"

            ' Types code 6 marks a trouble-event header.
            sqlstr &= 6 & ","
            sqlstr &= "'" & EscapeQuotes(Model) & "',"

            sqlstr &= "'" & EscapeQuotes(RomNumber.Read) & "',"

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
            For i = 0 To SensorCount - 1
                sqlstr &= "'" & EscapeQuotes(IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ")) & "','" & EscapeQuotes(GasLists(i).FullScale) & "','" & EscapeQuotes(GasLists(i).Digit) & "'," & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                sqlstr = sqlstr & GasLists(i).Points & ",'" & EscapeQuotes(IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ")) & "','"
                '' change data
                sqlstr &= EscapeQuotes(GasLists(i).Max) & "','" & EscapeQuotes(GasLists(i).Avr) & "','" & EscapeQuotes(GasLists(i).Min) & "',"
                sqlstr &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sqlstr &= EscapeQuotes(GasLists(i).Warning) & "','" & EscapeQuotes(GasLists(i).Alarm) & "','" & EscapeQuotes(GasLists(i).Stel) & "','"
                sqlstr &= EscapeQuotes(GasLists(i).Twa) & "'," & GasLists(i).Ratio & ",'" & EscapeQuotes(GasLists(i).AlarmH) & "',"

                ' __IRHi
                sqlstr &= GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & EscapeQuotes(GasLists(i).IR_Hi_Unit) & "'"


                ' Every sensor group except the last ends with a comma, and the last one closes
                ' the VALUES list.
                sqlstr &= IIf(i = SensorCount - 1, ");", ",")

            Next
            logOleDB.ExecuteSql(sqlstr)

        End If

        '==========================================================================================
        '
        ' TroubleEvent Insert
        Dim index As Long

        ' The duplicate check uses RelNo, GasNo, Dates and Alarm_Type, so re-reading a dump adds
        ' only rows that are not stored yet.
        For index = 0 To mDataCount - 1


            disStr = "SELECT count(*)"
            disStr &= " FROM Trouble_Event"
            disStr &= " Where RelNo=" & RelNo
            disStr &= " And GasNo=" & GasDatas(index).GasNo
            disStr &= " And Dates=#" & Format(GasDatas(index).Dates, LocaleDateFormat) & "#"
            disStr &= " And Alarm_Type = " & GasDatas(index).Events & ";"

            Dim rtncnt As Object

            rtncnt = logOleDB.SelectSqlScalar(disStr)

            If rtncnt = 0 Then
                'Insert
                Dim newidx As Object
                '최대값 구하기
                disStr = "SELECT MAX(SEQNO)+1"
                disStr &= " FROM Trouble_Event"

                newidx = logOleDB.SelectSqlScalar(disStr)
                Dim newindex As Long
                If newidx Is DBNull.Value Then
                    newindex = 1
                Else
                    newindex = CLng(newidx)
                End If
                sqlstr = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                sqlstr &= newindex & "," & RelNo & ","
                sqlstr &= GasDatas(index).GasNo & ","
                ' GasNo 15 is labelled 'Body'; any other number must be a valid GasLists index.
                If GasDatas(index).GasNo = 15 Then
                    sqlstr &= "'Body',"
                Else
                    sqlstr &= "'" & EscapeQuotes(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(index).GasNo).Names, GasLists(GasDatas(index).GasNo).Units, GasLists(GasDatas(index).GasNo).FullScale, GasLists(GasDatas(index).GasNo).Points)) & "',"
                End If
                sqlstr &= GasDatas(index).Events & ","
                sqlstr &= "#" & Format(GasDatas(index).Dates, LocaleDateFormat) & "#)"
                logOleDB.ExecuteSql(sqlstr)
            End If

        Next


    End Sub

    'Power Events
    Private Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        Dim FileNumber As Integer
        Dim sAddress As Long
        Dim Buf() As Byte
        Dim SIndex As Long
        Try
            logOleDB.Begin()
            FileNumber = FreeFile()
            FileOpen(FileNumber, fpath, OpenMode.Binary, OpenAccess.Read)

            'Temp Buffer Clear
            ClearHeaderBuffer()
            ' Unlike the trouble reader, the buffers are cleared only once here. All power records
            ' in the sector therefore accumulate in GasDatas and are inserted together.
            ClearEventBuffer()

            ' Identity comes from m_lastinterval. Only when user, station and serial are all blank
            ' does the reader fall back to User, Station and the device's serial number.
            GasBase.UserID = m_lastinterval.UserID
            GasBase.StationID = m_lastinterval.StationID
            GasBase.SerialNo = m_lastinterval.SerialNo
            If Trim(GasBase.UserID) = "" And Trim(GasBase.StationID) = "" And Trim(GasBase.SerialNo) = "" Then
                GasBase.UserID = User
                GasBase.StationID = Station
                GasBase.SerialNo = SerialNumber.Read
            End If

            For sAddress = PowerSectorSp To PowerSectorSp + PowerSectorSz - 1 Step LG_POWER_SZ
                Buf = getFlashDump(FileNumber, sAddress, LG_POWER_SZ)
                ' A slot whose first two bytes are both 0xFF is treated as empty; any other slot
                ' is passed to SetPowerData.
                If Not (Buf(0) = &HFF And Buf(1) = &HFF) Then
                    SIndex = Buf(0) * 256 + Buf(1)

                    'Gas Values
                    SetPowerData(Buf)

                End If
            Next

            ' A single insert covers every collected power record; mDataCount is not reset
            ' afterwards in this routine.
            If mDataCount > 0 Then InsertPowerEvent(logOleDB)


            logOleDB.CommitSubTrans()
            PowerOnOffEventFileRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            PowerOnOffEventFileRead = -9
        Finally
            FileClose(FileNumber)
        End Try

    End Function

    ''' <summary>
    ''' Writes the record into the next free GasDatas slot and then advances mDataCount, so
    ''' successive calls fill the slots in order. For example, bytes 0x00 0x0F give GasNo 15, and a
    ''' 1 in byte 8 sets Events to True. It always returns True.
    ''' </summary>
    Public Function SetPowerData(ByVal vData As Byte()) As Boolean
        ' Event Value = 1:OnOff, 0:Reset
        With GasDatas(mDataCount)
            .GasNo = vData(0) * 256 + vData(1)
            ' The timestamp is decoded by logDate starting at offset 2 of the same record.
            .Dates = logDate(vData, 2)
            .Events = IIf(vData(8) = 1, True, False)
        End With

        mDataCount += 1

        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a SQL string literal, turning it's into
    ''' it''s.
    ''' </summary>
    Private Function EscapeQuotes(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Class
