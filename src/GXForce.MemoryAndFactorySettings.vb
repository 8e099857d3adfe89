' Sends the GXForce device's maintenance commands and dumps its flash memory into a binary file.
' The command methods set m_CommTimeOut from g_Setting.TimeOutA and send a two-letter command with
' status R or W on channel 02 through MakeCmdStrAndSendCmdStr. They pass a nonzero send code back
' unchanged, read reply fields from offset 10, and turn an exception into -9. The flash dump works
' differently: FlashMemoryDumpRead records the target path in mBinDumpPath and walks the memory
' areas in a fixed order. For each area GetBinDump2 fetches blocks with the EP command and writes
' them into the file at their addresses, and inRecord reads blocks back from that file to decide,
' from runs of 0xFF bytes, how much more to fetch.
Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Path of the dump file being filled. GetBinDump2 writes to its own FilePath argument while
    ''' inRecord always reads from this field, so the two must name the same file for the record
    ''' checks to see freshly written blocks.
    ''' </summary>
    Friend mBinDumpPath As String

#Region "自己診断データバージョン　読み出し"

    ''' <summary>自己診断データバージョン</summary>
    Function ReadGasTableVer() As Integer
        ' The cached version is cleared first, so a failed or throwing call leaves it empty. On
        ' success the five characters at reply offset 10, trimmed, become the version; a reply
        ' shorter than 15 characters makes Substring throw, which gives -9.
        Try
            m_GasTableVer = ""
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "VL"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                ReadGasTableVer = ret
                Exit Function
            End If

            m_GasTableVer = retData.Substring(10, 5).Trim
            ReadGasTableVer = 0
        Catch ex As Exception
            ReadGasTableVer = -9
        End Try
    End Function
#End Region

#Region "センサーSUMデータ Read処理"

    ''' <summary>センサーSUMデータ Read</summary>
    Overrides Function SUMValueRead() As Integer
        ' Sends VS. The stored value is reset to Nothing first, so it stays Nothing if the send
        ' fails. An ACK character at offset 10 means the reply carries no sum, and "----" is
        ' stored; any other character means the four characters from offset 10 are stored as text.
        Try
            m_SUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "VS"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                SUMValueRead = ret
                Exit Function
            End If

            If retData.Substring(10, 1) <> ACK Then
                m_SUMValue.Read = retData.Substring(10, 4)
            Else
                m_SUMValue.Read = "----"
            End If

            SUMValueRead = 0
            Exit Function
        Catch ex As Exception
            SUMValueRead = -9
        End Try
    End Function

#End Region

#Region "下一桁センサーSUMデータ Read処理"
    ''' <summary>
    ''' Holds the VT reply exposed by SUBSUMValue; only its Read member is set, and only by
    ''' SUBSUMValueRead.
    ''' </summary>
    Protected m_SUBSUMValue As BaseCommunication.StructureCommandResponse9

    ''' <summary>下一桁センサーSUMデータ　プロパティ</summary>
    ReadOnly Property SUBSUMValue() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SUBSUMValue
        End Get
    End Property

    ''' <summary>
    ''' Same exchange as SUMValueRead but with command VT and its own storage field, including the
    ''' "----" result when offset 10 holds ACK.
    ''' </summary>
    Function SUBSUMValueRead() As Integer
        Try
            m_SUBSUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "VT"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                SUBSUMValueRead = ret
                Exit Function
            End If

            If retData.Substring(10, 1) <> ACK Then
                m_SUBSUMValue.Read = retData.Substring(10, 4)
            Else
                m_SUBSUMValue.Read = "----"
            End If

            SUBSUMValueRead = 0
            Exit Function
        Catch ex As Exception
            SUBSUMValueRead = -9
        End Try
    End Function

#End Region

#Region "ガステーブルSUM　読み込み"
    ''' <summary>
    ''' Empty until ReadGasTableSUM succeeds, and reset to empty at the start of each call.
    ''' </summary>
    Protected m_GasTableSUM As String

    ''' <summary>ガステーブルSUM取得プロパティ</summary>
    ReadOnly Property GasTableSUM() As String
        Get
            Return m_GasTableSUM
        End Get
    End Property

    ''' <summary>ガステーブルSUM　読み込み</summary>
    Function ReadGasTableSUM() As Integer
        ' Unlike the VS and VT reads there is no ACK test here: whatever four characters sit at
        ' offset 10 are trimmed of spaces and stored.
        Try
            m_GasTableSUM = ""
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "VV"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                ReadGasTableSUM = ret
                Exit Function
            End If

            m_GasTableSUM = retData.Substring(10, 4).Trim

            ReadGasTableSUM = 0
        Catch ex As Exception
            ReadGasTableSUM = -9
        End Try
    End Function
#End Region

#Region "無操作保存 Write"

    ''' <summary>
    ''' Sends DW with status W and no data. Only the send's return code decides the result, and the
    ''' reply is not inspected, so any reply content still gives 0.
    ''' </summary>
    Overrides Function EEPROMWrite() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "DW"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                EEPROMWrite = ret
                Exit Function
            End If
            EEPROMWrite = 0
        Catch ex As Exception
            EEPROMWrite = -9
        End Try
    End Function

#End Region

#Region "BINダンプ　読み込み"

    ''' <summary>BINダンプ　読み込み</summary>
    ''' <remarks>拡張部分はとりあえず全体0番地から全て読む</remarks>
    Overrides Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
        ' Fills the dump file area by area in this order: power records, ten alarm-trend sectors,
        ' two snapshot ranges, the interval area, then event-alarm, event-trouble, calibration and
        ' setting records. Any failed block fetch stops the whole dump with -8, and an exception
        ' is logged and gives -9. Blocks that are never fetched keep whatever InitializeBinary
        ' left there.
        Dim ret As Boolean
        Dim sb As Integer
        Dim eb As Integer
        Dim i As Long
        Dim pwsbn As Integer
        Dim pwebn As Integer
        Dim aesbn As Integer
        Dim aeebn As Integer
        Dim smsbn As Integer

        ' Must be set before the first inRecord call and before any GetBinDump2 call with a record
        ' size, since both read back through this field.
        mBinDumpPath = FilePath

        ' GetBinDump2 opens FilePath with FileMode.Open, which needs an existing file, and seeks
        ' to each block's flash address, so the file is prepared here with FLASH_SIZE before any
        ' block is fetched.
        InitializeBinary(FilePath, FLASH_SIZE)

        ' Addresses become block numbers by dividing by IRDA_GETN, the payload size of one EP
        ' reply. '/' yields a Double that is rounded when assigned to Integer, so the block number
        ' is exact only for block-aligned addresses. pwsbn and pwebn are the blocks holding an
        ' area's Sp and Ep addresses; aesbn and aeebn are the last blocks of a sector-sized span
        ' starting at each.
        Try

            ' *** 1.0ch対策により処理 ***
            ' 違っても大丈夫なようにする
            pwsbn = PowerSectorSp / IRDA_GETN
            pwebn = PowerSectorEp / IRDA_GETN
            aesbn = pwsbn + PowerSectorSz / IRDA_GETN - 1
            aeebn = pwebn + PowerSectorSz / IRDA_GETN - 1

            ' Only the Sp block is fetched at first, so inRecord can classify it from the file
            ' before deciding what else to request.
            ret = GetBinDump2(FilePath, pwsbn, pwsbn)
            If ret = False Then Return -8

            ' inRecord returns 1 when every record in the block is all 0xFF, 2 when none is, and 3
            ' when both kinds occur. Result 1 fetches the span from the Ep block, and 2 fetches
            ' the rest of the span after the Sp block. Both pass LG_POWER_SZ, so fetching stops at
            ' the first block holding an all-0xFF record. Result 3 fetches nothing more.
            Select Case inRecord(PowerSectorSp, LG_POWER_SZ)
                Case 1  ' 全て空([0000-0c5f]旧人検組みかも)のため全て書き込み 1.0ch
                    ret = GetBinDump2(FilePath, pwebn, aeebn, LG_POWER_SZ)
                Case 2  ' パワー記録が奇数セグメントまで連続使用の為偶数セグメント分のみ書き込む
                    ret = GetBinDump2(FilePath, pwsbn + 1, aesbn, LG_POWER_SZ)
                Case 3
                    ' 全て実のため何もしない
                Case Else
                    ' 想定外のため不問とする
            End Select

            ' After Case 3 or Case Else, ret still holds True from the Sp-block fetch, so only a
            ' failed fetch in Case 1 or 2 returns -8 here.
            If ret = False Then Return -8

            ' *** 続いてセグメント長区画のためBINダンプ両方読む

            i = 1
            ' Walks ten consecutive alarm-trend sectors: i starts at 1 and is tested after each
            ' pass, so the tenth pass leaves it at 11 and ends the loop. eb is a sector's last
            ' block and smsbn the block halfway in. For a sector of 8 blocks starting at block
            ' 100, eb is 107, smsbn is 104, and the next sector starts at 108.
            sb = AlarmTrendSectorSp / IRDA_GETN
            Do
                eb = CInt(sb + AlarmTrendSectorSz / IRDA_GETN - 1)
                smsbn = CInt(sb + AlarmTrendSectorSz / IRDA_GETN / 2)

                ' The header block is fetched alone so its first record can be tested from the
                ' file.
                ret = GetBinDump2(FilePath, sb, sb)
                If ret = False Then Return -8
                ' With break set, inRecord stops at the first all-0xFF header record, so 2 or 3
                ' means the first header record holds data. Only then is the first half of the
                ' sector fetched in full, and the second half fetched record-wise until a block
                ' holds an empty data record. A sector whose first header record is empty gets
                ' only its header block.
                If inRecord(CInt(sb * IRDA_GETN), LG_ALARM_HEAD_SZ, True) >= 2 Then
                    ' ヘッダーありならセクタ先頭部分は書き込み、データ部分を書き込み
                    ret = GetBinDump2(FilePath, sb + 1, smsbn)
                    If ret = False Then Return -8
                    ret = GetBinDump2(FilePath, smsbn + 1, eb, LG_ALARM_DATA_SZ)
                    If ret = False Then Return -8
                End If

                i = i + 1
                If i > 10 Then Exit Do

                sb = eb + 1
            Loop

            ' Both snapshot ranges are fetched block by block with no record check. The end block
            ' is the start block plus the distance from Sp to Ep plus one block, divided by
            ' IRDA_GETN - 1 and rounded on conversion to Integer.
            sb = SnapSectorSp / IRDA_GETN
            eb = sb + (SnapSectorEp + IRDA_GETN - SnapSectorSp) / (IRDA_GETN - 1)

            ret = GetBinDump2(FilePath, sb, eb)
            If ret = False Then Return -8

            ' The extended snapshot range uses the same formula with its own Sp and Ep.
            sb = SnapSectorSpExt / IRDA_GETN
            eb = sb + (SnapSectorEpExt + IRDA_GETN - SnapSectorSpExt) / (IRDA_GETN - 1)

            ret = GetBinDump2(FilePath, sb, eb)
            If ret = False Then Return -8

            sb = IntervalSectorSp / IRDA_GETN
            ' eb is the last block of the interval area, counted from the Sp block over the
            ' distance from Sp to Ep plus one sector. That last block is fetched first and tested
            ' as a single record of IRDA_GETN bytes, so the result can only be 1 or 2.
            eb = sb + (IntervalSectorEp + IntervalSectorSz - IntervalSectorSp) / IRDA_GETN - 1

            ' 常に逆転していないため それぞれが独立しているかもしれない為 常にセグメント情報を読んで 処理を分ける
            ret = GetBinDump2(FilePath, eb, eb)
            If ret = False Then Return -8

            ' If the last block holds any non-0xFF byte, every block from sb to eb - 1 is fetched.
            ' If it is entirely 0xFF, the same range is fetched with IntervalSectorSz as record
            ' size, stopping at the first block that contains an empty record.
            If inRecord(CInt(eb * IRDA_GETN), IRDA_GETN) >= 2 Then
                ret = GetBinDump2(FilePath, sb, eb - 1)
            Else
                ' あきらかに連続(先頭は含まず)なので少し下がる
                ret = GetBinDump2(FilePath, sb, eb - 1, IntervalSectorSz)
            End If
            If ret = False Then Return -8

            ' *** 1.0chではnext for loopがあったが1.1では実:Sp<Speのときは全て書き込み

            pwsbn = EventAlarmSectorSp / IRDA_GETN
            ' The event-alarm area repeats the power-area steps with its own addresses and
            ' LG_ALARM_EVENT_SZ: fetch the Sp block, classify it, then fetch from the Ep block for
            ' 1, the rest of the Sp span for 2, or nothing more for 3.
            pwebn = EventAlarmSectorEp / IRDA_GETN
            aesbn = pwsbn + EventAlarmSectorSz / IRDA_GETN - 1
            aeebn = pwebn + EventAlarmSectorSz / IRDA_GETN - 1

            ret = GetBinDump2(FilePath, pwsbn, pwsbn)
            If ret = False Then Return -8

            Select Case inRecord(EventAlarmSectorSp, LG_ALARM_EVENT_SZ)
                Case 1  ' 全て空([0000-0c5f]旧人検組みかも)のため全て書き込み 1.09
                    ret = GetBinDump2(FilePath, pwebn, aeebn, LG_ALARM_EVENT_SZ)
                Case 2  ' アラーム発生履歴記録が奇数セグメントまで連続使用の為偶数セグメント分のみ書き込む
                    ret = GetBinDump2(FilePath, pwsbn + 1, aesbn, LG_ALARM_EVENT_SZ)
                Case 3
                    ' 全て実のため何もしない
                Case Else
                    ' 想定外のため不問とする
            End Select

            If ret = False Then Return -8

            ' The trouble-event area follows the same three-way choice with LG_TROUBLE_EVENT_SZ as
            ' record size.
            pwsbn = EventTroubleSectorSp / IRDA_GETN
            pwebn = EventTroubleSectorEp / IRDA_GETN
            aesbn = pwsbn + EventTroubleSectorSz / IRDA_GETN - 1
            aeebn = pwebn + EventTroubleSectorSz / IRDA_GETN - 1

            ret = GetBinDump2(FilePath, pwsbn, pwsbn)
            If ret = False Then Return -8

            Select Case inRecord(EventTroubleSectorSp, LG_TROUBLE_EVENT_SZ)
                Case 1  ' 全て空のため全て書き込み
                    ret = GetBinDump2(FilePath, pwebn, aeebn, LG_TROUBLE_EVENT_SZ)
                Case 2  ' 奇数セグメントまで連続使用の為偶数セグメント分のみ書き込む
                    ret = GetBinDump2(FilePath, pwsbn + 1, aesbn, LG_TROUBLE_EVENT_SZ)
                Case 3
                    ' 全て実のため何もしない
                Case Else
                    ' 想定外のため不問とする
            End Select

            If ret = False Then Return -8

            pwsbn = CalibrationSectorSp / IRDA_GETN
            pwebn = CalibrationSectorEp / IRDA_GETN
            aesbn = pwsbn + CalibrationSectorSz / IRDA_GETN - 1
            aeebn = pwebn + CalibrationSectorSz / IRDA_GETN - 1

            ret = GetBinDump2(FilePath, pwsbn, pwsbn)
            If ret = False Then Return -8

            Select Case inRecord(CalibrationSectorSp, LG_CALIBRATION_SZ)
                Case 1  ' 全て空(実運用の人検組みかも)のため全て書き込み
                    ret = GetBinDump2(FilePath, pwebn, aeebn, LG_CALIBRATION_SZ)
                Case 2  ' 前回校正、調整記録が奇数セグメントまで連続使用の為偶数セグメント分のみ書き込む
                    ret = GetBinDump2(FilePath, pwsbn + 1, aesbn, LG_CALIBRATION_SZ)
                Case 3
                    ' 全て実のため何もしない
                Case Else
                    ' 想定外のため不問とする
            End Select
            If ret = False Then Return -8

            ' The setting area ends the dump. As in every area, a result of 3 or an unexpected
            ' value leaves ret True from the Sp-block fetch.
            pwsbn = SettingSectorSp / IRDA_GETN
            pwebn = SettingSectorEp / IRDA_GETN
            aesbn = pwsbn + SettingSectorSz / IRDA_GETN - 1
            aeebn = pwebn + SettingSectorSz / IRDA_GETN - 1 ' 2012.2.17

            ret = GetBinDump2(FilePath, pwsbn, pwsbn)
            If ret = False Then Return -8

            Select Case inRecord(SettingSectorSp, LG_SETTING_REC_SZ)
                Case 1  ' 全て空(実運用の人検組みかも)のため全て書き込み
                    ret = GetBinDump2(FilePath, pwebn, aeebn, LG_SETTING_REC_SZ)
                Case 2  ' 動作条件設定 が奇数セグメントまで連続使用の為偶数セグメント分のみ書き込む
                    ret = GetBinDump2(FilePath, pwsbn + 1, aesbn, LG_SETTING_REC_SZ)
                Case 3
                    ' 全て実のため何もしない
                Case Else
                    ' 想定外のため不問とする
            End Select
            If ret = False Then Return -8


            ' Reached only when every fetch in every area returned True.
            FlashMemoryDumpRead = 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            FlashMemoryDumpRead = -9
        End Try

    End Function

    ''' <summary>
    ''' Fetches blocks sb through eb inclusive with the EP command, one block per exchange, and
    ''' writes each block's IRDA_GETN payload bytes into FilePath at block number times IRDA_GETN.
    ''' With a nonzero recsize it stops after the first written block holding an all-0xFF record of
    ''' that size and still returns True. It returns False only when an exchange fails. Block sb is
    ''' always fetched once, because the end test follows the fetch.
    ''' </summary>
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
        Dim rn As String
        ' The reply buffer holds the block plus 19 more bytes; the payload starts at byte 15 of
        ' it.
        Dim GetBinData(IRDA_GETN - 1 + 19) As Byte
        Dim DumpBinData(IRDA_GETN - 1) As Byte
        Dim ret As Integer

        m_CommTimeOut = g_Setting.TimeOutA

        Dim cmd As String = "EP"
        Dim status As String = "R"
        Dim ptr As String
        Dim adr As Long

        ' rn is the current block number. It is sent as four upper-case hex digits, so block 26
        ' goes out as 001A; only block numbers below 0x10000 are sent unchanged.
        rn = sb
        Do

            adr = rn * IRDA_GETN
            ptr = Right("0000" & Hex(rn), 4)

            ' 送信待ちの間は待機する
            Dim firstWait As Boolean = True
            ' Waits before each request while a send is pending. The first pass logs and clears
            ' WaitSendControl, after which only WaitSendStatus keeps the loop going. The loop
            ' polls every 10 ms and runs Application.DoEvents so queued UI messages are processed
            ' meanwhile.
            Do While WaitSendControl Or WaitSendStatus
                If firstWait Then
                    debugCommanIn("停止")
                    firstWait = False
                    WaitSendControl = False
                End If
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop

            ret = SendStrReceiveBin(cmd, status, ptr, EOT, GetBinData, IRDA_GETN + 19)
            ' On a failed exchange the cradle connection is queried, its result is discarded, and
            ' False makes FlashMemoryDumpRead return -8. Blocks already written stay in the file.
            If ret <> 0 Then
                debugCommanIn("ret= " & CStr(ret))
                ret = Cradle.DeviceConnectionConfirmRead()
                Return False
            End If

            ' Closing the writer after each block flushes it, so the inRecord check below and
            ' later checks read the bytes just written.
            Dim fs As New System.IO.FileStream(FilePath, System.IO.FileMode.Open)
            Dim bw As New System.IO.BinaryWriter(fs, System.Text.Encoding.ASCII)
            bw.Seek(adr, System.IO.SeekOrigin.Begin)

            ' Takes IRDA_GETN bytes from offset 15, leaving out the 15 leading and 4 trailing
            ' reply bytes.
            Array.Copy(GetBinData, 15, DumpBinData, 0, IRDA_GETN)
            bw.Write(DumpBinData)
            bw.Close()

            ' The block just written is read back through mBinDumpPath. Any result other than 2
            ' means it contains at least one all-0xFF record, so fetching ends. With 64-byte
            ' records in a 256-byte block whose third record is empty, inRecord returns 3 and no
            ' later block is requested.
            If recsize <> 0 Then
                If inRecord(adr, recsize, True) <> 2 Then
                    debugCommanIn("全て実でない " & rn & ":" & CStr(eb))
                    Exit Do
                End If
            End If

            rn = rn + 1
            If rn > eb Then Exit Do
        Loop
        debugCommanIn("完了　" & rn & ":" & CStr(eb))
        GetBinDump2 = True
    End Function

    ''' <summary>
    ''' Classifies the IRDA_GETN bytes at address in mBinDumpPath record by record. A record counts
    ''' as empty when all its bytes are 0xFF, and the last record is cut at the block end. The
    ''' result is 1 when only empty records were seen, 2 when only used ones were seen, and 3 when
    ''' both were.
    ''' </summary>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        Dim fno As Integer
        Dim DumpBinData() As Byte
        Dim tmpAry As Boolean '1.108

        fno = FreeFile()

        fno = FreeFile()
        FileOpen(fno, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        DumpBinData = getFlashDump(fno, address, IRDA_GETN)
        FileClose(fno)

        inRecord = 0
        Dim ext As Integer = 0
        ' With a 256-byte block of 64-byte records and no break, a used record followed by an
        ' empty one sets both flags and stops the loop. Four empty records give 1, and four used
        ' records give 2. With break, the loop also stops at the first empty record, so a block
        ' whose first record is empty gives 1 whatever follows.
        For j As Integer = 0 To IRDA_GETN - 1 Step recsize
            tmpAry = False '1.108
            For i As Integer = j To Math.Min(j + recsize, IRDA_GETN) - 1
                If DumpBinData(i) <> &HFF Then
                    tmpAry = True
                    Exit For
                End If
            Next
            If tmpAry = False Then
                inRecord = 1
                If break = True Then Exit For
            Else
                ext = 1
            End If
            If inRecord = 1 And ext = 1 Then Exit For '1.1-2
        Next

        ' ext contributes 2 and the empty flag 1, giving the codes that FlashMemoryDumpRead tests
        ' by case or against 2, and GetBinDump2 compares with 2.
        inRecord = ext * 2 + inRecord
    End Function


#End Region

#Region "データログデータクリア処理"
    ''' <summary>
    ''' Complete is reset before XC is sent, so a failure leaves it False; it becomes True only when
    ''' the reply has ACK at offset 10. The return value is 0 whenever the exchange succeeds, so
    ''' callers must read Complete to learn whether the device accepted the clear.
    ''' </summary>
    Public Overrides Function DataLogClearExec() As Integer

        Try
            m_DataLogClear.Complete = False

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "XC"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                DataLogClearExec = ret
                Exit Function
            End If

            If retData.Substring(10, 1) = ACK Then
                m_DataLogClear.Complete = True
            End If

            DataLogClearExec = 0

        Catch ex As Exception
            DataLogClearExec = -9
        End Try
    End Function

#End Region

#Region "保存ボタン to Default"

    ''' <summary>保存ボタン to Default</summary>
    Public Function RecoveryFactorySettings() As Integer
        ' Sends FB with status R. Only the send code is checked, and the reply is not parsed.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "FB"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                RecoveryFactorySettings = ret
                Exit Function
            End If

            RecoveryFactorySettings = 0
        Catch ex As Exception
            RecoveryFactorySettings = -9
        End Try
    End Function

    ''' <summary>保存ボタン to Settings</summary>
    Public Function SaveFactorySettings() As Integer
        ' Same FB command as RecoveryFactorySettings, differing only in status W; again only the
        ' send code decides the result.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "FB"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                SaveFactorySettings = ret
                Exit Function
            End If

            SaveFactorySettings = 0
        Catch ex As Exception
            SaveFactorySettings = -9
        End Try
    End Function


#End Region

#Region "アラーム設定　読み込み/書き込み"

    ''' <summary>アラーム設定 to Factory Settings</summary>
    Public Function RecoveryAlarmSettings() As Integer
        ' Sends AJ with status R; the reply is not parsed, and only the send code is returned.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "AJ"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                RecoveryAlarmSettings = ret
                Exit Function
            End If

            RecoveryAlarmSettings = 0
        Catch ex As Exception
            RecoveryAlarmSettings = -9
        End Try
    End Function

    ''' <summary>アラーム設定 to Settings</summary>
    Public Function SaveAlarmSettings() As Integer
        ' Same AJ command as RecoveryAlarmSettings, differing only in status W.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "AJ"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                SaveAlarmSettings = ret
                Exit Function
            End If

            SaveAlarmSettings = 0
        Catch ex As Exception
            SaveAlarmSettings = -9
        End Try
    End Function


    ''' <summary>
    ''' Holds the key-lock value last reported by the EN command; ENRead and ENWrite both set its
    ''' Read member.
    ''' </summary>
    Protected m_EN As BaseCommunication.StructureCommandResponse4
    Public ReadOnly Property EN() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_EN
        End Get
    End Property
#End Region

#Region "キーロック設定の読み込み"

    ''' <summary>
    ''' Converts the single character at offset 10 with CInt. A non-numeric character throws and
    ''' gives -9, leaving the previous value in m_EN.
    ''' </summary>
    Function ENRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "EN"
            Dim ret As Integer
            Dim status As String = "R"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                ENRead = ret
                Exit Function
            End If

            m_EN.Read = CInt(retData.Substring(10, 1))

            ENRead = 0
        Catch ex As Exception
            ENRead = -9
        End Try
    End Function

#End Region

#Region "キーロック設定の書き込み"

    ''' <summary>
    ''' dat is sent as its decimal text. m_EN.Read is then taken from the reply's one character at
    ''' offset 10 rather than from dat, so it holds the value the device reports.
    ''' </summary>
    Function ENWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "EN"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = CStr(dat)
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                ENWrite = ret
                Exit Function
            End If

            m_EN.Read = CInt(retData.Substring(10, 1))

            ENWrite = 0
        Catch ex As Exception
            ENWrite = -9
        End Try
    End Function

#End Region

#Region "パワーOFF信号出力  Write"

    ''' <summary>
    ''' Returns 0 whenever the RO exchange completes. m_PowerOff.Write alone tells whether the reply
    ''' had ACK at offset 10, and it stays False if the send fails or throws.
    ''' </summary>
    Overrides Function PowerOffWrite() As Integer

        Try
            ' 信号プロパティの読み出しフラグを未読出しに設定
            m_PowerOff.Write = False

            ' 電源OFF処理タイムアウト値を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "RO"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String = ""
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                PowerOffWrite = ret
                Exit Function
            End If

            ' 電源OFF機能不具合項目を判定する
            If retData.Substring(10, 1) = ACK Then
                ' 正常終了の場合
                m_PowerOff.Write = True
            Else
                ' 異常終了の場合
                m_PowerOff.Write = False
            End If

            PowerOffWrite = 0

        Catch ex As Exception
            PowerOffWrite = -9
        End Try

    End Function

#End Region

#Region "Bump試験 (GXforce用）"
    ''' <summary>
    ''' Has no body, so it returns the Integer default 0 without sending anything; the bump test is
    ''' run by the overload that takes sensor values.
    ''' </summary>
    Public Overrides Function BumpExec() As Integer

    End Function


    ''' <summary>Bump試験</summary>
    Public Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer

        ' Builds the D2 request from the cradle serial number padded to 20 characters, the rounded
        ' bump threshold padded left to two characters, and one eight-character field per sensor,
        ' all comma-separated. The reply supplies per sensor k, counted from 1, a one-digit
        ' judgement at offset 9 + k, eight-character result and test-gas fields, and one shared
        ' timestamp.
        Try
            ' Bump試験タイムアウト値を設定
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "D2"
            Dim ret As Integer
            Dim status As String = "W"
            Dim sendData As String
            Dim retData As String = ""
            Dim chkPos As Integer = 10
            Dim chnl As String = "02"

            ' CInt rounds the threshold, so 49.6 becomes 50; PadLeft never shortens, so a
            ' threshold of 100 or more takes three characters.
            sendData = Cradle.SerialNumber.Read.PadRight(20) & "," & CStr(CInt(g_Setting.BumpTestThreshold)).PadLeft(2, " ")
            Dim sendGasStr As String = ""
            Dim comma As String = ""
            Dim wkstr As String
            Dim SensCnt As Integer
            For SensCnt = 0 To SensorCmdCount - 1
                ' A sensor value of -1 sends eight asterisks and leaves that sensor's mail-bump
                ' flag untouched.
                If sensorValue(SensCnt) = -1 Then
                    ' ガス値がない場合 **-**(GX2009用）
                    sendGasStr = sendGasStr & comma & "*".PadRight(8, "*")
                Else
                    'ガス値をフォーマットに合わせた文字列にする
                    wkstr = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(SensCnt), m_Point.Read.Point(SensCnt), 8)
                    ' A formatted value of five asterisks is still sent but does not mark the
                    ' sensor; any other value sets Yes. This method never clears Yes, so a flag
                    ' left True by an earlier call stays True.
                    sendGasStr = sendGasStr & comma & wkstr
                    If wkstr = "*****" Then
                        ' 現在濃度が読み込めていない場合はBumpテストは行わない
                    Else
                        ' ガス値を取得できている場合はBump試験にてにて更新する
                        m_SDMMailBump(SensCnt).Yes = True
                    End If
                End If
                ' comma is empty only before the first sensor. After the loop it is ",", so the
                ' append below joins the gas list to the threshold with one comma, as in
                ' serial,threshold,********,value for two sensors.
                comma = ","
            Next
            sendData = sendData & comma & sendGasStr

            ret = MakeCmdStrAndSendCmdStr(cmd, status, sendData, EOT, retData, chkPos, chnl)
            If ret <> 0 Then
                BumpExec = ret
                Exit Function
            End If

            ' Bump試験結果判定
            For SensCnt = 1 To SensorCmdCount
                ' Each judgement is one digit read with CInt. A non-digit throws, and the call
                ' logs and returns -9 with earlier sensors' results already stored.
                m_BumpResult.Read.judge(SensCnt - 1) = CInt(retData.Substring(10 + (SensCnt - 1), 1))
                If (m_SDMMailBump(SensCnt - 1).Yes = True) Then
                    m_SDMMailBump(SensCnt - 1).PassFail = m_BumpResult.Read.judge(SensCnt - 1)
                End If
            Next

            ' 試験結果（校正後）と試験ガス
            Dim wkTest As String
            For SensCnt = 1 To SensorCmdCount
                ' Fields repeat every 18 characters: sensor 1 uses 15-22 for the result and 24-31
                ' for the test gas, and sensor 2 uses 33-40 and 42-49. The characters between the
                ' fields are skipped.
                wkTest = retData.Substring(15 + (SensCnt - 1) * 18, 8)
                If wkTest = "********" Then
                    ' Eight asterisks mean no value and are stored as -121 instead of being
                    ' converted; any other text goes through CSngComma. The test-gas field below
                    ' follows the same rule.
                    m_BumpResult.Read.result(SensCnt - 1) = -121
                Else
                    m_BumpResult.Read.result(SensCnt - 1) = CSngComma(retData.Substring(15 + (SensCnt - 1) * 18, 8))
                End If
                If (m_SDMMailBump(SensCnt - 1).Yes = True) Then
                    m_SDMMailBump(SensCnt - 1).After_TestResult = m_BumpResult.Read.result(SensCnt - 1)
                End If
                ' 試験ガス
                wkTest = retData.Substring(24 + (SensCnt - 1) * 18, 8)
                If wkTest = "********" Then
                    m_BumpResult.Read.test(SensCnt - 1) = -121
                Else
                    m_BumpResult.Read.test(SensCnt - 1) = CSngComma(retData.Substring(24 + (SensCnt - 1) * 18, 8))
                End If
                If (m_SDMMailBump(SensCnt - 1).Yes = True) Then
                    m_SDMMailBump(SensCnt - 1).Before_TestGas = m_BumpResult.Read.test(SensCnt - 1)
                End If
            Next
            ' BUMPテスト実施日時
            For SensCnt = 1 To SensorCmdCount
                ' Every sensor gets the same timestamp: the twelve characters at offset 87, in
                ' yyMMddHHmmss form.
                m_BumpResult.Read.execDate(SensCnt - 1) = yyMMddHHmmss2DateTime(retData.Substring(87, 12))
                If (m_SDMMailBump(SensCnt - 1).Yes = True) Then
                    m_SDMMailBump(SensCnt - 1).ResultTime = m_BumpResult.Read.execDate(SensCnt - 1)
                End If
            Next

            BumpExec = 0
        Catch ex As Exception
            ' As in FlashMemoryDumpRead, the exception is logged before -9 is returned.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            BumpExec = -9
        End Try

    End Function

#End Region

End Class
