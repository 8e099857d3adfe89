' Reads trouble events and power on/off events from a binary flash dump file and stores them in
' the log database. Each reader opens a transaction and walks its sector in fixed-size blocks. It
' decodes the blocks it recognises into the shared GasBase header and the GasDatas buffer, whose
' fill level is mDataCount. It then passes the buffer to an insert routine and commits; any
' exception rolls back and returns -9. The trouble path inserts after each record block, while the
' power path collects every record and inserts once at the end.
Option Strict Off
Option Explicit On

Imports BaseCommunication
Imports SDMComm.SerialDev
Imports DockingE2.General.mdlGeneral
Imports DockingE2.General

Partial Public Class GXForce
    Inherits DockingE2.BaseDevice

#Region "Public Variables"

#End Region


#Region "Trouble Event Process"
    ''' <summary>
    ''' Returns 0 on success or -9 after logging and rolling back. The file handle is closed in
    ''' Finally on both paths.
    ''' </summary>
    Private Function TroubleEventFileRead(ByVal id As Integer, ByVal logOleDB As DockingE2.General.OleDbCon, ByVal fpath As String) As Integer
        Dim filenum As Integer
        Dim vData() As Byte

        Dim mEventSize As Long ' block size
        Dim i As Long, Sp As Long
        Dim mFlg As Integer

        Try
            logOleDB.Begin()
            filenum = FreeFile()
            FileOpen(filenum, fpath, OpenMode.Binary, OpenAccess.Read)

            '''Check First Latest data sector
            vData = getFlashDump(filenum, EventTroubleSectorEp, 2)
            ' A pair of FF bytes at the end position is read as an unwritten area; this only sets
            ' Sp, and the loop below always starts at EventTroubleSectorSp.
            If vData(0) = &HFF And vData(1) = &HFF Then
                Sp = EventTroubleSectorSp
            Else
                Sp = EventTroubleSectorEp
            End If

            ' Walks every block from the sector start up to the last block that begins inside the
            ' end area, stepping by the fixed trouble record size.
            For i = EventTroubleSectorSp To EventTroubleSectorEp + EventTroubleSectorSz - 1 Step LG_TROUBLE_EVENT_SZ
                vData = getFlashDump(filenum, i, LG_TROUBLE_EVENT_SZ)
                ' Only blocks tagged EE EE are records; any other block is skipped.
                If vData(0) = &HEE And vData(1) = &HEE Then
                    ' Block length is big-endian in bytes 2 and 3, for example 01 20 gives 288.
                    mEventSize = vData(2) * 256 + vData(3)
                    ' The buffers are reset per record, so each block is decoded and inserted on
                    ' its own header.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    mFlg = 0 ' Header
                    SetHeader(vData, mFlg, logOleDB, 2)

                    ' Event data starts right after the two tag bytes at offset 0.
                    mFlg = mFlg + 2
                    SetEventData(vData, mFlg, logOleDB)

                    ' Resetting mDataCount after the insert keeps the next record from
                    ' re-inserting these events.
                    If mDataCount > 0 Then
                        InsertTroubleEvent(logOleDB)
                        mDataCount = 0
                    End If
                End If
            Next
            ' Flushes anything still buffered.
            If mDataCount > 0 Then
                InsertTroubleEvent(logOleDB)
                mDataCount = 0
            End If

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + Constants.vbNewLine + ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(filenum)
        End Try
    End Function

    ''' <summary>
    ''' Writes the buffered trouble events under one Log_Head row. It reuses the row CheckDuplicate
    ''' returns, or creates one when that value is negative.
    ''' </summary>
    Private Sub InsertTroubleEvent(mDB As DockingE2.General.OleDbCon)
        Dim i As Integer

        Dim TroubleNo As Long
        Dim Hsql As String

        Dim k As Long
        Dim Sql As String

        Dim Seq As Long
        Dim SelectStr As String
        Dim SelectScalar As Object

        TroubleNo = CheckDuplicate(mDB, HeaderTypeEnums.enumHeadTrouble)

        If TroubleNo < 0 Then

            ' Header Insert
            SelectStr = "SELECT MAX(SEQNO)+1"
            SelectStr = SelectStr & " FROM Log_Head"

            ' MAX over an empty table yields DBNull, so the first header gets SeqNo 1.
            SelectScalar = mDB.SelectSqlScalar(SelectStr)

            If SelectScalar Is DBNull.Value Then
                TroubleNo = 1
            Else
                TroubleNo = SelectScalar
            End If

            ' Text values have their apostrophes doubled so they stay inside SQL string literals.
            ' Dates use #-delimited literals in LocaleDateFormat.
            Hsql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            Hsql = Hsql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            Hsql = Hsql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            Hsql = Hsql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            Hsql = Hsql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            Hsql = Hsql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            Hsql = Hsql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            Hsql = Hsql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            Hsql = Hsql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            Hsql = Hsql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            Hsql = Hsql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            Hsql = Hsql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            Hsql = Hsql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"
            Hsql = Hsql & ") Values ("
            Hsql = Hsql & TroubleNo & ","
            Hsql = Hsql & "'Trouble Events',"
            Hsql = Hsql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            Hsql = Hsql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            Hsql = Hsql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            Hsql = Hsql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            Hsql = Hsql & "'" & Replace(g_ClsOther.ChkNulls(GasBase.SerialNo, 20), "'", "''") & "',"
            ' Header type 6 and folder '-----' mark this row as a trouble-event header.
            Hsql = Hsql & 6 & ","
            Hsql = Hsql & "'" & Replace(Model, "'", "''") & "',"
            Hsql = Hsql & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            Hsql = Hsql & GasBase.Interval & ","
            Hsql = Hsql & GasBase.Sampling & ","
            Hsql = Hsql & "'" & "-----" & "',"
            Hsql = Hsql & GasBase.Dcount & ","
            Hsql = Hsql & GasBase.LunchBreak & ","
            Hsql = Hsql & GasBase.LEL_lo & ","
            Hsql = Hsql & GasBase.LEL_hi & ","
            Hsql = Hsql & GasBase.ppm_lo & ","
            Hsql = Hsql & GasBase.ppm_hi & ","
            Hsql = Hsql & GasBase.vol_lo & ","
            Hsql = Hsql & GasBase.vol_hi & ","
            Hsql = Hsql & GasBase.A1H & ","

            ' Adds 15 values per sensor. The column list names four gas groups, so the counts only
            ' match when SensorCount is 4. The last sensor closes the statement with ");" instead
            ' of a comma.
            For i = 0 To SensorCount - 1
                Hsql = Hsql & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" & GasLists(i).FullScale & "','" & GasLists(i).Digit & "'," & IIf(GasLists(i).Enabled = True, "True", "False") & ","
                Hsql = Hsql & GasLists(i).Points & ",'" & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                Hsql = Hsql & GasLists(i).Max & "','" & GasLists(i).Avr & "','" & GasLists(i).Min & "',"
                Hsql = Hsql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                Hsql = Hsql & GasLists(i).Warning & "','" & GasLists(i).Alarm & "','" & GasLists(i).Stel & "','" & GasLists(i).Twa & "'," & GasLists(i).Ratio & ",'" & GasLists(i).AlarmH & "',"
                Hsql = Hsql & GasLists(i).IR_Hi_FullScale & "," & GasLists(i).IR_Hi_Chg & "," & GasLists(i).IR_Hi_Point & ",'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                Hsql = Hsql & IIf(i = SensorCount - 1, ");", ",")
            Next
            mDB.ExecuteSql(Hsql)

        End If

        ' Inserts each buffered event unless a row with the same header, gas number, date and
        ' alarm type already exists. This way, reading the same dump twice adds nothing.
        For k = 0 To mDataCount - 1

            Sql = "SELECT count(*)"
            Sql = Sql & " FROM Trouble_Event"
            Sql = Sql & " Where RelNo=" & TroubleNo
            Sql = Sql & " And GasNo=" & GasDatas(k).GasNo
            Sql = Sql & " And Dates=#" & Format(GasDatas(k).Dates, LocaleDateFormat) & "#"
            Sql = Sql & " And Alarm_Type = " & GasDatas(k).Events & ";"

            SelectScalar = mDB.SelectSqlScalar(Sql)

            If SelectScalar = 0 Then ' Insert

                Sql = "SELECT MAX(SEQNO)+1"
                Sql = Sql & " FROM Trouble_Event"

                SelectScalar = mDB.SelectSqlScalar(Sql)

                If SelectScalar Is DBNull.Value Then
                    Seq = 1
                Else
                    Seq = SelectScalar
                End If

                Sql = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
                Sql = Sql & Seq & ","
                Sql = Sql & TroubleNo & ","
                Sql = Sql & GasDatas(k).GasNo & ","
                ' Gas number 15 has no GasLists entry used here and is stored under the fixed name
                ' 'Body'.
                If GasDatas(k).GasNo = 15 Then ' replace imagined gas name with actual name
                    Sql = Sql & "'Body',"
                Else
                    Sql = Sql & "'" & Replace(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(k).GasNo).Names, GasLists(GasDatas(k).GasNo).Units, GasLists(GasDatas(k).GasNo).FullScale, GasLists(GasDatas(k).GasNo).Points), "'", "''") & "',"
                End If
                Sql = Sql & GasDatas(k).Events & ","
                Sql = Sql & "#" & Format(GasDatas(k).Dates, LocaleDateFormat) & "#)"

                mDB.ExecuteSql(Sql)
            End If
        Next k

    End Sub

#End Region

#Region "Power On/Off Event Process"
    ''' <summary>
    ''' Collects every power record in the sector into GasDatas and inserts them all under one
    ''' header. Returns 0 on success or -9 on any exception.
    ''' </summary>
    Private Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As DockingE2.General.OleDbCon, ByVal fpath As String) As Integer
        Dim filenum As Integer
        Dim vData() As Byte

        Dim mEventSize As Long ' block size
        Dim i As Long, Sp As Long
        Try
            logOleDB.Begin()
            filenum = FreeFile()
            FileOpen(filenum, fpath, OpenMode.Binary, OpenAccess.Read)
            vData = getFlashDump(filenum, PowerSectorEp, 2)
            If vData(0) = &HFF And vData(1) = &HFF Then
                Sp = PowerSectorSp
            Else
                Sp = PowerSectorEp
            End If

            ' Cleared once before the loop, so mDataCount grows across the whole sector; GasDatas
            ' must hold every record it contains.
            ClearHeaderBuffer()
            ClearEventBuffer()

            GasBase.UserID = m_lastinterval.UserID
            GasBase.StationID = m_lastinterval.StationID
            GasBase.SerialNo = m_lastinterval.SerialNo


            ' When the last interval left user, station and serial all blank, the current device
            ' values are used instead.
            If Trim(GasBase.UserID) = "" And Trim(GasBase.StationID) = "" And Trim(GasBase.SerialNo) = "" Then

                '160602-A SRM-103(PE) RF-PC, SRM-003(PE) ; min start WCC01768
                'Keep to data to Target Logger then Download to RF-PC
                GasBase.UserID = User
                GasBase.StationID = Station
                GasBase.SerialNo = SerialNumber.Read

            End If

            For i = PowerSectorSp To PowerSectorEp + PowerSectorSz - 1 Step LG_POWER_SZ
                vData = getFlashDump(filenum, i, LG_POWER_SZ)
                ' Any block not starting with FF FF is treated as a record.
                If Not (vData(0) = &HFF And vData(1) = &HFF) Then
                    ' Same big-endian pair that SetPowerData stores as GasNo.
                    mEventSize = vData(0) * 256 + vData(1)
                    SetPowerData(vData)
                End If

            Next i

            If mDataCount > 0 Then
                InsertPowerEvent(logOleDB)
                mDataCount = 0

            End If

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + Constants.vbNewLine + ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(filenum)
        End Try
    End Function

    ''' <summary>
    ''' Decodes one power record into the next free GasDatas slot and advances mDataCount. Always
    ''' returns True.
    ''' </summary>
    Public Function SetPowerData(ByVal vData() As Byte) As Boolean
        With GasDatas(mDataCount)
            ' Big-endian bytes 0 and 1, for example 00 02 gives 2.
            .GasNo = vData(0) * 256 + vData(1)           ' Device Type
            .Dates = logDate(vData, 2)                          ' Event Dates
            ' Events is True only when byte 8 is exactly 1; any other value gives False.
            .Events = IIf(vData(8) = 1, True, False)
        End With

        mDataCount = mDataCount + 1

        Return True
    End Function

#End Region
End Class
