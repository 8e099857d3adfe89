' Stores a gas monitor's interval log and alarm trend data in an OleDb database that uses
' Jet-style #date# literals, and writes per-logger trend files beside the data location.
' InsertInterval first calls CheckDuplicate, which looks for a matching Log_Head row and probes
' the trend file. If there is no duplicate and the probe succeeds, it writes one Log_Head row,
' then one Interval_Event row per event, each linked back through RelNo. AlarmTrendFileRead walks
' alarm headers in a flash dump inside one transaction; for each header it writes a trend file
' through SetAlarmData and inserts the header through InsertAlarmTrend. All of them share class
' state: GasBase, GasLists, GasEvents, mEventCount, mError and TimeCount.
Option Strict Off
Option Explicit On

Imports DockingE2.General.AppLog
Imports DockingE2.General
Imports DockingE2.General.OleDbCon
Imports System.Data.OleDb

Partial Public Class GX6100
	Inherits BaseDevice
	
    ''' <summary>
    ''' Builds every SQL statement by concatenating text, and doubles single quotes in text values
    ''' so each one stays a single literal. Log_Head gets SEQNO = MAX+1, and every event row written
    ''' afterwards carries that number as RelNo.
    ''' </summary>
    Private Sub InsertInterval(ByVal logOleDB As General.OleDbCon)
        Dim vFno As Integer

        Dim nSql As String
        Dim mSeqNo, nSeqNo As Long
        Dim nStr As String
        Dim nAlarmEvent1, nAlarmEvent2 As Boolean
        Dim vTemp As Object

        Dim i, nGas(3) As Integer

        Dim strFileName As String

        ' Sampling 1 without BarHole writes nothing and also leaves m_lastinterval unchanged. Any
        ' other case where Sampling is not 0 is stored below with Types 9.
        If GasBase.Sampling = 1 And GasBase.BarHole = False Then Exit Sub
        ' CheckDuplicate runs first and resets mError, so the mError test sees the result of this
        ' call's trend-file check. For an interval header, the query also matches the date and the
        ' Types this header is written with, so only the same interval log counts as a duplicate.
        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadInterval) < 0 And mError = False Then
            mUnitEventCount = 0
            ' Counts events that are alarm-only, with no other low reading on gases 2 to 4. These
            ' are subtracted from mEventCount when Dcount is computed.
            For i = 0 To mEventCount - 1
                nAlarmEvent1 = False
                nAlarmEvent2 = False
                nGas(0) = GasEvents(i).Gas1Event
                If nGas(0) = -173 Then
                    nAlarmEvent1 = True
                ElseIf nGas(0) = -174 Then
                    nAlarmEvent1 = True
                ElseIf nGas(0) = -175 Then
                    nAlarmEvent1 = True
                ElseIf nGas(0) = -137 Then
                    nAlarmEvent1 = True
                End If

                nGas(1) = GasEvents(i).Gas2Event
                ' -137 is tested first because it is itself below -101, so on gases 2 to 4 a -137
                ' counts as an alarm event and never sets nAlarmEvent2.
                If nGas(1) = -137 Then
                    nAlarmEvent1 = True
                ElseIf nGas(1) < -101 Then
                    nAlarmEvent2 = True
                End If

                nGas(2) = GasEvents(i).Gas3Event
                If nGas(2) = -137 Then
                    nAlarmEvent1 = True
                ElseIf nGas(2) < -101 Then
                    nAlarmEvent2 = True
                End If


                nGas(3) = GasEvents(i).Gas4Event
                If nGas(3) = -137 Then
                    nAlarmEvent1 = True
                ElseIf nGas(3) < -101 Then
                    nAlarmEvent2 = True
                End If


                ' Example: Gas1Event -174 with the other gases at 0 is counted. If Gas3Event is
                ' -120, nAlarmEvent2 is set and the event is not counted.
                If nAlarmEvent1 = True And nAlarmEvent2 = False Then
                    mUnitEventCount = mUnitEventCount + 1
                End If
            Next i

            If GasBase.Names <> "" Then
                strFileName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & Trim(GasBase.SerialNo).ValideName _
                    & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & GasBase.Names.ValideName & m_TrendSuffix
                vFno = FreeFile()
                ' There is no Try here. Getting this far means CheckDuplicate already opened the
                ' same path without error, because otherwise mError would be True.
                FileOpen(vFno, strFileName, OpenMode.Binary, OpenAccess.Read)
                ' Example: a 3200-byte trend file with 10 events, 2 of them counted, gives 3200/32
                ' + 10 - 2 = 108. CLng rounds any fractional part of LOF/32.
                GasBase.Dcount = CLng(LOF(vFno) / 32 + (mEventCount) - (mUnitEventCount))
                FileClose(vFno)
            Else
                GasBase.Dcount = (mEventCount) - (mUnitEventCount)
            End If

            nSql = "SELECT MAX(SEQNO)+1"
            nSql = nSql & " FROM Log_Head"
            vTemp = logOleDB.SelectSqlScalar(nSql)

            ' An empty Log_Head makes MAX return DBNull, so numbering starts at 1.
            If vTemp Is DBNull.Value Then
                nSeqNo = 1
            Else
                nSeqNo = CLng(vTemp)
            End If

            ' The column list names LOG_HEAD's six gas blocks. The loop below emits one block per
            ' sensor (SensorCount = 6) in this same column order.
            nStr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            nStr = nStr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,Gas1UpperLimit,"
            nStr = nStr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            nStr = nStr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            nStr = nStr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,Gas2UpperLimit,"
            nStr = nStr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            nStr = nStr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            nStr = nStr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,Gas3UpperLimit,"
            nStr = nStr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            nStr = nStr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            nStr = nStr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,Gas4UpperLimit,"
            nStr = nStr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            nStr = nStr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            nStr = nStr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,Gas5UpperLimit,"
            nStr = nStr & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            nStr = nStr & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            nStr = nStr & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,Gas6UpperLimit,"
            nStr = nStr & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            nStr = nStr & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
            nStr = nStr & ") Values ("
            nStr = nStr & nSeqNo & ","
            ' An empty name is stored as a single space rather than an empty literal. FolderID is
            ' handled the same way below.
            nStr = nStr & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            nStr = nStr & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            nStr = nStr & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            ' These use the same helpers and lengths (16 and 20) as CheckDuplicate's query, so a
            ' stored header compares equal on the next duplicate check.
            nStr = nStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            nStr = nStr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            nStr = nStr & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' These Types values must stay in step with the Interval case in CheckDuplicate.
            If GasBase.Sampling = 0 Then
                nStr = nStr & CStr(1) & ","
            Else
                nStr = nStr & CStr(9) & ","
            End If
            nStr = nStr & "'" & Model & "',"
            nStr = nStr & "'" & RomNumber.Read & "',"
            nStr = nStr & GasBase.Interval & ","
            nStr = nStr & GasBase.Sampling & ","
            nStr = nStr & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"

            nStr = nStr & GasBase.Dcount & ","

            nStr = nStr & GasBase.LunchBreak & ","
            nStr = nStr & GasBase.LEL_lo & ","
            nStr = nStr & GasBase.LEL_hi & ","
            nStr = nStr & GasBase.ppm_lo & ","
            nStr = nStr & GasBase.ppm_hi & ","
            nStr = nStr & GasBase.vol_lo & ","
            nStr = nStr & GasBase.vol_hi & ","
            nStr = nStr & GasBase.A1H & ","
            For i = 0 To (SensorCount - 1) Step 1
                ' Values are matched to the column list only by position: FullScale, Digit, Units,
                ' limits, Max/Avr/Min, Warning, Alarm, Stel, Twa and AlarmH go in as quoted text.
                ' AlarmH lands in GasNThird.
                nStr = nStr & "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                nStr = nStr & GasLists(i).FullScale & "','"
                nStr = nStr & GasLists(i).Digit & "',"
                nStr = nStr & IIf(GasLists(i).Enabled, "True", "False") & ","
                nStr = nStr & GasLists(i).Points & ",'"
                nStr = nStr & IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                nStr = nStr & GasLists(i).Upper_Limit & "','"
                nStr = nStr & GasLists(i).Max & "','"
                nStr = nStr & GasLists(i).Avr & "','"
                nStr = nStr & GasLists(i).Min & "',"
                nStr = nStr & "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" & _
                    Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                nStr = nStr & GasLists(i).Warning & "','"
                nStr = nStr & GasLists(i).Alarm & "','"
                nStr = nStr & GasLists(i).Stel & "','"
                nStr = nStr & GasLists(i).Twa & "',"
                nStr = nStr & GasLists(i).Ratio & ",'"
                nStr = nStr & GasLists(i).AlarmH & "',"

                nStr = nStr & GasLists(i).IR_Hi_FullScale & ","
                nStr = nStr & GasLists(i).IR_Hi_Chg & ","
                nStr = nStr & GasLists(i).IR_Hi_Point & ","
                nStr = nStr & "'" & Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' The last block closes the VALUES list; every earlier block ends with a comma.
                nStr = nStr & IIf(i = (SensorCount - 1), ");", ",")
            Next i

            logOleDB.ExecuteSql(nStr)

            nSql = "SELECT MAX(SEQNO)+1"
            nSql = nSql & " FROM INTERVAL_EVENT"
            vTemp = logOleDB.SelectSqlScalar(nSql)
            If vTemp Is DBNull.Value Then
                mSeqNo = 1
            Else
                mSeqNo = CLng(vTemp)
            End If
            ' Event rows get consecutive SeqNo values from INTERVAL_EVENT's own MAX+1, and each is
            ' inserted by its own ExecuteSql call.
            For i = 0 To (mEventCount) - 1
                nStr = "Insert Into Interval_Event(SeqNo,RelNo,Datetimes,BaseDate,"
                nStr = nStr & "Gas1Event,Gas2Event,Gas3Event,Gas4Event,COMMONDATA) Values ("
                nStr = nStr & mSeqNo & ","
                nStr = nStr & nSeqNo & ","


                nStr = nStr & "#" & Format(GasEvents(i).Dates, LocaleDateFormat) & "#,"
                nStr = nStr & "#" & Format(GasEvents(i).BaseDate, LocaleDateFormat) & "#,"
                nStr = nStr & GasEvents(i).Gas1Event & ","
                nStr = nStr & GasEvents(i).Gas2Event & ","
                nStr = nStr & GasEvents(i).Gas3Event & ","
                nStr = nStr & GasEvents(i).Gas4Event & ","
                nStr = nStr & "'" & Replace(GasEvents(i).CommonData, "'", "''") & "');"
                logOleDB.ExecuteSql(nStr)
                mSeqNo = mSeqNo + 1
            Next
        End If
        ' This runs whenever the trend-file probe succeeded, including when a duplicate header was
        ' found and nothing was inserted.
        If mError = False Then
            m_lastinterval.UserID = GasBase.UserID
            m_lastinterval.StationID = GasBase.StationID
            m_lastinterval.SerialNo = GasBase.SerialNo
        End If
    End Sub

    ''' <summary>
    ''' Returns the SEQNO of a Log_Head row with the same Model, serial, user and station, plus the
    ''' type-specific Dates/Types filter, or -1 if there is none. It also sets mError from a probe
    ''' of the trend file.
    ''' </summary>
    Private Function CheckDuplicate(ByVal logOleDB As General.OleDbCon, ByVal typ As HeaderTypeEnums) As Long
        mError = False
        Dim myDr As OleDbDataReader
        Dim nSeqNo As Long = 0
        Dim nSql As String
        nSql = "Select SEQNO From Log_Head Where "
        nSql = nSql & " Model='" & Model & "'"
        nSql = nSql & " And SerialNo='" & g_ClsOther.ChkNulls(Me.GasBase.SerialNo, 20) & "'"
        nSql = nSql & " And UserID='" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "'"
        nSql = nSql & " And StationID ='" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "'"
        Select Case typ
            ' Select Case does not fall through, so Calibration, LOW and Man add no filter and the
            ' second Interval case is never reached.
            Case HeaderTypeEnums.enumHeadCalibration
            Case HeaderTypeEnums.enumHeadInterval
                nSql = nSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                If GasBase.Sampling = 0 Then
                    nSql = nSql & " And Types=" & 1 & ";"
                Else
                    nSql = nSql & " And Types=" & 9 & ";"
                End If
            Case HeaderTypeEnums.enumHeadSampling
                nSql = nSql & " And Dates=#" & Format(GasBase.Dates, LocaleDateFormat) & "#"
                nSql = nSql & " And Types=" & 2 & ";"
            Case HeaderTypeEnums.enumHeadGos
                nSql = nSql & " And Types=" & 3 & ";"
            Case HeaderTypeEnums.enumHeadFTP
                nSql = nSql & " And Types=" & 10 & ";"

            Case HeaderTypeEnums.enumHeadLOW
            Case HeaderTypeEnums.enumHeadHI
                nSql = nSql & " And Types=" & 5 & ";"
            Case HeaderTypeEnums.enumHeadStel
                nSql = nSql & " And Types=" & 6 & ";"
            Case HeaderTypeEnums.enumHeadTwa
                nSql = nSql & " And Types=" & 7 & ";"
            Case HeaderTypeEnums.enumHeadPeel
                nSql = nSql & " And Types=" & 14 & ";"

            Case HeaderTypeEnums.enumHeadAdjust
                nSql = nSql & " And Dates=#" & Format(Me.GasBase.Dates, LocaleDateFormat) & "#"
                nSql = nSql & " And Types=" & 11 & ";"
            Case HeaderTypeEnums.enumHeadCal
                nSql = nSql & " And Dates=#" & Format(Me.GasBase.Dates, LocaleDateFormat) & "#"
                nSql = nSql & " And Types=" & 13 & ";"
            Case HeaderTypeEnums.enumHeadMan
            Case HeaderTypeEnums.enumHeadInterval

        End Select
        myDr = logOleDB.SelectSql(nSql)
        ' Only the first row the reader returns is used. With no ORDER BY, which of several
        ' matches that is depends on the database.
        If myDr.Read Then
            nSeqNo = CLng(myDr.GetValue(0))
        Else
            nSeqNo = -1
        End If
        myDr.Close()
        ' When Names is empty, no file is probed and mError keeps the False set at the top. The
        ' file is opened for read/write and closed straight away, only to learn whether that open
        ' throws.
        If Me.GasBase.Names <> "" Then
            Try
                Dim intFno As Integer
                Dim strFile As String
                strFile = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & Trim(Me.GasBase.SerialNo).ValideName _
                    & "\" & g_ClsOther.SwitchRL(Me.GasBase.FolderID) & "\" & Me.GasBase.Names.ValideName & m_TrendSuffix
                intFno = FreeFile()
                FileOpen(intFno, strFile, OpenMode.Binary, OpenAccess.ReadWrite)
                FileClose(intFno)
                mError = False
            Catch ex As Exception
                mError = True
            End Try
        End If
        Return nSeqNo
    End Function
    ''' <summary>
    ''' Reads alarm headers from the dump file at fpath. It returns 0 after committing, or -9 after
    ''' logging the exception and rolling back.
    ''' </summary>
    Private Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        Dim fno, tfno, k As Integer

        Dim j As Long
        Dim Buf() As Byte
        Dim m As Integer
        Dim SEndPnt As Long, SStrPnt As Long, ALoop As Integer, SPos As Long
        Dim Recovery As Boolean
        Dim fNames As String

        Dim folderPath() As String
        Try
            getAlarmSp(fpath, SStrPnt, SEndPnt, ALoop)

            ' With no start point or a zero loop mode there is nothing to read. False converts to
            ' 0 here, and the function returns before any transaction or file is opened.
            If SStrPnt = -1 Or ALoop = 0 Then Return False
            logOleDB.Begin()
            fno = FreeFile()
            FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)

            Recovery = True
            SPos = SStrPnt
            While True
                Buf = getFlashDump(fno, SPos, CInt(AlarmHeadSectorSz))

                m = 0
                ' A header starts with two 0xEE bytes. The next two bytes are a big-endian sector
                ' index; for example, 0x00 0x03 gives j = 3.
                If Buf(m) = &HEE And Buf(m + 1) = &HEE Then
                    j = Buf(m + 2) * 256 + Buf(m + 3)
                    ' Recovery False means a header has been loaded but not yet inserted. It is
                    ' inserted before the next header overwrites the shared buffers, so each
                    ' header is written once, after its trend file.
                    If Recovery = False Then
                        InsertAlarmTrend(logOleDB)
                        Recovery = True
                    End If
                    ClearHeaderBuffer()
                    SetHeader(Buf, m, logOleDB, 1)
                    Recovery = False
                    ' The path must be built after SetHeader, because it uses the serial, folder
                    ' and names that the new header just loaded.
                    folderPath = New String() {g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation), _
                    "_Trend\", Trim(GasBase.SerialNo).ValideName, _
                    "\", g_ClsOther.SwitchRL(GasBase.FolderID), _
                    "\", GasBase.Names.ValideName(), m_TrendSuffix}
                    fNames = String.Concat(folderPath)
                    tfno = FreeFile()
                    FileOpen(tfno, fNames, OpenMode.Binary, OpenAccess.Write)

                    Try
                        ' Trend data for header j sits at AlarmTrendSectorSp + j *
                        ' AlarmTrendSectorSz + AlarmTrendSectorGap. Example: j = 3 reads the
                        ' fourth trend sector past the start.
                        Buf = getFlashDump(fno, AlarmTrendSectorSp + j * AlarmTrendSectorSz + AlarmTrendSectorGap, LG_ALARM_TREND_SZ)

                        m = 0
                        ' Record k is given offset k - 361 intervals from GasBase.Dates. With a
                        ' 10-second interval, the first record is stamped 3600 seconds before
                        ' Dates.
                        Dim ALPnt As Integer = -360
                        For k = 1 To LG_ALARM_RECORD
                            SetAlarmData(Buf, m, logOleDB, tfno, ALPnt)
                            ALPnt = ALPnt + 1
                        Next k
                    Finally
                        FileClose(tfno)
                    End Try
                End If
                ' With ALoop 3, the scan runs from the start point to AlarmHeadSectorEp, then
                ' wraps to AlarmHeadSectorSp. ALoop then becomes -1, so the scan continues until
                ' SEndPnt. Any other mode stops at SEndPnt.
                If (ALoop <> 3) Then
                    If SPos < SEndPnt Then
                        SPos = SPos + AlarmHeadSectorSz
                    Else
                        Exit While
                    End If
                Else
                    If SPos < AlarmHeadSectorEp Then
                        SPos = SPos + AlarmHeadSectorSz
                    Else
                        SPos = AlarmHeadSectorSp
                        ALoop = -1
                    End If
                End If
            End While

            ' The last header loaded has no following header to trigger its insert, so it is
            ' inserted here.
            If Recovery = False Then
                InsertAlarmTrend(logOleDB)
                Recovery = True
            End If

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            ' Any failure inside the loop lands here. That includes a trend-file write, because
            ' the inner Finally has already closed tfno.
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(fno)
        End Try

    End Function
    ''' <summary>
    ''' Decodes one 16-byte alarm record at st: a 2-byte prefix, five big-endian 2-byte readings,
    ''' then a sign-flag byte. Each reading is passed to PutData, and st is left pointing at the
    ''' next record.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Long, ByVal logOleDB As General.OleDbCon, ByVal Tfno As Integer, ByVal Apnt As Integer) As Boolean

        Dim ix, i, gNum, rPnt, ALMFlag(4) As Integer
        Dim t As DateTime
        Dim conc As Single
        Dim vTemp As Long


        ix = vData(st + 1) : gNum = 0
        For i = 0 To 4
            ' Bit i of the byte at st + 12 makes gas i negative. For example, 0x05 gives -1 for
            ' gases 0 and 2 and +1 for the rest.
            ALMFlag(i) = IIf((vData(st + 6 * 2) And 2 ^ i) <> 0, -1, 1)
        Next
        st = st + 2
        ' i is also advanced inside the loop, so it steps by 2 and visits five readings, one for
        ' each gNum from 0 to 4.
        For i = st To st + 10 - 1
            TimeCount(gNum) = TimeCount(gNum) + 1
            ' All five readings in a record share one timestamp: Dates plus Apnt times the
            ' interval, in seconds.
            t = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)

            ' A nonzero result from isConcentration is stored as the value itself. Only 0 leads to
            ' conversion.
            rPnt = isConcentration(vData(i), vData(i + 1))
            If rPnt = 0 Then
                If GasLists(gNum).Points <> -101 Then
                    vTemp = g_ClsOther.code2ppm(CInt(vData(i) * 256 + vData(i + 1)))
                    ' Example: a code2ppm result of 250 with Points 1 and the flag clear gives
                    ' 25.0. With the flag set it gives -25.0.
                    conc = vTemp / 10 ^ GasLists(gNum).Points * ALMFlag(gNum)
                Else
                    conc = -101
                End If
            Else
                conc = rPnt
            End If
            ' TimeCount(gNum) was incremented above, so each gas's data gets its own running
            ' record number, and the channel is numbered from 1.
            PutData(TimeCount(gNum), Tfno, gNum + 1, conc, t)
            gNum = gNum + 1 : i = i + 1
        Next
        ' The 2 bytes added earlier plus these 14 move st forward 16 bytes in all.
        st = st + 14
        Return True

    End Function

End Class
