' Stores the GX6100's power events and calibration or bump history in the OleDb log database.
' InsertPowerEvent finds a Log_Head row through CheckDuplicate or creates one, then adds a
' Power_Event row for each buffered record not already stored under that header and date.
' CalibrationHistoryFileRead walks a binary flash dump page by page. SetHeader and SetCalData fill
' GasBase, mDates and GasDataHist, and the buffered group is flushed through InsertBumpHist or
' InsertCalHist whenever the header date changes, plus once at the end. mCount is the shared
' number of filled history slots, and MakeCalErrHeader seeds it with a single slot.
Option Strict Off
Option Explicit On

Imports DockingE2.Constants
Imports DockingE2.General
Imports System.Data.OleDb
Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' A negative result from CheckDuplicate means no matching header exists, so a new Log_Head row
    ''' is inserted; otherwise only its [Last] timestamp is refreshed. In both cases the event rows
    ''' go under mRelNo.
    ''' </summary>
    Private Sub InsertPowerEvent(ByVal logOleDB As General.OleDbCon)
        Dim mRelNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)
        Dim mSqlCom As String
        If mRelNo < 0 Then

            ' The new SeqNo is MAX+1; on an empty table MAX returns DBNull, so numbering starts at
            ' 1.
            mSqlCom = "SELECT MAX(SEQNO)+1"
            mSqlCom &= " FROM Log_Head"
            Dim tmpValue As Object = logOleDB.SelectSqlScalar(mSqlCom)
            If tmpValue Is DBNull.Value Then mRelNo = 1 Else mRelNo = CLng(tmpValue)

            ' The column list names six gases, one value group per sensor (SensorCount = 6).
            mSqlCom = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            mSqlCom &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            mSqlCom &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            mSqlCom &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            mSqlCom &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            mSqlCom &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            mSqlCom &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            mSqlCom &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            mSqlCom &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            mSqlCom &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            mSqlCom &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            mSqlCom &= "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            mSqlCom &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            mSqlCom &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            mSqlCom &= "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            mSqlCom &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            mSqlCom &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            mSqlCom &= "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            mSqlCom &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            mSqlCom &= ") Values ("
            ' Values must follow the column order above exactly. Text is wrapped in single quotes
            ' with embedded quotes doubled, and dates are wrapped in # as date literals.
            mSqlCom &= mRelNo & ","    'SeqNo
            mSqlCom &= "'Power Events',"    'Names
            mSqlCom &= "#" & Format(Now, LocaleDateFormat) & "#,"  'Dates
            mSqlCom &= "#" & Format(Now, LocaleDateFormat) & "#,"  'Last
            mSqlCom &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'," 'UserID
            mSqlCom &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'," 'StationID
            mSqlCom &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "'," 'SerialNo
            mSqlCom &= 7 & "," 'Types
            mSqlCom &= "'" & Replace(Model, "'", "''") & "'," 'Model
            mSqlCom &= "'" & Replace(RomNumber.Read, "'", "''") & "'," 'RomNum
            mSqlCom &= "0," 'Interval
            mSqlCom &= "0," ' Sampling
            mSqlCom &= "'-----'," ' FolderID
            mSqlCom &= "0," ' DCount
            mSqlCom &= "0," ' LunchBreak
            mSqlCom &= "0," ' LEL_lo
            mSqlCom &= "0," ' LEL_hi
            mSqlCom &= "0," ' ppm_lo
            mSqlCom &= "0," ' ppm_hi
            mSqlCom &= "0," ' vol_lo
            mSqlCom &= "0," ' vol_hi
            mSqlCom &= "0," ' A1H
            ' Each sensor adds 21 values in the same order as its column group; AlarmH fills the
            ' GasNThird column.
            For I As Integer = 0 To SensorCount - 1
                ' An empty name or unit is written as a single space, not as an empty string.
                mSqlCom &= "'" & IIf(Len(GasLists(I).Names) > 0, Replace(GasLists(I).Names, "'", "''"), " ") & "',"
                mSqlCom &= "'" & GasLists(I).FullScale & "',"
                mSqlCom &= "'" & GasLists(I).Digit & "',"
                mSqlCom &= "" & IIf(GasLists(I).Enabled, "True", "False") & ","
                mSqlCom &= "" & GasLists(I).Points & ","
                mSqlCom &= "'" & IIf(Len(GasLists(I).Units) > 0, Replace(GasLists(I).Units, "'", "''"), " ") & "',"
                mSqlCom &= "'" & GasLists(I).Max & "',"
                mSqlCom &= "'" & GasLists(I).Avr & "',"
                mSqlCom &= "'" & GasLists(I).Min & "',"
                ' Quoting spans lines here: each line ends by opening the quote for the next
                ' value. So Warning, Alarm, Stel, Twa and AlarmH are quoted, while Ratio and the
                ' first three IR values are not.
                mSqlCom &= "#" & Format(GasLists(I).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(I).MinDate, LocaleDateFormat) & "#,'"
                mSqlCom &= "" & GasLists(I).Warning & "','"
                mSqlCom &= "" & GasLists(I).Alarm & "','"
                mSqlCom &= "" & GasLists(I).Stel & "','"
                mSqlCom &= "" & GasLists(I).Twa & "',"
                mSqlCom &= "" & GasLists(I).Ratio & ",'"
                mSqlCom &= "" & GasLists(I).AlarmH & "',"
                mSqlCom &= "" & GasLists(I).IR_Hi_FullScale & ","
                mSqlCom &= "" & GasLists(I).IR_Hi_Chg & ","
                mSqlCom &= "" & GasLists(I).IR_Hi_Point & ",'"
                mSqlCom &= "" & Replace(GasLists(I).IR_Hi_Unit, "'", "''") & "'"
                ' Only the last sensor closes the statement with ");", so exactly SensorCount
                ' value groups are emitted.
                mSqlCom &= IIf(I = SensorCount - 1, ");", ",")

            Next I
        Else
            mSqlCom = "UPDATE LOG_HEAD SET [LAST] = #" & Format(Now, LocaleDateFormat) & "# where SeqNo = " & mRelNo
        End If
        logOleDB.ExecuteSql(mSqlCom)

        Dim tmpCount As Object
        ' For each of the mDataCount entries in GasDatas, a row is skipped if one with the same
        ' RelNo and Dates already exists. This keeps a re-read log from duplicating events, and of
        ' two entries with the same date only the first is stored.
        For l As Long = 0 To mDataCount - 1
            mSqlCom = "SELECT count(*)"
            mSqlCom &= " FROM Power_Event"
            mSqlCom &= " Where RelNo=" & mRelNo
            mSqlCom &= " And Dates=#" & Format(GasDatas(l).Dates, LocaleDateFormat) & "# ;"
            tmpCount = logOleDB.SelectSqlScalar(mSqlCom)

            If tmpCount = 0 Then
                Dim tmpValue As Object
                ' Power_Event has its own SeqNo series, again starting at 1 when the table is
                ' empty.
                mSqlCom = "SELECT MAX(SEQNO)+1"
                mSqlCom &= " FROM Power_Event"
                tmpValue = logOleDB.SelectSqlScalar(mSqlCom)
                Dim tmpSeq As Long
                If tmpValue Is DBNull.Value Then tmpSeq = 1 Else tmpSeq = CLng(tmpValue)

                mSqlCom = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values ("
                mSqlCom &= tmpSeq & ","
                mSqlCom &= mRelNo & ","
                ' LogCnt receives GasNo and Power_Type receives Events.
                mSqlCom &= GasDatas(l).GasNo & ","
                mSqlCom &= "#" & Format(GasDatas(l).Dates, LocaleDateFormat) & "#,"
                mSqlCom &= GasDatas(l).Events & ");"
                logOleDB.ExecuteSql(mSqlCom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the header buffer with the instrument identity for a single calibration error record
    ''' at the given date. Setting mCount to 1 marks slot 0 of mDates as filled, so a later flush
    ''' sees one record.
    ''' </summary>
    Friend Overrides Sub MakeCalErrHeader(ByVal dates As Date)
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
    ''' Returns 0 on success and -9 on any exception. With subtrans true it uses Begin and ends with
    ''' CommitSubTrans or RollbackSubTrans. Otherwise it opens its own transaction with BeginTrans
    ''' and also wraps each group flush in a Begin/CommitSubTrans pair.
    ''' </summary>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, ByVal calDatePc As Date _
                                    , ByVal logOleDB As General.OleDbCon, ByVal fpath As String,
                                    ByVal subtrans As Boolean) As Integer
        Dim unconvertFlash As Byte()
        Dim mLogFileNo As Integer
        Try
            If subtrans Then logOleDB.Begin() Else logOleDB.BeginTrans()
            ' The handle is closed in Finally, whether or not parsing succeeds.
            mLogFileNo = FreeFile()
            FileOpen(mLogFileNo, fpath, OpenMode.Binary, OpenAccess.Read)
            unconvertFlash = getFlashDump(mLogFileNo, CalibrationSectorEp, 2)

            Dim mStartPoint As Long
            If unconvertFlash(0) = 255 And unconvertFlash(1) = 255 Then
                mStartPoint = CalibrationSectorSp
            Else
                mStartPoint = CalibrationSectorEp
            End If

            Dim mLogReadCnt As Long
            Dim sc As Boolean
            Dim mDataPoint As Integer
            ClearHeaderBuffer()
            ClearHistBuffer()

            ' Steps through the dump in pages of LG_CALIBRATION_SZ bytes, from CalibrationSectorSp
            ' up to CalibrationSectorEp+CalibrationSectorSz-1. Only pages starting with 0xEE 0xEE
            ' are parsed; all others are skipped.
            For i As Long = CalibrationSectorSp To CalibrationSectorEp + CalibrationSectorSz - 1 Step LG_CALIBRATION_SZ

                unconvertFlash = getFlashDump(mLogFileNo, i, LG_CALIBRATION_SZ)
                If unconvertFlash(0) = &HEE And unconvertFlash(1) = &HEE Then
                    ' After the loop this holds the offset of the last marked page.
                    m_lastCalpage = i
                    ' Bytes 2 and 3 form a big-endian count; for example 0x01 and 0x2C give 256+44
                    ' = 300.
                    mLogReadCnt = CLng(unconvertFlash(2) * 256) + CLng(unconvertFlash(3))
                    mDataPoint = 0
                    GetHeader(unconvertFlash, mDataPoint, 2)
                    ' The buffered group is flushed only when GasBase already holds a real date
                    ' (not #1/1/1900#) and tmpGasBase.Dates differs from it. Pages sharing a date
                    ' therefore accumulate into one group.
                    If If(GasBase.Dates = #1/1/1900#, True, If(tmpGasBase.Dates = GasBase.Dates, True, False)) = False Then
                        If mCount > 0 Then
                            If Not subtrans Then logOleDB.Begin()
                            If GasBase.Sampling = 1 Then
                                Call InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                Call InsertCalHist(logOleDB, cradle, calDatePc)
                            End If
                            If Not subtrans Then logOleDB.CommitSubTrans()
                        End If
                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If

                    ' The header is decoded again from the page start, and the pointer is then
                    ' moved 2 bytes to the first 7-byte record.
                    mDataPoint = 0
                    SetHeader(unconvertFlash, mDataPoint, logOleDB, 2)
                    mDataPoint = mDataPoint + 2

                    While True
                        ' Reading stops at a 0xFF byte, when SetCalData fails, or when the pointer
                        ' lands exactly on the page size.
                        If unconvertFlash(mDataPoint) = 255 Then Exit While
                        sc = SetCalData(unconvertFlash, mDataPoint, logOleDB)
                        If Not (sc = True AndAlso mDataPoint <> LG_CALIBRATION_SZ) Then Exit While
                    End While
                End If
            Next
            ' The loop flushes only on a date change, so the last group is written here.
            If mCount > 0 Then
                If Not subtrans Then logOleDB.Begin()
                If GasBase.Sampling = 1 Then
                    Call InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    Call InsertCalHist(logOleDB, cradle, calDatePc)
                End If
                If Not subtrans Then logOleDB.CommitSubTrans()
            End If


            If subtrans Then
                logOleDB.CommitSubTrans()
            Else
                logOleDB.CommitTrans()
            End If
            Return 0
        Catch ex As Exception
            ' The error is logged and the whole import is rolled back, including groups already
            ' flushed.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            If subtrans Then
                logOleDB.RollbackSubTrans()
            Else
                logOleDB.RollbackTrans()
            End If
            Return -9
        Finally
            FileClose(mLogFileNo)
        End Try
    End Function

    ''' <summary>
    ''' Decodes one 7-byte record at st into GasDataHist and advances st (ByRef) by 7. On an
    ''' exception it returns False with st unchanged, which ends the page loop in the caller.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Try
            Dim mLogType As Integer
            ' The type byte selects the mode and gas: 0x72 gives bump (Sampling 1) for gas 2, and
            ' 0x61 gives calibration for gas 1. GasBase.Sampling is overwritten per record, so the
            ' last record decides which insert method flushes the group.
            If vData(st) >= &H70 Then
                mLogType = CShort(vData(st)) - &H70
                GasBase.Sampling = 1
            Else
                mLogType = CShort(vData(st)) - &H60
                GasBase.Sampling = 0
            End If
            Dim mPoint As Integer
            ' Only enabled gases with index below 4 are stored. Other records are still consumed,
            ' because st advances below.
            If mLogType < 4 AndAlso GasLists(mLogType).Enabled AndAlso mPoint <> -101 Then

                mPoint = GasLists(mLogType).Points

                ' Records with the same header date share one slot: the count steps back so the
                ' next gas is written into the slot just used, in its own column.
                If mCount > 0 Then
                    If mDates(mCount - 1) = GasBase.Dates Then mCount -= 1
                End If

                mDates(mCount) = GasBase.Dates
                ' A copy of the gas settings is kept with each reading, so later changes to
                ' GasLists do not alter the stored history.
                GasDataHist(mLogType, mCount).GasName = GasLists(mLogType).Names
                GasDataHist(mLogType, mCount).FullScale = GasLists(mLogType).FullScale
                GasDataHist(mLogType, mCount).Digit = GasLists(mLogType).Digit
                GasDataHist(mLogType, mCount).unit = GasLists(mLogType).Units
                GasDataHist(mLogType, mCount).point = GasLists(mLogType).Points
                GasDataHist(mLogType, mCount).Ratio = GasLists(mLogType).Ratio
                GasDataHist(mLogType, mCount).Enabled = GasLists(mLogType).Enabled
                GasDataHist(mLogType, mCount).warn = GasLists(mLogType).Warning
                GasDataHist(mLogType, mCount).alarm = GasLists(mLogType).Alarm
                GasDataHist(mLogType, mCount).AlarmH = GasLists(mLogType).AlarmH


                ' Bytes 1 and 2 hold a big-endian reading, and 0xFE 0xFE means no reading. The
                ' -10254 placeholder goes to After in bump mode and to Before in calibration mode.
                If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                    If GasBase.Sampling = 1 Then
                        GasDataHist(mLogType, mCount).After = -10254
                    Else
                        GasDataHist(mLogType, mCount).Before = -10254
                    End If
                Else
                    ' The raw code is converted by code2ppm. On a 100000 full-scale gas, 34564 is
                    ' replaced with FullScale+Digit.
                    Dim mCal As Long = g_ClsOther.code2ppm(vData(st + 1) * 256 + vData(st + 2))
                    If GasLists(mLogType).FullScale = 100000 And mCal = 34564 Then
                        mCal = GasLists(mLogType).FullScale + GasLists(mLogType).Digit
                    End If
                    If GasBase.Sampling = 1 Then
                        ' Byte 6 non-zero makes a bump reading negative. Scaling divides by
                        ' 10^Points: a value of 1234 with 2 points becomes 12.34.
                        If vData(st + 6) <> 0 Then mCal = -1 * mCal
                        GasDataHist(mLogType, mCount).After = CSng(mCal / 10 ^ CSng(mPoint))
                    Else
                        ' With Option Strict Off, the comparison gives True (all bits set) or
                        ' False (zero). So the value is negated only when byte 6 is non-zero and
                        ' byte 5 is zero.
                        If ((vData(st + 6) And (vData(st + 5) = 0)) <> 0) Then mCal = -1 * mCal
                        GasDataHist(mLogType, mCount).Before = CSng(mCal / 10 ^ CSng(mPoint))
                    End If

                End If


                ' Bytes 3 and 4 mirror bytes 1 and 2 with the targets swapped: Before in bump mode
                ' and After in calibration mode.
                If vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                    If GasBase.Sampling = 1 Then
                        GasDataHist(mLogType, mCount).Before = -10254
                    Else
                        GasDataHist(mLogType, mCount).After = -10254
                    End If
                Else
                    Dim mCal As Long = g_ClsOther.code2ppm(vData(st + 3) * 256 + vData(st + 4))
                    If GasLists(mLogType).FullScale = 100000 And mCal = 34564 Then
                        mCal = GasLists(mLogType).FullScale + GasLists(mLogType).Digit
                    End If
                    If GasBase.Sampling = 1 Then
                        GasDataHist(mLogType, mCount).Before = CSng(mCal / 10 ^ CSng(mPoint))
                    Else
                        GasDataHist(mLogType, mCount).After = CSng(mCal / 10 ^ CSng(mPoint))
                    End If

                End If

                ' The judge is stored one above the raw byte, so 0 is stored as 1.
                GasDataHist(mLogType, mCount).BumpJudge = vData(st + 5) + 1
                mCount += 1
            End If
            ' The advance happens whether or not the record was stored, keeping the caller aligned
            ' on 7-byte records.
            st = st + 7
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
