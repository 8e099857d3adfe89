' Moves interval and alarm data read from a device into the Log_Head and Interval_Event tables and
' into per-record trend files. InsertInterval first calls CheckDuplicate. That call looks up an
' existing Log_Head SEQNO for the current GasBase identity and sets mError when the trend file
' cannot be opened read-write. New rows are written only when there is no match and no error.
' AlarmTrendFileRead walks the alarm header sectors of a dump file inside one transaction, parses
' each header with SetHeader and writes its samples through SetAlarmData. It stores each parsed
' header with InsertAlarmTrend before the next header replaces it.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Set only by CheckDuplicate: True when a trend file name exists but opening that file
    ''' read-write threw. InsertInterval reads it right after that call, so the call must come
    ''' first.
    ''' </summary>
    Private mError As Boolean
    ''' <summary>
    ''' Receives the user, station and serial of the last interval handled without a trend-file
    ''' error, whether or not a new row was inserted for it.
    ''' </summary>
    Private m_lastinterval As LastIDType
    Private Sub InsertInterval(ByVal logOleDB As OleDbCon)

        'Inserting Gas Data Base.
        Dim skipFastStel As Boolean = (GasBase.Sampling = SamplingModeEnums.modeFastSTEL) And Not GasBase.BarHole
        ' Fast STEL sampling without bar-hole data is not stored at all, and m_lastinterval is
        ' left unchanged.
        If skipFastStel Then Exit Sub


        Dim TrendNum As Integer
        Dim TrendNameA As String

        'If there is no barhole data and trend file not exists.
        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadInterval) < 0L AndAlso mError = False Then
            'count gas event
            mUnitEventCount = 0
            ' Reached only when CheckDuplicate found no row (-1) and left mError False. AndAlso
            ' evaluates CheckDuplicate first, so the mError tested is the value it just set.
            For iTimes As Integer = 0 To CInt(mEventCount - 1)

                Dim bGasOw As Boolean = False
                Dim bGasHi As Boolean = False
                Dim gasEvet As Integer
                ' For Gas1 the codes -173, -174, -175 and -137 set bGasOw; Gas1 never sets bGasHi.
                gasEvet = GasEvents(iTimes).Gas1Event
                If gasEvet = -173 OrElse _
                   gasEvet = -174 OrElse _
                   gasEvet = -175 Then
                    bGasOw = True
                ElseIf gasEvet = -137 Then
                    bGasOw = True
                End If

                gasEvet = GasEvents(iTimes).Gas2Event
                If gasEvet = -137 Then
                    bGasOw = True
                ElseIf gasEvet < -101 Then
                    bGasHi = True
                End If

                gasEvet = GasEvents(iTimes).Gas3Event
                If gasEvet = -137 Then
                    bGasOw = True
                ElseIf gasEvet < -101 Then
                    bGasHi = True
                End If

                gasEvet = GasEvents(iTimes).Gas4Event
                If gasEvet = -137 Then
                    bGasOw = True
                ElseIf gasEvet < -101 Then
                    bGasHi = True
                End If

                ' An event is taken off the record count only when bGasOw is set and no gas 2 to 4
                ' code set bGasHi; Gas1 -137 with Gas2 -150 is still counted.
                If bGasOw = True And bGasHi = False Then
                    mUnitEventCount += 1
                End If
            Next iTimes

            'count trend length
            If GasBase.Names <> "" Then

                ' Same path CheckDuplicate built and already opened read-write, so this read-only
                ' open follows a successful check.
                TrendNameA = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                TrendNum = FreeFile()
                ' Dcount is the file length divided by 32, plus the events not counted by the loop
                ' above. For example, 6400 bytes and 10 events with 3 counted give 200 + 10 - 3 =
                ' 207.
                FileOpen(TrendNum, TrendNameA, OpenMode.Binary, OpenAccess.Read)
                'Get trend file length
                GasBase.Dcount = CLng(LOF(TrendNum) / 32 + mEventCount - mUnitEventCount)
                FileClose(TrendNum)
            Else
                ' With no trend file name, only the events contribute to Dcount.
                GasBase.Dcount = mEventCount - mUnitEventCount
            End If

            'Inser the Interval Data Base LOG_HEAD table.
            Dim sqlStr As String
            Dim rsTable As Object
            Dim intRelNo As Int64
            Dim intSeqNo As Int64

            ' The next SeqNo is MAX+1; an empty table returns DBNull, so numbering starts at 1.
            ' This value also becomes the RelNo of every event row written below.
            sqlStr = "SELECT MAX(SEQNO)+1"
            sqlStr = sqlStr & " FROM Log_Head"
            rsTable = logOleDB.SelectSqlScalar(sqlStr)
            If rsTable Is DBNull.Value Then
                intRelNo = 1
            Else
                intRelNo = CLng(rsTable)
            End If

            sqlStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sqlStr = sqlStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            sqlStr = sqlStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," '*A1H
            sqlStr = sqlStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sqlStr = sqlStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            sqlStr = sqlStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," '*A1H
            sqlStr = sqlStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sqlStr = sqlStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            sqlStr = sqlStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," '*A1H
            sqlStr = sqlStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sqlStr = sqlStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit,"
            sqlStr = sqlStr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," '*A1H
            sqlStr = sqlStr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sqlStr = sqlStr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit,"
            sqlStr = sqlStr & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," '*A1H
            sqlStr = sqlStr & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit"
            sqlStr = sqlStr & ") Values ("
            sqlStr = sqlStr & intRelNo & ","
            ' Single quotes are doubled for the SQL literal, and an empty name is stored as a
            ' single space.
            sqlStr = sqlStr & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            sqlStr = sqlStr & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sqlStr = sqlStr & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sqlStr = sqlStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sqlStr = sqlStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sqlStr = sqlStr & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' Types must follow the same Normal/Fast split as CheckDuplicate's enumHeadInterval
            ' case, or a later lookup would not find this row.
            If GasBase.Sampling = SamplingModeEnums.modeNormal Then
                sqlStr = sqlStr & CStr(HeaderTypeEnums.enumHeadInterval) & ","
            Else
                sqlStr = sqlStr & CStr(HeaderTypeEnums.enumHeadIntFast) & ","
            End If
            sqlStr = sqlStr & "'" & Replace(Model, "'", "''") & "',"
            sqlStr = sqlStr & "'" & RomNumber.Read & "',"
            sqlStr = sqlStr & GasBase.Interval & ","
            sqlStr = sqlStr & GasBase.Sampling & ","
            sqlStr = sqlStr & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            sqlStr = sqlStr & GasBase.Dcount & ","
            sqlStr = sqlStr & GasBase.LunchBreak & ","
            sqlStr = sqlStr & GasBase.LEL_lo & ","
            sqlStr = sqlStr & GasBase.LEL_hi & ","
            sqlStr = sqlStr & GasBase.ppm_lo & ","
            sqlStr = sqlStr & GasBase.ppm_hi & ","
            sqlStr = sqlStr & GasBase.vol_lo & ","
            sqlStr = sqlStr & GasBase.vol_hi & ","
            sqlStr = sqlStr & GasBase.A1H & "," '*A1H
            ' The bound SensorCount - 1 + 1 gives SensorCount + 1 passes. The column list names
            ' five gas groups, so the value count matches only when SensorCount is 4.
            For iGasList As Integer = 0 To SensorCount - 1 + 1
                sqlStr = sqlStr & "'" & IIf(Len(GasLists(iGasList).Names) > 0, Replace(GasLists(iGasList).Names, "'", "''"), " ") & "','" & GasLists(iGasList).FullScale & "','" & GasLists(iGasList).Digit & "'," & IIf(GasLists(iGasList).Enabled = True, "True", "False") & ","
                sqlStr = sqlStr & GasLists(iGasList).Points & ",'" & IIf(Len(GasLists(iGasList).Units) > 0, Replace(GasLists(iGasList).Units, "'", "''"), " ") & "','" & GasLists(iGasList).Upper_Limit & "','"
                sqlStr = sqlStr & GasLists(iGasList).Max & "','" & GasLists(iGasList).Avr & "','" & GasLists(iGasList).Min & "',"
                sqlStr = sqlStr & "#" & Format(GasLists(iGasList).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(iGasList).MinDate, LocaleDateFormat) & "#,'"
                sqlStr = sqlStr & GasLists(iGasList).Warning & "','" & GasLists(iGasList).Alarm & "','" & GasLists(iGasList).Stel & "','" & GasLists(iGasList).Twa & "'," & GasLists(iGasList).Ratio & ",'" & GasLists(iGasList).AlarmH & "'," '*A1H
                sqlStr = sqlStr & GasLists(iGasList).IR_Hi_FullScale & "," & GasLists(iGasList).IR_Hi_Chg & "," & GasLists(iGasList).IR_Hi_Point & ",'" & Replace(GasLists(iGasList).IR_Hi_Unit, "'", "''") & "'"
                ' The last gas group closes the VALUES list; every other group ends with a comma.
                sqlStr = sqlStr & IIf(iGasList = SensorCount - 1 + 1, ");", ",")
            Next iGasList
            logOleDB.ExecuteSql(sqlStr)

            'Inser the Datebase INTERVAL_EVENT table.
            sqlStr = "SELECT MAX(SEQNO)+1"
            sqlStr = sqlStr & " FROM INTERVAL_EVENT"
            rsTable = logOleDB.SelectSqlScalar(sqlStr)
            If rsTable Is DBNull.Value Then
                intSeqNo = 1
            Else
                intSeqNo = CLng(rsTable)
            End If
            ' Each event row gets a consecutive SeqNo starting at INTERVAL_EVENT's MAX+1 and links
            ' to the head row through RelNo. Events subtracted from Dcount above are still written
            ' here.
            For iTimes As Integer = 0 To CInt(mEventCount - 1)
                sqlStr = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                sqlStr = sqlStr & "Gas1Event,Gas2Event,Gas3Event,Gas4Event,COMMONDATA) Values ("
                sqlStr = sqlStr & intSeqNo & "," & intRelNo & ","
                sqlStr = sqlStr & "#" & Format(GasEvents(iTimes).Dates, LocaleDateFormat) & "#,"
                sqlStr = sqlStr & "#" & Format(GasEvents(iTimes).BaseDate, LocaleDateFormat) & "#,"
                sqlStr = sqlStr & GasEvents(iTimes).Gas1Event & ","
                sqlStr = sqlStr & GasEvents(iTimes).Gas2Event & ","
                sqlStr = sqlStr & GasEvents(iTimes).Gas3Event & ","
                sqlStr = sqlStr & GasEvents(iTimes).Gas4Event & ","
                sqlStr = sqlStr & "'" & Replace(GasEvents(iTimes).CommonData, "'", "''") & "');"

                logOleDB.ExecuteSql(sqlStr)
                intSeqNo += 1
            Next iTimes
        End If

        'Update the last serial NO.
        If mError = False Then
            ' Runs even when a duplicate was found, so m_lastinterval tracks the last interval
            ' seen rather than the last one inserted.
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub
    ''' <summary>
    ''' Returns the first matching Log_Head SEQNO, or -1 when none matches. For enumHeadBasic,
    ''' enumHeadEvent, enumHeadZeroCalibrate and enumHeadAlarm no Dates or Types filter is added, so
    ''' any row with the same model, serial, user and station matches.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As OleDbCon, ByVal typ As mdlCalibrationStation.HeaderTypeEnums) As Int64
        '檢查是否已存在該筆資料, 傳回Log_head.seqno( relno)
        Dim rsTable As OleDb.OleDbDataReader
        Dim sqlStr As String
        Dim TrendFilePath As String
        Dim TrendNum As Integer

        ' mError is reset on every call, and only the trend-file open below can set it again.
        mError = False
        CheckDuplicate = 0
        sqlStr = "Select SEQNO From Log_Head Where "
        sqlStr = sqlStr & " Model='" & Replace(Model, "'", "''") & "'"
        sqlStr = sqlStr & " And SerialNo='" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "'"
        sqlStr = sqlStr & " And UserID='" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "'"
        sqlStr = sqlStr & " And StationID ='" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "'"

        ' Only the Interval, Settings, Trouble and Peak types also match on Dates; the other
        ' filtered types match on Types alone.
        Select Case typ
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadBasic
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadInterval
                sqlStr = sqlStr & " And Dates=" & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                If GasBase.Sampling = SamplingModeEnums.modeNormal Then
                    sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadInterval & ";"
                Else
                    sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadIntFast & ";"
                End If
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadSettings
                sqlStr = sqlStr & " And Dates=" & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadSettings & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadSettingsV3
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadSettingsV3 & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadSettingsV5
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadSettingsV5 & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadEvent
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadCalibrate
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadCalibrate & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadBump
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadBump & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadMmp
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadMmp & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadEventV5
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadEventV5 & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadTrouble
                sqlStr = sqlStr & " And Dates=" & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadTrouble & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadPeak
                sqlStr = sqlStr & " And Dates=" & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                sqlStr = sqlStr & " And Types=" & HeaderTypeEnums.enumHeadPeak & ";"
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadZeroCalibrate
            Case mdlCalibrationStation.HeaderTypeEnums.enumHeadAlarm
        End Select

        rsTable = logOleDB.SelectSql(sqlStr)

        If rsTable.Read() Then
            CheckDuplicate = rsTable.GetValue(0)
        Else
            CheckDuplicate = -1
        End If
        rsTable.Close()

        ' Any exception from opening the trend file read-write sets mError. That makes
        ' InsertInterval skip both the insert and the m_lastinterval update.
        If GasBase.Names <> "" Then
            Try
                TrendFilePath = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                TrendNum = FreeFile()
                FileOpen(TrendNum, TrendFilePath, OpenMode.Binary, OpenAccess.ReadWrite)
                FileClose(TrendNum)
                mError = False
            Catch ex As Exception
                mError = True
            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns 0 after committing, and -9 after logging and rolling back. The early exit assigns
    ''' False, which converts to 0.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        Dim fno, na1, na2 As Integer
        Dim adr As Long
        Dim idA As Long
        Dim buf() As Byte
        Dim offset1 As Integer
        Dim id1 As Long
        Dim tImsge As Integer
        Dim offsetA As Int64
        Dim restore As Boolean

        Try

            ' getAlarmSp fills the start address adr, end address idA and mode na2. An adr of -1
            ' or an na2 of 0 leaves before any transaction begins.
            getAlarmSp(fpath, adr, idA, na2)
            If adr = -1 Or na2 = 0 Then
                AlarmTrendFileRead = False : Exit Function
            End If

            logOleDB.Begin()

            fno = FreeFile()
            FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)

            ' While restore is True, no parsed header is waiting to be stored.
            restore = True

            offsetA = adr
            Do
                buf = getFlashDump(fno, offsetA, AlarmHeadSectorSz)

                offset1 = 0

                ' Only sectors whose first two bytes are both 238 are parsed. Bytes 2 and 3 form a
                ' big-endian index that selects the trend sector; for example, bytes 1 and 2 give
                ' 258.
                If buf(offset1) = 238 And buf(offset1 + 1) = 238 Then
                    id1 = CLng(buf(offset1 + 2)) * 256 + buf(offset1 + 3)

                    ' The header parsed earlier is stored here, before ClearHeaderBuffer and
                    ' SetHeader overwrite GasBase with the new one.
                    If restore = False Then
                        InsertAlarmTrend(logOleDB)
                        restore = True
                    End If

                    ClearHeaderBuffer()
                    SetHeader(buf, offset1, logOleDB, 1)

                    restore = False

                    ' The path is built from the header just parsed, so each header writes to its
                    ' own trend file.
                    Dim TrendNameB As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & ValideName(GasBase.Names) & m_TrendSuffix
                    Dim fno1 As Integer = FreeFile()
                    FileOpen(fno1, TrendNameB, OpenMode.Binary, OpenAccess.Write)

                    Try
                        buf = getFlashDump(fno, AlarmTrendSectorSp + id1 * AlarmTrendSectorSz + AlarmTrendSectorGap, LG_ALARM_TREND_SZ)
                        offset1 = 0
                        ' Sample times start 360 intervals before GasBase.Dates; with an Interval
                        ' of 10, the first sample is 3600 seconds earlier.
                        tImsge = -360

                        ' Each SetAlarmData call moves offset1 forward by 16 bytes, one record per
                        ' pass.
                        For na1 = 1 To LG_ALARM_RECORD
                            SetAlarmData(buf, offset1, logOleDB, fno1, tImsge)
                            tImsge = tImsge + 1
                        Next na1
                    Finally
                        ' Closes the trend file even when parsing throws; the exception still
                        ' reaches the outer Catch.
                        FileClose(fno1)
                    End Try
                End If

                ' An na2 other than 3 walks linearly from adr up to idA. With 3, the walk runs to
                ' AlarmHeadSectorEp and wraps to AlarmHeadSectorSp. Setting na2 to -1 then
                ' switches to the linear branch, so the walk stops at idA.
                If na2 <> 3 Then
                    If offsetA < idA Then
                        offsetA = offsetA + AlarmHeadSectorSz
                    Else
                        Exit Do
                    End If
                Else
                    If offsetA < AlarmHeadSectorEp Then
                        offsetA = offsetA + AlarmHeadSectorSz
                    Else
                        offsetA = AlarmHeadSectorSp
                        na2 = -1
                    End If
                End If

            Loop

            ' Stores the final pending header, which no later header triggered.
            If restore = False Then
                InsertAlarmTrend(logOleDB)
                restore = True
            End If

            logOleDB.CommitSubTrans()

            Return 0

        Catch exp As Exception

            ' Any failure rolls back the whole transaction, including headers already stored in
            ' earlier passes.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbNewLine & exp.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9

        Finally

            FileClose(fno)

        End Try

    End Function

    ''' <summary>
    ''' Decodes one 16-byte record of five sensor values at st and hands each value to PutData with
    ''' its timestamp. st is ByRef and is left at the next record.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Long, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer, ByVal Apnt As Integer) As Boolean
        Dim gasValue As Single
        Dim dataFlag, sensorIndex, pos As Integer
        Dim ppmValue As Long
        Dim signFlags(4) As Integer

        dataFlag = vData(st + 1)
        sensorIndex = 0

        ' If bit pos of record byte 12 is set, sensor pos is made negative; 0x05 negates sensors 0
        ' and 2. The byte is read before st moves.
        For pos = 0 To 4
            signFlags(pos) = IIf((vData(st + 12) And CLng(2 ^ pos)) <> 0, -1, 1)
        Next pos

        st = st + 2

        Dim recordDate As Date
        Dim concentration As Integer

        ' Five big-endian byte pairs, record bytes 2 to 11, one pair per sensor.
        For pos = st To st + 10 - 1 Step 2
            ' TimeCount grows by one per record for each sensor and is passed to PutData as that
            ' sensor's position.
            TimeCount(sensorIndex) = TimeCount(sensorIndex) + 1
            ' All five sensors share the time Dates + Apnt × Interval seconds.
            recordDate = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)
            concentration = isConcentration(vData(pos), vData(pos + 1))
            ' A non-zero result from isConcentration is stored as the value; only zero leads to
            ' the code conversion.
            If concentration = 0 Then
                ' A sensor with Points of -101 stores -101 without any conversion.
                If GasLists(sensorIndex).Points <> -101 Then
                    ppmValue = g_ClsOther.code2ppm(CLng(vData(pos)) * 256 + vData(pos + 1))
                    ' For example, a ppm of 1234 with Points 2 and sign -1 gives -12.34.
                    gasValue = ppmValue / 10 ^ GasLists(sensorIndex).Points * signFlags(sensorIndex)
                Else
                    gasValue = -101
                End If
            Else
                gasValue = concentration
            End If
            PutData(TimeCount(sensorIndex), Tfno, sensorIndex + 1, gasValue, recordDate)
            sensorIndex = sensorIndex + 1
        Next pos

        ' The 2 bytes skipped earlier plus these 14 move st 16 bytes in all, past the sign byte.
        st = st + 14
        Return True
    End Function

End Class
