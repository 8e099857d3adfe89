' Writes an instrument's power events and its calibration or bump history into an OLE DB log
' database. InsertPowerEvent either reuses the power-event Log_Head row or creates one, then adds
' a Power_Event row for each buffered GasDatas entry not already stored for that head and
' timestamp. CalibrationHistoryFileRead reads a binary flash dump and scans two calibration sector
' ranges in fixed-size pages. For each page marked EE EE, it parses the header and then seven-byte
' records through SetCalData, which fills GasDataHist and mDates and counts slots in mCount.
' Gathered records are written through InsertBumpHist or InsertCalHist whenever the header date
' changes and once more after the last page, all inside a transaction chosen by the caller.
Imports System.Data.OleDb
Imports CommonClass.BaseCommunication
Imports System.IO.File
Imports System.io.FileStream
Imports System.IO.StreamWriter
Imports System.Math
Imports DockingE2.General


Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Both tables get their SeqNo from MAX+1 queries, so this relies on nothing else inserting
    ''' into Log_Head or Power_Event at the same time.
    ''' </summary>
    Private Sub InsertPowerEvent(ByVal logOleDB As OleDbCon)


        Dim strsql As String
        Dim idxDat As Integer, xDat As Long, idxHead As Long
        ' A negative result means no power-event header exists yet, so a new Log_Head row is
        ' inserted; otherwise the existing row only has its Last timestamp refreshed.
        idxHead = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)

        Dim objRet As Object

        Dim vData As Object
        Dim RecN As Long

        If idxHead < 0 Then
            ' MAX returns NULL on an empty table, which becomes DBNull, so the first header gets
            ' 1; if the highest SeqNo is 41, the new one is 42.
            strsql = "SELECT MAX(SEQNO)+1"
            strsql = strsql & " FROM Log_Head"
            objRet = logOleDB.SelectSqlScalar(strsql)
            If objRet Is DBNull.Value Then
                idxHead = 1
            Else
                idxHead = CLng(objRet)
            End If
            ' The column list names four gas blocks, so the values loop must emit exactly four
            ' blocks for the counts to match; this relies on SensorCount being 4.
            strsql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"

            strsql = strsql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            strsql = strsql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            strsql = strsql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"

            strsql = strsql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            strsql = strsql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            strsql = strsql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"

            strsql = strsql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            strsql = strsql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            strsql = strsql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"

            strsql = strsql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            strsql = strsql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            strsql = strsql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit"

            strsql = strsql & ") Values ("
            strsql = strsql & idxHead & ","

            strsql = strsql & "'Power Events',"

            ' Dates and Last both get the current time, formatted with LocaleDateFormat inside #
            ' delimiters as an Access date literal.
            strsql = strsql & "#" & Format(Now, LocaleDateFormat) & "#,"
            strsql = strsql & "#" & Format(Now, LocaleDateFormat) & "#,"
            strsql = strsql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            strsql = strsql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            strsql = strsql & "'" & QuoteText(g_ClsOther.ChkNulls(GasBase.SerialNo, 20)) & "',"
            strsql = strsql & CInt(7) & ","
            strsql = strsql & "'" & QuoteText(Model) & "',"
            strsql = strsql & "'" & QuoteText(RomNumber.Read) & "',"

            ' These fill Interval, Sampling and FolderID, followed by Dcount.
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "'-----',"

            strsql = strsql & "0,"

            ' These eight zeros fill LunchBreak through A1H, in column order.
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"
            strsql = strsql & "0,"

            For idxDat = 0 To SensorCount - 1
                ' An empty gas name is written as a single space rather than an empty string;
                ' units are handled the same way on the next line.
                strsql = strsql & "'" & IIf(Len(GasLists(idxDat).Names) > 0, QuoteText(GasLists(idxDat).Names), " ") & "','" & GasLists(idxDat).FullScale & "','" & GasLists(idxDat).Digit & "'," & IIf(GasLists(idxDat).Enabled, "True", "False") & ","
                strsql = strsql & GasLists(idxDat).Points & ",'" & IIf(Len(GasLists(idxDat).Units) > 0, QuoteText(GasLists(idxDat).Units), " ") & "','"

                strsql = strsql & GasLists(idxDat).Max & "','" & GasLists(idxDat).Avr & "','" & GasLists(idxDat).Min & "',"
                strsql = strsql & "#" & Format(GasLists(idxDat).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(idxDat).MinDate, LocaleDateFormat) & "#,'"
                strsql = strsql & GasLists(idxDat).Warning & "','" & GasLists(idxDat).Alarm & "','" & GasLists(idxDat).Stel & "','" & GasLists(idxDat).Twa & "'," & GasLists(idxDat).Ratio & ",'" & GasLists(idxDat).AlarmH & "',"
                strsql = strsql & GasLists(idxDat).IR_Hi_FullScale & "," & GasLists(idxDat).IR_Hi_Chg & "," & GasLists(idxDat).IR_Hi_Point & ",'" & QuoteText(GasLists(idxDat).IR_Hi_Unit) & "'"
                ' The last sensor closes the values list with ");", and every earlier one adds the
                ' comma before the next block.
                strsql = strsql & IIf(idxDat = SensorCount - 1, ");", ",")
            Next
        Else
            strsql = "UPDATE LOG_HEAD SET [LAST] = #" & Format(Now, LocaleDateFormat) & "# where SeqNo = " & idxHead
        End If


        ' This runs either the INSERT or the UPDATE built above.
        logOleDB.ExecuteSql(strsql)

        For xDat = 0 To mDataCount - 1

            ' Counting rows with the same head and timestamp lets a re-read of the same log skip
            ' events that are already stored.
            strsql = "SELECT count(*)"
            strsql = strsql & " FROM Power_Event"
            strsql = strsql & " Where RelNo=" & idxHead
            strsql = strsql & " And Dates=#" & Format(GasDatas(xDat).Dates, LocaleDateFormat) & "# ;"

            vData = logOleDB.SelectSqlScalar(strsql)

            If vData = 0 Then

                ' SeqNo is recomputed for every inserted event, so rows added earlier in this loop
                ' are counted.
                strsql = "SELECT MAX(SEQNO)+1"
                strsql = strsql & " FROM Power_Event"
                vData = logOleDB.SelectSqlScalar(strsql)
                If vData Is DBNull.Value Then
                    RecN = 1
                Else
                    RecN = CLng(vData)
                End If


                strsql = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values ("
                strsql = strsql & RecN & "," & idxHead & "," & GasDatas(xDat).GasNo & ","
                strsql = strsql & "#" & Format(GasDatas(xDat).Dates, LocaleDateFormat) & "#,"
                strsql = strsql & GasDatas(xDat).Events & ");"

                logOleDB.ExecuteSql(strsql)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a SQL string literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As String) As String
        Return Strings.Replace(value, "'", "''")
    End Function


    ''' <summary>
    ''' Resets the header from the device's user, station, serial number and trend interval, and
    ''' records one history slot dated with the given date.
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
    ''' Returns 0 on success and -9 after any exception, which is logged and rolled back. With
    ''' subtrans set, the whole read runs in a sub-transaction. Otherwise it runs in a full
    ''' transaction, and each flush gets its own nested Begin/CommitSubTrans.
    ''' </summary>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, ByVal calDatePc As Date, _
                                               ByVal logOleDB As OleDbCon, ByVal fpath As String, ByVal subtrans As Boolean) As Integer
        Dim pageAddr As Long
        Dim vData() As Byte
        Dim fh As Integer
        Dim NumOfRec As Long
        Dim i As Integer

        Try
            If subtrans = True Then
                logOleDB.Begin()
            Else
                logOleDB.BeginTrans()
            End If

            ' The file is opened read-only in binary mode, and the Finally block closes it on both
            ' success and failure.
            fh = FreeFile()
            FileOpen(fh, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Clearing here keeps records from an earlier read out of the first flush.
            ClearHeaderBuffer()
            ClearHistBuffer()

            ' Walks one page at a time: with a sector size of four pages, this reads Sp, Sp+LG,
            ' Sp+2*LG and Sp+3*LG.
            For pageAddr = CalibrationSectorSp To CalibrationSectorSp + CalibrationSectorSz - 1 Step LG_CALIBRATION_SZ

                vData = getFlashDump(fh, pageAddr, LG_CALIBRATION_SZ)

                ' Only pages that start with EE EE are parsed; other pages are skipped.
                If vData(0) = &HEE And vData(1) = &HEE Then
                    m_lastCalpage = pageAddr
                    ' Bytes 2 and 3 form a big-endian count; for example, 01 02 gives 258.
                    NumOfRec = vData(2) * 256& + vData(3)

                    i = 0
                    ' The header is read before SetHeader so that the comparison below can tell
                    ' whether the records gathered so far belong to an earlier header.
                    GetHeader(vData, i, 2)
                    'now we can set header if it is changed

                    If GasBase.Dates <> #1/1/1900# AndAlso _
                            tmpGasBase.Dates <> GasBase.Dates _
                    Then
                        ' Records gathered under the previous header are written as bump history
                        ' when Sampling is 1, and as calibration history otherwise.
                        If mCount > 0 Then
                            If Not subtrans Then logOleDB.Begin()
                            If GasBase.Sampling = 1 Then
                                InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                InsertCalHist(logOleDB, cradle, calDatePc)
                            End If
                            If Not subtrans Then logOleDB.CommitSubTrans()
                        End If

                        ' Clearing after the flush makes the new header's records start at slot 0.
                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If

                    i = 0
                    SetHeader(vData, i, logOleDB, 2)

                    ' Records start two bytes past the index left after SetHeader.
                    i += 2
                    While True
                        'read up to LG_CALIBRATION_SZ
                        If vData(i) = 255 Then Exit While

                        ' Parsing stops at a 255 byte, when SetCalData fails, or when the index
                        ' lands exactly on the page size; each record takes seven bytes.
                        If Not SetCalData(vData, i, logOleDB) OrElse i = LG_CALIBRATION_SZ Then Exit While
                    End While
                End If
            Next

            ' The second range gets the same handling as the first, starting at
            ' CalibrationSectorEp, so records continue to build on whatever the first range left.
            For pageAddr = CalibrationSectorEp To CalibrationSectorEp + CalibrationSectorSz - 1 Step LG_CALIBRATION_SZ

                vData = getFlashDump(fh, pageAddr, LG_CALIBRATION_SZ)

                If vData(0) = &HEE And vData(1) = &HEE Then
                    m_lastCalpage = pageAddr
                    NumOfRec = vData(2) * 256& + vData(3)

                    i = 0
                    GetHeader(vData, i, 2)
                    'now we can set header if it is changed

                    If GasBase.Dates <> #1/1/1900# AndAlso _
                            tmpGasBase.Dates <> GasBase.Dates _
                    Then
                        If mCount > 0 Then
                            If Not subtrans Then logOleDB.Begin()
                            If GasBase.Sampling = 1 Then
                                InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                InsertCalHist(logOleDB, cradle, calDatePc)
                            End If
                            If Not subtrans Then logOleDB.CommitSubTrans()
                        End If

                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If

                    i = 0
                    SetHeader(vData, i, logOleDB, 2)

                    i += 2
                    While True
                        'read up to LG_CALIBRATION_SZ
                        If vData(i) = 255 Then Exit While

                        If Not SetCalData(vData, i, logOleDB) OrElse i = LG_CALIBRATION_SZ Then Exit While
                    End While
                End If
            Next

            'last progress
            If mCount > 0 Then
                ' Flushes only happen when a header changes, so records under the final header are
                ' written here.
                If Not subtrans Then logOleDB.Begin()
                If GasBase.Sampling = 1 Then
                    InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    InsertCalHist(logOleDB, cradle, calDatePc)
                End If
                If Not subtrans Then logOleDB.CommitSubTrans()
            End If
            ' The outer transaction is committed only after both ranges and the final flush have
            ' succeeded.
            If subtrans = True Then
                logOleDB.CommitSubTrans()
            Else
                logOleDB.CommitTrans()
            End If
            CalibrationHistoryFileRead = 0

        Catch ex As Exception
            ' Any failure, including a short read or a database error, discards everything this
            ' call wrote.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            If subtrans = True Then
                logOleDB.RollbackSubTrans()
            Else
                logOleDB.RollbackTrans()
            End If
            CalibrationHistoryFileRead = -9
        Finally
            FileClose(fh)
        End Try
    End Function

    ''' <summary>
    ''' Parses one seven-byte record at st and always advances st by 7 on success, even when the
    ''' record is not stored. Any exception makes it return False, which ends the caller's page
    ''' loop.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As DockingE2.General.OleDbCon) As Boolean
        Dim gasIdx As Integer, vdat As Long, ptx As Integer

        Try
            ' A first byte of 70h or more marks a bump record, with the gas index as byte minus
            ' 70h; otherwise it is a calibration record, with the index as byte minus 60h. For
            ' example, 72h is a bump on gas 2, and 61h is a calibration on gas 1.
            If vData(st) >= &H70 Then
                gasIdx = CInt(vData(st) - &H70)
                GasBase.Sampling = 1
            Else
                gasIdx = CInt(vData(st) - &H60)
                GasBase.Sampling = 0
            End If

            ' Records for a gas index of 4 or more, or for a disabled sensor, are skipped.
            If gasIdx < 4 AndAlso GasLists(gasIdx).Enabled AndAlso ptx <> -101 Then
                ptx = GasLists(gasIdx).Points

                ' Gases recorded under the same header share one slot. For example, with mCount 3
                ' and mDates(2) equal to the header date, mCount drops to 2, this gas fills slot
                ' 2, and mCount returns to 3.
                If mCount > 0 AndAlso mDates(mCount - 1) = GasBase.Dates Then
                    mCount -= 1
                End If
                mDates(mCount) = GasBase.Dates

                ' A copy of the sensor's current settings is stored alongside each reading.
                GasDataHist(gasIdx, mCount).GasName = GasLists(gasIdx).Names
                GasDataHist(gasIdx, mCount).FullScale = GasLists(gasIdx).FullScale
                GasDataHist(gasIdx, mCount).Digit = GasLists(gasIdx).Digit
                GasDataHist(gasIdx, mCount).unit = GasLists(gasIdx).Units
                GasDataHist(gasIdx, mCount).point = GasLists(gasIdx).Points
                GasDataHist(gasIdx, mCount).Ratio = GasLists(gasIdx).Ratio

                GasDataHist(gasIdx, mCount).Enabled = GasLists(gasIdx).Enabled
                GasDataHist(gasIdx, mCount).Warn = GasLists(gasIdx).Warning
                GasDataHist(gasIdx, mCount).Alarm = GasLists(gasIdx).Alarm
                GasDataHist(gasIdx, mCount).AlarmH = GasLists(gasIdx).AlarmH

                ' For a bump record, bytes 1 and 2 hold the After value; for a calibration record,
                ' they hold Before. FE FE means there is no reading, which is stored as -118.
                If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                    If GasBase.Sampling = 1 Then
                        GasDataHist(gasIdx, mCount).After = -118
                    Else
                        GasDataHist(gasIdx, mCount).Before = -118
                    End If
                Else
                    ' The big-endian code is converted by code2ppm before scaling.
                    vdat = g_ClsOther.code2ppm(vData(st + 1) * 256& + vData(st + 2))

                    If GasLists(gasIdx).FullScale = 100000 And vdat = 34564 Then
                        vdat = CLng(GasLists(gasIdx).FullScale + GasLists(gasIdx).Digit)
                    End If

                    If GasBase.Sampling = 1 Then
                        ' Byte 6 marks a negative value. For a calibration record, it applies only
                        ' when byte 5 is zero.
                        If vData(st + 6) <> 0 Then vdat = -1& * vdat
                        ' The value is scaled by the sensor's decimal points; for example, 1234
                        ' with 1 point gives 123.4.
                        GasDataHist(gasIdx, mCount).After = CSng(vdat / 10 ^ CDbl(ptx))
                    Else
                        If ((vData(st + 6) <> 0) And (vData(st + 5) = &H0)) Then vdat = -1& * vdat
                        GasDataHist(gasIdx, mCount).Before = CSng(vdat / 10 ^ CDbl(ptx))
                    End If
                End If

                ' Bytes 3 and 4 take the opposite role to bytes 1 and 2, and no sign flag is
                ' applied to them.
                If (vData(st + 3) = &HFE And vData(st + 4) = &HFE) Then
                    If GasBase.Sampling = 1 Then
                        GasDataHist(gasIdx, mCount).Before = -118
                    Else
                        GasDataHist(gasIdx, mCount).After = -118
                    End If
                Else
                    vdat = g_ClsOther.code2ppm(vData(st + 3) * 256& + vData(st + 4))
                    If GasLists(gasIdx).FullScale = 100000 And vdat = 34564 Then
                        vdat = CLng(GasLists(gasIdx).FullScale + GasLists(gasIdx).Digit)
                    End If
                    If GasBase.Sampling = 1 Then
                        GasDataHist(gasIdx, mCount).Before = CSng(vdat / 10 ^ CDbl(ptx))

                    Else
                        GasDataHist(gasIdx, mCount).After = CSng(vdat / 10 ^ CDbl(ptx))

                    End If
                End If

                ' Byte 5 is stored offset by one; for example, 0 becomes a BumpJudge of 1.
                GasDataHist(gasIdx, mCount).BumpJudge = vData(st + 5) + 1

                mCount += 1
            End If

            st += 7

            SetCalData = True

        Catch ex As Exception
            SetCalData = False
        End Try
    End Function

End Class
