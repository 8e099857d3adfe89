Partial Public Class NineK
    Inherits BaseDevice

#Region "IO Gas EVENTS"
    ''' <summary>
    ''' Stores the power events buffered in GasDatas under one Log_Head row. A new header is created
    ''' when CheckDuplicate reports none; otherwise the existing header's Last time is refreshed.
    ''' Each event row is then added to Power_Event unless an identical one is already there.
    ''' </summary>
    Private Sub InsertPowerEvent(ByVal logOleDB As General.OleDbCon)

        Dim iGas As Integer
        Dim newSeqNo As Long
        ' A negative result means no matching power header exists. Any other value is used
        ' directly as the SeqNo of the header to reuse, and it becomes the RelNo of every event
        ' row written below.
        Dim newRelNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadPower)

        Dim tmpSQL As String
        Dim tmpStr As Object
        Dim tmpSQL1 As String
        Dim cmdRes As StructureCommandResponse9
        If newRelNo < 0 Then
            tmpSQL = "SELECT MAX(SEQNO)+1"
            tmpSQL = tmpSQL & " FROM Log_Head"

            ' The next header number is one past the largest SeqNo. MAX over an empty table yields
            ' NULL, which comes back as DBNull, so the first header gets 1; with a largest SeqNo
            ' of 41 the new header gets 42.
            tmpStr = logOleDB.SelectSqlScalar(tmpSQL)
            If tmpStr Is System.DBNull.Value Then
                newRelNo = 1
            Else
                newRelNo = CLng(tmpStr)
            End If

            ' The column list names six gases with 21 columns each, so the loop below must run six
            ' times (SensorCount = 6) for the value count to match. Values are appended in exactly
            ' this column order.
            tmpSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            tmpSQL = tmpSQL & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            tmpSQL = tmpSQL & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            tmpSQL = tmpSQL & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            tmpSQL = tmpSQL & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            tmpSQL = tmpSQL & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            tmpSQL = tmpSQL & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            tmpSQL = tmpSQL & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            tmpSQL = tmpSQL & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            tmpSQL = tmpSQL & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            tmpSQL = tmpSQL & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            tmpSQL = tmpSQL & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            tmpSQL = tmpSQL & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            tmpSQL = tmpSQL & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            tmpSQL = tmpSQL & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            tmpSQL = tmpSQL & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            tmpSQL = tmpSQL & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            tmpSQL = tmpSQL & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            tmpSQL = tmpSQL & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            tmpSQL = tmpSQL & ") Values ("

            tmpSQL = tmpSQL & newRelNo & ","
            tmpSQL = tmpSQL & "'Power Events',"
            ' Dates and Last both take the current PC time rather than a time from the device.
            ' Each is written in LocaleDateFormat between # signs, the Jet date literal form.
            tmpSQL = tmpSQL & "#" & Format(Now, LocaleDateFormat) & "#,"
            tmpSQL = tmpSQL & "#" & Format(Now, LocaleDateFormat) & "#,"
            tmpSQL = tmpSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            tmpSQL = tmpSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            tmpSQL = tmpSQL & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            tmpSQL = tmpSQL & EventTypeEnum.enumPower & ","
            ' Single quotes in the model name are doubled so the text literal stays closed.
            tmpSQL = tmpSQL & "'" & Replace(Model, "'", "''") & "',"
            tmpSQL = tmpSQL & "'" & RomNumber.Read & "',"
            ' Interval and Sampling are written as 0 and FolderID as a row of dashes. The nine
            ' zeros that follow fill Dcount, LunchBreak, the six range limits and A1H.
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "'" & "-----" & "',"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"
            tmpSQL = tmpSQL & "0,"

            For iGas = 0 To SensorCount - 1
                ' Per gas the 21 values follow the column order: name, full scale, digit, enable,
                ' point and unit, then max, avg and min and the two dates. Next come warning,
                ' alarm, STEL, TWA and ratio, AlarmH into the Third column, and finally the four
                ' IR high-range values. An empty name or unit is written as a single space.
                tmpSQL = tmpSQL & "'" & IIf(Len(GasLists(iGas).Names) > 0, Replace(GasLists(iGas).Names, "'", "''"), " ") & "','" & GasLists(iGas).FullScale & "','" & GasLists(iGas).Digit & "'," & IIf(GasLists(iGas).Enabled = True, "True", "False") & ","
                tmpSQL = tmpSQL & GasLists(iGas).Points & ",'" & IIf(Len(GasLists(iGas).Units) > 0, Replace(GasLists(iGas).Units, "'", "''"), " ") & "','"
                tmpSQL = tmpSQL & GasLists(iGas).Max & "','" & GasLists(iGas).Avr & "','" & GasLists(iGas).Min & "',"
                tmpSQL = tmpSQL & "#" & Format(GasLists(iGas).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(iGas).MinDate, LocaleDateFormat) & "#,'"
                tmpSQL = tmpSQL & GasLists(iGas).Warning & "','" & GasLists(iGas).Alarm & "','" & GasLists(iGas).Stel & "','" & GasLists(iGas).Twa & "'," & GasLists(iGas).Ratio & ",'" & GasLists(iGas).AlarmH & "',"
                tmpSQL = tmpSQL & GasLists(iGas).IR_Hi_FullScale & "," & GasLists(iGas).IR_Hi_Chg & "," & GasLists(iGas).IR_Hi_Point & ",'" & Replace(GasLists(iGas).IR_Hi_Unit, "'", "''") & "'"
                ' The last gas closes the value list and the statement; every earlier gas ends
                ' with a comma before the next one.
                tmpSQL = tmpSQL & IIf(iGas = (SensorCount - 1), ");", ",")
            Next
        Else
            ' When the header already exists only its Last time moves to now, and its gas columns
            ' keep the values from when it was created.
            tmpSQL = "UPDATE LOG_HEAD SET [LAST] = #" & Format(Now, LocaleDateFormat) & "# where SeqNo = " & newRelNo
        End If
        ' Runs either the new header insert or the Last update. The event rows below rely on that
        ' header number.
        logOleDB.ExecuteSql(tmpSQL)
        ' Each buffered event is checked by header number and exact timestamp, so reading the same
        ' events again adds no duplicate rows.
        For iGas = 0 To (mDataCount - 1)
            tmpSQL1 = "SELECT count(*)"
            tmpSQL1 = tmpSQL1 & " FROM Power_Event"
            tmpSQL1 = tmpSQL1 & " Where RelNo=" & newRelNo
            tmpSQL1 = tmpSQL1 & " And Dates=#" & Format(GasDatas(iGas).Dates, LocaleDateFormat) & "# ;"

            tmpStr = logOleDB.SelectSqlScalar(tmpSQL1)
            If tmpStr = 0 Then
                ' A fresh SeqNo is taken for every inserted row, so each insert raises the maximum
                ' used by the next one.
                tmpSQL = "SELECT MAX(SEQNO)+1"
                tmpSQL = tmpSQL & " FROM Power_Event"

                tmpStr = logOleDB.SelectSqlScalar(tmpSQL)
                If tmpStr Is System.DBNull.Value Then
                    newSeqNo = 1
                Else
                    newSeqNo = tmpStr
                End If

                ' LogCnt receives the event's GasNo and Power_Type its Events code.
                tmpSQL = "Insert Into Power_Event(SeqNo,RelNo,LogCnt,Dates,Power_Type) Values (" & newSeqNo & "," & newRelNo & "," & GasDatas(iGas).GasNo & ","
                tmpSQL = tmpSQL & "#" & Format(GasDatas(iGas).Dates, LocaleDateFormat) & "#," & GasDatas(iGas).Events & ");"
                logOleDB.ExecuteSql(tmpSQL)
            End If
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Turns the buffers into a one-entry history so a calibration error can be stored without
    ''' records from the device. The header takes the current user, station, serial number and trend
    ''' interval, and mCount = 1 makes the history insert see one slot dated dates.
    ''' </summary>
    Friend Overrides Sub MakeCalErrHeader(ByVal dates As Date)

        GasBase.LogNo = 0
        GasBase.UserID = User
        GasBase.StationID = Station
        GasBase.SerialNo = SerialNo
        GasBase.Interval = IntervalTrendCycle.Read
        GasBase.Dates = dates
        GasBase.LunchBreak = 0

        ' Only the date of slot 0 is set here; the per-sensor values in GasDataHist slot 0 keep
        ' whatever they held.
        mDates(0) = dates

        mCount = 1

    End Sub

#Region "Calibration History"
    ''' <summary>
    ''' Reads a flash dump file and stores its calibration and bump records as history rows, grouped
    ''' by header date. It returns SUCCESS, or ERR_SETUP_FILE after logging and rolling back on any
    ''' exception, including a missing file or a malformed block.
    ''' </summary>
    Friend Function CalibrationHistoryFileRead(ByVal cradle As String, ByVal calDatePc As DateTime, ByVal logOleDB As General.OleDbCon, ByVal fpath As String, ByVal subtrans As Boolean) As Integer

        Dim fNo As Integer
        Dim fAddr As Long
        Dim fData() As Byte
        Dim cNo As Integer
        Dim vLimit As Long
        Dim stat As Boolean
        Dim uptoSp As Boolean
        Dim endAdd As Long

        Try

            ' With subtrans the whole read runs inside Begin and CommitSubTrans. Otherwise a full
            ' transaction is opened, and each stored group is wrapped inside it in its own Begin
            ' and CommitSubTrans pair.
            If subtrans Then
                logOleDB.Begin()
            Else
                logOleDB.BeginTrans()
            End If

            fNo = FreeFile()
            FileOpen(fNo, fpath, OpenMode.Binary, OpenAccess.Read)

            fData = getFlashDump(fNo, CalibrationSectorEp, 2)
            If (fData(0) = 255 And fData(1) = 255) Then
                endAdd = CalibrationSectorSp
            Else
                endAdd = CalibrationSectorEp
            End If

            ' The buffers start empty so the first group does not carry data left from an earlier
            ' read.
            ClearHeaderBuffer()
            ClearHistBuffer()

            ' Walks the calibration area one fixed-size block at a time, from the first sector
            ' start to the end of the sector beginning at CalibrationSectorEp. Only blocks that
            ' begin with the marker bytes 238, 238 are parsed; the rest are skipped.
            For fAddr = CalibrationSectorSp To (CalibrationSectorEp + CalibrationSectorSz) - 1 Step LG_CALIBRATION_SZ
                fData = getFlashDump(fNo, fAddr, LG_CALIBRATION_SZ)
                If (fData(0) = 238 And fData(1) = 238) Then
                    ' After the loop this holds the address of the last marked block in the scan.
                    m_lastCalpage = fAddr
                    vLimit = (CLng(fData(2)) * 256) + CLng(fData(3))
                    cNo = 0

                    GetHeader(fData, cNo, 2)

                    ' uptoSp is False when no group is open yet (GasBase.Dates still DEFAULT_DATE)
                    ' or when the date read from this block equals the open group's date. Only a
                    ' change of date flushes the buffered group.
                    If GasBase.Dates = DEFAULT_DATE OrElse tmpGasBase.Dates = GasBase.Dates Then
                        uptoSp = False
                    Else
                        uptoSp = True
                    End If

                    ' The flush runs before SetHeader is called for this block, so the insert uses
                    ' GasBase as it stood for the previous group.
                    If uptoSp Then
                        If mCount > 0 Then
                            If Not subtrans Then
                                logOleDB.Begin()
                            End If
                            ' GasBase.Sampling was last set by SetCalData, so the last record
                            ' decoded in the group decides whether the group goes to bump or
                            ' calibration history.
                            If GasBase.Sampling = SamplingType.enumBump Then
                                InsertBumpHist(logOleDB, cradle, calDatePc)
                            Else
                                InsertCalHist(logOleDB, cradle, calDatePc)
                            End If
                            If Not subtrans Then
                                logOleDB.CommitSubTrans()
                            End If
                        End If
                        ClearHeaderBuffer()
                        ClearHistBuffer()
                    End If

                    ' The block is parsed again from its start. Records begin two bytes after
                    ' where cNo stands once SetHeader returns.
                    cNo = 0
                    SetHeader(fData, cNo, logOleDB, 2)
                    cNo = cNo + 2
                    ' Each SetCalData call consumes one 7-byte record and moves cNo on. Decoding
                    ' stops at a record whose first byte is 255, when a record fails, or when cNo
                    ' lands exactly on the block size.
                    Do Until fData(cNo) = 255
                        stat = SetCalData(fData, cNo, logOleDB)
                        If (Not stat) Or cNo = LG_CALIBRATION_SZ Then
                            Exit Do
                        End If
                    Loop
                End If

            Next

            ' The last group is never followed by a date change, so it is stored here after the
            ' scan.
            If mCount > 0 Then
                If Not subtrans Then
                    logOleDB.Begin()
                End If
                If GasBase.Sampling = SamplingType.enumBump Then
                    InsertBumpHist(logOleDB, cradle, calDatePc)
                Else
                    InsertCalHist(logOleDB, cradle, calDatePc)
                End If
                If Not subtrans Then
                    logOleDB.CommitSubTrans()
                End If
            End If

            If subtrans Then
                logOleDB.CommitSubTrans()
            Else
                logOleDB.CommitTrans()
            End If
            Return BaseDevice.enumResultsSet.SUCCESS

        Catch ex As Exception
            ' Logs the message and stack trace, then rolls back through the same path that opened
            ' the work: subtransaction or full transaction.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            If subtrans Then
                logOleDB.RollbackSubTrans()
            Else
                logOleDB.RollbackTrans()
            End If
            Return BaseDevice.enumResultsSet.ERR_SETUP_FILE
        Finally
            ' The file is closed whether the read succeeded or failed.
            FileClose(fNo)
        End Try

    End Function

    ''' <summary>
    ''' Decodes one 7-byte record at st. Byte 0 holds type and sensor, bytes 1-2 and 3-4 two raw
    ''' readings, byte 5 the judge value and byte 6 the sign. On success st advances by 7; if
    ''' anything throws, False is returned.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Dim SensorNumber As Integer
        Dim GasPoint As Integer
        Dim Before As Long
        Dim After As Long

        Try

            ' Codes from &H70 up mark a bump record and lower codes a calibration record; for
            ' example &H72 is a bump on sensor 2 and &H61 a calibration of sensor 1. The Sampling
            ' set here is read later by CalibrationHistoryFileRead.
            If vData(st) >= &H70 Then
                SensorNumber = vData(st) - &H70
                GasBase.Sampling = SamplingType.enumBump
            Else
                SensorNumber = vData(st) - &H60
                GasBase.Sampling = SamplingType.enumCal
            End If

            ' Only enabled sensors 0 to 3 are stored; other records are skipped but still
            ' consumed. A code below &H60 gives a negative index, so the lookup throws and the
            ' method returns False.
            If SensorNumber < 4 AndAlso GasLists(SensorNumber).Enabled AndAlso GasPoint <> -101 Then
                GasPoint = GasLists(SensorNumber).Points
                ' Records of one header share a slot: if the last slot already has this header's
                ' date, mCount steps back onto it. With mCount = 1 and mDates(0) equal to the
                ' date, the sensor fills slot 0 and mCount returns to 1.
                If mCount > 0 Then
                    If mDates(mCount - 1) = GasBase.Dates Then
                        mCount = mCount - 1
                    End If
                End If

                mDates(mCount) = GasBase.Dates
                ' Sensor settings are copied into the slot so the history row keeps the name,
                ' scale and alarm levels in force when it was read.
                GasDataHist(SensorNumber, mCount).GasName = GasLists(SensorNumber).Names
                GasDataHist(SensorNumber, mCount).FullScale = GasLists(SensorNumber).FullScale
                GasDataHist(SensorNumber, mCount).Digit = GasLists(SensorNumber).Digit
                GasDataHist(SensorNumber, mCount).unit = GasLists(SensorNumber).Units
                GasDataHist(SensorNumber, mCount).point = GasLists(SensorNumber).Points
                GasDataHist(SensorNumber, mCount).Ratio = GasLists(SensorNumber).Ratio
                GasDataHist(SensorNumber, mCount).Enabled = GasLists(SensorNumber).Enabled
                GasDataHist(SensorNumber, mCount).Warn = GasLists(SensorNumber).Warning
                GasDataHist(SensorNumber, mCount).Alarm = GasLists(SensorNumber).Alarm
                GasDataHist(SensorNumber, mCount).AlarmH = GasLists(SensorNumber).AlarmH

                ' The pair &HFE &HFE means no reading and stores enumGasEventIMPOSSIBLE. Bytes 1-2
                ' fill After for a bump but Before for a calibration, and bytes 3-4 fill the other
                ' field.
                If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                    If GasBase.Sampling = SamplingType.enumBump Then
                        GasDataHist(SensorNumber, mCount).After = enumGasEventIMPOSSIBLE
                    Else
                        GasDataHist(SensorNumber, mCount).Before = enumGasEventIMPOSSIBLE
                    End If
                Else
                    ' The two bytes form a big-endian code, which code2ppm converts; for example
                    ' &H01 &H2C gives 300.
                    After = g_ClsOther.code2ppm(CInt(CLng(vData(st + 1)) * 256 + CLng(vData(st + 2))))
                    If GasLists(SensorNumber).FullScale = 100000 And After = 34564 Then
                        After = GasLists(SensorNumber).FullScale + GasLists(SensorNumber).Digit
                    End If
                    If GasBase.Sampling = SamplingType.enumBump Then
                        'minus is 1 , plus is 0
                        If vData(st + 6) Then
                            After = -1 * After
                        End If
                        ' The integer is scaled by the sensor's decimal places, so 1234 with 2
                        ' points becomes 12.34.
                        GasDataHist(SensorNumber, mCount).After = After / (10 ^ GasPoint)
                    Else
                        ' CShort(True) is -1, so the And keeps byte 6 only when byte 5 is 0. Byte
                        ' 6 = 1 with byte 5 = 0 negates the value, while any nonzero byte 5 leaves
                        ' it unchanged.
                        If vData(st + 6) And CShort(vData(st + 5) = &H0) Then
                            After = -1 * After
                        End If
                        GasDataHist(SensorNumber, mCount).Before = After / (10 ^ GasPoint)
                    End If
                End If

                If vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                    If GasBase.Sampling = SamplingType.enumBump Then
                        GasDataHist(SensorNumber, mCount).Before = enumGasEventIMPOSSIBLE
                    Else
                        GasDataHist(SensorNumber, mCount).After = enumGasEventIMPOSSIBLE
                    End If
                Else
                    ' The second pair gets the same decoding and scaling, but no sign byte is
                    ' applied to it.
                    Before = g_ClsOther.code2ppm(CInt(CLng(vData(st + 3)) * 256 + CLng(vData(st + 4))))
                    If GasLists(SensorNumber).FullScale = 100000 And Before = 34564 Then
                        Before = GasLists(SensorNumber).FullScale + GasLists(SensorNumber).Digit
                    End If
                    If GasBase.Sampling = SamplingType.enumBump Then
                        GasDataHist(SensorNumber, mCount).Before = Before / (10 ^ GasPoint)
                    Else
                        GasDataHist(SensorNumber, mCount).After = Before / (10 ^ GasPoint)
                    End If
                End If
                ' Byte 5 is stored one higher, so a raw 0 becomes 1.
                GasDataHist(SensorNumber, mCount).BumpJudge = vData(st + 5) + 1
                mCount = mCount + 1
            End If

            ' st moves on for skipped records too, which keeps the caller aligned with the next
            ' record.
            st = st + 7

            Return True

        Catch ex As Exception
            ' st is left where it was, and the caller's loop exits on the False result.
            Return False
        End Try

    End Function

#End Region

End Class
