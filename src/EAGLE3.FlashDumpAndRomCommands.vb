' Copies an EAGLE3 device's flash memory into a local binary image, one block at a time over the
' command link, and also sends the short read and write commands for ROM numbers, checksums,
' density, buzzer, key sound, backlight, EEPROM save and valve/pump state. FlashMemoryDumpRead
' sets mBinDumpPath and then walks each flash region. EventTypeData and GetBinDump2 fetch blocks
' with the "EP" command and write each one at its byte offset in that file. inRecord then reads
' the block back from the file and checks its record slots for erased bytes (all 0xFF), which
' decides how far each read goes. Each command method sets m_CommTimeOut and sends through
' MakeCmdStrAndSendCmdStr. It takes its payload from character 10 of the reply and returns 0, the
' command's error code, or -9 on an exception.
Option Strict Off
Option Explicit On

Imports System.Text
Imports DockingE2.General
Partial Public Class EAGLE3
	Inherits BaseDevice
	
    ''' <summary>
    ''' Fills the image file one region at a time. It returns 0 when every region was read, -8 as
    ''' soon as any block transfer fails (later regions are then not read), and -9 if an exception
    ''' is thrown. Each region's byte start and size are divided by IRDA_GETN to get block indexes.
    ''' With Option Strict Off that division is floating-point, and the result is rounded when
    ''' stored in an Integer.
    ''' </summary>
    Public Overloads Overrides Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
        ' This must be set before any helper runs, because EventTypeData and inRecord take the
        ' path from this field rather than from a parameter.
        mBinDumpPath = FilePath
        ' The file must exist here, because GetBinDump2 opens it with FileMode.Open and seeks to
        ' each block's absolute byte offset.
        InitializeBinary(FilePath, FLASH_SIZE)
        Dim Ret As Boolean
        Dim ept As Integer
        Dim jj As Long
        Dim sp As Integer
        Dim ep As Integer
        Dim hp As Integer
        Dim lgSz As Integer

        Try
            Dim p As Integer
            '-----------EVENT-----------
            lgSz = LG_POWER_SZ
            ' Block index of the region start. For example, with 256-byte blocks, a region
            ' starting at byte 8192 and 4096 bytes long gives p = 32 and ept = 32 + 16 - 1 = 47,
            ' the last block inclusive.
            p = PowerSectorSp / IRDA_GETN
            ept = p + PowerSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(p, ept, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            '-----------Trend データ-----------
            Call debugCommanIn("----")
            ' jj counts trend sectors. The loop exits after the tenth pass, so ten consecutive
            ' sectors of AlarmTrendSectorSz bytes are visited, starting at AlarmTrendSectorSp.
            jj = 1
            sp = AlarmTrendSectorSp / IRDA_GETN
            Do
                ep = sp + AlarmTrendSectorSz / IRDA_GETN - 1
                ' hp is the midpoint block. With 16 blocks per sector starting at block 32, ep is
                ' 47 and hp is 40. Blocks 33..40 after the header block are read in full, and
                ' blocks 41..47 are read until a block with an erased slot.
                hp = sp + AlarmTrendSectorSz / IRDA_GETN / 2
                ' Only the sector's first block is fetched at this point, and its contents decide
                ' whether the rest of the sector is read.
                Ret = GetBinDump2(FilePath, sp, sp, 0)
                If Ret = False Then
                    FlashMemoryDumpRead = -8
                    Exit Function
                End If
                ' With break set, inRecord stops at the first all-0xFF header slot, so the result
                ' is 2 or more exactly when the first LG_ALARM_HEAD_SZ-byte slot holds data. A
                ' blank first slot skips the sector and leaves its remaining blocks unchanged in
                ' the file.
                If inRecord(sp * IRDA_GETN, LG_ALARM_HEAD_SZ, True) >= 2 Then
                    Ret = GetBinDump2(FilePath, sp + 1, hp, 0)
                    If Ret = False Then
                        FlashMemoryDumpRead = -8
                        Exit Function
                    End If
                    ' A nonzero recsize makes GetBinDump2 stop after the first block in which some
                    ' LG_ALARM_DATA_SZ-byte slot is entirely 0xFF, so the erased tail of the
                    ' sector is not transferred.
                    Ret = GetBinDump2(FilePath, hp + 1, ep, LG_ALARM_DATA_SZ)
                    If Ret = False Then
                        FlashMemoryDumpRead = -8
                        Exit Function
                    End If
                End If
                jj = jj + 1
                If jj > 10 Then Exit Do
                ' Sectors are contiguous, so the next one starts at the block after this one's
                ' last.
                sp = ep + 1
            Loop

            ''------------ debug -----------
            Call debugCommanIn("----")

            '''------------ SNAP -----------
            lgSz = LG_SNAP_REC_SZ
            ' The snapshot region uses the same last-block test as the event regions, with records
            ' of LG_SNAP_REC_SZ bytes.
            sp = SnapSectorSp / IRDA_GETN
            ep = sp + SnapSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(sp, ep, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            '''''------------ SETTING -----------
            sp = IntervalSectorSp / IRDA_GETN
            ' The span runs from IntervalSectorSp up to and including the sector that begins at
            ' IntervalSectorEp, so ep is the final block of that last sector.
            ep = sp +
            (IntervalSectorEp + IntervalSectorSz - IntervalSectorSp) / IRDA_GETN - 1

            ' The last block is fetched on its own first, then tested as a single record covering
            ' the whole block.
            Ret = GetBinDump2(FilePath, ep, ep, 0)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            ' A result of 2 or more means the final block holds at least one byte other than 0xFF,
            ' so every earlier block is fetched with no early stop.
            If inRecord(ep * IRDA_GETN, IRDA_GETN) >= 2 Then
                Ret = GetBinDump2(FilePath, sp, ep - 1, 0)
            Else

                ' Otherwise the read stops at the first block that is entirely 0xFF, provided
                ' IntervalSectorSz is at least the block size, because inRecord clips each slot to
                ' the block length.
                Ret = GetBinDump2(FilePath, sp, ep - 1, IntervalSectorSz)
            End If
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            '-----------ALARM EVENT-----------
            lgSz = LG_ALARM_EVENT_SZ
            ' The alarm, trouble, calibration and setting event regions below follow the same
            ' pattern, differing only in region bounds and the record size passed to
            ' EventTypeData.
            p = EventAlarmSectorSp / IRDA_GETN
            ept = p + EventAlarmSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(p, ept, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            '-----------TROUBLE EVENT-----------
            lgSz = LG_TROUBLE_EVENT_SZ
            p = EventTroubleSectorSp / IRDA_GETN
            ept = p + EventTroubleSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(p, ept, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            '-----------CALIBRATION EVENT-----------
            lgSz = LG_CALIBRATION_SZ
            p = CalibrationSectorSp / IRDA_GETN
            ept = p + CalibrationSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(p, ept, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            '-----------SETTING EVENT-----------
            lgSz = LG_SETTING_REC_SZ
            p = SettingSectorSp / IRDA_GETN
            ept = p + SettingSectorSz / IRDA_GETN - 1
            Ret = EventTypeData(p, ept, lgSz)
            If Ret = False Then
                FlashMemoryDumpRead = -8
                Exit Function
            End If
            Call debugCommanIn("----")
            ' Zero is reached only after every region has succeeded.
            FlashMemoryDumpRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            ' -9 separates a thrown exception, such as a file I/O error, from a failed transfer
            ' (-8).
            FlashMemoryDumpRead = -9
        End Try

    End Function
	
    ''' <summary>
    ''' Reads the blocks sp..ep of one region, choosing how far to read from the state of its last
    ''' block. The last block is fetched first, and inRecord checks it in lgSz-byte slots without
    ''' breaking early. A result of 1 means every slot is all 0xFF, so the read starts at sp and
    ''' stops at the first block with a blank slot. A result of 2 or 3 means the region's end holds
    ''' data, so every block is read. Returns False as soon as a transfer fails.
    ''' </summary>
    Private Function EventTypeData(ByVal sp As Integer, ByVal ep As Integer, ByVal lgSz As Integer) As Boolean
        Dim Ret As Boolean
        Dim bSeekUsed As Integer

        EventTypeData = False
        Ret = GetBinDump2(mBinDumpPath, ep, ep, lgSz)
        If Ret = False Then
            Exit Function
        End If

        bSeekUsed = inRecord(ep * IRDA_GETN, lgSz)
        If bSeekUsed = 1 Then
            ' For example, if blocks 32..35 are full and block 36 has a blank slot, blocks 32
            ' through 36 are written and blocks 37..47 stay as they were in the file.
            Ret = GetBinDump2(mBinDumpPath, sp, ep, lgSz)
        Else
            Ret = GetBinDump2(mBinDumpPath, sp, ep, 0)
        End If
        If Ret = False Then
            Exit Function
        End If

        EventTypeData = True

    End Function

	
	''' <summary>
	''' Fetches blocks sb through eb one at a time with the "EP" read command and writes each at
	''' byte offset IRDA_GETN × block. The loop body runs before the bound is checked, so block sb
	''' is fetched even when sb exceeds eb. A nonzero recsize ends the read after the first written
	''' block that has an all-0xFF slot of that size. Returns False only when a transfer fails; an
	''' early stop still returns True.
	''' </summary>
	Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
		
		
        Dim SAdr As Long
		' The reply buffer holds one block plus 19 extra bytes, and the block data begins at
		' offset 15.
		Dim readata(IRDA_GETN - 1 + 19) As Byte
        Dim readateimg(IRDA_GETN - 1) As Byte
		Dim ret As Integer
		Dim Msg As String
        Dim BlockCount As Integer
		Dim pTxt As String
		Dim pRxt As String
		
        m_CommTimeOut = g_Setting.TimeOutA
		
		pTxt = "EP"
        pRxt = "R"
        BlockCount = sb
        Do While True
            SAdr = IRDA_GETN * BlockCount
            ' The block number is sent as four uppercase hex digits; for example, block 26 becomes
            ' "001A". Right keeps only the low four digits, so block numbers above 65535 would
            ' wrap.
            Msg = Right("0000" & Hex(BlockCount), 4)
            Dim first As Boolean = True
            ' Waits for any pending control or status send to finish. WaitSendControl is cleared
            ' and the stop is logged once, on the first pass. DoEvents keeps the UI message loop
            ' running between the 10 ms sleeps.
            Do While WaitSendControl Or WaitSendStatus
                If first Then
                    Call debugCommanIn("停止")
                    first = False
                    WaitSendControl = False
                End If
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            Loop
            ret = SendStrReceiveBin(pTxt, pRxt, Msg, CHAR_EOT, readata, IRDA_GETN + 19)
            If ret <> 0 Then
                Call debugCommanIn("ret= " & ret)
                ' After a failed block the connection check runs and its result is discarded. The
                ' function then returns False, and blocks already written stay in the file.
                ret = Cradle.DeviceConnectionConfirmRead()
                Return False
            End If

            ' Closing the writer before the recsize check flushes the block to disk, which
            ' inRecord depends on because it opens the file separately to read the block back.
            Dim fileStream As New System.IO.FileStream(FilePath, System.IO.FileMode.Open)
            Dim w As New System.IO.BinaryWriter(fileStream, System.Text.Encoding.ASCII)
            w.Seek(SAdr, IO.SeekOrigin.Begin)
            ' Skips the 15-byte reply header and copies exactly one block of payload.
            Array.Copy(readata, 15, readateimg, 0, IRDA_GETN)
            w.Write(readateimg)
            w.Close()

            If recsize <> 0 Then
                ' With break set, inRecord returns 2 only when no slot in the block is entirely
                ' 0xFF. A result of 1 or 3 ends the read after this block.
                If inRecord(SAdr, recsize, True) <> 2 Then
                    Call debugCommanIn("全て実でない " & BlockCount & ":" & eb)
                    Exit Do
                End If
            End If
            BlockCount = BlockCount + 1
            ' eb is inclusive.
            If BlockCount > eb Then
                Exit Do
            End If
        Loop

        Call debugCommanIn("完了　" & BlockCount & ":" & eb)

        GetBinDump2 = True

    End Function
	
	
	'flash memory dump一回読み込み
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        ' Reads one IRDA_GETN-byte block from the image at the given byte address and splits it
        ' into recsize-byte slots, clipping the last slot to the block end. The result has two
        ' bits: 2 if some slot has a byte other than 0xFF, plus 1 if some slot is entirely 0xFF.
        ' So 1 means erased, 2 means every slot has data, and 3 means mixed. recsize must be
        ' positive, since the slot loop steps by it.
        Dim fp As Integer
        Dim dt() As Byte
        Dim i As Integer
		Dim st As Boolean
		
        inRecord = 0
        fp = FreeFile()
        fp = FreeFile()
        FileOpen(fp, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        ' getFlashDump reads the block from the open handle, and the file is closed again before
        ' the bytes are examined.
        dt = getFlashDump(fp, address, IRDA_GETN)
        FileClose(fp)
		
		Dim Rslt, RsltA  As Integer
        RsltA = 0
        Rslt = 0
        ' Example: with a 256-byte block and recsize 24, slots begin at 0, 24, …, 240, and the
        ' last slot covers bytes 240..255.
        For i = 0 To IRDA_GETN - 1 Step recsize
            st = False
            For ii As Integer = i To Math.Min(i + recsize, dt.Length) - 1
                If dt(ii) <> &HFF Then
                    st = True
                    Exit For
                End If
            Next ii
            If st = False Then
                RsltA = 1
                ' With break set, the scan stops at the first erased slot and later slots are not
                ' examined. A block whose first slot is blank therefore returns 1, even if later
                ' slots hold data.
                If break Then Exit For
            Else
                Rslt = 1
            End If
            ' Once both outcomes have been seen the answer is 3, and no further slot can change
            ' it.
            If RsltA = 1 And Rslt = 1 Then Exit For
        Next
        Return Rslt * 2 + RsltA
		

	End Function

    ''' <summary>
    ''' Sends the "VP" read command and stores five reply characters from index 10, trimmed.
    ''' m_RomNumber.Read is cleared first, so a failed read leaves it empty.
    ''' </summary>
    Public Overloads Overrides Function RomNumberRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_RomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "VP"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            ' A nonzero code from the command layer is passed back unchanged.
            If Ret <> 0 Then RomNumberRead = Ret : Exit Function

            ' The payload starts at character 10. A reply shorter than 15 characters throws here
            ' and is reported as -9.
            m_RomNumber.Read = GetData.Substring(10, 5).Trim


            RomNumberRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            RomNumberRead = -9
        End Try


    End Function

    ''' <summary>
    ''' Works like RomNumberRead but uses "VS". An ACK as the first payload character is stored as
    ''' "----"; otherwise four characters are kept without trimming.
    ''' </summary>
    Public Overloads Overrides Function SUMValueRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String

        Try
            m_SUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "VS"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")
            If Ret <> ERR_CODE_Success Then
                SUMValueRead = Ret
                Exit Function
            End If
            If GetData.Substring(10, 1) <> ACK Then
                m_SUMValue.Read = GetData.Substring(10, 4)
            Else
                m_SUMValue.Read = "----"
            End If

            SUMValueRead = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            SUMValueRead = -9
        End Try

    End Function

    ''' <summary>
    ''' Exposes the value stored by BLERomNumberRead.
    ''' </summary>
    Public ReadOnly Property BLERomNumber() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_BLERomNumber
        End Get
    End Property
    ''' <summary>
    ''' Sends "VN" and keeps eight payload characters, trimmed.
    ''' </summary>
    Public Function BLERomNumberRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_BLERomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "VN"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> 0 Then BLERomNumberRead = Ret : Exit Function

            m_BLERomNumber.Read = GetData.Substring(10, 8).Trim


            BLERomNumberRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            BLERomNumberRead = -9
        End Try


    End Function

    ''' <summary>
    ''' Exposes the value stored by SUBSUMValueRead.
    ''' </summary>
    Public ReadOnly Property SUBSUMValue() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SUBSUMValue
        End Get
    End Property
    Public Function SUBSUMValueRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String

        Try
            m_SUBSUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "VT"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")
            If Ret <> ERR_CODE_Success Then
                SUBSUMValueRead = Ret
                Exit Function
            End If
            ' Six payload characters are kept as received, with no ACK check.
            m_SUBSUMValue.Read = GetData.Substring(10, 6)

            SUBSUMValueRead = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            SUBSUMValueRead = -9
        End Try

    End Function

    ''' <summary>
    ''' Holds the PNO, SUM and VER fields filled by SUBRomNumberRead.
    ''' </summary>
    Public Property cmdVQ() As ResponsePSV
        Get
            Return m_VQ
        End Get
        Set(ByVal Val As ResponsePSV)
            m_VQ = Val
        End Set
    End Property
    Public Function SUBRomNumberRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Dim Data As Array
        Try
            ' A fresh PSV replaces the previous result before sending, so a failed command leaves
            ' its fields empty.
            m_VQ.R = New ResponsePSV.PSV
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "VQ"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> 0 Then SUBRomNumberRead = Ret : Exit Function

            ' The last four reply characters are dropped before splitting on commas. Fields 0 and
            ' 1 are skipped, and fields 2, 3 and 4 become PNO, SUM and VER. A reply with fewer
            ' than five fields throws and returns -9.
            GetData = Mid(GetData, 1, Len(GetData) - 4)
            Data = Split(GetData, ",")

            m_VQ.R.PNO = Data(2)
            m_VQ.R.SUM = Data(3)
            m_VQ.R.VER = Data(4)


            SUBRomNumberRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            SUBRomNumberRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Holds the channel readings and CP filled by NowDensityValueRead.
    ''' </summary>
    Public Property cmdDN() As ResponseDN
        Get
            Return m_DN
        End Get
        Set(ByVal Val As ResponseDN)
            m_DN = Val
        End Set
    End Property
    ''' <summary>
    ''' Sends "DN". Unlike the other reads, m_DN is not cleared first, so earlier values stay in
    ''' place when the command fails or the device answers with ACK (-5).
    ''' </summary>
    Public Overloads Overrides Function NowDensityValueRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Dim Data As Array
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "DN"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> ERR_CODE_Success Then
                NowDensityValueRead = Ret
                Exit Function
            End If

            If GetData.Substring(10, 1) <> ACK Then

                GetData = Mid(GetData, 1, Len(GetData) - 4)
                Data = Split(GetData, ",")

                ' Each comma field from index 2 onward maps to one channel: its first character is
                ' the range and the rest is the value. For example, a field "3045" gives RangeStr
                ' "3" and Data "045".
                For ii As Integer = 0 To Me.m_DN.R.Ch.Length - 1

                    m_DN.R.Ch(ii).RangeStr = Mid(CStr(Data(ii + 2)), 1, 1)
                    m_DN.R.Ch(ii).Data = Mid(CStr(Data(ii + 2)), 2)
                Next

                ' Field 8 is stored as CP.
                m_DN.R.CP = Data(8)
            Else
                NowDensityValueRead = -5
                Exit Function
            End If

            NowDensityValueRead = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            NowDensityValueRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Last buzzer setting read or confirmed. The single reply character is converted to Integer
    ''' because Option Strict is off.
    ''' </summary>
    Public ReadOnly Property Buzzer() As Integer
        Get
            Return m_buzzer
        End Get
    End Property
    Public Overloads Function BuzzerRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_buzzer = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "AB"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> 0 Then BuzzerRead = Ret : Exit Function
            m_buzzer = GetData.Substring(10, 1)
            BuzzerRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            BuzzerRead = -9
        End Try
    End Function
	
    ''' <summary>
    ''' Writes typ with "AB" and resends until the reply echoes the sent text at character 10. Cnt
    ''' starts at 1 and is checked after each mismatch, so with MaxRetry 3 the command is sent at
    ''' most four times before -5 is returned. A communication error returns at once with its code.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim sData As String
        Dim Cnt As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "AB"
            pRxt = "W"
            pData = CStr(typ)
            sData = ""
            Cnt = 1

            Do
                Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, sData, 10, "02")

                If Ret <> ERR_CODE_Success Then
                    BuzzerWrite = Ret
                    Exit Function
                End If

                ' The device echoes the written value from character 10 onward; any mismatch sends
                ' the same command again.
                If pData = sData.Substring(10, pData.Length) Then Exit Do

                If Cnt > g_Setting.MaxRetry Then BuzzerWrite = -5 : Exit Function

                Cnt = Cnt + 1

            Loop

            ' The echoed character becomes the cached value, so Buzzer reflects what the device
            ' confirmed.
            m_buzzer = sData.Substring(10, 1)

            BuzzerWrite = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            BuzzerWrite = -9
        End Try

    End Function
	
    ''' <summary>
    ''' Key sound state from KeySoundRead or KeySoundWrite.
    ''' </summary>
    Public ReadOnly Property KeySound() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_KeySound
        End Get
    End Property
    Public Function KeySoundRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_KeySound.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "JZ"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> 0 Then KeySoundRead = Ret : Exit Function

            m_KeySound.Read = GetData.Substring(10, 1)


            KeySoundRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            KeySoundRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Uses the same echo-and-retry scheme as BuzzerWrite, with "JZ", and caches the echoed
    ''' character in m_KeySound.
    ''' </summary>
    Public Function KeySoundWrite(ByVal OnOff As Integer) As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim sData As String
        Dim Cnt As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "JZ"
            pRxt = "W"
            pData = CStr(OnOff)
            sData = ""
            Cnt = 1

            Do
                Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, sData, 10, "02")

                If Ret <> ERR_CODE_Success Then
                    KeySoundWrite = Ret
                    Exit Function
                End If

                If pData = sData.Substring(10, pData.Length) Then Exit Do

                If Cnt > g_Setting.MaxRetry Then KeySoundWrite = -5 : Exit Function

                Cnt = Cnt + 1

            Loop

            m_KeySound.Read = sData.Substring(10, 1)

            KeySoundWrite = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            KeySoundWrite = -9
        End Try

    End Function
	
    Public Overloads Overrides Function LCDBacklightTimeRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_LCDBacklightTime.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "XT"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "02")

            If Ret <> 0 Then LCDBacklightTimeRead = Ret : Exit Function

            ' The payload is two hex digits; for example, "1E" is stored as 30.
            m_LCDBacklightTime.Read = CInt("&H" & GetData.Substring(10, 2))


            LCDBacklightTimeRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            LCDBacklightTimeRead = -9
        End Try

    End Function

    Public Overloads Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim sData As String
        Dim Cnt As Integer
        Try


            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "XT"
            pRxt = "W"
            ' time is sent as at least two uppercase hex digits; for example, 30 becomes "1E". The
            ' echo check compares as many characters as were sent.
            pData = time.ToString("X2")
            sData = ""
            Cnt = 1

            Do
                Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, sData, 10, "02")

                If Ret <> ERR_CODE_Success Then
                    LCDBacklightTimeWrite = Ret
                    Exit Function
                End If

                If pData = sData.Substring(10, pData.Length) Then Exit Do

                If Cnt > g_Setting.MaxRetry Then LCDBacklightTimeWrite = -5 : Exit Function

                Cnt = Cnt + 1

            Loop

            ' The cached value is parsed from only the first two echoed characters.
            m_LCDBacklightTime.Read = CInt("&H" & sData.Substring(10, 2).Trim)
            LCDBacklightTimeWrite = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            LCDBacklightTimeWrite = -9
        End Try

    End Function
	
    ''' <summary>
    ''' Sends "DW" with no payload. Only the transport result is checked; there is no echo
    ''' comparison and no retry.
    ''' </summary>
    Public Overloads Overrides Function EEPROMWrite() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim sData As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "DW"
            pRxt = "W"
            pData = ""
            sData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, sData, 10, "02")

            If Ret <> ERR_CODE_Success Then
                EEPROMWrite = Ret
                Exit Function
            End If


            EEPROMWrite = ERR_CODE_Success

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            EEPROMWrite = -9
        End Try

    End Function
	
	
	'-----------------------------------------------------------------------------
    Public ReadOnly Property BalvePompHI() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BalvePompHI
        End Get
    End Property
    ''' <summary>
    ''' The "BP" read passes "01" as the last argument, where the other commands here pass "02".
    ''' Characters 10 and 12 hold the two states, and character 11 is skipped. Both fields are
    ''' cleared first, so a failed read leaves them empty.
    ''' </summary>
    Public Overloads Overrides Function BalvePompRead() As Integer
        Dim Ret As Integer
        Dim pTxt As String
        Dim pRxt As String
        Dim pData As String
        Dim GetData As String
        Try
            m_BalvePomp.Read = Nothing
            m_BalvePompHI.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            pTxt = "BP"
            pRxt = "R"
            pData = ""
            GetData = ""

            Ret = MakeCmdStrAndSendCmdStr(pTxt, pRxt, pData, CHAR_EOT, GetData, 10, "01")

            If Ret <> 0 Then BalvePompRead = Ret : Exit Function

            m_BalvePomp.Read = GetData.Substring(10, 1).Trim
            m_BalvePompHI.Read = GetData.Substring(12, 1).Trim


            BalvePompRead = 0

        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            BalvePompRead = -9
        End Try


    End Function

    ''' <summary>
    ''' The one-argument override hands off to the two-argument overload, with 0 as the second
    ''' value.
    ''' </summary>
    Public Overloads Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Return BalvePompWrite(value, 0)
    End Function
End Class
