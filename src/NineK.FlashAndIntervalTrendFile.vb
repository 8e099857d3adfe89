' Reads a device's logs out of a flash-memory dump file and stores them in the database.
' DownloadLogs runs a full download: it dumps flash to a file, has ReadLog parse each log type
' into one database transaction, then puts the device and cradle back to standby. threadFlashRead
' runs FlashMemoryPartRead on a background thread, which dumps only the calibration sectors and
' stores calibration history. IntervalTrendFileRead scans the dump for marker-delimited interval
' records inside a sub-transaction of ReadLog's connection and writes their data to per-gas trend
' files. ReadLog and FlashMemoryPartRead serialise their database work by locking on ACCPWD.
Option Strict Off
Option Explicit On

Imports System.Diagnostics.FileVersionInfo
Imports System.IO
Imports System.Threading
Imports DockingE2.General
Imports DockingE2.CBase
Partial Public Class NineK
    Inherits DockingE2.BaseDevice

#Region "Structure"

    'Read log counter

#End Region

#Region "Log Files Read function"

    ''' <summary>
    ''' Procedure Name: DownloadLogs
    ''' Purpose : To begin download logs from flash memory
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks>None</remarks>
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer
        ' The result stays 0 unless the flash dump fails, in which case the dump's error code is
        ' returned; ReadLog's own result is not passed back.
        DownloadLogs = 0
        Dim errMsg As String
        Dim errnum As Integer
        Try
            errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message548"), Trim(Me.SerialNo), "", "")
            g_MainForm.WriteLogList(1, errMsg)

            ' Open Cradle to begin full pressure datalogging download

            Downloaded = True
            ' Downloaded is set before the dump so that only a failing dump clears it here;
            ' ReadLog later sets it again from the parse results.
            errnum = FlashMemoryDumpRead(filename)
            If errnum <> 0 Then
                Downloaded = False
                errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Trim(Me.SerialNo), "", "")
                g_MainForm.WriteLogList(1, errMsg)
                ' Returning here skips ReadLog and the standby steps below, so a failed dump
                ' leaves Status and the LEDs as they were.
                Return errnum
            End If

            Status = EnumStatus.Busy
            Cradle.EnablePolling = True
        Catch ex As Exception

        End Try
        ' Runs outside the first Try, so it still runs when that block threw, as long as it did
        ' not return early.
        ReadLog(filename)

        Try
            Status = EnumStatus.Standby
            g_MainForm.RefreshDeviceList()

            ' Both LED writes are tried even if the first fails; each failure is only logged with
            ' the cradle's port.
            errnum = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL)
            If errnum <> 0 Then
                errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, errMsg)
            End If
            errnum = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.BUMP)
            If errnum <> 0 Then
                errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, errMsg)
            End If
            ' The NCI status is read back only when the clear succeeds.
            errnum = ClearNCIRead()
            If errnum = 0 Then
                NCIstatusRead()
            End If
            ' Restarts the auto power-off countdown from the end of the download, e.g. a setting
            ' of 300 gives now plus five minutes.
            AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
        End Try

    End Function

    Friend Function ReadLog(ByVal filename As String) As Integer
        Dim errMsg As String
        Dim returnval As Integer
        Dim logOleDB As OleDbCon = Nothing

        Try

            ' Gives the ROM number a fixed fallback so the readers below never see Nothing.
            If m_RomNumber.Read Is Nothing Then
                m_RomNumber.Read = "99999"
            End If

            ' The connection is opened before taking the lock, but every use of it happens inside
            ' the lock; the Finally below disconnects it on every path, including the early
            ' return.
            logOleDB = New OleDbCon(g_Setting.DataLocation, ACCPWD, 1000, 10)
            Dim deviceId As Integer = Me.ID 'convert the serial to decimal
            SyncLock ACCPWD
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " & Me.SerialNo)
                Try
                    Dim FTPidx As Integer = 0
                    ' One transaction covers all log types, and the readers below open their own
                    ' sub-transactions on the same connection.
                    logOleDB.BeginTrans()
                    mDataCount = 0
                    '01
                    returnval = IntervalTrendFileRead(deviceId, logOleDB, filename)
                    ' Downloaded is set True only by this first reader; any later failure clears
                    ' it, so it ends True only when every reader returns 0.
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 1
                    Else
                        Downloaded = True
                    End If

                    '128
                    returnval = SnapshotFileRead(deviceId, logOleDB, filename)
                    ' FTPidx collects one bit per failed reader (interval 1, alarm trend 2, alarm
                    ' event 4, trouble 8, calibration 16, power 32, setting 64, snapshot 128);
                    ' e.g. failures in snapshot and alarm event give 132.
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 128
                    End If

                    returnval = AlarmTrendFileRead(deviceId, logOleDB, filename)
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 2
                    End If

                    '04
                    returnval = AlarmEventFileRead(deviceId, logOleDB, filename)
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 4
                    End If

                    returnval = TroubleEventFileRead(deviceId, logOleDB, filename)
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 8
                    End If

                    ' Unlike FlashMemoryPartRead, this call passes an empty cradle, a zero date
                    ' and True as the last argument.
                    returnval = CalibrationHistoryFileRead("", #12/31/1899#, logOleDB, filename, True) ' Calibration Supervisor
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 16
                    End If

                    returnval = PowerOnOffEventFileRead(deviceId, logOleDB, filename)
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 32
                    End If

                    returnval = SettingEventFileRead(deviceId, logOleDB, filename)
                    If returnval <> 0 Then
                        Downloaded = False
                        FTPidx = FTPidx + 64
                    End If

                    ' The transaction is committed even when some readers failed, so the data from
                    ' readers that succeeded is kept.
                    logOleDB.CommitTrans()
                    If Downloaded Then 'Auto Downloaded.
                        errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), Trim(Me.SerialNo), "", "")
                        g_MainForm.WriteLogList(1, errMsg)
                    Else 'Download failed.
                        errMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message121"), Trim(Me.SerialNo), "", "")
                        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                            ' The failure bitmask is appended to the user message only in debug
                            ' log mode.
                            errMsg = errMsg & " " & FTPidx
                        End If

                        g_MainForm.WriteLogList(1, errMsg)
                    End If
                Catch ex As ThreadAbortException ' For reset connection error
                    ' No need to do anything.
                Catch ex As Exception
                    ' Roll back transaction to avoid incompleted log files.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                    ' Only unexpected exceptions roll back; a ThreadAbortException is caught above
                    ' without rollback and falls through to the Finally disconnect.
                    logOleDB.RollbackTrans()
                    Downloaded = False

                    errMsg = g_ClsAppMessage.GetMessage("Message568")
                    g_MainForm.WriteLogList(1, errMsg)
                    ' A -9 return marks an aborted parse; otherwise the function returns its
                    ' default of 0 whether or not individual readers failed.
                    Return -9
                End Try
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " & Me.SerialNo)
            End SyncLock
        Finally
            'Close oledb transaction
            If logOleDB IsNot Nothing Then
                logOleDB.Disconnect()
                logOleDB = Nothing
            End If
        End Try
    End Function

#End Region

#Region "Flash memory read function"

    ''' <summary>
    ''' First time conversion will done when threadFlashRead is calling
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        ' The thread is kept in a field, and the method returns right after starting it without
        ' waiting for the read to finish.
        threadFlashMemoryPartRead = New Threading.Thread(AddressOf Me.Parameterized)
        Dim obj As Object
        ' The array order (path, cradle, date) must match the indexes Parameterized reads back.
        obj = New Object() {FilePath, cradle, calDatePc}

        threadFlashMemoryPartRead.IsBackground = True
        ' As a background thread it will not keep the process alive on exit.
        threadFlashMemoryPartRead.Start(obj)
    End Function

    Private Sub Parameterized(ByVal obj As Object)
        Try
            ' Any cast or read failure is swallowed, so an error on this thread never reaches the
            ' caller.
            Dim varray As Object() = CType(obj, System.Array)

            Dim FilePath As String = varray(0)
            Dim cradle As String = varray(1)
            Dim calDatePc As Date = varray(2)
            FlashMemoryPartRead(FilePath, cradle, calDatePc)
        Catch ex As Exception

        End Try
    End Sub

    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        Dim returnval As Integer
        Dim txnStartSp As Integer
        Dim txnEndSp As Integer
        Dim txnStartEp As Integer
        Dim txnEndEp As Integer
        Dim logOleDB As OleDbCon = Nothing
        Dim blnDownload As Boolean

        ' The dump path is recorded and the binary file prepared at full flash size before any
        ' packet is read into it.
        mBinDumpPath = FilePath
        InitializeBinary(FilePath, FLASH_SIZE)

        Try


            ' Sector addresses are turned into packet numbers; the division gives a Double that is
            ' rounded on assignment. E.g. a start of 8192, a size of 4096 and a packet size of 256
            ' give start packet 32 and last packet 32 + 16 - 1 = 47.
            txnStartSp = Me.CalibrationSectorSp / IRDA_GETN
            txnEndSp = Me.CalibrationSectorEp / IRDA_GETN
            txnStartEp = txnStartSp + Me.CalibrationSectorSz / IRDA_GETN - 1
            txnEndEp = txnEndSp + Me.CalibrationSectorSz / IRDA_GETN - 1


            ' Only the first packet of the start sector is read first, so inRecord can check that
            ' sector before the rest is fetched.
            Call GetBinDump2(FilePath, txnStartSp, txnStartSp, 0)


            ' Case 1 reads the whole end sector, case 2 the rest of the start sector from its
            ' second packet, and case 3 or any other value reads nothing more.
            Select Case inRecord(Me.CalibrationSectorSp, LG_CALIBRATION_SZ, False)

                Case 1
                    Call GetBinDump2(FilePath, txnEndSp, txnEndEp, LG_CALIBRATION_SZ)
                Case 2
                    Call GetBinDump2(FilePath, txnStartSp + 1, txnStartEp, LG_CALIBRATION_SZ)
                Case 3
            End Select
            ' Takes the same lock as ReadLog, so a calibration read and a full log parse never
            ' write to the database at the same time.
            SyncLock ACCPWD
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " & Me.SerialNo)
                Try
                    logOleDB = New OleDbCon(g_Setting.DataLocation, ACCPWD, 1000, 10)
                    blnDownload = False


                    ' No transaction is begun on this connection, and False is passed where
                    ' ReadLog passes True.
                    returnval = CalibrationHistoryFileRead(cradle, calDatePc, logOleDB, FilePath, blnDownload)

                Catch ex As ThreadAbortException
                    ' The trailing 1 tags failures inside the lock, and the 2 below tags failures
                    ' in the dump reads, so the log shows which stage failed.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                End Try
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " & Me.SerialNo)
            End SyncLock

        Catch ex As ThreadAbortException
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)

        Finally
            If logOleDB IsNot Nothing Then
                logOleDB.Disconnect()
                logOleDB = Nothing
            End If
        End Try

    End Function
#End Region

    'Calibration Flash dump read
#Region "Calibration Flash dump read"

    ''' <summary>
    ''' Returns 0 on success or when there is no interval data, and -9 after rolling back the
    ''' sub-transaction on an exception.
    ''' </summary>
    Private Function IntervalTrendFileRead(ByVal deviceId As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer

        Dim fnum As Integer
        Dim adrStart, fSize As Long
        Dim retry As Integer
        Dim idx As Integer
        Dim retval As Integer

        Dim b As Byte()
        Dim condition As Boolean
        Dim EndOfPacket As Boolean
        Dim normalOrNotReadData As Boolean
        Dim trg As Byte

        Dim fpathEvent As String
        Dim FileNum As Integer
        Try
            ' Starts a sub-transaction so that interval rows can be rolled back on their own,
            ' without undoing the caller's whole transaction.
            logOleDB.Begin()

            ' getAdderss fills the start address, size and retry count through its arguments.
            getAdderss(fpath, adrStart, fSize, retry)

            ' An address of -1 or zero retries means there is nothing to read; this counts as
            ' success, so ReadLog does not flag the interval bit.
            If (adrStart = -1 Or retry = 0) Then
                condition = False
                logOleDB.RollbackSubTrans()
                Return 0
            End If

            fnum = FreeFile()


            FileOpen(fnum, fpath, OpenMode.Binary, OpenAccess.Read)
            ' Each chunk read from the dump is one interval sector long, and retval carries that
            ' length into getFlashDump and NextOne.
            retval = IntervalSectorSz

            'Add on for trend optimization 
            Dim adrStartLint As Long = adrStart
            Dim adrEndLint As Long = fSize + Me.IntervalSectorSz - 1
            idx = 0
            normalOrNotReadData = False
            b = getFlashDump(fnum, adrStartLint, retval)
            ' EndOfPacket True means no record is pending; it goes False after a header and back
            ' to True once InsertInterval flushes the record.
            EndOfPacket = True

            Do
                ' A record starts with two 238 bytes, and the byte four places on is its type; the
                ' idx < UBound test keeps idx + 1 within the chunk.
                If idx < UBound(b) AndAlso b(idx) = 238 AndAlso b(idx + 1) = 238 Then
                    trg = b(idx + 4)

                    ' Types 0 and 64 are headers: any record still open is inserted first, then a
                    ' new one is started and marked as able to take data.
                    If trg = 0 OrElse trg = 64 Then
                        If Not EndOfPacket Then
                            'insert the old data into db
                            InsertInterval(logOleDB)
                            EndOfPacket = True
                        End If
                        ClearIntervalBuffer()
                        SetHeader(b, idx, logOleDB, 0)
                        EndOfPacket = False  'signal when to end data insert condition
                        normalOrNotReadData = True
                    Else
                        ' Types 32 to 37 and 96 to 101 are trailers; they are applied only after a
                        ' header, and either way they close the current record for data.
                        If trg = 32 OrElse trg = 33 OrElse trg = 34 OrElse trg = 35 OrElse trg = 36 OrElse trg = 37 Then
                            If normalOrNotReadData Then
                                SetTrailer(b, idx, logOleDB)
                            Else
                                ' NextOne moves idx, and loads the next chunk when needed; a False
                                ' result ends the scan.
                                If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                                    Exit Do
                                End If
                            End If
                            normalOrNotReadData = False
                        ElseIf trg = 96 OrElse trg = 97 OrElse trg = 98 OrElse trg = 99 OrElse trg = 100 OrElse trg = 101 Then
                            If normalOrNotReadData Then
                                SetTrailer(b, idx, logOleDB)
                            Else
                                If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                                    Exit Do
                                End If
                            End If
                            normalOrNotReadData = False
                        Else
                            ' Any other type is data, and it is kept only when it follows a
                            ' header; otherwise the scan moves on.
                            If normalOrNotReadData Then
                                'data assign at this time to capture data into buffer

                                fpathEvent = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & _
                                                    g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & GasBase.Names & m_TrendSuffix
                                ' Opens a trend file per record under the data location's "_Trend"
                                ' folder, built from serial number, folder ID, gas names and
                                ' suffix.
                                FileNum = FreeFile()
                                FileOpen(FileNum, fpathEvent, OpenMode.Binary, OpenAccess.Write)

                                ' SetData is relied on to advance idx; this inner loop stops at
                                ' the next 238, 238 marker, which the outer loop then handles as a
                                ' new header or trailer.
                                idx = idx + 2 'set idx to position of bin file that has interval date
                                Do
                                    If b(idx) = 238 And b(idx + 1) = 238 Then
                                        Exit Do
                                    Else
                                        SetData(b, idx, logOleDB, FileNum) ' assign the incoming data to buffer 
                                    End If

                                    ' Reaching the end of the chunk or an erased 255 byte fetches
                                    ' more data, so one record's data can span chunks.
                                    If idx >= UBound(b) Then
                                        If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                                            Exit Do
                                        End If
                                    ElseIf b(idx) = 255 Then
                                        'blank tester
                                        If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                                            Exit Do
                                        End If
                                    End If
                                Loop Until False
                                ' FileNum is reset so that the Finally closes the trend file only
                                ' if an exception left it open.
                                FileClose(FileNum)
                                FileNum = 0
                            Else
                                If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Else
                    If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                        Exit Do
                    End If
                End If
                ' The same end-of-chunk and 255 checks as in the inner loop keep the outer scan
                ' moving past erased space.
                If idx > UBound(b) Then
                    If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                        Exit Do
                    End If
                ElseIf b(idx) = 255 Then
                    'blank tester
                    If Not NextOne(retry, fnum, fSize, adrStartLint, idx, retval, b) Then
                        Exit Do
                    End If
                End If

            Loop Until False

            ' The last record has no following header to trigger its insert, so it is flushed
            ' here.
            If Not EndOfPacket Then
                InsertInterval(logOleDB)
                EndOfPacket = True
            End If

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)

            ' Undoes only this reader's rows; ReadLog records the -9 as interval bit 1 and goes on
            ' to the other readers.
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            If FileNum <> 0 Then
                FileClose(FileNum)
            End If
            FileClose(fnum)
        End Try

    End Function


#End Region

End Class
