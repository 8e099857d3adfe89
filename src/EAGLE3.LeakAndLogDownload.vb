' Talks to an instrument over a command/reply protocol to read and write its leak, leak-display
' and launch-break settings, and downloads its flash log dump into a database. Each setting method
' sets the timeout, sends a two-letter message with an R, W or C command through
' MakeCmdStrAndSendCmdStr, and parses the reply from character offset 10. DownloadLogs first dumps
' flash to a file with FlashMemoryDumpRead, then ReadLog parses that file section by section
' inside one database transaction, and finally device status, cradle LEDs and the auto power-off
' time are reset. FlashMemoryPartRead, started on a background thread by threadFlashRead, dumps
' only the calibration sector and stores its history. ReadLog and FlashMemoryPartRead take the
' same string lock around their database work.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports DockingE2.General
Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Sends a "WB" write whose value is the three arguments joined by commas, so isOn=1, fs=2,
    ''' buzzer=0 sends "1,2,0", then stores the reply digit at offset 10 in m_WB.Mode. A non-zero
    ''' send result is returned unchanged, 0 means success, and any exception, including a reply
    ''' shorter than 11 characters, gives -9.
    ''' </summary>
    Public Function LeakWrite(ByVal isOn As Integer, ByVal fs As Integer, ByVal buzzer As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim cmd As String
            Dim rec As String

            msg = "WB"

            cmd = "W"
            buf = CStr(isOn) & "," & CStr(fs) & "," & CStr(buzzer)
            rec = ""
            ret = MakeCmdStrAndSendCmdStr(msg, cmd, buf, CHAR_EOT, rec, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            ' Only the single character at index 10 is parsed; a non-digit there throws and the
            ' method returns -9.
            m_WB.Mode = CInt(rec.Substring(10, 1))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ReadOnly Property LeakDispType() As Integer
        Get
            Return m_LeakDispType
        End Get
    End Property

    Public Function ReadLeakDispType() As Integer

        Try
            ' Reset before sending, so a failed or short reply leaves 0 (Leak) rather than a stale
            ' value.
            m_LeakDispType = 0 ' 0:Leak 1:Leak Rate

            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim cmd As String
            Dim rec As String

            msg = "UO"

            cmd = "R"
            buf = ""
            rec = ""
            ret = MakeCmdStrAndSendCmdStr(msg, cmd, buf, CHAR_EOT, rec, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_LeakDispType = CInt(rec.Substring(10, 1))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the display type with "UO" and re-sends until the device echoes the written value
    ''' back, then caches the echoed digit in m_LeakDispType.
    ''' </summary>
    Public Function WriteLeakDispType(ByVal dtype As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim cmd As String
            Dim rec As String

            msg = "UO"

            cmd = "W"
            buf = CStr(dtype)
            rec = ""
            Dim i As Integer
            ' i starts at 1 and is tested only after a mismatch, so MaxRetry=2 allows three sends,
            ' and MaxRetry=0 allows one, before -5 is returned.
            i = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(msg, cmd, buf, CHAR_EOT, rec, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                ' The echo is compared over the length of the sent value starting at offset 10, so
                ' "1" checks one character and "12" checks two.
                If buf = rec.Substring(10, buf.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i = i + 1
            Loop
            ' Only one character is cached, so a two-digit type would be stored as its first
            ' digit.
            m_LeakDispType = CInt(rec.Substring(10, 1))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the launch-break flag with "XL"/"R"; the cached value is cleared to 0 first, so it
    ''' stays 0 when the send fails.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Try
            m_LaunchBreakOnOff.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim cmd As String
            Dim rec As String

            msg = "XL"

            cmd = "R"
            buf = ""
            rec = ""
            ret = MakeCmdStrAndSendCmdStr(msg, cmd, buf, CHAR_EOT, rec, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            m_LaunchBreakOnOff.Read = CInt(rec.Substring(10, 1))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the launch-break flag with the same echo-and-retry loop as WriteLeakDispType,
    ''' returning -5 when retries run out and caching the echoed digit on success.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim cmd As String
            Dim rec As String

            msg = "XL"

            cmd = "W"
            buf = CStr(isOn)
            rec = ""
            Dim i As Integer
            i = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(msg, cmd, buf, CHAR_EOT, rec, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                If buf = rec.Substring(10, buf.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i = i + 1
            Loop
            m_LaunchBreakOnOff.Read = CInt(rec.Substring(10, 1))

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function DestinationRead() As Integer

    End Function

    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer

    End Function

    Public Overrides Function IDVisibleOnOffRead() As Integer

    End Function

    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer

    End Function

    Public Overrides Function DataLogOverwriteOnOffRead() As Integer

    End Function

    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer

    End Function

    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer

    End Function


    ''' <summary>
    ''' Sends the caller's message with the "C" command; completion means only that the send
    ''' returned 0, and both that code and the flag are kept in m_Complete. An exception returns
    ''' True without updating m_Complete.
    ''' </summary>
    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim msg As String
            Dim buf As String
            Dim ret As Integer
            Dim rcmd As String
            Dim rec As String

            '加入日志采集complete是否已读的处理
            rcmd = "C"
            buf = ""
            rec = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, rcmd, buf, CHAR_EOT, rec, 10, "02")
            m_Complete.Ret = ret
            If ret = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If

            Return m_Complete.Complete

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return True
        End Try
    End Function

    Friend Overrides Function DownloadLogs() As Integer
        ' Builds the default dump path in the log folder under the startup directory from the
        ' sanitized serial number, the model and m_TrendSuffix.
        Dim filename As String = StartupDirectory & "\log\" & ValideName(SerialNo) + "_" + Model + m_TrendSuffix
        Return DownloadLogs(filename)
    End Function

    ''' <summary>
    ''' Runs the full download: flash dump, ReadLog parse, then status, LED and NCI cleanup. It
    ''' returns the dump error code when the dump fails; otherwise it reaches Exit Function and
    ''' returns 0 whatever ReadLog reported.
    ''' </summary>
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer

        Dim Msg As String
        Dim ret As Integer
        Dim Now As Date

        Try

            Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message548"), Trim(SerialNo), "", "")
            g_MainForm.WriteLogList(1, Msg)

            '*!d00:Flash downloading start
            Downloaded = True

            ' Downloaded is set True before the dump; a failed dump clears it, logs Message570 and
            ' returns before ReadLog and the cleanup run.
            ret = FlashMemoryDumpRead(filename)
            If ret <> 0 Then
                Downloaded = False '?!d26
                Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Trim(SerialNo), "", "")
                g_MainForm.WriteLogList(1, Msg)
                Return ret
            End If

            ' The device is marked busy and cradle polling is enabled again before the file is
            ' parsed.
            Status = BaseDevice.EnumStatus.Busy
            Cradle.EnablePolling = True

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

        '*This function resets m_DevicePolling latched in downloading

        Call ReadLog(filename)

        Try
            ' An exception in the dump block is only logged, so execution still reaches ReadLog
            ' and this cleanup.
            Status = BaseDevice.EnumStatus.Standby

            g_MainForm.RefreshDeviceList()

            '*2015/06/11    ORANGE LED OFF
            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL)
            ' LED write failures are logged with the cradle port but do not stop the cleanup or
            ' change the result.
            If ret <> 0 Then
                Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, Msg)
            End If

            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.BUMP)
            If ret <> 0 Then
                Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, Msg)
            End If
            '*!b44:Inhibit LED "On" indication for bump status when downloading
            ret = ClearNCIRead()
            ' NCI status is read only after ClearNCIRead succeeds.
            If ret = 0 Then
                Call NCIstatusRead()
            End If
            Now = DateAndTime.Now()
            ' The power-off deadline is counted from the end of the download, so a setting of 300
            ' puts it five minutes after this line.
            AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)

            Exit Function

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Parses every log section of the dump file into the database under one outer transaction,
    ''' setting Downloaded and a failure bitmask. It returns -9 only when an exception escapes the
    ''' section readers, and 0 otherwise, even when sections failed.
    ''' </summary>
    Friend Function ReadLog(ByVal filename As String) As Integer

        Dim log_dbcon As General.OleDbCon = Nothing

        Dim ret As Integer
        Dim errcnt As Integer
        Dim msg As String
        Dim tmpid As Integer

        Try


            If (m_RomNumber.Read Is Nothing) Then
                ' A missing ROM number is replaced with "99999" before any section reader runs.
                m_RomNumber.Read = "99999"
            End If

            log_dbcon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)

            ' The device ID is captured once so that every section row uses the same ID.
            tmpid = Me.ID
            ' String literals are interned, so this lock and the one in FlashMemoryPartRead are
            ' one object and the two never write to the database at the same time.
            SyncLock ("<db-password>")
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " & Me.SerialNo)

                Try
                    errcnt = 0

                    ' Each section reader opens and ends its own sub-transaction inside this outer
                    ' one.
                    log_dbcon.BeginTrans()
                    mDataCount = 0

                    '!11/30    Sync insertion order
                    'Interval trend file read
                    ret = IntervalTrendFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ' errcnt is a bitmask: interval 1, alarm trend 2, alarm event 4, trouble
                        ' 8, calibration 16, power 32, setting 64, snapshot 128; failed
                        ' alarm-event and setting sections give 68.
                        errcnt = errcnt + 1
                    Else
                        ' Only the interval section sets Downloaded back to True; the sections
                        ' after it can only clear it.
                        Downloaded = True '?!d32
                    End If

                    '!M/12    Snapshot file read
                    '?!g68:Download error
                    ret = SnapshotFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 128
                    End If

                    'Read alarm file 
                    ret = AlarmTrendFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 2
                    End If

                    'Read alarm event file
                    ret = AlarmEventFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 4
                    End If

                    'Trouble event file read
                    ret = TroubleEventFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 8
                    End If

                    ' Calibration history is read with an empty cradle, a 1/1/1900 date and flag
                    ' True, whereas FlashMemoryPartRead passes its own cradle, date and False.
                    ret = CalibrationHistoryFileRead("", #1/1/1900#, log_dbcon, filename, True) '*!d20
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 16 '?!a87:Bit16 to 31 are reserved for calibration history
                    End If
                    '?!f53:Power ON / OFF event file read
                    ret = PowerOnOffEventFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 32
                    End If

                    '?!f53:Setting event file read
                    ret = SettingEventFileRead(tmpid, log_dbcon, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        errcnt = errcnt + 64
                    End If


                    ' The commit happens even when sections failed; IntervalTrendFileRead, for
                    ' one, rolls back its own sub-transaction before returning an error.
                    log_dbcon.CommitTrans() '*!a11

                    If Downloaded = True Then
                        'COMPLETE DOWNLOADED THE SPECIFIED LOGS.
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, msg)
                    Else
                        'FAILED TO DOWNLOAD LOGS FROM
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message121"), Trim(SerialNo), "", "")
                        ' The bitmask is added to the message only in DEBUG log mode.
                        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                            msg = msg + " " + CStr(errcnt)
                        End If
                        g_MainForm.WriteLogList(1, msg)
                    End If


                Catch ex As ThreadAbortException
                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    ' Only an exception escaping the readers rolls back the whole outer
                    ' transaction and returns -9, without writing the lock-end log line.
                    log_dbcon.RollbackTrans()
                    Downloaded = False '*!a38

                    msg = g_ClsAppMessage.GetMessage("Message568") 'FAILED TO DOWNLOAD LOGS
                    g_MainForm.WriteLogList(1, msg)

                    Return -9

                End Try

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " & Me.SerialNo)
            End SyncLock

            Return 0

        Finally
            ' The Finally block disconnects the database on every path, including the early -9
            ' return.
            If log_dbcon IsNot Nothing Then
                log_dbcon.Disconnect()
                log_dbcon = Nothing
            End If

        End Try

    End Function

    'For Multi thread
    Friend Overrides Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As DateTime) As Integer

        ' ParameterizedThreadStart takes a single object, so the three arguments are packed into
        ' an array that Parameterized unpacks in the same order; as a background thread it does
        ' not keep the process alive.
        threadFlashMemoryPartRead = New Thread(New ParameterizedThreadStart(AddressOf Parameterized))
        Dim obj As Object
        obj = New Object() {FilePath, cradle, calDatePc}
        threadFlashMemoryPartRead.IsBackground = True
        threadFlashMemoryPartRead.Start(obj)

    End Function

    ''' <summary>
    ''' Exceptions are logged here so that none escapes the worker thread.
    ''' </summary>
    Private Sub Parameterized(ByVal obj As Object)
        Try
            Dim prms() As Object
            prms = CType(obj, Object())
            FlashMemoryPartRead(CType(prms(0), String), CType(prms(1), String), CType(prms(2), Date))
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Dumps only the calibration sector area into FilePath, sized to FLASH_SIZE, then stores
    ''' calibration history under the shared lock. Errors are logged, and the database connection is
    ''' closed in Finally.
    ''' </summary>
    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As DateTime) As Integer
        Dim log_dbcon As General.OleDbCon = Nothing

        mBinDumpPath = FilePath
        Call InitializeBinary(FilePath, FLASH_SIZE)

        Try

            Dim sec_rs As Integer
            Dim sec_re As Integer
            Dim rec_rs As Integer
            Dim rec_re As Integer

            ' Sector addresses become block indices by dividing by IRDA_GETN, and rec_* is the
            ' last block of each sector. If the start address is 4×IRDA_GETN and the size
            ' 2×IRDA_GETN, then sec_rs is 4 and rec_rs is 5. CInt rounds, it does not truncate.
            sec_rs = CInt(CalibrationSectorSp / IRDA_GETN)
            sec_re = CInt(CalibrationSectorEp / IRDA_GETN)
            rec_rs = CInt(sec_rs + CalibrationSectorSz / IRDA_GETN - 1)
            rec_re = CInt(sec_re + CalibrationSectorSz / IRDA_GETN - 1)

            ' The first block is always read at offset 0, and inRecord's result decides the rest:
            ' 1 reads the end sector, 2 reads the remaining start-sector blocks, and 3 or any
            ' other value reads nothing more.
            GetBinDump2(FilePath, sec_rs, sec_rs, 0)
            Select Case inRecord(CalibrationSectorSp, LG_CALIBRATION_SZ, False)
                Case 1
                    GetBinDump2(FilePath, sec_re, rec_re, LG_CALIBRATION_SZ)

                Case 2
                    GetBinDump2(FilePath, sec_rs + 1, rec_rs, LG_CALIBRATION_SZ)

                Case 3

            End Select

            Dim ret As Integer

            ' The dump above runs outside the lock; only the database part waits for a running
            ' ReadLog.
            SyncLock ("<db-password>")
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " & Me.SerialNo)

                Try
                    log_dbcon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
                    Dim deviceId As Integer
                    Dim tmpFlg As Boolean
                    tmpFlg = False
                    deviceId = CalibrationHistoryFileRead(cradle, calDatePc, log_dbcon, FilePath, tmpFlg) '*!d20

                Catch ex As ThreadAbortException
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

                End Try

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " & Me.SerialNo)
            End SyncLock

        Catch ex As ThreadAbortException
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            If log_dbcon IsNot Nothing Then
                log_dbcon.Disconnect()
                log_dbcon = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Walks the interval area of the dump file record by record. Headers start an interval,
    ''' trailers finish it, and data bytes are written to a per-gas trend file, with each interval
    ''' inserted through InsertInterval. All work runs in one sub-transaction: 0 commits and -9
    ''' rolls back.
    ''' </summary>
    Private Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

        Dim fnum As Integer
        Dim ret As Integer
        Dim intervaladdress As Long
        Dim intervalsize As Integer
        Dim reccnt As Integer
        Dim readb() As Byte
        Dim pos As Integer
        Dim eof As Boolean
        Dim fnumk As Integer
        Dim filename As String
        Dim ep As Long
        Dim sbuf As String
        Dim i As Integer
        Dim intervalType As Byte

        Try

            ' The sub-transaction opens first so that every exit path can roll back or commit it.
            logOleDB.Begin()

            Call getAdderss(fpath, intervaladdress, ep, intervalsize)
            ' An address of -1 or a size of 0 means there is no interval data; the sub-transaction
            ' is rolled back and 0 is returned, so this counts as success in ReadLog.
            If intervaladdress = -1 Or intervalsize = 0 Then
                eof = False
                logOleDB.RollbackSubTrans()
                Return 0
            End If

            fnum = FreeFile()
            FileOpen(fnum, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
            reccnt = IntervalSectorSz
            Dim a As Long
            Dim b As Long

            a = intervaladdress

            b = ep + IntervalSectorSz - 1

            pos = 0

            Dim typeOn As Boolean = False
            ' The buffer holds reccnt bytes from address a; NextOne refills it and moves pos, and
            ' it returns False once the area is used up, which ends the walk.
            readb = getFlashDump(fnum, a, reccnt)
            Dim fileClosed As Boolean = True
            While True

                ' A record starts with two 0xEE bytes and has its type at byte 4; bytes outside a
                ' record are skipped one step at a time.
                If readb(pos) = &HEE And readb(pos + 1) = &HEE Then
                    intervalType = readb(pos + 4)

                Else
                    'Position pointer forward
                    If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                    GoTo Label_Next1
                End If

                Select Case intervalType
                    'interval Start
                    Case &H0, &H40
                        ' A new header first flushes any interval still pending, so consecutive
                        ' headers each produce one insert.
                        If fileClosed = False Then
                            Call InsertInterval(logOleDB)
                            fileClosed = True
                        End If
                        ClearIntervalBuffer()
                        SetHeader(readb, pos, logOleDB, 0)
                        fileClosed = False
                        typeOn = True

                    ' Trailer types are used only right after a header; typeOn is cleared
                    ' afterwards, so a second trailer is skipped.
                    Case &H20, &H21, &H22, &H23, &H24, &H25
                        If typeOn Then
                            SetTrailer(readb, pos, logOleDB)
                        Else
                            If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                        End If
                        typeOn = False

                    Case &H60, &H61, &H62, &H63, &H64, &H65
                        If typeOn Then
                            SetTrailer(readb, pos, logOleDB)
                        Else
                            If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                        End If
                        typeOn = False

                    Case Else

                        If typeOn Then

                            ' The trend file path is built from the data location, serial number,
                            ' switched folder ID and gas names set for the current interval.
                            filename = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(mdlCalibrationStation.g_Setting.DataLocation) + "_Trend" + "\" + "" & ValideName(Trim(GasBase.SerialNo)) + "\" & g_ClsOther.SwitchRL(GasBase.FolderID) + "\" & GasBase.Names & m_TrendSuffix

                            fnumk = FreeFile()
                            FileOpen(fnumk, filename, OpenMode.Binary, OpenAccess.Write, OpenShare.Default)
                            ' Skips the 0xEE 0xEE marker; SetData then consumes bytes until the
                            ' next marker, reloading through NextOne when pos runs past the buffer
                            ' or meets a 0xFF filler byte.
                            pos = pos + 2

                            Do Until readb(pos) = &HEE And readb(pos + 1) = &HEE

                                SetData(readb, pos, logOleDB, fnumk)
                                If pos > UBound(readb) Then
                                    If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit Do

                                ElseIf readb(pos) = 255 Then
                                    If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit Do

                                End If
                            Loop
                            FileClose(fnumk)
                            fnumk = 0
                        Else
                            If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                        End If
                End Select
Label_Next1:
                ' Every record, skipped or parsed, ends with this check, so the walk moves on at
                ' buffer end or at 0xFF padding.
                If pos > UBound(readb) Then
                    'Position pointer forward
                    If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                ElseIf readb(pos) = 255 Then
                    If NextOne(intervalsize, fnum, ep, a, pos, reccnt, readb) = False Then Exit While
                End If
            End While

            ' The last interval has no following header to flush it, so it is inserted here before
            ' the commit.
            If fileClosed = False Then
                'insert
                Call InsertInterval(logOleDB)
                'init flg
                fileClosed = True
            End If

            logOleDB.CommitSubTrans()

            Return 0
        Catch ex As Exception
            ' Any exception rolls back only this sub-transaction, so ReadLog can still commit the
            ' other sections.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            ' fnumk is 0 unless a trend file is still open, so only an open file is closed here.
            If fnumk <> 0 Then FileClose(fnumk)
            FileClose(fnum)
        End Try

    End Function

End Class
