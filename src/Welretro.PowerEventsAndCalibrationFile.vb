' Reads a device's calibration flash dump and buffered power events and writes them into log
' tables through an OleDb connection. InsertPowerEvent finds or creates a Log_Head row for power
' events, then adds one Power_Event row for each buffered GasDatas entry whose date is not already
' stored under that header. CalibrationHistoryFileRead walks the calibration sector page by page.
' Each page that starts with two 0xEE bytes holds a header followed by 7-byte records, which
' SetCalData decodes into GasDataHist and mDates, indexed by mCount. When the header date changes,
' the buffered records are flushed to bump or calibration history according to GasBase.Sampling,
' and the buffers are cleared.
#Region " Option "
Option Strict Off
Option Explicit On
#End Region

#Region " Import "
Imports System.IO
#End Region


Partial Public Class Welretro
    Inherits BaseDevice

#Region " Structure "
    ''Unique Header of Calibration Data

    ''Sensor Data with Span
#End Region

#Region " Variables Sentinel"

#End Region

#Region " IE3 Read "
    ''' <summary>
    ''' A negative result from CheckDuplicate is treated as "no power header yet", so a new Log_Head
    ''' row is built; otherwise the existing row's SeqNo is reused as RelNo for the events.
    ''' </summary>
    Private Sub InsertPowerEvent(ByVal logOleDB As General.OleDbCon)
        'All Power Status
        Dim mDelHeader As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)
        Dim mSQL As String
        Dim seq1 As Integer
        Dim iRet As Object
        Dim seq2 As Long
        Dim sSQL As String
        Dim p As Long

        If mDelHeader < 0 Then
            ' A new SeqNo is MAX+1, so an existing maximum of 41 gives 42; an empty table returns
            ' DBNull and numbering starts at 1.
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL = sSQL & " FROM Log_Head"
            iRet = logOleDB.SelectSqlScalar(sSQL)
            If iRet Is System.DBNull.Value Then
                mDelHeader = 1
            Else
                mDelHeader = CLng(iRet)
            End If

            '----- Insert Log_Head
            mSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            mSQL = mSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            mSQL = mSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            mSQL = mSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            mSQL = mSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            mSQL = mSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            mSQL = mSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            mSQL = mSQL & ") Values ("
            mSQL = mSQL & mDelHeader & ","
            mSQL = mSQL & "'Power Events',"
            mSQL = mSQL & "#" & Format(Now(), LocaleDateFormat) & "#,"
            mSQL = mSQL & "#" & Format(Now(), LocaleDateFormat) & "#,"
            mSQL = mSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            mSQL = mSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            mSQL = mSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            mSQL = mSQL & CInt(TypeEnums.EnumInstrumentType.TYPE_GASWATCH_A1) & ","
            mSQL = mSQL & "'" & Replace(Model, "'", "''") & "',"
            mSQL = mSQL & "'" & RomNumber.Read & "',"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "'-----',"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            mSQL = mSQL & "0,"
            'a1H

            For seq1 = 0 To SensorCount - 1
                ' Empty names and units are written as a single space, and embedded single quotes
                ' are doubled so the SQL literal stays intact; Digit fills the DESIT column and
                ' AlarmH fills the Third column.
                mSQL = mSQL & "'" & _
                       IIf(Len(GasLists(seq1).Names) > 0, Replace(GasLists(seq1).Names, "'", "''"), " ") & "','" & _
                       GasLists(seq1).FullScale & "','" & _
                       GasLists(seq1).Digit & "'," & _
                       IIf(GasLists(seq1).Enabled = True, "True", "False") & ","

                mSQL = mSQL & GasLists(seq1).Points & ",'" & _
                       IIf(Len(GasLists(seq1).Units) > 0, Replace(GasLists(seq1).Units, "'", "''"), " ") & "','"

                '---- TLV
                mSQL = mSQL & CStr(GasLists(seq1).Max) & "','"
                mSQL = mSQL & CStr(GasLists(seq1).Avr) & "','"
                mSQL = mSQL & CStr(GasLists(seq1).Min) & "',"

                '---- Mac
                mSQL = mSQL & "#" & Format(GasLists(seq1).MaxDate, LocaleDateFormat) & "#,"
                mSQL = mSQL & "#" & Format(GasLists(seq1).MinDate, LocaleDateFormat) & "#,"
                mSQL = mSQL & "'" & CStr(GasLists(seq1).Warning) & "','"
                mSQL = mSQL & CStr(GasLists(seq1).Alarm) & "','"
                mSQL = mSQL & CStr(GasLists(seq1).Stel) & "','"
                mSQL = mSQL & CStr(GasLists(seq1).Twa) & "',"
                mSQL = mSQL & CStr(GasLists(seq1).Ratio) & ",'"
                mSQL = mSQL & CStr(GasLists(seq1).AlarmH) & "',"
                mSQL = mSQL & GasLists(seq1).IR_Hi_FullScale & ","
                mSQL = mSQL & GasLists(seq1).IR_Hi_Chg & ","
                mSQL = mSQL & GasLists(seq1).IR_Hi_Point & ",'"
                mSQL = mSQL & Replace(GasLists(seq1).IR_Hi_Unit, "'", "''") & "'"
                ' Values of consecutive sensors are joined by a comma, and the statement is closed
                ' after the last sensor.
                mSQL = mSQL & IIf(seq1 = SensorCount - 1, ");", ",")
            Next
        Else
            ' For an existing header, only its Last timestamp is refreshed.
            mSQL = "UPDATE LOG_HEAD SET [LAST] = "
            mSQL = mSQL & "#" & Format(Now(), LocaleDateFormat) & "#"
            mSQL = mSQL & " where SeqNo = " & mDelHeader
        End If

        logOleDB.ExecuteSql(mSQL)

        '----- Insert Power_Event
        ' Line per Line
        For p = 0 To mDataCount - 1
            sSQL = "SELECT count(*)"
            sSQL = sSQL & " FROM Power_Event"
            sSQL = sSQL & " Where RelNo=" & mDelHeader
            sSQL = sSQL & " And Dates=#" & Format(GasDatas(p).Dates, LocaleDateFormat) & "# ;"
            iRet = logOleDB.SelectSqlScalar(sSQL)

            If iRet = 0 Then
                sSQL = "SELECT MAX(SEQNO)+1"
                sSQL = sSQL & " FROM Power_Event"
                iRet = logOleDB.SelectSqlScalar(sSQL)
                If iRet Is System.DBNull.Value Then
                    seq2 = 1
                Else
                    seq2 = CLng(iRet)
                End If

                ' GasNo is stored as LogCnt and Events as Power_Type, with SeqNo numbered from
                ' MAX+1 in the same way as the header.
                mSQL = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values ("
                mSQL = mSQL & seq2 & ","
                mSQL = mSQL & mDelHeader & ","
                mSQL = mSQL & GasDatas(p).GasNo & ","
                mSQL = mSQL & "#" & Format(GasDatas(p).Dates, LocaleDateFormat) & "#,"
                mSQL = mSQL & GasDatas(p).Events & ");"

                logOleDB.ExecuteSql(mSQL)
            End If
        Next p
    End Sub
#End Region

#Region " Calibration - New Ver1.0 - 09/08/2007  "
    ''' <summary>
    ''' Resets the GasBase identity fields from the device properties and seeds the history buffer
    ''' with one date, so a following flush sees mCount = 1.
    ''' </summary>
    Friend Overrides Sub MakeCalErrHeader(ByVal dates As Date)
        ''Init
        GasBase.LogNo = 0
        GasBase.UserID = User
        GasBase.StationID = Station
        GasBase.SerialNo = SerialNo
        GasBase.Interval = IntervalTrendCycle.Read
        GasBase.Dates = dates
        GasBase.LunchBreak = 0

        mDates(0) = dates
        mCount = 1
    End Sub


    ''' <summary>Read and Save Calibration Log</summary>
    ''' <param name="fpath">Full path of Calibration File for parsing</param>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, _
                                               ByVal calDatePc As Date, _
                                               ByVal logOleDB As General.OleDbCon, _
                                               ByVal fpath As String, _
                                               ByVal subtrans As Boolean _
                                               ) As Integer
        ' Returns 0 on success and -9 after any exception. When subtrans is True, the whole file
        ' runs in one sub-transaction. When it is False, an outer transaction is opened here and
        ' each flush gets its own sub-transaction.
        Dim objFileReader As Integer

        Dim mAddr As Long
        Dim vBuf() As Byte

        Dim last As Integer
        Dim flg As Boolean

        Dim mTotCnt As Long

        Try

            If subtrans = True Then
                logOleDB.Begin()
            Else
                logOleDB.BeginTrans()
            End If

            objFileReader = FreeFile()
            FileOpen(objFileReader, fpath, OpenMode.Binary, OpenAccess.Read)

            ClearHeaderBuffer()
            ClearHistBuffer()

            ' Reads the sector in LG_CALIBRATION_SZ steps, so a sector three pages long yields
            ' three page reads.
            For mAddr = CalibrationSectorSp To CalibrationSectorSp + CalibrationSectorSz - 1 Step LG_CALIBRATION_SZ
                vBuf = getFlashDump(objFileReader, mAddr, LG_CALIBRATION_SZ)


                ' Only pages marked with two leading 0xEE bytes are parsed; any other page is
                ' skipped. m_lastCalpage ends up holding the address of the last marked page.
                ' Bytes 2–3 form a big-endian count, so 0x01, 0x2C gives 300.
                If vBuf(0) = &HEE And vBuf(1) = &HEE Then
                    m_lastCalpage = mAddr
                    mTotCnt = CType(vBuf(2), Long) * 256 + CType(vBuf(3), Long) 'total count
                    last = 0
                    ' The header is decoded into GasBase first, only so that its date can be
                    ' compared. A 1900-01-01 date or a date equal to tmpGasBase.Dates keeps
                    ' accumulating into the current buffer; any other date flushes the buffered
                    ' records and then clears the buffers.
                    GetHeader(vBuf, last, 2)

                    If GasBase.Dates = New Date(1900, 1, 1) OrElse _
                        tmpGasBase.Dates = GasBase.Dates Then
                    Else
                        If mCount > 0 Then
                            If subtrans = False Then
                                logOleDB.Begin()
                            End If

                            If GasBase.Sampling = Welretro.PlugInTrickleValues.Trickle Then
                                InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                InsertCalHist(logOleDB, cradle, calDatePc)
                            End If

                            If subtrans = False Then
                                logOleDB.CommitSubTrans()
                            End If

                        End If

                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If

                    'Get EE Header
                    last = 0
                    ' The header is decoded again from offset 0 by SetHeader. The extra 2 bytes
                    ' then move last to the first 7-byte record.
                    SetHeader(vBuf, last, logOleDB, 2)

                    last = last + 2

                    ' Records are read until a 0xFF byte, a failed decode, or last landing exactly
                    ' on the page size.
                    Do
                        If vBuf(last) = &HFFS Then    'check end character
                            Exit Do
                        End If

                        flg = SetCalData(vBuf, last, logOleDB)
                        If flg = True AndAlso last <> LG_CALIBRATION_SZ Then
                        Else
                            Exit Do
                        End If
                    Loop
                End If

            Next

            ' Records still buffered after the last page are flushed here, because no further date
            ' change will trigger a flush.
            If mCount > 0 Then    'insert the current values
                If subtrans = False Then
                    logOleDB.Begin()
                End If

                If GasBase.Sampling = Welretro.PlugInTrickleValues.Trickle Then
                    InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    InsertCalHist(logOleDB, cradle, calDatePc)
                End If

                If subtrans = False Then
                    logOleDB.CommitSubTrans()
                End If
            End If

            If subtrans = True Then
                logOleDB.CommitSubTrans()
            Else
                logOleDB.CommitTrans()
            End If

            Return 0

        Catch ex As Exception
            ' The failure is logged with its stack trace. The sub-transaction is rolled back, and
            ' the outer transaction is rolled back too when this method opened it.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)

            logOleDB.RollbackSubTrans()
            If subtrans = False Then
                logOleDB.RollbackTrans()
            End If

            Return -9
        Finally
            ' The file handle is closed on both the success path and the error path.
            FileClose(objFileReader)
        End Try
    End Function

    '------------------------------------------------------------------------------------------------------
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Dim i As Integer
        Dim pnt As Integer
        Dim tmpPPM As Long

        Try
            ' IF Gas is Bump trickle should insert 
            ' if power Gas Silman started everything should Gas should be ins 
            ' Power or new App  insert should be include the bump gas only  new file.

            If vData(st) >= &H70S Then
                ' Byte 0 gives both the mode and the sensor: 0x71 is sensor 1 in trickle mode, and
                ' 0x60 is sensor 0 in plugin mode. A byte below 0x60 gives a negative index, the
                ' array access throws, and the method returns False.
                i = vData(st) - &H70S   '0x70
                GasBase.Sampling = PlugInTrickleValues.Trickle
            Else
                i = vData(st) - &H60S   '0x60
                GasBase.Sampling = PlugInTrickleValues.Plugin
            End If

            If i < 2 AndAlso GasLists(i).Enabled AndAlso pnt <> -101 Then
                pnt = GasLists(i).Points

                ' A record with the same date as the previous slot reuses that slot. Because
                ' GasDataHist is indexed by sensor and slot, both sensors of one event therefore
                ' share one mCount column.
                If mCount > 0 Then    'delete if same time - event 
                    If mDates(mCount - 1) = GasBase.Dates Then
                        mCount = mCount - 1
                    End If
                End If

                ''Interval Data
                mDates(mCount) = GasBase.Dates
                ' Copies the sensor configuration into the slot, so each history entry keeps the
                ' settings that applied when it was read.
                GasDataHist(i, mCount).GasName = GasLists(i).Names
                GasDataHist(i, mCount).FullScale = GasLists(i).FullScale
                GasDataHist(i, mCount).Digit = GasLists(i).Digit
                GasDataHist(i, mCount).unit = GasLists(i).Units 'unit
                GasDataHist(i, mCount).point = GasLists(i).Points
                GasDataHist(i, mCount).Ratio = GasLists(i).Ratio
                GasDataHist(i, mCount).Enabled = GasLists(i).Enabled
                GasDataHist(i, mCount).Warn = GasLists(i).Warning
                GasDataHist(i, mCount).Alarm = GasLists(i).Alarm ' Data For Welretro 
                GasDataHist(i, mCount).AlarmH = GasLists(i).AlarmH


                ' Bytes 1–2 form a big-endian code; FE FE stores -118 instead of a converted
                ' reading. In trickle mode bytes 1–2 fill After and bytes 3–4 fill Before, while
                ' plugin mode uses the reverse.
                If vData(st + 1) = &HFES And vData(st + 2) = &HFES Then
                    If GasBase.Sampling = Welretro.PlugInTrickleValues.Trickle Then
                        GasDataHist(i, mCount).After = -118
                    Else
                        GasDataHist(i, mCount).Before = -118
                    End If
                Else
                    ' A decoded value is scaled by the point count, so 1234 with Points 2 becomes
                    ' 12.34.
                    tmpPPM = g_ClsOther.code2ppm(CInt(CType(vData(st + 1), Long) * 256 + CType(vData(st + 2), Long)))

                    'LX3 format of 100% values
                    If GasLists(i).FullScale = 100000 And tmpPPM = 34564 Then
                        tmpPPM = GasLists(i).FullScale + GasLists(i).Digit
                    End If

                    If GasBase.Sampling = PlugInTrickleValues.Trickle Then
                        ' In trickle mode the value is negated when byte 6 is nonzero. In plugin
                        ' mode byte 6 must be nonzero and byte 5 must be zero.
                        If vData(st + 6) Then
                            tmpPPM = -1 * tmpPPM
                        End If
                        GasDataHist(i, mCount).After = tmpPPM / (10 ^ pnt)
                    Else
                        If (vData(st + 6) And (vData(st + 5) = &H0S)) Then
                            tmpPPM = -1 * tmpPPM
                        End If
                        GasDataHist(i, mCount).Before = tmpPPM / (10 ^ pnt)
                    End If
                End If

                If vData(st + 3) = &HFES And vData(st + 4) = &HFES Then
                    If GasBase.Sampling = PlugInTrickleValues.Trickle Then
                        GasDataHist(i, mCount).Before = -118
                    Else
                        GasDataHist(i, mCount).After = -118
                    End If
                Else
                    tmpPPM = g_ClsOther.code2ppm(CInt(CType(vData(st + 3), Long) * 256 + CType(vData(st + 4), Long)))

                    'LX3 format of 100% values
                    If GasLists(i).FullScale = 100000 And tmpPPM = 34564 Then
                        tmpPPM = GasLists(i).FullScale + GasLists(i).Digit
                    End If

                    If GasBase.Sampling = PlugInTrickleValues.Trickle Then
                        GasDataHist(i, mCount).Before = tmpPPM / (10 ^ pnt)
                    Else
                        GasDataHist(i, mCount).After = tmpPPM / (10 ^ pnt)
                    End If
                End If

                ' BumpJudge stores byte 5 plus one, and mCount then moves to the next free slot.
                GasDataHist(i, mCount).BumpJudge = vData(st + 5) + 1
                mCount = mCount + 1
            End If

            st = st + 7

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
