' Pulls a GX6100 unit's flash dump and turns it into database rows. DownloadLogs reads the full
' dump to a file and marks the unit busy. It then hands the file to ReadLog, which opens one
' database transaction and runs eight section readers in a fixed order, folding their failures
' into a bit code and into the shared Downloaded flag. FlashMemoryPartRead is a lighter path that
' fetches only the calibration sector pages and stores the calibration history; threadFlashRead
' runs it on a background thread through Parameterized. IntervalTrendFileRead walks the interval
' trend sector byte by byte, using &HEE marker pairs to switch between header, data and trailer
' handling.
Option Strict Off
Option Explicit On
Imports System.Threading

Partial Public Class GX6100

    Inherits BaseDevice

    'downloading Logs
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer
        ' Downloads the dump, then parses it into the database. Returns the dump read's code when
        ' that fails, -9 when it throws, otherwise always 0 whatever ReadLog reports.
        Try
            Dim msg As String
            msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message548"), Trim(SerialNo), "", "")
            mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)
            ' Downloaded is raised before the read and cleared on either failure path below;
            ' ReadLog later rewrites it from the parse results.
            Downloaded = True
            Dim rtn As Integer

            ' A non-zero code from the dump read is passed straight back to the caller, and
            ' ReadLog never runs because the Return leaves first.
            rtn = FlashMemoryDumpRead(filename)

            If rtn <> 0 Then
                Downloaded = False
                msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message570"), Trim(SerialNo), "", "")
                mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)
                Return rtn
            Else
                ' The unit stays Busy with polling enabled while ReadLog runs, and goes back to
                ' Standby only after parsing.
                Status = EnumStatus.Busy
                Cradle.EnablePolling = True
            End If
        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Downloaded = False
            Return -9
        End Try
        ' Runs only when the block above completed without an exception; polling stays
        ' enabled while parsing.
        ReadLog(filename)  'Enable polling is true
        Try
            ' ReadLog's return value is ignored, so Standby, the LED rewrite and the NCI steps run
            ' even when parsing failed or returned -9.
            Status = EnumStatus.Standby
            mdlCalibrationStation.g_MainForm.RefreshDeviceList()


            Dim rtn As Integer
            ' Both LED positions are rewritten independently. A failure on one is only logged with
            ' the cradle port and does not stop the other or change the return value.
            rtn = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL) 'rewrite Orange

            If rtn <> 0 Then
                Dim msg As String
                msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)
            End If

            rtn = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.BUMP) 'rewrite Orange
            If rtn <> 0 Then
                Dim msg As String
                msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)
            End If

            ' The status read is attempted only after the clear returns 0; any other code skips it
            ' silently.
            rtn = ClearNCIRead()
            If rtn = 0 Then
                NCIstatusRead()
            End If

            ' The deadline is absolute: a WaitingTimeForAutoPowerOff of 300 sets AutoPowerOffTime
            ' to five minutes after this moment.
            AutoPowerOffTime = Now.AddSeconds(mdlCalibrationStation.g_Setting.WaitingTimeForAutoPowerOff) 'Auto Power Off Time

        Catch ex As Exception
            ' Failures in this finishing stage are only logged; the function still returns 0
            ' below.
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Parses every section of the dump file inside one transaction. Returns -9 when a reader
    ''' throws, after rolling back, and otherwise the Integer default 0, since no other Return is
    ''' reached.
    ''' </summary>
    Friend Function ReadLog(ByVal filename As String) As Integer
        Dim cnLogDB As General.OleDbCon

        Dim msg As String

        Try
            ' A Nothing ROM number read is given a fixed default before any section reader runs.
            If m_RomNumber.Read Is Nothing Then m_RomNumber.Read = "99999"
            cnLogDB = New General.OleDbCon(mdlCalibrationStation.g_Setting.DataLocation, "<db-password>", 1000, 10)

            ' ID is copied once, so every reader in this run receives the same device key.
            Dim deviceId As Integer = ID

            ' The lock covers the whole transaction from BeginTrans to CommitTrans or
            ' RollbackTrans. It uses the same literal as FlashMemoryPartRead, so a second parse or
            ' a partial read waits here.
            SyncLock "<db-password>"
                mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " & SerialNo)

                Dim ret As Integer

                Try
                    Dim ret1 As Integer

                    ret1 = 0

                    cnLogDB.BeginTrans()
                    ' mDataCount starts from zero for each parse.
                    mDataCount = 0
                    ' Downloaded is set from this first reader only. Each later reader can clear
                    ' it but never set it again, so the flag ends True only when all eight return
                    ' 0.
                    ret = IntervalTrendFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ' Each reader adds its own bit to ret1: interval 1, alarm trend 2, alarm
                        ' event 4, trouble 8, calibration 16, power on/off 32, setting 64,
                        ' snapshot 128. For example, failed alarm trend and setting readers give 2
                        ' + 64 = 66.
                        ret1 = ret1 + 1
                    Else
                        Downloaded = True
                    End If

                    ret = SnapshotFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 128
                    End If

                    ret = AlarmTrendFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 2
                    End If

                    ret = AlarmEventFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 4
                    End If

                    ret = TroubleEventFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 8
                    End If

                    ' Unlike the other readers, this one gets no device id: it receives an empty
                    ' cradle, the date #12/31/1899# and True, where FlashMemoryPartRead passes
                    ' real values.
                    ret = CalibrationHistoryFileRead("", #12/31/1899#, cnLogDB, filename, True)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 16
                    End If

                    ret = PowerOnOffEventFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 32
                    End If

                    ret = SettingEventFileRead(deviceId, cnLogDB, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        ret1 = ret1 + 64
                    End If

                    ' The commit happens even when some readers returned non-zero; only a thrown
                    ' exception leads to the rollback below.
                    cnLogDB.CommitTrans()

                    If Downloaded Then
                        msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message088"), Trim(SerialNo), "", "")
                        mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)

                    Else
                        msg = mdlCalibrationStation.g_ClsStringHandler.FormatMessage(mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message121"), Trim(SerialNo), "", "")
                        ' The bit code is appended only in DEBUG log mode, for example the message
                        ' followed by " 66", so release users see just the message.
                        If mdlCalibrationStation.g_AppLog.Mode = General.AppLog.EnumLogMode.DEBUG Then
                            msg = msg & " " & ret1
                        End If

                        mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)

                    End If
                Catch e As ThreadAbortException
                Catch e As Exception

                    mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, e.Message & ControlChars.CrLf & e.StackTrace)
                    ' The rollback undoes every section written in this run, so the database keeps
                    ' none of a partly parsed dump.
                    cnLogDB.RollbackTrans()
                    Downloaded = False
                    msg = mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message568")
                    mdlCalibrationStation.g_MainForm.WriteLogList(1, msg)
                    Return -9
                End Try

                ' Reached only on the normal path. The general handler returns -9, and a
                ' ThreadAbortException is re-raised by the runtime after its empty handler, which
                ' also leaves without a rollback.
                mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " & SerialNo)
            End SyncLock 'end sync
        Finally
            ' Runs on every exit, including the -9 return and an abort, and releases the
            ' connection opened above.
            If Not cnLogDB Is Nothing Then
                cnLogDB.Disconnect()
                cnLogDB = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Starts FlashMemoryPartRead on a background thread and returns at once without assigning a
    ''' result. The caller therefore receives 0 and learns nothing of the read's outcome; as a
    ''' background thread it does not keep the process alive.
    ''' </summary>
    Friend Overrides Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        threadFlashMemoryPartRead = New Threading.Thread(AddressOf Parameterized)

        Dim paras As Object
        ' The three arguments are packed into one Object array because a parameterized thread
        ' start passes a single object, and Parameterized unpacks them by position.
        paras = New Object() {FilePath, cradle, calDatePc}
        threadFlashMemoryPartRead.IsBackground = True
        threadFlashMemoryPartRead.Start(paras)
    End Function

    Private Sub Parameterized(ByVal obj As Object)
        Try
            Dim arry() As Object
            ' The order must match threadFlashRead: path, cradle, calibration date.
            arry = CType(obj, Object())

            FlashMemoryPartRead(CStr(arry(0)), CStr(arry(1)), CDate(arry(2)))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fetches the calibration sector pages into the binary file and stores their calibration
    ''' history. It always returns the Integer default 0, since nothing assigns the result.
    ''' </summary>
    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        Dim cnLogDB As General.OleDbCon = Nothing


        ' mBinDumpPath and InitializeBinary come before the Try, so an exception from
        ' InitializeBinary reaches the caller instead of the handlers below.
        mBinDumpPath = FilePath

        InitializeBinary(FilePath, FLASH_SIZE)

        Try

            Dim ret As Integer 'return value fromcall functions
            Dim bankNumber As Integer 'Flash bank of this  sector
            Dim bankNumberCalibration As Integer


            Dim startIRDApage As Integer 'start address page of this sector
            Dim endIRDApage As Integer 'end address of page of this sector

            ' With Option Strict Off, / gives a Double and the assignment rounds it to Integer.
            ' For example, a sector start of 4096 with 256 bytes per page gives page 16, and a
            ' sector size of 4096 then puts bankNumber at 16 + 16 - 1 = 31, the last page of that
            ' sector. bankNumberCalibration is worked out the same way from the end address.
            startIRDApage = CalibrationSectorSp / IRDA_GETN
            endIRDApage = CalibrationSectorEp / IRDA_GETN
            bankNumber = startIRDApage + CalibrationSectorSz / IRDA_GETN - 1
            bankNumberCalibration = endIRDApage + CalibrationSectorSz / IRDA_GETN - 1

            ' Only the first page is fetched first, so inRecord can inspect it before deciding how
            ' much more to download.
            GetBinDump2(FilePath, startIRDApage, startIRDApage, 0)

            ' Case 1 fetches from the end-address page through the last page of that sector, and
            ' case 2 fetches the rest of the start sector after the page already read. Case 3 or
            ' any other result fetches nothing more.
            Select Case inRecord(CalibrationSectorSp, LG_CALIBRATION_SZ, False)
                Case 1
                    GetBinDump2(FilePath, endIRDApage, bankNumberCalibration, LG_CALIBRATION_SZ)
                Case 2
                    GetBinDump2(FilePath, startIRDApage + 1, bankNumber, LG_CALIBRATION_SZ)
                Case 3

            End Select


            ' The connection is opened inside the lock, but the Finally that closes it runs
            ' outside, after the lock is released.
            SyncLock "<db-password>"
                mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " & SerialNo)
                Try
                    cnLogDB = New General.OleDbCon(mdlCalibrationStation.g_Setting.DataLocation, "<db-password>", 1000, 10)

                    Dim readSectorSuccess As Boolean 'this variable is used to  check data is downloaded successfully or not

                    readSectorSuccess = False
                    ' This call gets the real cradle and PC calibration date. Its return code is
                    ' not checked, and no transaction is begun here, unlike in ReadLog.
                    ret = CalibrationHistoryFileRead(cradle, calDatePc, cnLogDB, FilePath, readSectorSuccess)
                Catch e As ThreadAbortException
                    mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, e.Message & ControlChars.CrLf & e.StackTrace)

                Catch e As Exception
                    mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, e.Message & ControlChars.CrLf & e.StackTrace)

                End Try
                mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " & SerialNo)

            End SyncLock
        Catch e As ThreadAbortException
            ' Errors raised before the lock, such as from GetBinDump2 or inRecord, land here and
            ' are told apart in the log by the "2" tag.
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, e.Message & ControlChars.CrLf & e.StackTrace)

        Catch e As Exception
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, e.Message & ControlChars.CrLf & e.StackTrace)

        Finally
            If Not cnLogDB Is Nothing Then
                cnLogDB.Disconnect()
                cnLogDB = Nothing
            End If
        End Try
    End Function

    'Interval Log
    '##################################################################################
    '# Function to convert the Interval Trend File
    '#   Date Part                : V1.0.0
    '################################################################################
    '# I/P : deviceId     :       Integer
    '#       logOleDB        : OleDBCon
    '#################################################################################
    '# O/P : [ 0, error code ]   : Integer
    '################################################################################
    'Convert Interval Trend log and write to the database
    Private Function IntervalTrendFileRead(ByVal deviceId As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        ' fReader stays 0 until a file number is taken, which lets the Finally tell whether there
        ' is a file to close.
        Dim fReader As Integer

        Try

            Dim IntvRemainNumber As Long

            Dim IntvSectorSz As Integer

            Dim findGasResult As Integer
            Dim IntvSectorEp As Long
            Dim IntvSectorSp As Long


            'start to read log of Interval Trend

            logOleDB.Begin()

            getAdderss(fpath, IntvSectorSp, IntvSectorEp, findGasResult)

            ' A start of -1 or a findGasResult of 0 means there is nothing to parse. The
            ' sub-transaction is rolled back and False, converted to 0, becomes the result, so
            ' ReadLog counts this case as success.
            If IntvSectorSp = -1 Or findGasResult = 0 Then
                IntervalTrendFileRead = False
                logOleDB.RollbackSubTrans()
            Else
                fReader = FreeFile()
                FileOpen(fReader, fpath, OpenMode.Binary, OpenAccess.Read)

                IntvSectorSz = IntervalSectorSz

                Dim RecordStarted As Boolean
                Dim idx As Integer
                Dim bytes() As Byte
                Dim trailer As Boolean

                IntvRemainNumber = IntvSectorSp


                idx = 0
                RecordStarted = False

                ' Loads the first IntervalSectorSz bytes from the start address. Later bytes
                ' arrive only through NextOne, and when it returns False the scan ends.
                bytes = getFlashDump(fReader, IntvRemainNumber, IntvSectorSz)

                ' trailer True means no record is waiting to be stored. It turns False when a
                ' header opens a record and True again only after InsertInterval.
                trailer = True
                While True
                    ' A record element starts with the pair &HEE &HEE, and the byte four positions
                    ' on selects its kind.
                    If idx < UBound(bytes) AndAlso bytes(idx) = &HEE AndAlso _
                        bytes(idx + 1) = &HEE Then

                        Select Case bytes(idx + 4)

                            ' A header stores any pending record first, so two headers in a row
                            ' still save the earlier record before the buffer is cleared.
                            Case &H0, &H40
                                If trailer = False Then
                                    Call InsertInterval(logOleDB)
                                    trailer = True
                                End If
                                Call ClearIntervalBuffer()
                                Call SetHeader(bytes, idx, logOleDB, 0)
                                trailer = False
                                RecordStarted = True

                            Case &H20, &H21, &H22, &H23, &H24, &H25
                                ' Trailer codes are applied only to a record whose header was
                                ' seen; a stray trailer moves on to the next chunk instead.
                                If RecordStarted = True Then
                                    Call SetTrailer(bytes, idx, logOleDB)
                                Else
                                    If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                                End If
                                RecordStarted = False

                            Case &H60, &H61, &H62, &H63, &H64, &H65
                                If RecordStarted = True Then
                                    Call SetTrailer(bytes, idx, logOleDB)
                                Else
                                    If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                                End If
                                RecordStarted = False

                            Case Else
                                ' Any other kind after a header is a data block. Its samples are
                                ' also written to a per-gas trend file whose path is built from
                                ' the data location, serial number, folder and gas names.
                                If RecordStarted = True Then

                                    Dim filenumSD2 As Integer
                                    Dim fpath2 As String
                                    fpath2 = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & GasBase.Names & m_TrendSuffix
                                    filenumSD2 = FreeFile()

                                    FileOpen(filenumSD2, fpath2, OpenMode.Binary, OpenAccess.Write)
                                    Try

                                    ' Skips the two marker bytes so the loop below starts on the
                                    ' first data byte.
                                    idx = idx + 2

                                    While True
                                        ' The data block ends at the next marker pair, which is
                                        ' left in place for the outer loop to classify.
                                        If bytes(idx) = &HEE And _
                                            bytes(idx + 1) = &HEE Then
                                            Exit While
                                        End If

                                        Call SetData(bytes, idx, logOleDB, filenumSD2)
                                        ' At the end of the buffer or on an &HFF fill byte,
                                        ' NextOne is asked for more. A False here ends only this
                                        ' inner loop, and the outer loop then checks the position
                                        ' again.
                                        If idx >= UBound(bytes) Then
                                            If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                                        Else
                                            If bytes(idx) = &HFFUL Then
                                                If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                                            End If
                                        End If
                                    End While

                                    Finally
                                    ' FileClose takes a list of file numbers, so the single number
                                    ' is wrapped in an array. Closing in Finally releases the
                                    ' trend file even if SetData throws.
                                    Dim filenumSD(0) As Integer
                                    filenumSD(0) = filenumSD2

                                    FileClose(filenumSD)
                                    End Try
                                Else 'end of the paragraph: FFFFFF
                                    If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                                End If
                        End Select
                    Else 'end of the paragraph: FFFFFF
                        ' Without a marker pair at idx, the position is treated as padding and the
                        ' scan jumps ahead through NextOne.
                        If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                    End If

                    ' After each element, running past the buffer or landing on &HFF also advances
                    ' to the next chunk.
                    If idx > UBound(bytes) Then
                        If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                    Else
                        If bytes(idx) = &HFFUL Then
                            If NextOne(findGasResult, fReader, IntvSectorEp, IntvRemainNumber, idx, IntvSectorSz, bytes) = False Then Exit While
                        End If
                    End If
                End While

                ' The last record has no following header to flush it, so it is stored here before
                ' the sub-transaction commits.
                If trailer = False Then
                    Call InsertInterval(logOleDB)
                    trailer = True
                End If
                logOleDB.CommitSubTrans()
                Return 0
            End If

        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            ' Only this section's sub-transaction is rolled back; ReadLog still commits the other
            ' sections and records bit 1 for this -9.
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            ' FreeFile numbers start at 1, so a non-zero fReader means the dump file was opened.
            If fReader <> 0 Then
                FileClose(fReader)
            End If
        End Try

    End Function


End Class
