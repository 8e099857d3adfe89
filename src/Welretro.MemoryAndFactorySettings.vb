' Runs the device's memory, firmware-version, clock, flash-dump and settings commands over the
' link and keeps each reply in a member field. Most methods follow the same path: set
' m_CommTimeOut to g_Setting.TimeOutA, send a two-letter command with a one-letter function (R, W,
' C or S) and a parameter through MakeCmdStrAndSendCmdStr, then read fixed-width text starting at
' offset 10 of the reply into a field that a read-only property exposes. Each returns 0 on
' success, passes on any nonzero result from the send, and returns -9 if an exception is thrown.
' FlashMemoryDumpRead is the long path: it walks each flash region sector by sector through
' GetBinDump2, which writes each received sector into the dump file, and inRecord, which reads
' that file back to count erased records and so decide how far a region is read.
Imports System.Text
Imports DockingE2.BaseCommunication
Imports System.IO
Imports DockingE2.General

Partial Public Class Welretro
    Inherits BaseDevice

#Region "プロパティ"





#End Region
#Region "メソッド"

    ''' <summary>
    ''' Sends the given time to the device and stores the time the device sends back in
    ''' m_DateTime.Read; m_DateTime.Write is only cleared here.
    ''' </summary>
    Public Overrides Function DateTimeWrite(dateTimeData As DateTime) As Integer
        Dim ret As Integer

        Try
            m_DateTime.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCommand As String = "HC"
            Dim strFunction As String = "W"

            ' Two digits per field, year first, so the parameter is always 12 characters; for
            ' example a time of 14:07:09 supplies the last six digits "140709".
            Dim strPara As String = Format(dateTimeData, "yyMMddHHmmss")
            Dim retStrRead As String = ""
            Dim retVal As Integer

            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The reply must carry at least 22 characters; a shorter reply makes Substring throw,
            ' which the Catch turns into -9 and leaves m_DateTime.Read unset.
            Dim strData As String = retStrRead.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(strData)

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Clearing Read first means a failed or thrown read leaves Nothing instead of an older ROM
    ''' number.
    ''' </summary>
    Public Overrides Function RomNumberRead() As Integer
        Dim ret As Integer
        Try
            m_RomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "VP"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal

            'ROM番号値をセット
            m_RomNumber.Read = retStrRead.Substring(10, 5).Trim

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property IRRomNumber As StructureCommandResponse9
        Get
            Return m_IRRomNumber
        End Get
    End Property
    ''' <summary>
    ''' Same exchange as RomNumberRead, but with the "IV" command and the result kept in
    ''' m_IRRomNumber.
    ''' </summary>
    Public Function IRRomNumberRead() As Integer
        Dim ret As Integer
        Try
            m_IRRomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "IV"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            'ROM番号値をセット
            m_IRRomNumber.Read = retStrRead.Substring(10, 5).Trim

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property BLERomNumber As StructureCommandResponse9
        Get
            Return m_BLERomNumber
        End Get
    End Property
    ''' <summary>
    ''' Differs from the other ROM reads in the width it takes: eight characters rather than five.
    ''' </summary>
    Public Function BLERomNumberRead() As Integer
        Dim ret As Integer
        Try
            m_BLERomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "VN"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            'ROM番号値をセット
            m_BLERomNumber.Read = retStrRead.Substring(10, 8).Trim

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' An ACK character in the first payload position means the device sent no value, and the field
    ''' is set to the placeholder "----" rather than left Nothing.
    ''' </summary>
    Public Overrides Function SUMValueRead() As Integer
        Dim ret As Integer
        Try
            m_SUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "VS"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Only the first payload character is tested; when it is anything other than ACK, four
            ' characters are taken as the value.
            If retStrRead.Substring(10, 1) <> ControlChar.ACK Then
                m_SUMValue.Read = retStrRead.Substring(10, 4)
            Else
                m_SUMValue.Read = "----"
            End If

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property IRSUMValue As StructureCommandResponse9
        Get
            Return Me.m_IRSUMValue
        End Get
    End Property
    ''' <summary>
    ''' Same ACK-or-value handling as SUMValueRead, using the "FQ" command and m_IRSUMValue.
    ''' </summary>
    Public Function IRSUMValueRead() As Integer
        Dim ret As Integer
        Try
            m_IRSUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "FQ"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            If retStrRead.Substring(10, 1) <> ControlChar.ACK Then
                m_IRSUMValue.Read = retStrRead.Substring(10, 4)
            Else
                m_IRSUMValue.Read = "----"
            End If
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Sends the write command and reports only whether the exchange succeeded; no reply content is
    ''' examined.
    ''' </summary>
    Public Overrides Function EEPROMWrite() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "DW"
            Dim strFunction As String = "W"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Returns 0 when every region was read, -8 as soon as any sector transfer fails (later regions
    ''' are then not read), and -9 after logging an exception.
    ''' </summary>
    Public Overrides Function FlashMemoryDumpRead(FilePath As String) As Integer
        Dim ret As Integer
        ' inRecord reads from mBinDumpPath, not from a parameter, so this assignment must come
        ' before any GetBinDump2 or inRecord call or they would check a different file.
        mBinDumpPath = FilePath
        ' GetBinDump2 opens the file with FileMode.Open and seeks to each sector's offset, so the
        ' file must exist before the first sector read; it is prepared here with the flash size.
        Call InitializeBinary(FilePath, FLASH_SIZE)
        Try

            Dim sec2 As Integer
            Dim sec As Integer
            Dim sec5 As Long
            Dim bret As Boolean
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'パワー領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'パワー診断データ
            sec = PowerSectorSp / IRDA_GETN
            ' Region start and size are byte values, so dividing by IRDA_GETN gives sector
            ' numbers; sec2 is the region's last sector, which is read alone first as a probe.
            sec2 = sec + PowerSectorSz / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            'パワー診断データは、レコード内を検索
            Dim stp2 As Integer
            ' The probe decides the read mode: result 1 means the last sector holds only erased
            ' records, and the region is then read with record checking so it can stop early; any
            ' data there means every sector is read.
            stp2 = inRecord(sec2 * IRDA_GETN, LG_POWER_SZ)
            If stp2 = 1 Then
                bret = GetBinDump2(FilePath, sec, sec2, LG_POWER_SZ)
            Else
                bret = GetBinDump2(FilePath, sec, sec2, 0)
            End If
            If bret = False Then
                Return -8 'リード失敗
            End If


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'アラーム・トレンド領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim secC As Integer
            ' sec5 counts alarm-trend blocks; the exit test after the tenth block caps the loop,
            ' which has no other exit.
            sec5 = 1
            ' Each pass handles one block of AlarmTrendSectorSz bytes: a header sector, then a
            ' history half, then a trend half. For example, with an 8-sector block starting at
            ' sector 100, sec2 is 107 and secC is 104, so sector 100 is probed, 101 to 104 are
            ' read in full and 105 to 107 with record checking.
            sec = AlarmTrendSectorSp / IRDA_GETN
            Do
                sec2 = sec + AlarmTrendSectorSz / IRDA_GETN - 1
                secC = sec + AlarmTrendSectorSz / IRDA_GETN / 2
                'アラーム基本情報は、レコード内を検索
                bret = GetBinDump2(FilePath, sec, sec, 0)
                If bret = False Then
                    Return -8 'リード失敗
                End If
                ' The break flag makes inRecord stop at the first erased record, so a result of 2
                ' or more means at least one header record with data comes before any erased one;
                ' otherwise the rest of the block is skipped.
                If inRecord(sec * IRDA_GETN, LG_ALARM_HEAD_SZ, True) >= 2 Then
                    'アラーム基本情報の下位 アラーム履歴
                    bret = GetBinDump2(FilePath, sec + 1, secC, 0)
                    If bret = False Then
                        Return -8 'リード失敗
                    End If
                    'アラームトレンドデータは、レコード内を検索
                    bret = GetBinDump2(FilePath, secC + 1, sec2, LG_ALARM_DATA_SZ)
                    If bret = False Then
                        Return -8 'リード失敗
                    End If

                End If
                sec5 = sec5 + 1
                If sec5 > 10 Then
                    '無限ループ防止
                    Exit Do
                End If
                ' The next block starts right after this one, whether or not this block was read.
                sec = sec2 + 1
            Loop


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'インターバル領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'トレンド統計データ
            sec = IntervalSectorSp / IRDA_GETN
            ' The span runs from IntervalSectorSp up to IntervalSectorEp plus one
            ' IntervalSectorSz, so sec2 is the last sector of that whole range; it is probed as
            ' one record the size of a whole sector.
            sec2 = sec + (IntervalSectorEp + IntervalSectorSz - IntervalSectorSp) / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            'インターバルは、レコード内を検索
            If inRecord(sec2 * IRDA_GETN, IRDA_GETN) >= 2 Then
                'データがあればすべて報告（セクター２枚目は）
                bret = GetBinDump2(FilePath, sec, sec2 - 1, 0)
            Else
                'データがあればすべて報告
                bret = GetBinDump2(FilePath, sec, sec2 - 1, IntervalSectorSz)
            End If
            ' Either branch reads only up to sec2 - 1; the last sector is stored only by the probe
            ' read above.
            If bret = False Then
                Return -8 'リード失敗
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'イベント・アラーム領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim stp2A As Integer
            ' The event-alarm, event-trouble, calibration and settings regions below all use the
            ' same probe-then-read pattern as the power region, each with its own record size.
            sec = EventAlarmSectorSp / IRDA_GETN
            sec2 = sec + EventAlarmSectorSz / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            'イベント・アラーム診断データは、レコード内を検索
            stp2A = inRecord(sec2 * IRDA_GETN, LG_ALARM_EVENT_SZ)
            If stp2A = 1 Then
                bret = GetBinDump2(FilePath, sec, sec2, LG_ALARM_EVENT_SZ)
            Else
                bret = GetBinDump2(FilePath, sec, sec2, 0)
            End If
            If bret = False Then
                Return -8 'リード失敗
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'イベント・トラブル領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim stp2B As Integer
            sec = EventTroubleSectorSp / IRDA_GETN
            sec2 = sec + EventTroubleSectorSz / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            'イベントトラブルデータは、レコード内を検索
            stp2B = inRecord(sec2 * IRDA_GETN, LG_TROUBLE_EVENT_SZ)
            If stp2B = 1 Then
                bret = GetBinDump2(FilePath, sec, sec2, LG_TROUBLE_EVENT_SZ)
            Else
                bret = GetBinDump2(FilePath, sec, sec2, 0)
            End If
            If bret = False Then
                Return -8 'リード失敗
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'キャリブレーション領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim stp2C As Integer
            sec = CalibrationSectorSp / IRDA_GETN
            sec2 = sec + CalibrationSectorSz / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            'キャリブレーションデータは、レコード内を検索
            stp2C = inRecord(sec2 * IRDA_GETN, LG_CALIBRATION_SZ)
            If stp2C = 1 Then
                bret = GetBinDump2(FilePath, sec, sec2, LG_CALIBRATION_SZ)
            Else
                bret = GetBinDump2(FilePath, sec, sec2, 0)
            End If
            If bret = False Then
                Return -8 'リード失敗
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '初期設定領域を読む
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim stp2D As Integer
            sec = SettingSectorSp / IRDA_GETN
            sec2 = sec + SettingSectorSz / IRDA_GETN - 1
            bret = GetBinDump2(FilePath, sec2, sec2, 0)
            If bret = False Then
                Return -8 'リード失敗
            End If
            '初期設定データは、レコード内を検索
            stp2D = inRecord(sec2 * IRDA_GETN, LG_SETTING_REC_SZ)
            If stp2D = 1 Then
                bret = GetBinDump2(FilePath, sec, sec2, LG_SETTING_REC_SZ)
            Else
                bret = GetBinDump2(FilePath, sec, sec2, 0)
            End If
            If bret = False Then
                Return -8 'リード失敗
            End If

            ret = 0
        Catch ex As Exception
            ' Only this method logs the exception; the others just return -9.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Reads sectors sb through eb inclusive, writes each into FilePath at sector number times
    ''' IRDA_GETN, and returns False only when a transfer fails. With recsize nonzero, it stops
    ''' early after four sectors in a row that each contain an erased record, and still returns
    ''' True.
    ''' </summary>
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, _
                                 ByVal eb As Integer, Optional recsize As Integer = 0) As Boolean

        Dim retVal As Integer
        Dim readStr As String

        m_CommTimeOut = g_Setting.TimeOutA

        Dim Size As Long
        ' A reply carries IRDA_GETN data bytes plus 14 more; the data starts at offset 10 of the
        ' buffer.
        Dim CvtBuf(IRDA_GETN + 14 - 1) As Byte
        Dim wdbuf(IRDA_GETN - 1) As Byte
        Dim strCommand As String = "EP"
        Dim strFunction As String = "R" 'Rは押し出し読み込み
        Dim strPara As String
        Dim i As Integer

        i = 0
        ' The sector number is kept as a string and converted with CDbl each time it is used as a
        ' number.
        readStr = sb

        Do
            Size = IRDA_GETN * CDbl(readStr)
            ' The parameter is the sector number as four zero-padded hex digits, for example
            ' sector 26 gives "001A".
            strPara = Right("0000" & Hex(readStr), 4)
            Dim stp As Boolean = True
            ' Waits in 10 ms steps, pumping window messages, until no other send is pending.
            ' WaitSendControl is cleared on the first pass only, and the stp flag keeps the stop
            ' message from being logged twice.
            Do While WaitSendControl Or WaitSendStatus
                If stp Then
                    debugCommanIn("停止")
                    stp = False '２重に発生しないようにする
                    WaitSendControl = False
                End If
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            retVal = SendStrReceiveBin(strCommand, strFunction, strPara, ControlChar.EOT, _
                                      CvtBuf, IRDA_GETN + 14)
            ' On a failed transfer the connection check is called, its result is discarded, and
            ' the caller sees False.
            If retVal <> 0 Then
                debugCommanIn("ret= " & CStr(retVal))
                retVal = Cradle.DeviceConnectionConfirmRead()
                Return False
            End If

            ' The file is reopened for every sector so that inRecord, which opens the same path,
            ' sees each sector as soon as it is written.
            Dim ffs As New FileStream(FilePath, FileMode.Open)
            Dim bw As New BinaryWriter(ffs, System.Text.Encoding.ASCII)

            bw.Seek(CInt(Size), SeekOrigin.Begin)

            ' Strips the 10 bytes before the data and the bytes after it, so exactly IRDA_GETN
            ' bytes go to the file.
            System.Array.Copy(CvtBuf, 10, wdbuf, 0, IRDA_GETN)
            bw.Write(wdbuf)
            bw.Close()
            ' i counts consecutive sectors that are not completely filled. A sector whose records
            ' all hold data resets it to 0, and the fourth such sector in a row ends the loop,
            ' having already been written.
            If recsize <> 0 Then
                If inRecord(Size, recsize, True) <> 2 Then
                    i = i + 1
                    If i = 4 Then
                        debugCommanIn("全て実でない " & readStr & ":" & CStr(eb))
                        Exit Do
                    End If
                Else
                    i = 0
                End If
            End If
            ' Advances to the next sector; the loop ends after sector eb has been written.
            readStr = CDbl(readStr) + 1
            If CDbl(readStr) > eb Then
                Exit Do
            End If
        Loop

        debugCommanIn("完了　" & readStr & ":" & CStr(eb))
        Return True
    End Function

    ''' <summary>
    ''' パワー診断データがレコード内に１つでも存在ているかは、検索
    ''' </summary>
    ''' <returns>データのあるレコードがあれば2、空のレコードがあれば1を加えた値</returns>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        ' Loads one IRDA_GETN-byte sector from the dump file at the given byte address and checks
        ' it in steps of recsize. A record counts as erased when every byte is &HFF. The result is
        ' 2 times (any data record seen) plus (any erased record seen), so 1 means only erased
        ' records, 2 means only data, and 3 means both. With break set, the scan stops at the
        ' first erased record; for example, data, data, then erased gives 3, while erased first
        ' gives 1 even if data follows.
        Dim ret As Integer
        Dim fn As Integer
        fn = FreeFile()  ' ファイル番号を取得
        '' ランダムアクセスモードで開く。
        fn = FreeFile()  ' ファイル番号を取得
        ' Read-only binary open of mBinDumpPath; the file number is released right after the
        ' sector is copied out.
        FileOpen(fn, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)

        Dim b() As Byte
        b = getFlashDump(fn, address, IRDA_GETN)
        FileClose(fn)
        ret = 0
        Dim c2 As Integer = 0
        For r As Integer = 0 To IRDA_GETN - 1 Step recsize
            Dim findD As Boolean = False
            For i As Integer = 0 To recsize - 1
                If b(r + i) <> &HFF Then
                    findD = True
                    Exit For
                End If
            Next
            If findD = False Then
                ret = 1
                If break Then
                    Exit For
                End If
            Else
                c2 = 1
            End If
            ' Once both kinds have been seen the result cannot change, so the scan ends early.
            If ret = 1 And c2 = 1 Then
                Exit For
            End If
        Next

        Return c2 * 2 + ret
    End Function
    ''' <summary>
    ''' m_DataLogClear.Complete becomes True only when the first payload character is ACK; a failed
    ''' exchange or any other reply leaves it False.
    ''' </summary>
    Public Overrides Function DataLogClearExec() As Integer
        Dim ret As Integer
        Try
            m_DataLogClear.Complete = False
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "XC"
            Dim strFunction As String = "W"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            If retStrRead.Substring(10, 1) = ControlChar.ACK Then
                m_DataLogClear.Complete = True
            End If
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Sends the "FB" command with the read function and checks only that the exchange succeeded;
    ''' SaveFactorySettings sends the same command with the write function.
    ''' </summary>
    Public Function RecoveryFactorySettings() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "FB"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public Function SaveFactorySettings() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "FB"
            Dim strFunction As String = "W"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The "AJ" read/write pair below follows the same pattern as the "FB" pair, with no reply
    ''' content examined.
    ''' </summary>
    Public Function RecoveryAlarmSettings() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "AJ"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public Function SaveAlarmSettings() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "AJ"
            Dim strFunction As String = "W"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal

            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property EN As StructureCommandResponse4
        Get
            Return Me.m_EN
        End Get
    End Property
    ''' <summary>
    ''' The reply value is a single digit at offset 10; a non-digit makes CInt throw, giving -9 and
    ''' leaving m_EN unchanged.
    ''' </summary>
    Public Function ENRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "EN"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_EN.Read = CInt(retStrRead.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Sends dat as decimal text with no padding, then stores the single digit the device returns
    ''' rather than dat itself.
    ''' </summary>
    Public Function ENWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "EN"
            Dim strFunction As String = "W"
            Dim strPara As String = CStr(dat)
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_EN.Read = CInt(retStrRead.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property WakeUpDate As String
        Get
            Return Me.m_WakeUpDate
        End Get
    End Property
    ''' <summary>
    ''' Keeps the 10 characters at offset 10 as raw text; they are not parsed.
    ''' </summary>
    Public Function WakeUpDateRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "JH"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_WakeUpDate = retStrRead.Substring(10, 10)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The parameter is sent exactly as given, and m_WakeUpDate takes the device's 10-character
    ''' reply, not dat.
    ''' </summary>
    Public Function WakeUpDateWrite(ByVal dat As String) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "JH"
            Dim strFunction As String = "W"
            Dim strPara As String = dat
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_WakeUpDate = retStrRead.Substring(10, 10)
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public ReadOnly Property Onetouch As Integer
        Get
            Return Me.m_Onetouch
        End Get
    End Property
    Public Function OnetouchRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "SE"
            Dim strFunction As String = "R"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Two hex characters are parsed as one byte, for example "1F" gives 31; a non-hex
            ' reply throws and gives -9.
            m_Onetouch = CInt("&H" & retStrRead.Substring(10, 2))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    Public Function OnetouchWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '先頭にStartコード追加
            Dim strCommand As String = "SE"
            Dim strFunction As String = "W"
            'Byte単位で書き込み
            Dim strPara As String = Hex(dat).PadLeft(2, "0"c)
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_Onetouch = CInt("&H" & retStrRead.Substring(10, 2))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' m_PowerOff.Write is True only when the first payload character is ACK; it stays False on a
    ''' failed exchange, an exception, or any other reply.
    ''' </summary>
    Public Overrides Function PowerOffWrite() As Integer
        Dim ret As Integer
        Try
            m_PowerOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "RO"
            Dim strFunction As String = "W"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            If retStrRead.Substring(10, 1) = ControlChar.ACK Then
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function

    Public ReadOnly Property N2CalEnable As Boolean
        Get
            Return Me.m_N2CalEnable
        End Get
    End Property

    Public ReadOnly Property N2CalResult As Integer
        Get
            Return Me.m_N2CalResult
        End Get
    End Property


    ''' <summary>
    ''' Uses the cradle's serial number as the parameter, padded with spaces to 20 characters; a
    ''' longer serial number is sent unshortened because PadRight never truncates.
    ''' </summary>
    Public Function ExecN2Cal() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "SN"
            Dim strFunction As String = "W"
            Dim strPara As String = Cradle.SerialNumber.Read.PadRight(20, " "c)
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Stores the single digit at offset 10 of the reply as m_N2CalResult; a non-digit throws and
    ''' leaves the previous result in place.
    ''' </summary>
    Public Function ExecN2CalCheck() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "SN"
            Dim strFunction As String = "C"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            m_N2CalResult = CInt(retStrRead.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The flag is cleared first, so a failed exchange or an unparsable reply reports the feature
    ''' as disabled.
    ''' </summary>
    Public Function ReadN2CalEnable() As Integer
        Dim ret As Integer
        Try
            m_N2CalEnable = False

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCommand As String = "SN"
            Dim strFunction As String = "S"
            Dim strPara As String = ""
            Dim retStrRead As String = ""
            Dim retVal As Integer
            '情報のリード
            retVal = MakeCmdStrAndSendCmdStr(strCommand, strFunction, strPara, ControlChar.EOT, retStrRead, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Only a reply digit of 1 enables the feature; any other digit, including 0, counts as
            ' disabled.
            m_N2CalEnable = IIf(CInt(retStrRead.Substring(10, 1).Trim) = 1, True, False)
            ' When the feature is reported disabled, m_IRAir is also forced to 1.
            If m_N2CalEnable = False Then
                m_IRAir = 1
            End If
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    Public Overrides Function BumpExec() As Integer

    End Function
#End Region

End Class
