' Reads records out of a binary flash-memory dump of a gas-measuring instrument.
' FlashMemoryPartRead fills the calibration sector range of the dump and passes it, with a fresh
' database connection and under a lock, to CalibrationHistoryFileRead. IntervalTrendFileRead walks
' the interval-log sectors. It finds records by a 0xEE 0xEE marker with a type byte four bytes
' later, sends header, trailer and data bodies to SetHeader, SetTrailer and SetData, and stores
' each finished record with InsertInterval inside one sub-transaction. GetHeader decodes one
' header's byte layout into tmpGasBase and tmpGasLists, names the record and creates the trend
' folder that interval data files are written into.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb

Partial Public Class Welretro
	Inherits BaseDevice
    ''' <summary>
    ''' Returns whatever CalibrationHistoryFileRead returns. If any step throws, the exception is
    ''' only logged, and the function returns the Integer default 0 because its result was never
    ''' assigned.
    ''' </summary>
    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        Dim opendb As General.OleDbCon = Nothing
        Dim sectorSp As Integer
        Dim sectorEp As Integer

        ' The dump path is kept in mBinDumpPath before the binary buffer is sized to FLASH_SIZE,
        ' so later helpers can find it.
        mBinDumpPath = FilePath
        InitializeBinary(FilePath, FLASH_SIZE)

        Try
            ' Converts the calibration area's start offset and size into sector numbers. For
            ' example, with a start of 512, a size of 256 and IRDA_GETN of 128, sectorSp is 4 and
            ' sectorEp is 4 + 2 - 1 = 5. CInt rounds if the division is not exact.
            sectorSp = CInt(CalibrationSectorSp / IRDA_GETN)
            sectorEp = CInt(sectorSp + CalibrationSectorSz / IRDA_GETN - 1)
            ' Only the last calibration sector is dumped first, so inRecord can look at the log
            ' end before the full range is read.
            GetBinDump2(FilePath, sectorEp, sectorEp, 0) 'Logend
            ''-----calibration data
            If inRecord(sectorEp * IRDA_GETN, LG_CALIBRATION_SZ, False) = 1 Then
                GetBinDump2(FilePath, sectorSp, sectorEp, LG_CALIBRATION_SZ)
            Else
                GetBinDump2(FilePath, sectorSp, sectorEp, 0)
            End If
            ''----read calibration data
            SyncLock ("<DB_PASSWORD>")
                ' Everything between the start and end log lines runs under the lock. Because
                ' string literals are interned, every SyncLock on this same literal elsewhere in
                ' the program shares this lock.
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " & SerialNo)
                Dim drFound As Boolean
                Dim readResult As Integer
                Try
                    ' A new connection is opened for each call and released in the outer Finally.
                    ' That Finally runs only after the SyncLock block has exited, so the
                    ' disconnect happens outside the lock.
                    opendb = New General.OleDbCon((g_Setting.DataLocation), "<DB_PASSWORD>", 1000, 10)
                    drFound = False
                    ' drFound is reset to False just before the call so that
                    ' CalibrationHistoryFileRead starts from a known value.
                    readResult = CalibrationHistoryFileRead(cradle, calDatePc, opendb, FilePath, drFound)
                    FlashMemoryPartRead = readResult
                Catch ex As Threading.ThreadAbortException
                    ' The "1" tag marks a failure inside the locked database section, and "2" in
                    ' the outer handlers marks a failure in the dump reading or the lock itself.
                    ' Both paths leave the return value at 0.
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                End Try
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " & SerialNo)
            End SyncLock
        Catch ex As Threading.ThreadAbortException
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        Finally
            If opendb IsNot Nothing Then
                ' Setting opendb back to Nothing after Disconnect keeps the object from being
                ' reused once the connection is closed.
                opendb.Disconnect()
                opendb = Nothing
            End If
        End Try
    End Function
    ''------------Interval Output---------------------
    Private Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        ' hfile is the dump file opened for reading. hfileT is the trend output file of the
        ' current data body and is reset to 0 whenever it is closed, so the Finally only closes it
        ' when a failure left it open.
        Dim hfile As Integer
        Dim addr1 As Long
        Dim addr2 As Long
        Dim len As Integer
        Dim idx As Integer
        Dim Data() As Byte
        Dim newRec As Boolean
        Dim searchAdr As Long
        Dim lastAdr As Long
        Dim scnt As Integer

        Dim hfileT As Integer
        Dim tpath As String

        Dim typ As Byte
        Dim WriteData As Boolean
        Dim tmp() As String
        Try
            ' Begin opens the transaction that every exit path ends: an early return or an
            ' exception rolls it back, and a completed scan commits it.
            logOleDB.Begin()
            getAdderss(fpath, addr1, addr2, scnt)
            ' No interval area (addr1 of -1) or no sectors to scan (scnt of 0) ends the read
            ' before the dump file is opened. False is returned here, and as an Integer that is 0.
            If addr1 = -1 Or scnt = 0 Then
                IntervalTrendFileRead = False
                logOleDB.RollbackSubTrans()
                Exit Function
            End If
            hfile = FreeFile()
            FileOpen(hfile, fpath, OpenMode.Binary, OpenAccess.Read)

            len = IntervalSectorSz
            ' The scan starts at the first interval sector, one IntervalSectorSz block at a time.
            ' Data holds the current sector and idx is the offset into it.
            searchAdr = addr1
            lastAdr = addr2 + IntervalSectorSz - 1
            idx = 0
            WriteData = False
            Data = getFlashDump(hfile, searchAdr, len)
            ' newRec True means no header is waiting to be stored. WriteData True means a header
            ' has been seen, so the trailer or data body that follows belongs to it.
            newRec = True
            Do
                ''find record header 1
                If Data(idx) = &HEE And Data(idx + 1) = &HEE Then
                    ' The record type sits four bytes after the two marker bytes. 0x00 and 0x40
                    ' are headers, 0x20-0x25 and 0x60-0x65 are trailers, and any other value
                    ' starts a data body.
                    typ = Data(idx + 4)
                    Select Case typ
                        Case &H0, &H40
                            ' A new header first stores the record still open from the previous
                            ' header, so each header produces exactly one InsertInterval.
                            ' SetHeader has to move idx past the header; otherwise the next pass
                            ' would match the same header again.
                            If Not newRec Then
                                InsertInterval(logOleDB)
                                newRec = True
                            End If
                            ClearIntervalBuffer()
                            SetHeader(Data, idx, logOleDB, 0)   ''Header
                            newRec = False
                            WriteData = True
                        Case &H20, &H21, &H22, &H23, &H24, &H25
                            ' A trailer is applied only directly after a header or data body. A
                            ' stray trailer without a header makes the scan move on through
                            ' NextOne, and the scan stops when NextOne returns False.
                            If WriteData Then
                                SetTrailer(Data, idx, logOleDB) ''Trailer
                            Else
                                If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                            End If
                            WriteData = False
                        Case &H60, &H61, &H62, &H63, &H64, &H65 'Logdata
                            If WriteData Then
                                SetTrailer(Data, idx, logOleDB)
                            Else
                                If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                            End If
                            WriteData = False
                        Case Else
                            ' A data body gets its own trend file. The path is the data location's
                            ' main file name + "_Trend\" + serial + "\" + SwitchRL(FolderID) + "\"
                            ' + Names + m_TrendSuffix, under the folder that GetHeader creates.
                            If WriteData Then
                                ReDim tmp(7)
                                tmp(0) = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(mdlCalibrationStation.g_Setting.DataLocation)
                                tmp(1) = "_Trend\"
                                tmp(2) = modTrendFile.ValideName(Trim(GasBase.SerialNo))
                                tmp(3) = "\"
                                tmp(4) = mdlCalibrationStation.g_ClsOther.SwitchRL(GasBase.FolderID)
                                tmp(5) = "\"
                                tmp(6) = GasBase.Names
                                tmp(7) = m_TrendSuffix
                                tpath = String.Concat(tmp)
                                hfileT = FreeFile()
                                FileOpen(hfileT, tpath, OpenMode.Binary, OpenAccess.Write)
                                ' Skips the two 0xEE marker bytes. SetData then consumes entries
                                ' until the next marker, crossing into later sectors through
                                ' NextOne whenever idx runs off the end of Data or reaches a 0xFF
                                ' byte.
                                idx = idx + 2
                                Do
                                    If Data(idx) = &HEE And Data(idx + 1) = &HEE Then Exit Do
                                    SetData(Data, idx, logOleDB, hfileT)
                                    If idx > UBound(Data) Then
                                        If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                                    Else
                                        If Data(idx) = &HFF Then    ''' last record 
                                            If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                                        End If
                                    End If
                                Loop

                                ' The trend file is closed as soon as its body ends, and hfileT is
                                ' reset so the Finally does not close it a second time.
                                FileClose(hfileT)
                                hfileT = 0
                            Else
                                If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                            End If
                    End Select
                Else
                    If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                End If
                ''----------------------------------------
                If idx > UBound(Data) Then
                    If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                Else
                    If Data(idx) = &HFF Then    ''' last record 
                        If Not NextOne(scnt, hfile, addr2, searchAdr, idx, len, Data) Then Exit Do
                    End If
                End If
            Loop
            ' The last header seen has no following header to store it, so it is stored here
            ' before the commit.
            If Not newRec Then
                InsertInterval(logOleDB)
                newRec = True
            End If

            logOleDB.CommitSubTrans()
            IntervalTrendFileRead = 0
        Catch ex As Exception
            ' Any exception, whether from a file call, a database helper or indexing into Data,
            ' rolls back every row inserted so far and returns -9.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            IntervalTrendFileRead = -9
        Finally
            FileClose(hfile)
            If hfileT <> 0 Then FileClose(hfileT)
        End Try
    End Function
    '''-----------------------------------------------------------------------------------
    Private Function GetHeader(ByVal vData() As Byte, ByVal st As Integer, ByVal typ As Integer) As Boolean
        Dim FlexiMode As Boolean
        Dim id As Integer
        Dim tmpP As Integer
        Dim tmpV As Integer
        Dim aH As Boolean = False
        Dim yy As String
        Dim mm As String

        FlexiMode = False
        ' 16-bit fields are big-endian, high byte first. For example, bytes 0x01 and 0x2C give
        ' LogNo 300.
        tmpGasBase.LogNo = vData(st + 2) * 256 + vData(st + 3)
        ' Blank text fields are replaced by dashes of the same width as the field: 16 for the user
        ' and station, 20 for the serial.
        tmpGasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        tmpGasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        tmpGasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        tmpGasBase.Interval = vData(st + 58) * 256 + vData(st + 59)
        ' Gas blocks start 60 bytes into the header. Each block is 28 bytes and starts with a tag
        ' byte that gives the gas slot and sampling mode.
        st = st + 60
        While True
            Select Case vData(st)
                Case &H2, &H3, &H4, &H5, &H6, &H7
                    ' The slot is the tag minus the base of its range. For example, 0x04 - 2, 0x24
                    ' - 34 and 0x44 - 66 all give slot 2. The 0x2x tags leave Sampling unchanged,
                    ' and any tag outside the three ranges ends the gas list.
                    id = vData(st) - 2
                    tmpGasBase.Sampling = 0
                    FlexiMode = True
                Case &H42, &H43, &H44, &H45, &H46, &H47
                    id = vData(st) - 66
                    tmpGasBase.Sampling = 1
                    aH = True
                Case &H22, &H23, &H24, &H25, &H26, &H27
                    id = vData(st) - 34
                Case Else
                    Exit While
            End Select
            tmpGasLists(id).Names = Trim(logStr(vData, st + 1, 10))
            ' The format byte at +15 packs the decimal places in the low nibble and a unit code in
            ' the high nibble. For example, 0x21 gives Points 1 and unit code 2, which is "ppm".
            ' Codes above 4 give a blank unit.
            tmpP = vData(st + 15)
            tmpGasLists(id).Points = (tmpP And &H1) + _
                                     (tmpP And &H2) + _
                                     (tmpP And &H4) + _
                                     (tmpP And &H8)
            tmpP = IIf((tmpP And &H10) = &H10, 1, 0) + _
                   IIf((tmpP And &H20) = &H20, 2, 0) + _
                   IIf((tmpP And &H40) = &H40, 4, 0) + _
                   IIf((tmpP And &H80) = &H80, 8, 0)
            Select Case tmpP
                Case 0
                    tmpGasLists(id).Units = "vol%"
                Case 1
                    tmpGasLists(id).Units = "%LEL"
                Case 2
                    tmpGasLists(id).Units = "ppm"
                Case 3
                    tmpGasLists(id).Units = "ppb"
                Case 4
                    tmpGasLists(id).Units = "%"
                Case Else
                    tmpGasLists(id).Units = " "
            End Select

            ' FullScale and the alarm levels go through code2ppm before being divided by
            ' 10^Points, but Digit is divided as the raw value. For example, a raw Digit of 5 with
            ' Points 1 is 0.5.
            tmpV = g_ClsOther.code2ppm(vData(st + 11) * 256 + vData(st + 12))
            tmpGasLists(id).FullScale = CSng(tmpV / (Math.Pow(10, tmpGasLists(id).Points)))
            tmpGasLists(id).Digit = CSng((vData(st + 13) * 256 + vData(st + 14)) / (Math.Pow(10, tmpGasLists(id).Points)))

            ' Each 16-bit level has three sentinel byte pairs that bypass scaling: DD DD is stored
            ' as -121, FE FE as -118 and FF FF as -101. Any other value is converted and scaled.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
                tmpGasLists(id).Warning = -121
            ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                tmpGasLists(id).Warning = -118
            ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                tmpGasLists(id).Warning = -101
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 16) * 256 + vData(st + 17))
                tmpGasLists(id).Warning = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                tmpGasLists(id).Alarm = -121
            ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                tmpGasLists(id).Alarm = -118
            ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                tmpGasLists(id).Alarm = -101
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 18) * 256 + vData(st + 19))
                tmpGasLists(id).Alarm = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                tmpGasLists(id).Stel = -121
            ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                tmpGasLists(id).Stel = -118
            ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                tmpGasLists(id).Stel = -101
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 20) * 256 + vData(st + 21))
                tmpGasLists(id).Stel = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                tmpGasLists(id).Twa = -121
            ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                tmpGasLists(id).Twa = -118
            ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                tmpGasLists(id).Twa = -101
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 22) * 256 + vData(st + 23))
                tmpGasLists(id).Twa = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            ' Ratio is only decoded for %LEL gases. Every other unit gets -121, as DD DD does, and
            ' FE FE and FF FF are not treated as sentinels here.
            If (vData(st + 24) = &HDD And vData(st + 25) = &HDD) OrElse tmpGasLists(id).Units <> "%LEL" Then
                tmpGasLists(id).Ratio = -121
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 24) * 256 + vData(st + 25))
                tmpGasLists(id).Ratio = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
                tmpGasLists(id).AlarmH = -121
            ElseIf vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
                tmpGasLists(id).AlarmH = -118
            ElseIf vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
                tmpGasLists(id).AlarmH = -101
            Else
                tmpV = g_ClsOther.code2ppm(vData(st + 26) * 256 + vData(st + 27))
                tmpGasLists(id).AlarmH = tmpV / (Math.Pow(10, tmpGasLists(id).Points))
            End If

            tmpGasLists(id).Enabled = True

            ' Moves to the next 28-byte gas block.
            st = st + 28
        End While
        ' An optional block with tag 0x08, 0x28 or 0x48 holds six raw big-endian values: LEL, ppm
        ' and vol, each low then high. They are stored without code2ppm or scaling, and DD DD
        ' means -121.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then ''LEL PPM VOL with type 2
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_hi = -121
            End If
            st = st + 2
        End If
        ' Skips one byte: the tag that ended the gas list when no range block follows, or the byte
        ' after the range block when it is present.
        st = st + 1
        tmpGasBase.Dates = logDate(vData, st)
        ' The first two bytes of the timestamp become two-digit strings that make up FolderID as
        ' "mm/yy". For example, bytes 24 and 5 give "24" and "05", so the folder is "05/24".
        ' Values of 100 or more keep only their last two digits.
        yy = Right("0" & vData(st), 2)
        mm = Right("0" & vData(st + 1), 2)
        ' The timestamp takes six bytes. After it come one byte for LunchBreak and one for A1H.
        st = st + 6
        tmpGasBase.LunchBreak = vData(st)
        st = st + 1
        tmpGasBase.A1H = vData(st)
        st = st + 1
        ' The 20-byte SDM serial field is present only when at least one gas used a 0x4x tag, so
        ' its presence shifts every later offset.
        If aH Then
            tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If
        While True
            Select Case vData(st)
                ' Optional 6-byte IR blocks follow, with tags 0x0A-0x0F for slots 0-5. Each holds
                ' a raw full scale, a raw change value and a points/unit byte packed like the gas
                ' format byte, with no code2ppm conversion.
                Case &HA, &HB, &HC, &HD, &HE, &HF
                    id = vData(st) - 10
                    tmpP = vData(st + 5)
                    tmpGasLists(id).IR_Hi_Point = (tmpP And &H1) + _
                                                  (tmpP And &H2) + _
                                                  (tmpP And &H4) + _
                                                  (tmpP And &H8)
                    tmpP = IIf((tmpP And &H10) = &H10, 1, 0) + _
                           IIf((tmpP And &H20) = &H20, 2, 0) + _
                           IIf((tmpP And &H40) = &H40, 4, 0) + _
                           IIf((tmpP And &H80) = &H80, 8, 0)
                    Select Case tmpP
                        Case 0
                            tmpGasLists(id).IR_Hi_Unit = "vol%"
                        Case 1
                            tmpGasLists(id).IR_Hi_Unit = "%LEL"
                        Case 2
                            tmpGasLists(id).IR_Hi_Unit = "ppm"
                        Case 3
                            tmpGasLists(id).IR_Hi_Unit = "ppb"
                        Case 4
                            tmpGasLists(id).IR_Hi_Unit = "%"
                        Case Else
                            tmpGasLists(id).IR_Hi_Unit = " "
                    End Select
                    tmpGasLists(id).IR_Hi_FullScale = (vData(st + 1) * 256 + vData(st + 2)) / (Math.Pow(10, tmpGasLists(id).IR_Hi_Point))
                    tmpGasLists(id).IR_Hi_Chg = (vData(st + 3) * 256 + vData(st + 4)) / (Math.Pow(10, tmpGasLists(id).IR_Hi_Point))
                    st = st + 6
                Case Else
                    Exit While
            End Select
        End While
        If typ = 1 Then
            tmpGasBase.Dcount = 720
            ' The record name is a prefix, the day and time as ddHHmmss, an underscore and the
            ' cleaned serial. For example, the 5th at 14:30:00 gives "al05143000_" or
            ' "iv05143000_" followed by the serial.
            tmpGasBase.Names = "al" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
        ElseIf typ = 0 Then
            tmpGasBase.Names = "iv" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
        Else
        End If
        ' The trend folder is created here so that IntervalTrendFileRead can open files inside it.
        ' That method builds the same folder path from GasBase and adds the record name and
        ' m_TrendSuffix.
        If typ = 0 Or typ = 1 Then
            tmpGasBase.FolderID = mm & "/" & yy
            Dim tmp1(4) As String
            tmp1(0) = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(mdlCalibrationStation.g_Setting.DataLocation)
            tmp1(1) = "_Trend\"
            tmp1(2) = modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
            tmp1(3) = "\"
            tmp1(4) = mdlCalibrationStation.g_ClsOther.SwitchRL(tmpGasBase.FolderID)
            If Not Directory.Exists(String.Concat(tmp1)) Then
                Dim tmp2(4) As String
                tmp2(0) = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(mdlCalibrationStation.g_Setting.DataLocation)
                tmp2(1) = "_Trend\"
                tmp2(2) = modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
                tmp2(3) = "\"
                tmp2(4) = mdlCalibrationStation.g_ClsOther.SwitchRL(tmpGasBase.FolderID)
                Directory.CreateDirectory(String.Concat(tmp2))
            End If
        End If

        ' When any gas used a 0x0x tag, slot 2 of GasLists (not tmpGasLists) is overwritten with a
        ' fixed temperature channel: 0-70 °C in 0.1 steps, with every level, average, max and min
        ' set to -121.
        If FlexiMode Then
            GasLists(2).Names = "Temperature"
            GasLists(2).Points = 1
            GasLists(2).Units = "°C"
            GasLists(2).FullScale = 70
            GasLists(2).Digit = 0.1
            GasLists(2).Warning = -121
            GasLists(2).Alarm = -121
            GasLists(2).Stel = -121
            GasLists(2).Twa = -121
            GasLists(2).AlarmH = -121
            GasLists(2).Enabled = True
            GasLists(2).Avr = -121
            GasLists(2).Max = -121
            GasLists(2).Min = -121
        End If
        Return True
    End Function
End Class
