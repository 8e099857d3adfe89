Imports DockingE2.General
Imports DockingE2.General.Announce
Imports DockingE2.General.CommDevice
Imports DockingE2.General.FileDir
Imports DockingE2.General.OleDbCon
Imports DockingE2.General.OtherExtensions

Imports DockingE2.Models.Common
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.General.DataTypes
Imports DockingE2.General.eumTypes

Partial Public Class GW3
    Inherits BaseDevice


    ''' <summary>CALIBRATION°ü·Ã ó¸®</summary>
    ''' <remarks></remarks>

#Region " CALIBRATION°ü·Ã ó¸® "

    ''' <summary>
    ''' Calibration Info¸¦ DB¿¡ Insert ÇÑ´Ù.(Power Events)
    ''' </summary>
    ''' <param name="logOleDB"></param>
    ''' <remarks></remarks>
    Private Sub InsertPowerEvent(ByVal logOleDB As OleDbCon)
        ' The code treats a negative result from CheckDuplicate as meaning no power-event header
        ' exists yet. Any other value is used as the SeqNo of the Log_Head row to reuse.
        Dim mRelNo As Long
        Dim mSeqNo As Long
        mRelNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)

        Dim mStr As String
        Dim tmpObj As Object

        ' A new header gets one more than the current highest SeqNo, for example 42 when the
        ' maximum is 41. An empty table returns DBNull, so numbering then starts at 1.
        If mRelNo < 0 Then
            mStr = "SELECT MAX(SEQNO)+1"
            mStr &= " FROM Log_Head"
            tmpObj = logOleDB.SelectSqlScalar(mStr)
            If tmpObj Is DBNull.Value Then
                mRelNo = 1
            Else
                mRelNo = tmpObj
            End If
            ' Values are appended in exactly the order of this column list. The per-sensor loop
            ' supplies the Gas1 columns and then the Gas2 columns, so the value count matches the
            ' list only when SensorCount is 2.
            mStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            mStr &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            mStr &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            mStr &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            mStr &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            mStr &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            mStr &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            mStr &= ") Values ("
            mStr &= mRelNo & ","
            mStr &= "'Power Events',"
            mStr &= "#" & Format(Now, LocaleDateFormat) & "#,"
            mStr &= "#" & Format(Now, LocaleDateFormat) & "#,"
            mStr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            mStr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            mStr &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"
            ' Types is fixed at 7 for this kind of header.
            mStr &= 7 & ","
            mStr &= "'" & Replace(Me.Model, "'", "''") & "',"
            mStr &= "'" & Replace(Me.RomNumber.Read, "'", "''") & "',"
            ' Interval and Sampling are written as zero, and FolderID as the literal '-----'.
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "'-----',"

            ' These nine zeros fill Dcount, LunchBreak, LEL_lo, LEL_hi, ppm_lo, ppm_hi, vol_lo,
            ' vol_hi and A1H, in that order.
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            mStr &= "0,"
            ' Each sensor adds 21 values in its column order. Single quotes are doubled to keep
            ' the SQL literal intact. An empty name or unit is written as a single space.
            For mtmp As Integer = 0 To Me.SensorCount - 1
                mStr &= "'" & IIf(Len(GasLists(mtmp).Names) > 0, Replace(GasLists(mtmp).Names, "'", "''"), " ") & "','" & GasLists(mtmp).FullScale & "','" & GasLists(mtmp).Digit & "'," & IIf(GasLists(mtmp).Enabled, "True", "False") & ","
                mStr &= GasLists(mtmp).Points & ",'" & IIf(Len(GasLists(mtmp).Units) > 0, Replace(GasLists(mtmp).Units, "'", "''"), " ") & "','"
                mStr &= GasLists(mtmp).Max & "','" & GasLists(mtmp).Avr & "','" & GasLists(mtmp).Min & "',"
                mStr &= "#" & Format(GasLists(mtmp).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(mtmp).MinDate, LocaleDateFormat) & "#,'"
                mStr &= GasLists(mtmp).Warning & "','" & GasLists(mtmp).Alarm & "','" & GasLists(mtmp).Stel & "','" & GasLists(mtmp).Twa & "'," & GasLists(mtmp).Ratio & ",'" & GasLists(mtmp).AlarmH & "',"
                mStr &= GasLists(mtmp).IR_Hi_FullScale & "," & GasLists(mtmp).IR_Hi_Chg & "," & GasLists(mtmp).IR_Hi_Point & ",'" & Replace(GasLists(mtmp).IR_Hi_Unit, "'", "''") & "'"
                ' A comma separates one sensor's values from the next, and ");" closes the
                ' statement after the last sensor.
                mStr &= IIf(mtmp = Me.SensorCount - 1, ");", ",")
            Next
        Else
            ' An existing header keeps its row, and only its [Last] timestamp is refreshed.
            mStr = "UPDATE LOG_HEAD SET [LAST] = #" & Format(Now, LocaleDateFormat) & "# where SeqNo = " & mRelNo
        End If

        ' The header is executed before the event loop so every Power_Event row can point at its
        ' SeqNo through RelNo.
        logOleDB.ExecuteSql(mStr)
        ' Each buffered record is inserted only if no Power_Event row with the same RelNo and
        ' Dates exists. Reading the same device data twice therefore adds no duplicate events.
        For mPower As Long = 0 To mDataCount - 1
            mStr = "SELECT count(*)"
            mStr &= " FROM Power_Event"
            mStr &= " Where RelNo=" & mRelNo
            mStr &= " And Dates=#" & Format(GasDatas(mPower).Dates, LocaleDateFormat) & "# ;"

            tmpObj = logOleDB.SelectSqlScalar(mStr)
            If tmpObj = 0 Then
                ' Rows are numbered by the same MAX+1 scheme. Each insert runs at once, so the
                ' next pass sees the new maximum.
                mStr = "SELECT MAX(SEQNO)+1"
                mStr &= " FROM Power_Event"
                tmpObj = logOleDB.SelectSqlScalar(mStr)
                If tmpObj Is DBNull.Value Then
                    mSeqNo = 1
                Else
                    mSeqNo = tmpObj
                End If
                mStr = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values ("
                mStr &= mSeqNo & ","
                mStr &= mRelNo & ","
                ' GasNo is stored as LogCnt and Events as Power_Type.
                mStr &= GasDatas(mPower).GasNo & ","
                mStr &= "#" & Format(GasDatas(mPower).Dates, LocaleDateFormat) & "#,"
                mStr &= GasDatas(mPower).Events & ");"

                logOleDB.ExecuteSql(mStr)
            End If
        Next mPower
    End Sub

    ''' <summary>
    ''' Resets the header from the device's user, station, serial number and trend interval. It
    ''' seeds the date buffer with the given date so that exactly one slot (mCount = 1) is pending.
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
    ''' Reads a flash dump file page by page, buffers the calibration or bump entries found on each
    ''' page, and writes them to the database whenever the header date changes and once more at the
    ''' end. It returns 0 on success and -9 after a rollback on any exception. With subtrans the
    ''' whole read runs under Begin/CommitSubTrans; otherwise an outer BeginTrans wraps it and each
    ''' flush gets its own Begin/CommitSubTrans.
    ''' </summary>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, ByVal calDatePc As Date, ByVal logOleDB As OleDbCon, ByVal fpath As String, ByVal subtrans As Boolean) As Integer
        Dim fnum As Integer
        Dim tmpData() As Byte
        Dim tmpSec As Long
        Dim mLayer As Integer
        Dim mResNo As Long
        Try
            If subtrans Then
                logOleDB.Begin()
            Else
                logOleDB.BeginTrans()
            End If

            fnum = FreeFile()

            ' The file is opened for binary read and is closed in Finally on both the success and
            ' the error path.
            FileOpen(fnum, fpath, OpenMode.Binary, OpenAccess.Read)
            Me.ClearHeaderBuffer()
            Me.ClearHistBuffer()
            ' Walks the calibration region in pages of LG_CALIBRATION_SZ bytes. For example, a
            ' start of 0x1000, a size of 0x400 and a page of 0x100 give four pages.
            For tmpSec = Me.CalibrationSectorSp To Me.CalibrationSectorSp + Me.CalibrationSectorSz - 1 Step LG_CALIBRATION_SZ
                tmpData = getFlashDump(fnum, tmpSec, LG_CALIBRATION_SZ)
                ' Only pages starting with two 0xEE bytes are parsed, and the offset of the latest
                ' such page is kept in m_lastCalpage.
                If tmpData(0) = &HEE And tmpData(1) = &HEE Then
                    m_lastCalpage = tmpSec
                    ' Bytes 2 and 3 form a big-endian number, for example 0x01, 0x2C gives 300.
                    mResNo = (CType(tmpData(2), Long) * 256&) + CType(tmpData(3), Long)
                    mLayer = 0
                    GetHeader(tmpData, mLayer, 2)
                    ' After GetHeader, a date of 1900-01-01 or one equal to tmpGasBase.Dates means
                    ' there is nothing to flush. Otherwise the entries buffered so far are written
                    ' before the buffers are cleared for the new header.
                    If GasBase.Dates = #1/1/1900# OrElse tmpGasBase.Dates = GasBase.Dates Then
                        ' No Record Data...
                    Else
                        If mCount > 0 Then
                            If Not subtrans Then logOleDB.Begin()

                            ' GasBase.Sampling was last set by SetCalData, so the most recently
                            ' parsed entry decides whether the buffered group goes to bump or
                            ' calibration history.
                            If GasBase.Sampling = enumSampling.bump Then
                                Me.InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                Me.InsertCalHist(logOleDB, cradle, calDatePc)
                            End If

                            If Not subtrans Then logOleDB.CommitSubTrans()
                        End If
                        Me.ClearHeaderBuffer()
                        Me.ClearHistBuffer()
                    End If
                    mLayer = 0
                    Me.SetHeader(tmpData, mLayer, logOleDB, 2)

                    Dim sel As Integer

                    ' Entries begin two bytes past the position SetHeader leaves in mLayer.
                    mLayer += 2
                    sel = mLayer

                    ' Steps over 6-byte entries to the terminator, a byte equal to 0xFF or at most
                    ' 3, which serves as the per-gas minus-bit mask. If no terminator is found,
                    ' the page's last byte is used. For example, entries at 10 and 16 with a
                    ' terminator at 22 take MinusBit from byte 22.
                    Do Until tmpData(sel) = &HFF Or tmpData(sel) <= 3
                        sel = sel + 6
                        If sel >= (LG_CALIBRATION_SZ - 1) Then
                            sel = LG_CALIBRATION_SZ - 1
                            Exit Do
                        End If
                    Loop
                    GasBase.MinusBit = tmpData(sel)

                    ' Parsing stops at the same terminator, on a SetCalData failure, or when fewer
                    ' than six bytes of the page remain.
                    Do Until tmpData(mLayer) = &HFF Or tmpData(mLayer) <= 3
                        If Not SetCalData(tmpData, mLayer, logOleDB) OrElse mLayer > LG_CALIBRATION_SZ - 6 Then
                            Exit Do
                        End If
                    Loop
                End If
            Next tmpSec
            ' Flushes whatever is still buffered after the last page, since no later header change
            ' will trigger it.
            If mCount > 0 Then
                If Not subtrans Then logOleDB.Begin()

                If GasBase.Sampling = enumSampling.bump Then
                    Me.InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    Me.InsertCalHist(logOleDB, cradle, calDatePc)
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
            ' The error is logged with its stack trace before the matching transaction level is
            ' rolled back.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            If subtrans Then
                logOleDB.RollbackSubTrans()
            Else
                logOleDB.RollbackTrans()
            End If
            Return -9
        Finally
            FileClose(fnum)
        End Try
    End Function
    ''' <summary>
    ''' Decodes one 6-byte entry at st into GasDataHist and advances st by six. It returns False
    ''' only when an exception occurs.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim GasID As UInt16
        Dim nRet As Integer
        Dim nPoint As Integer
        Try
            ' An ID byte of 0x70 or more marks a bump test for gas ID-0x70; anything lower is a
            ' calibration for gas ID-0x60. For example, 0x71 is a bump test on gas 1 and 0x60 a
            ' calibration on gas 0.
            If vData(st) >= &H70 Then
                GasID = vData(st) - &H70&
                GasBase.Sampling = enumSampling.bump
            Else
                GasID = vData(st) - &H60&
                GasBase.Sampling = enumSampling.cal
            End If

            ' Only gas IDs 0 and 1 whose sensor is enabled are recorded; other entries are skipped
            ' but still consumed.
            If GasID < 2 AndAlso GasLists(GasID).Enabled AndAlso nPoint <> -101 Then
                nPoint = GasLists(GasID).Points

                ' An entry with the same date as the last slot overwrites that slot. Gas 0 and gas
                ' 1 entries under one date therefore share slot k, and mCount ends at k+1.
                If mCount > 0 Then
                    If mDates(mCount - 1) = GasBase.Dates Then '¸¶ÁöŸ ¿ø¼Ò°ª°ú ´Ù½Ã Ãß°¡ÇÏ·Á´Â °ªÀÌ µ¿ÀÏÇÏ¸é
                        mCount = mCount - 1                     '¸¶Áö¸·°ª µ¤¾î Ãâ·Â
                    End If
                End If
                mDates(mCount) = GasBase.Dates


                ' Copies the sensor's current configuration into the slot so each history row
                ' carries its own settings.
                GasDataHist(GasID, mCount).GasName = GasLists(GasID).Names
                GasDataHist(GasID, mCount).FullScale = GasLists(GasID).FullScale
                GasDataHist(GasID, mCount).Digit = GasLists(GasID).Digit
                GasDataHist(GasID, mCount).unit = GasLists(GasID).Units
                GasDataHist(GasID, mCount).point = GasLists(GasID).Points
                GasDataHist(GasID, mCount).Ratio = GasLists(GasID).Ratio
                GasDataHist(GasID, mCount).Enabled = GasLists(GasID).Enabled
                GasDataHist(GasID, mCount).Warn = GasLists(GasID).Warning
                GasDataHist(GasID, mCount).Alarm = GasLists(GasID).Alarm
                GasDataHist(GasID, mCount).AlarmH = GasLists(GasID).AlarmH

                ' A nonzero result from isConcentration is stored in place of the reading; zero
                ' means the two bytes are a numeric value.
                nRet = isConcentration(vData(st + 1), vData(st + 2))

                If nRet = 0 Then

                    ' The reading is a big-endian 16-bit integer scaled by the sensor's decimal
                    ' points, for example 0x01, 0xF4 = 500 with Points 1 gives 50.0.
                    GasDataHist(GasID, mCount).Before = (CLng(vData(st + 1)) * 256 + vData(st + 2)) / (10 ^ GasLists(GasID).Points)
                    ' When this gas's bit is set in MinusBit, Before is negated. This always
                    ' happens for bump tests, but for calibrations only when byte 5 is 0. For
                    ' example, a MinusBit of 2 selects gas 1.
                    If (GasBase.MinusBit And 2 ^ GasID) <> 0 Then
                        If GasBase.Sampling = enumSampling.cal And vData(st + 5) = 0 Then
                            GasDataHist(GasID, mCount).Before = -1 * GasDataHist(GasID, mCount).Before
                        ElseIf GasBase.Sampling = enumSampling.bump Then
                            GasDataHist(GasID, mCount).Before = -1 * GasDataHist(GasID, mCount).Before
                        End If
                    End If

                Else

                    GasDataHist(GasID, mCount).Before = nRet
                End If

                nRet = isConcentration(vData(st + 3), vData(st + 4))
                If nRet = 0 Then
                    ' After uses the same scaling as Before but is never negated.
                    GasDataHist(GasID, mCount).After = (CLng(vData(st + 3)) * 256 + vData(st + 4)) / (10 ^ GasLists(GasID).Points)
                Else

                    GasDataHist(GasID, mCount).After = nRet
                End If

                GasDataHist(GasID, mCount).GasName = GasLists(GasID).Names
                ' The stored BumpJudge is byte 5 plus one, so a 0 in the file becomes 1.
                GasDataHist(GasID, mCount).BumpJudge = vData(st + 5) + 1
                mCount = mCount + 1
            End If
            ' The offset advances even for skipped entries so the caller's loop stays aligned on
            ' 6-byte boundaries.
            st = st + 6
            Return True
        Catch ex As Exception
            ' A message box shows the failing offset, and False ends the caller's parsing of this
            ' page.
            Call MsgBox("st=" & st & " data=" & vData(st) & " " & ex.StackTrace)
            Return False
        End Try
    End Function

#End Region
End Class
