' Reads a device's flash dump file in two ways. It loads the calibration sector's blocks and
' passes them to calibration history processing under a process-wide lock. It also walks the
' interval (trend) sector for records that start with 0xEE 0xEE markers. getLOGA_POINTERS fills
' the shared fData array with the log pointer bytes and may set byte 12 to flag data after the
' pointer. getAddress turns that into a scan start, end address and record type, and
' IntervalTrendFileRead then scans with nextEEEE and NextOne inside one database sub-transaction
' that is committed at the end or rolled back on failure.
Imports DockingE2.General.modGeneral
Imports DockingE2.General
Imports DockingE2.General.modADO
Imports DockingE2.General.modDataType
Imports System.Math
Imports System.IO.Ports
Partial Public Class GW3
    Inherits BaseDevice

#Region "FLASH dump READ"

#End Region

#Region "History File Read"
#Region "TREND SECTOR"


    ''' <summary>
    ''' Returns -9 when a block read from the dump fails; otherwise it returns the code set by
    ''' CalibrationHistoryFileRead.
    ''' </summary>
    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        Dim IDNoAddr As Integer
        Dim errCode As Integer
        Dim logOleDB As OleDbCon = Nothing

        mBinDumpPath = FilePath
        InitializeBinary(FilePath, FLASH_SIZE)

        Try
            Dim stSector As Integer
            ' Sector start and size are byte addresses, and dividing by IRDA_GETN turns them into
            ' block indices, so IDNoAddr is the index of the sector's last block. The / operator
            ' yields a Double that is rounded when it is assigned to Integer.
            stSector = CalibrationSectorSp / IRDA_GETN
            IDNoAddr = stSector + CalibrationSectorSz / IRDA_GETN - 1
            If Not GetBinDump2(FilePath, IDNoAddr, IDNoAddr, 0) Then Return -9
            Dim flgLowCal As Integer
            ' Only the last block is read first, so its flag can decide how the whole sector is
            ' read: a value of 1 makes the second read pass LG_CALIBRATION_SZ instead of 0.
            flgLowCal = inRecord(IDNoAddr * IRDA_GETN, LG_CALIBRATION_SZ, False)
            If flgLowCal = 1 Then
                If Not GetBinDump2(FilePath, stSector, IDNoAddr, LG_CALIBRATION_SZ) Then Return -9
            Else
                If Not GetBinDump2(FilePath, stSector, IDNoAddr, 0) Then Return -9
            End If

            ' The lock object is a string literal, which the runtime interns, so every SyncLock on
            ' the same literal anywhere in the process is serialized with this one.
            SyncLock "l:y:egt2@"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " & SerialNo)
                Try
                    ' The connection is created inside the lock, so all database work for the
                    ' calibration history happens while the lock is held.
                    logOleDB = New OleDbCon(g_Setting.DataLocation, "l:y:egt2@", 1000, 10)
                    Dim bUpdate As Boolean = False
                    errCode = CalibrationHistoryFileRead(cradle, calDatePc, logOleDB, FilePath, bUpdate)
                Catch tae As Threading.ThreadAbortException
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tae.Message & vbCrLf & tae.StackTrace)
                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                End Try
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " & SerialNo)
            End SyncLock
        Catch tae As Threading.ThreadAbortException
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tae.Message & vbCrLf & tae.StackTrace)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' Runs whether or not either Try caught an exception, so the connection opened inside
            ' the lock is always disconnected.
            If Not logOleDB Is Nothing Then
                logOleDB.Disconnect()
                logOleDB = Nothing
            End If
        End Try
        FlashMemoryPartRead = errCode

    End Function
    'LOGA_POINTERS 
    'read &H1EF50 control bytes to 15 bytes array()
    Sub getLOGA_POINTERS(ByVal fpath As String)
        Dim fadr As Int64
        Dim f As Byte
        Dim foundPointer As Boolean
        foundPointer = False
        ' fData is a class-level buffer that getAddress reads right after this call, so this must
        ' run first, and it overwrites any earlier contents.
        ReDim fData(LOGA_POINTER_SIZE - 1)
        Dim fno As Integer = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read, , -1)
        fadr = LOGA_POINTER
        ' FileGet positions are 1-based, hence the +1 on every zero-based flash address in this
        ' file.
        FileGet(fno, fData, fadr + 1)
        FileClose(fno)
        'check loga-pointers.pointer_type=1
        If fData(12) = 0 Then 'no type me
            Dim m_LOGA_POINTER As Int64
            ' Bytes 4 and 5 form a big-endian offset into the interval sector; for example, 0x01
            ' and 0x20 give 256 + 32 = 288.
            m_LOGA_POINTER = fData(4) * 256 + fData(5)
            fno = FreeFile()
            FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read, , -1)
            fadr = IntervalSectorSp + m_LOGA_POINTER
            fadr += 32 'normal has 32byte hdr
            Dim hdrData(LOGA_POINTER_SIZE - 1) As Byte
            FileGet(fno, hdrData, fadr + 1)

            ' Scans byte by byte for anything other than erased 0xFF after the 32-byte header. It
            ' stops at the end of the interval sector or one sector length past the pointer,
            ' whichever comes first, and a hit sets byte 12 to 1, which getAddress treats as the
            ' ECGW3 layout.
            Do While fadr < IntervalSectorEp + IntervalSectorSz
                FileGet(fno, f, fadr + 1)
                If f <> 255 Then
                    foundPointer = True
                    Exit Do
                End If
                fadr += 1
                If fadr >= IntervalSectorSp + m_LOGA_POINTER + IntervalSectorSz Then Exit Do
            Loop
            FileClose(fno)
            If foundPointer Then
                fData(12) = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns through ByRef: sp is the scan start, eSec the end address, and rec_type is 0 for
    ''' blank, 1 for data ending at the pointer and 3 when data follows it. Only the rec_type 3 path
    ''' opens the file and searches; the other paths return at once with sp at the sector start.
    ''' </summary>
    Sub getAddress(ByVal fpath As String, ByRef sp As Int64, ByRef eSec As Int64, ByRef rec_type As Integer)
        Dim fno As Integer
        Dim rblock As Int32 = 16
        Dim readData() As Byte
        Dim cnt As Integer
        Dim i As Integer
        getLOGA_POINTERS(fpath)

        Dim m_LOGA_POINTER As Int64 = fData(4) * 256 + fData(5)
        If fData(12) = 1 Then 'ECGW3
            rec_type = 3 'init condition : log pointer found and load last None "ffff" dataBlock 
            sp = IntervalSectorSp + m_LOGA_POINTER  'normal
        Else
            sp = IntervalSectorSp
            If m_LOGA_POINTER = 0 Then
                rec_type = 0 'blank
                eSec = IntervalSectorSp
            Else
                rec_type = 1
                eSec = IntervalSectorSp + m_LOGA_POINTER
            End If
            Exit Sub
        End If

        fno = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read, , -1)
        ' Steps in 16-byte blocks until a block begins with 0xEE 0xEE, wrapping to the sector
        ' start past the end, so the loop ends only once such a block exists somewhere in the
        ' sector.
        Do While True
            readData = getFlashDump(fno, sp, rblock)
            If (readData(0) = 238) And (readData(1) = 238) Then 'EEEE 
                Exit Do
            End If
            sp = sp + rblock
            If sp > (IntervalSectorEp + IntervalSectorSz) Then sp = IntervalSectorSp
        Loop
        'First None "FFFF" Diff.
        'Last Loaded data point
        eSec = IntervalSectorSp + m_LOGA_POINTER - rblock
        'PageBoundary - default 16 means. (large block flash/ pagesize 128 bytes and serial 16+1 order transfer.)
        cnt = 0
        ' eSec starts one block before the pointer and advances by one per byte. On the fourth
        ' 0xFF in a row it steps back 4 and lands on the last byte before the run: data in bytes 0
        ' to 5 and 0xFF in 6 to 9 gives base + 9 - 4 = base + 5. With no such run it ends at base
        ' + 16, the pointer itself.
        readData = getFlashDump(fno, eSec, rblock)
        For i = 0 To rblock - 1 'PageBoundary Last 16 bytes/ 8 samples
            If readData(i) = 255 Then
                cnt = cnt + 1
                If cnt = 4 Then
                    eSec = eSec - 4
                    Exit For
                End If
            Else
                cnt = 0
            End If
            eSec = eSec + 1
        Next
        FileClose(fno)

    End Sub

    Private Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim blankCnt As Integer = 0
        Dim eSec As Int64
        Dim fno As Integer
        Dim readData() As Byte
        Dim etp As Int64
        Dim st As Int64
        Dim eAdr As Int64
        Dim eData As Int32
        Dim cnt As Integer
        Dim bInsertInterval As Boolean
        Dim rec_type As Integer

        Try

            ' Every header, trailer and sample written during the scan is committed together at
            ' the end or rolled back in the Catch.
            logOleDB.Begin()

            getAddress(fpath, etp, eSec, rec_type)

            ' A blank dump rolls back and sets the function value to False, which converts to 0
            ' for the Integer result; Exit Try still runs the Finally.
            If (etp = -1) Or (rec_type = 0) Then
                IntervalTrendFileRead = False
                logOleDB.RollbackSubTrans()
                Exit Try
            End If

            fno = FreeFile()
            FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read, , -1)

            eData = IntervalSectorSz

            st = etp
            eAdr = eSec + IntervalSectorSz - 1

            cnt = 0

            bInsertInterval = False
            ' readData holds one sector-sized window starting at st, and cnt indexes into it;
            ' NextOne is called to refill the window when cnt runs past its end.
            readData = getFlashDump(fno, st, eData)
            Dim flgFirstTime As Boolean
            flgFirstTime = True
            Do While True
                ' A record begins at 0xEE 0xEE. When the marker is found mid-buffer, st is rebased
                ' by cnt - eData before NextOne is called.
                If (readData(cnt) = 238) And (readData(cnt + 1) = 238) Then
                    If Not cnt = 0 Then
                        st = st + cnt - eData
                        NextOne(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt)
                    End If
                    'Time
                    Select Case readData(cnt + 4)
                        ' Values 0 and 64 start a new header. Any interval gathered since the
                        ' previous header is inserted first, and SetHeader decides whether the
                        ' trailer and data records that follow are stored.
                        Case 0, 64
                            If Not flgFirstTime Then
                                InsertInterval(logOleDB)
                                flgFirstTime = True
                            End If
                            ClearIntervalBuffer()
                            If SetHeader(readData, cnt, logOleDB, 0) Then
                                bInsertInterval = True
                            Else
                                bInsertInterval = False
                            End If
                            flgFirstTime = False
                        ' Values 32 to 37 go to SetTrailer only after an accepted header; either
                        ' way bInsertInterval is cleared, so later data records are skipped until
                        ' another header is accepted.
                        Case 32, 33, 34, 35, 36, 37
                            If bInsertInterval Then
                                SetTrailer(readData, cnt, logOleDB)
                            Else
                                cnt += 2
                                If Not nextEEEE(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then Exit Do
                            End If
                            bInsertInterval = False
                        Case Else
                            'not common
                            If bInsertInterval Then
                                Dim tFileName As String
                                ' Samples go to a per-device trend file whose path is built from
                                ' the data location, serial number, folder and name; fno3 is
                                ' closed in the Finally even if SetData throws.
                                tFileName = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & _
                                "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" _
                                 & GasBase.Names & m_TrendSuffix

                                Dim fno3 As Integer
                                fno3 = FreeFile()
                                FileOpen(fno3, tFileName, OpenMode.Binary, OpenAccess.Write, , -1)
                                Try

                                cnt += 2
                                ' Consumes samples until the next marker. When fewer than five
                                ' bytes remain, the window is refilled. A run of 0xFF bytes that
                                ' leads into erased space or into a marker jumps ahead with
                                ' nextEEEE.
                                Do While Not ((readData(cnt) = 238) And (readData(cnt + 1) = 238))
                                    SetData(readData, cnt, logOleDB, fno3)
                                    If (cnt + 4) > UBound(readData) Then
                                        st = st + cnt - eData
                                        If Not NextOne(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then Exit Do
                                    ElseIf (readData(cnt) = 255) And (readData(cnt + 1) = 255) And (readData(cnt + 2) = 255) And (readData(cnt + 3) = 255) Or _
                                        (readData(cnt) = 255) And (readData(cnt + 1) = 255) And (readData(cnt + 2) = 255) And (readData(cnt + 3) = 238) Or _
                                        (readData(cnt) = 255) And (readData(cnt + 1) = 255) And (readData(cnt + 2) = 238) And (readData(cnt + 3) = 238) Or _
                                        (readData(cnt) = 255) And (readData(cnt + 1) = 238) And (readData(cnt + 2) = 238) Then

                                        If Not (nextEEEE(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt)) Then Exit Do
                                    End If
                                    ' Keeps the UI message loop running during long scans.
                                    Application.DoEvents()
                                Loop
                                Finally
                                FileClose(fno3)
                                End Try
                            Else
                                cnt += 2
                                If Not nextEEEE(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then Exit Do
                            End If
                    End Select
                Else
                    If Not nextEEEE(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then
                        Exit Do
                    End If
                End If

                ' After each record, the index either needs a fresh window or is moved on to the
                ' next marker; either call returning False ends the scan.
                If (cnt > UBound(readData)) Then
                    If Not NextOne(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then
                        Exit Do
                    End If
                Else
                    If Not nextEEEE(rec_type, fno, eSec, st, cnt, eData, readData, blankCnt) Then
                        Exit Do
                    End If
                End If
            Loop
            ' The last interval has no later header to trigger its insert, so it is flushed here
            ' before the commit.
            If Not flgFirstTime Then
                InsertInterval(logOleDB)
                flgFirstTime = True
            End If
            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(fno)
        End Try
    End Function

    ''' <summary>
    ''' Callers pass the file address, buffer index and window size as adr, st and stp, so st here
    ''' is an index into bt. Returns True when st rests on 0xEE 0xEE or when a refill changed
    ''' rec_type. Returns False when NextOne fails, or, with rec_type -1, when the address reaches
    ''' eSec.
    ''' </summary>
    Private Function nextEEEE(ByRef rec_type As Integer, ByVal fno As Integer, ByVal eSec As Int64, ByRef adr As Int64, ByRef st As Int32, ByVal stp As Int32, ByRef bt() As Byte, ByRef blankCnt As Integer) As Boolean
        Dim ErrorCode As Boolean = True
        Dim rec_temp As Integer
        rec_temp = rec_type
        Do
            If (st + 1) > UBound(bt) Then
                If Not NextOne(rec_type, fno, eSec, adr, st, stp, bt, blankCnt) Then
                    ErrorCode = False
                    Exit Do
                End If
                ' A changed rec_type stops the search at once and returns True, with st wherever
                ' the refill left it.
                If rec_temp <> rec_type Then Exit Do
            End If
            If (bt(st) = 238) And (bt(st + 1) = 238) Then Exit Do
            Application.DoEvents()
            st += 1
            ' eSec is a hard stop only when rec_type is -1; otherwise a failed NextOne is the only
            ' way this loop ends without a marker.
            If (rec_type = -1) And (adr + st) >= eSec Then
                ErrorCode = False
                Exit Do
            End If
        Loop
        nextEEEE = ErrorCode
    End Function
#End Region
#End Region


End Class
