' Reads calibration and bump history records from a binary flash dump file into the log database,
' and records power events under a log header, all through SQL run on OleDbCon.
' CalibrationHistoryFileRead walks fixed-size records and lets SetHeader fill the header state. It
' hands each record's 7-byte entries to SetCalData, which fills GasDataHist and mDates and
' advances mCount. When the header date changes, the buffered rows are written by InsertBumpHist
' or InsertCalHist and the buffers cleared, with a last flush after the loop. InsertPowerEvent
' reuses or creates a Log_Head row and then adds Power_Event rows from GasDatas.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports System.IO.MemoryMappedFiles
Imports System.Security.Cryptography
Imports System.Object
Imports System.IO
Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "  Field  "
#End Region

    Private Sub InsertPowerEvent(ByVal logOleDB As OleDbCon)
        Dim Relno As Long
        Dim SeqNo As Long
        Dim i As Integer

        ' A negative result from CheckDuplicate means no matching header exists, so a new Log_Head
        ' row is inserted; otherwise only that row's Last timestamp is refreshed.
        Relno = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)
        Dim StrSql As String
        Dim objValue As Object
        If Relno < 0 Then
            ' The new key is one above the current maximum, or 1 when the table is empty and MAX
            ' returns DBNull.
            StrSql = "SELECT MAX(SEQNO)+1"
            StrSql = StrSql & " FROM Log_Head"
            objValue = logOleDB.SelectSqlScalar(StrSql)
            If objValue Is Convert.DBNull Then
                Relno = 1
            Else
                Relno = CType(objValue, Long)
            End If
            StrSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            StrSql = StrSql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            StrSql = StrSql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            StrSql = StrSql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            StrSql = StrSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            StrSql = StrSql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            StrSql = StrSql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            StrSql = StrSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            StrSql = StrSql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            StrSql = StrSql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            StrSql = StrSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            StrSql = StrSql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            StrSql = StrSql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            StrSql = StrSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            StrSql = StrSql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            StrSql = StrSql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            StrSql = StrSql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            StrSql = StrSql & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            StrSql = StrSql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            StrSql = StrSql & ") Values ("
            ' Dates and Last both get the current time, formatted with LocaleDateFormat inside
            ' Access-style # delimiters.
            StrSql = StrSql & CStr(Relno) & ","           'SeqNo
            StrSql = StrSql & "'" & "Power Events" & "'," 'Name
            StrSql = StrSql & "#" & Format(Now, LocaleDateFormat) & "#," 'Dates
            StrSql = StrSql & "#" & Format(Now, LocaleDateFormat) & "#,"  'Last
            StrSql = StrSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            StrSql = StrSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            StrSql = StrSql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            StrSql = StrSql & CStr(HeaderTypeEnums.enumHeadPower) & ","
            StrSql = StrSql & "'" & Model & "',"
            StrSql = StrSql & "'" & RomNumber.Read & "',"
            ' Interval and Sampling start at 0 and FolderID at "-----"; the following counters and
            ' limits are also zero for a power-event header.
            StrSql = StrSql & CStr(0) & ","      '초기값 0
            StrSql = StrSql & CStr(0) & ","      '초기값 0
            StrSql = StrSql & "'" & "-----" & "',"
            StrSql = StrSql & CStr(0) & ","    'Dcount
            StrSql = StrSql & CStr(0) & ","    'LunchBreak
            StrSql = StrSql & CStr(0) & ","    'LEL_lo
            StrSql = StrSql & CStr(0) & ","    'LEL_hi
            StrSql = StrSql & CStr(0) & ","    'ppm_lo
            StrSql = StrSql & CStr(0) & ","    'ppm_hi
            StrSql = StrSql & CStr(0) & ","    'vol_lo
            StrSql = StrSql & CStr(0) & ","    'vol_hi
            StrSql = StrSql & CStr(0) & ","    'A1H
            ' Each sensor appends its values in the same order as one GasN column group, from GasN
            ' name through GasN_IRHiUnit.
            For i = 0 To (SensorCount - 1)
                ' Empty names and units are written as a single space rather than an empty string.
                StrSql = StrSql & "'" & IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " ") & "','" '1
                StrSql = StrSql & CStr(GasLists(i).FullScale) & "','"
                StrSql = StrSql & GasLists(i).Digit & "',"
                StrSql = StrSql & IIf(GasLists(i).Enabled, "True", "False") & ","
                StrSql = StrSql & CStr(GasLists(i).Points) & "," '2
                StrSql = StrSql & "'" & IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " ") & "','"
                StrSql = StrSql & CStr(GasLists(i).Max) & "','" '3
                StrSql = StrSql & CStr(GasLists(i).Avr) & "','"
                StrSql = StrSql & CStr(GasLists(i).Min) & "'," '4
                StrSql = StrSql & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#"
                StrSql = StrSql & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'" '5
                StrSql = StrSql & CStr(GasLists(i).Warning) & "','"
                StrSql = StrSql & CStr(GasLists(i).Alarm) & "','" '6
                StrSql = StrSql & CStr(GasLists(i).Stel) & "','"
                StrSql = StrSql & CStr(GasLists(i).Twa) & "'," '7
                StrSql = StrSql & CStr(GasLists(i).Ratio) & ",'"
                StrSql = StrSql & CStr(GasLists(i).AlarmH) & "'," '8
                StrSql = StrSql & CStr(GasLists(i).IR_Hi_FullScale) & ","
                StrSql = StrSql & CStr(GasLists(i).IR_Hi_Chg) & ","
                StrSql = StrSql & CStr(GasLists(i).IR_Hi_Point) & ",'"
                StrSql = StrSql & GasLists(i).IR_Hi_Unit & "'" '9
                ' The separator is "," between sensors, and the last sensor closes the statement
                ' with ");".
                StrSql = StrSql & IIf(i = SensorCount - 1, ");", ",") '9
            Next
        Else
            StrSql = "UPDATE LOG_HEAD SET [LAST] = #" & Format(Now, LocaleDateFormat) & "# where SeqNo = " & CStr(Relno)
        End If

        logOleDB.ExecuteSql(StrSql)

        ' Each of the first mDataCount entries of GasDatas is stored once per header and date. For
        ' example, if RelNo 5 already has a row with the same Dates, the count is non-zero and the
        ' entry is skipped, so reading the same log again adds nothing.
        For mpos As Long = 0 To mDataCount - 1
            '같은 Relno 와 Date 가 존재하는가?
            StrSql = "SELECT count(*)"
            StrSql = StrSql & " FROM Power_Event"
            StrSql = StrSql & " Where RelNo=" & CStr(Relno)
            StrSql = StrSql & " And Dates=#" & Format(GasDatas(mpos).Dates, LocaleDateFormat) & "# ;"

            objValue = logOleDB.SelectSqlScalar(StrSql)

            If objValue = 0 Then
                ' The key is recomputed before every insert so that consecutive new rows get
                ' consecutive numbers.
                StrSql = "SELECT MAX(SEQNO)+1"
                StrSql = StrSql & " FROM Power_Event"
                objValue = logOleDB.SelectSqlScalar(StrSql)
                If objValue Is Convert.DBNull Then
                    SeqNo = 1
                Else
                    SeqNo = CType(objValue, Long)
                End If
                StrSql = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values ("
                StrSql = StrSql & CStr(SeqNo) & ","    'SeqNo
                StrSql = StrSql & CStr(Relno) & ","    'RelNo
                StrSql = StrSql & CStr(GasDatas(mpos).GasNo) & ","      'LogCnt
                StrSql = StrSql & "#" & Format(GasDatas(mpos).Dates, LocaleDateFormat) & "#,"  'Dates
                StrSql = StrSql & CStr(GasDatas(mpos).Events) & ");" 'Power_Type
                logOleDB.ExecuteSql(StrSql)
            End If

        Next

    End Sub

    Friend Overrides Sub MakeCalErrHeader(ByVal dates As Date)

        ' Fills the shared header from the device's own properties and marks exactly one buffered
        ' date, so a following history insert sees mCount = 1 with mDates(0) = dates.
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

    ''' <summary>
    ''' Calibration History File Read
    ''' </summary>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, ByVal calDatePc As Date, ByVal logOleDB As OleDbCon, ByVal fpath As String, ByVal subtrans As Boolean) As Integer
        Dim Fnum As Integer
        Try
            Dim serial As Long
            Dim readPosition As Long
            Dim iData() As Byte
            ' The same subtrans flag later picks CommitSubTrans/RollbackSubTrans or
            ' CommitTrans/RollbackTrans, so the close always matches how the transaction was
            ' opened here.
            If subtrans Then
                logOleDB.Begin()
            Else
                logOleDB.BeginTrans()
            End If
            ' The dump is opened read-only in binary mode, and the Finally block closes it on
            ' every path.
            Fnum = FreeFile()
            FileOpen(Fnum, fpath, OpenMode.Binary, OpenAccess.Read)
            iData = getFlashDump(Fnum, CalibrationSectorEp, 2)

            ' Picks the starting point from the first two bytes of the end sector.
            If iData(0) = &HFF And iData(1) = &HFF Then readPosition = CalibrationSectorSp Else readPosition = CalibrationSectorEp

            ClearHeaderBuffer()
            ClearHistBuffer()
            ' Steps through every record slot from the start sector to the end of the end sector.
            ' For example, with a record size of 64 the positions are Sp, Sp+64, Sp+128 and so on.
            For mPosition As Long = CalibrationSectorSp To (CalibrationSectorEp + CalibrationSectorSz - 1) Step LG_CALIBRATION_SZ
                iData = getFlashDump(Fnum, mPosition, LG_CALIBRATION_SZ)
                ' Only slots whose first two bytes are &HEE are parsed, and m_lastCalpage keeps
                ' the position of the last one found.
                If iData(0) = &HEE And iData(1) = &HEE Then
                    m_lastCalpage = mPosition
                    ' Bytes 2 and 3 form a big-endian number; for example &H01, &H02 gives 1*256 +
                    ' 2 = 258.
                    serial = CLng(iData(2)) * 256 + CLng(iData(3))
                    Dim pos As Integer = 0
                    GetHeader(iData, pos, CHEADER.HST)
                    ' A change of header date ends the previous group. Its buffered rows are
                    ' written before the buffers are cleared, and nothing is written while
                    ' GasBase.Dates is still 1/1/1900.
                    If GasBase.Dates <> #1/1/1900# AndAlso tmpGasBase.Dates <> GasBase.Dates Then
                        If mCount > 0 Then
                            ' Without an outer sub-transaction, each flush is wrapped in its own
                            ' nested Begin/CommitSubTrans inside the transaction opened above.
                            If Not subtrans Then logOleDB.Begin()
                            If GasBase.Sampling = SamplingType.BUMP Then
                                InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                InsertCalHist(logOleDB, cradle, calDatePc)
                            End If
                            If Not subtrans Then logOleDB.CommitSubTrans()
                        End If
                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If
                    ' pos is reset to 0 for SetHeader and then moved two bytes further before the
                    ' entries are read.
                    pos = 0 : SetHeader(iData, pos, logOleDB, CHEADER.HST)
                    pos += 2
                    ' Entries are read until one starts with &HFF, SetCalData fails, or pos
                    ' reaches LG_CALIBRATION_SZ.
                    Do While iData(pos) <> &HFF
                        If SetCalData(iData, pos, logOleDB) = False OrElse pos = LG_CALIBRATION_SZ Then
                            Exit Do
                        End If
                    Loop
                End If
            Next

            ' Writes the last group, which has no following date change to trigger a flush inside
            ' the loop.
            If mCount > 0 Then
                If Not subtrans Then logOleDB.Begin()
                If GasBase.Sampling = SamplingType.BUMP Then
                    InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    InsertCalHist(logOleDB, cradle, calDatePc)
                End If
                If Not subtrans Then logOleDB.CommitSubTrans()
            End If

            If subtrans Then
                logOleDB.CommitSubTrans()
            Else
                logOleDB.CommitTrans()
            End If
            ' The caller must check for -9. On any exception the transaction opened here is rolled
            ' back and the file is still closed.
            Return 0       ' 0= ok, -9=err
        Catch ex As Exception
            ' On any error the message and stack trace are logged before the rollback.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            If subtrans Then
                logOleDB.RollbackSubTrans()
            Else
                logOleDB.RollbackTrans()
            End If
            Return -9
        Finally
            FileClose(Fnum)
        End Try
    End Function

    ''' <summary>
    ''' Parses one 7-byte entry at st into GasDataHist(g, mCount) and returns False only when an
    ''' exception occurs, which stops the caller's entry loop.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Try
            Dim g As Integer
            Dim pt As Integer
            Dim rawVal As Long
            ' The first byte selects both mode and gas index: &H72 gives bump mode with g = 2, and
            ' &H61 gives test mode with g = 1.
            If vData(st) >= &H70 Then
                g = vData(st) - &H70
                GasBase.Sampling = SamplingType.BUMP
            Else
                g = vData(st) - &H60
                GasBase.Sampling = SamplingType.TEST
            End If

            ' Only indexes below 4 with an enabled gas are stored; other entries are still skipped
            ' by the st += 7 at the end.
            If g < 4 AndAlso GasLists(g).Enabled AndAlso (pt <> -101) Then
                pt = GasLists(g).Points
                ' If the last buffered date equals the current header date, mCount steps back so
                ' that every gas under the same date shares one slot.
                If mCount > 0 Then
                    If mDates(mCount - 1) = GasBase.Dates Then mCount -= 1
                End If

                mDates(mCount) = GasBase.Dates
                GasDataHist(g, mCount).GasName = GasLists(g).Names
                With GasDataHist(g, mCount)
                    .FullScale = GasLists(g).FullScale
                    .Digit = GasLists(g).Digit
                    .unit = GasLists(g).Units
                    .point = GasLists(g).Points
                    .Ratio = GasLists(g).Ratio
                    .Enabled = GasLists(g).Enabled
                    .Warn = GasLists(g).Warning
                    .Alarm = GasLists(g).Alarm
                    .AlarmH = GasLists(g).AlarmH
                    ' Bytes 1–2 and bytes 3–4 hold two values: in bump mode bytes 1–2 become
                    ' After, and in test mode they become Before. A pair of &HFE bytes stores
                    ' -10254 instead of a converted value.
                    If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                        If GasBase.Sampling = SamplingType.BUMP Then
                            .After = -10254.0F
                        Else
                            .Before = -10254.0F
                        End If
                    Else
                        ' The two bytes form a big-endian code passed to code2ppm; for example
                        ' &H01, &H2C gives 300.
                        rawVal = g_ClsOther.code2ppm(CLng(vData(st + 1)) * 256 + CLng(vData(st + 2)))
                        ' When the full scale is 100000 and the converted value is 34564,
                        ' FullScale + Digit is stored instead.
                        If GasLists(g).FullScale = 100000.0F And rawVal = 34564 Then
                            rawVal = CLng(GasLists(g).FullScale + GasLists(g).Digit)
                        End If
                        If GasBase.Sampling = SamplingType.BUMP Then '1210 수정
                            ' A non-zero byte 6 negates the value, and the result is scaled by
                            ' 10^pt; for example a rawVal of 1234 with pt = 2 becomes -12.34 when
                            ' byte 6 is set. In test mode the sign applies only when byte 5 is
                            ' zero.
                            If vData(st + 6) Then rawVal = -1 * rawVal
                            .After = CSng(rawVal / (10 ^ pt))
                        Else
                            If vData(st + 5) = 0 Then
                                If vData(st + 6) Then rawVal = -1 * rawVal
                            End If
                            .Before = CSng(rawVal / (10 ^ pt))
                        End If
                    End If

                    If vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                        If GasBase.Sampling = SamplingType.BUMP Then
                            .Before = -10254.0F
                        Else
                            .After = -10254.0F
                        End If
                    Else
                        ' The second value is never negated; it is only converted and scaled.
                        rawVal = g_ClsOther.code2ppm(CLng(vData(st + 3)) * 256 + CLng(vData(st + 4)))
                        If GasLists(g).FullScale = 100000.0F And rawVal = 34564 Then
                            rawVal = CLng(GasLists(g).FullScale + GasLists(g).Digit)
                        End If
                        If GasBase.Sampling = SamplingType.BUMP Then
                            .Before = CSng(rawVal / (10 ^ pt))
                        Else
                            .After = CSng(rawVal / (10 ^ pt))
                        End If
                    End If
                    ' BumpJudge is byte 5 plus one, so 0 is stored as 1.
                    .BumpJudge = vData(st + 5) + 1
                End With
                mCount += 1
            End If
            ' st always advances by a full entry, including for entries that were not stored.
            st += 7
            Return True
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

End Class
