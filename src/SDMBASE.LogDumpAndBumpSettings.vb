' Talks to the connected instrument over a text command protocol. It reads solenoid and button
' states, dumps flash memory into a binary file, copies the SD log into a text file, and reads or
' writes alarm-check, auto-schedule and bump-test settings. Every exchange goes through
' MakeCmdStrAndSendCmdStr with a two-letter command, a one-letter subcommand, optional data and a
' reply variable. Replies are parsed at fixed character offsets starting at 10 and cached in m_
' fields that the public properties expose. Apart from BackgroundWorkerSts, the flash dump starts
' in FlashMemoryDumpRead, which calls GetBinDump2 to fetch blocks and write them into the file,
' then inRecord to reread a written block and decide how far to keep reading.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO

Partial Public Class SDMBASE
    Inherits BaseCradle


    ''' <summary>
    ''' Looks up one cached flag from the last SolenoidStatusRead; an enum value with no matching
    ''' Case yields False.
    ''' </summary>
    Friend ReadOnly Property solenoidSts(ByVal bit As solenoid_sts) As Boolean
        Get
            solenoidSts = False
            Select Case bit
                Case solenoid_sts.btnPower
                    solenoidSts = m_solenoidSts.btnPower
                Case solenoid_sts.btnCopy
                    solenoidSts = m_solenoidSts.btnCopy
                Case solenoid_sts.btnEdit
                    solenoidSts = m_solenoidSts.btnEdit
                Case solenoid_sts.btnCal
                    solenoidSts = m_solenoidSts.btnCal
                Case solenoid_sts.Solenoid1
                    solenoidSts = m_solenoidSts.Solenoid1
                Case solenoid_sts.Solenoid2
                    solenoidSts = m_solenoidSts.Solenoid2
                Case solenoid_sts.Solenoid3
                    solenoidSts = m_solenoidSts.Solenoid3
                Case solenoid_sts.btnBump
                    solenoidSts = m_solenoidSts.btnBump
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Reads the status byte with command DB/S. The cached flags are replaced with a new structure
    ''' before sending, so a failed read does not leave earlier values behind. Returns 0, or -9 on
    ''' any exception.
    ''' </summary>
    Public Function SolenoidStatusRead() As Integer
        Dim exp As Exception
        Dim retstr As String
        Dim data As Byte
        Dim recode As Integer

        Try
            m_SolenoidCount = 0
            m_solenoidSts = New st_solenoidSTS
            ' The shared timeout field is refreshed from the TimeOutA setting before each
            ' exchange, as in the other commands here.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            retstr = ""
            recode = MakeCmdStrAndSendCmdStr("DB", "S", "", Chr(4), retstr, "01")
            ' Character 10 of the reply is the solenoid count as one decimal digit, and characters
            ' 12-13 hold the status byte as two hex digits; a reply too short for these offsets
            ' throws and the method returns -9.
            m_SolenoidCount = CShort(retstr.Substring(10, 1))
            data = CByte("&H" & retstr.Substring(12, 2))
            ' Each bit is active-low: a clear bit sets its flag True. For example a byte of FE,
            ' with only bit 0 clear, sets btnPower True and the other seven flags False; bit 7
            ' maps to btnBump.
            m_solenoidSts.btnPower = IIf((data And &H1S) <> 0, False, True)
            m_solenoidSts.btnCopy = IIf((data And &H2S) <> 0, False, True)
            m_solenoidSts.btnEdit = IIf((data And &H4S) <> 0, False, True)
            m_solenoidSts.btnCal = IIf((data And &H8S) <> 0, False, True)
            m_solenoidSts.Solenoid1 = IIf((data And &H10S) <> 0, False, True)
            m_solenoidSts.Solenoid2 = IIf((data And &H20S) <> 0, False, True)
            m_solenoidSts.Solenoid3 = IIf((data And &H40S) <> 0, False, True)
            m_solenoidSts.btnBump = IIf((data And &H80S) <> 0, False, True)


            SolenoidStatusRead = 0
        Catch exp
            SolenoidStatusRead = -9
        End Try
    End Function
    ''' <summary>
    ''' Returns the DoWorkEventArgs object held in m_DoWorkArgs; it is a reference type, so callers
    ''' see the same instance.
    ''' </summary>
    Public ReadOnly Property BackgroundWorkerSts() As DoWorkEventArgs
        Get
            BackgroundWorkerSts = m_DoWorkArgs
        End Get
    End Property
    ''' <summary>
    ''' Builds a binary image of flash memory in FilePath, region by region. Block numbers come from
    ''' dividing byte addresses and sizes by IRDA_GETN, the length of one block. For most regions Sp
    ''' and Ep mark two sectors: the first block of the Sp sector is fetched, inRecord classifies
    ''' it, and the result picks which sector to continue in. Returns 0 when all regions finish, or
    ''' -9 after logging the message and stack trace.
    ''' </summary>
    Friend Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
        Dim exp As Exception
        Dim strSP As Integer
        Dim strEP As Integer
        Dim strENT As Integer
        Dim strSP_M As Integer
        Dim strEP_M As Integer
        Dim strSP_C As Integer
        Dim strEP_C As Integer
        Dim strSP_S As Integer
        Dim strEP_S As Integer
        Dim strSP_P As Integer
        Dim strEP_P As Integer
        Dim strSP_A As Integer
        Dim strEP_A As Integer
        Dim strSP_T As Integer
        Dim strEP_T As Integer
        Dim TrendCount As Long

        ' The path is stored on the device object first because inRecord reopens the file through
        ' mBinDumpPath. These two calls sit outside the Try, so an exception here reaches the
        ' caller instead of becoming -9.
        CType(Device, GXForce).mBinDumpPath = FilePath
        Device.InitializeBinary(FilePath, Device.FLASH_SIZE)

        Try
            'Power Event History Parameters
            strSP_P = CInt(Device.PowerSectorSp / Device.IRDA_GETN)
            strEP_P = CInt(Device.PowerSectorEp / Device.IRDA_GETN)
            ' strSP and strEP are the last block numbers of the sectors starting at Sp and Ep. For
            ' example, with PowerSectorSp 4096, PowerSectorSz 4096 and IRDA_GETN 64, strSP_P is 64
            ' and strSP is 64 + 64 - 1 = 127.
            strSP = CInt(strSP_P + (Device.PowerSectorSz / Device.IRDA_GETN) - 1)
            strEP = CInt(strEP_P + (Device.PowerSectorSz / Device.IRDA_GETN) - 1)

            ' Read out Uppper Memory
            Call GetBinDump2(FilePath, strSP_P, strSP_P, 0)

            ' A result of 1 means every record in the first block is blank (all FF), so the Ep
            ' sector is read from its first block to its last. A result of 2 means every record
            ' holds data, so reading continues through the rest of the Sp sector. A result of 3
            ' (mixed) ends this region after the single block. The record size passed to
            ' GetBinDump2 makes it stop at the first block that is not completely filled.
            Select Case inRecord(Device.PowerSectorSp, Device.LG_POWER_SZ, False)
                Case 1
                    Call GetBinDump2(FilePath, strEP_P, strEP, Device.LG_POWER_SZ)
                Case 2
                    Call GetBinDump2(FilePath, strSP_P + 1, strSP, Device.LG_POWER_SZ)
                Case Else
            End Select

            ' Alarm Trend Parameters
            TrendCount = 1
            ' The alarm trend area is walked as ten consecutive sectors. TrendCount starts at 1
            ' and the loop leaves once it passes 10, after the tenth sector, and each pass starts
            ' on the block after the previous sector's last one.
            strSP_A = CInt((Device.AlarmTrendSectorSp / Device.IRDA_GETN))
            Do
                strEP_A = CInt(strSP_A + (Device.AlarmTrendSectorSz / Device.IRDA_GETN) - 1)
                ' strENT is the block halfway through the sector, rounded by CInt. For example,
                ' with strSP_A 100 and 64 blocks per sector, strEP_A is 163 and strENT is 132.
                strENT = CInt(strSP_A + (Device.AlarmTrendSectorSz / Device.IRDA_GETN) / 2)
                ' Read out Uppper Memory
                Call GetBinDump2(FilePath, strSP_A, strSP_A, 0)
                ' With break set, inRecord stops at the first blank header record, so 2 or 3 means
                ' the first header record holds data. In the example, blocks 101 to 132 are then
                ' read in full, and 133 to 163 are read until a block is not fully filled with
                ' LG_ALARM_DATA_SZ records.
                If inRecord(strSP_A * Device.IRDA_GETN, Device.LG_ALARM_HEAD_SZ, True) >= 2 Then
                    Call GetBinDump2(FilePath, strSP_A + 1, strENT, 0)
                    Call GetBinDump2(FilePath, strENT + 1, strEP_A, Device.LG_ALARM_DATA_SZ)
                End If
                TrendCount = TrendCount + 1
                If TrendCount > 10 Then Exit Do
                strSP_A = strEP_A + 1
            Loop

            ' Interval Parameters 
            strSP_S = CInt(Device.IntervalSectorSp / Device.IRDA_GETN)
            ' strEP_S works out to the last block of the sector starting at IntervalSectorEp. It
            ' is fetched first and checked as a single record the size of a whole block, so 2
            ' means it contains at least one non-FF byte.
            strEP_S = CInt(strSP_S + (Device.IntervalSectorEp + Device.IntervalSectorSz - Device.IntervalSectorSp) / Device.IRDA_GETN - 1)
            Call GetBinDump2(FilePath, strEP_S, strEP_S, 0)
            ' When that last block holds data, every block from the Sp block up to the one before
            ' it is read with no early stop. Otherwise GetBinDump2 applies its early stop using
            ' IntervalSectorSz as the record size.
            If inRecord(strEP_S * Device.IRDA_GETN, Device.IRDA_GETN, False) >= 2 Then
                Call GetBinDump2(FilePath, strSP_S, strEP_S - 1, 0)
            Else
                Call GetBinDump2(FilePath, strSP_S, strEP_S - 1, CInt(Device.IntervalSectorSz))
            End If

            ' Event Alarm Parameters 
            strSP_M = CInt((Device.EventAlarmSectorSp / Device.IRDA_GETN))
            strEP_M = CInt((Device.EventAlarmSectorEp / Device.IRDA_GETN))
            strSP = CInt(strSP_M + (Device.EventAlarmSectorSz / Device.IRDA_GETN) - 1)
            strEP = CInt(strEP_M + (Device.EventAlarmSectorSz / Device.IRDA_GETN) - 1)

            ' Read out Uppper Memory
            Call GetBinDump2(FilePath, strSP_M, strSP_M, 0)

            ' Same two-sector choice as for the power history, judged with LG_ALARM_EVENT_SZ
            ' records.
            Select Case inRecord(Device.EventAlarmSectorSp, Device.LG_ALARM_EVENT_SZ, False)
                Case 1
                    Call GetBinDump2(FilePath, strEP_M, strEP, Device.LG_ALARM_EVENT_SZ)
                Case 2
                    Call GetBinDump2(FilePath, strSP_M + 1, strSP, Device.LG_ALARM_EVENT_SZ)
                Case Else
            End Select

            ' Event Trouble Parameters 
            strSP_T = CInt((Device.EventTroubleSectorSp / Device.IRDA_GETN))
            strEP_T = CInt((Device.EventTroubleSectorEp / Device.IRDA_GETN))
            strSP = CInt(strSP_T + (Device.EventTroubleSectorSz / Device.IRDA_GETN) - 1)
            strEP = CInt(strEP_T + (Device.EventTroubleSectorSz / Device.IRDA_GETN) - 1)

            ' Read out Uppper Memory
            Call GetBinDump2(FilePath, strSP_T, strSP_T, 0)

            ' Trouble events use the same two-sector choice, with LG_TROUBLE_EVENT_SZ records.
            Select Case inRecord(Device.EventTroubleSectorSp, Device.LG_TROUBLE_EVENT_SZ, False)
                Case 1
                    Call GetBinDump2(FilePath, strEP_T, strEP, Device.LG_TROUBLE_EVENT_SZ)
                Case 2
                    Call GetBinDump2(FilePath, strSP_T + 1, strSP, Device.LG_TROUBLE_EVENT_SZ)
                Case Else
            End Select

            ' Calibration Parameters 
            strSP_C = CInt(Device.CalibrationSectorSp / Device.IRDA_GETN)
            strEP_C = CInt(Device.CalibrationSectorEp / Device.IRDA_GETN)
            strSP = CInt(strSP_C + (Device.CalibrationSectorSz / Device.IRDA_GETN) - 1)
            strEP = CInt(strEP_C + (Device.CalibrationSectorSz / Device.IRDA_GETN) - 1)

            ' Read out Uppper Memory
            Call GetBinDump2(FilePath, strSP_C, strSP_C, 0)

            ' Calibration records follow the same scheme, sized by LG_CALIBRATION_SZ.
            Select Case inRecord(Device.CalibrationSectorSp, Device.LG_CALIBRATION_SZ, False)
                Case 1
                    Call GetBinDump2(FilePath, strEP_C, strEP, Device.LG_CALIBRATION_SZ)
                Case 2
                    Call GetBinDump2(FilePath, strSP_C + 1, strSP, Device.LG_CALIBRATION_SZ)
                Case Else
            End Select

            'Setting Parameters 
            strSP_M = CInt(Device.SettingSectorSp / Device.IRDA_GETN)
            ' strSP_M and strEP_M are reused from the event alarm region and now hold the setting
            ' sectors' block numbers.
            strEP_M = CInt(Device.SettingSectorEp / Device.IRDA_GETN)
            strSP = CInt(strSP_M + (Device.SettingSectorSz / Device.IRDA_GETN) - 1)
            strEP = CInt(strEP_M + (Device.SettingSectorSz / Device.IRDA_GETN) - 1)

            ' Read out Uppper Memory
            Call GetBinDump2(FilePath, strSP_M, strSP_M, 0)

            ' Setting records follow the same scheme, sized by LG_SETTING_REC_SZ.
            Select Case inRecord(Device.SettingSectorSp, Device.LG_SETTING_REC_SZ, False)
                Case 1
                    Call GetBinDump2(FilePath, strEP_M, strEP, Device.LG_SETTING_REC_SZ)
                Case 2
                    Call GetBinDump2(FilePath, strSP_M + 1, strSP, Device.LG_SETTING_REC_SZ)
                Case Else
            End Select

            FlashMemoryDumpRead = 0
        Catch exp
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, exp.Message & ControlChars.CrLf & exp.StackTrace)

            FlashMemoryDumpRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Fetches blocks sb through eb inclusive with command EL/R and writes each block at its byte
    ''' offset in the dump file. The test sits at the bottom of the loop, so block sb is fetched
    ''' once even when sb is greater than eb. A nonzero recsize adds a stop: after a block is
    ''' written, reading ends unless inRecord reports every record in it as filled. Returns False
    ''' when a send fails or the reply does not echo the requested address, and True otherwise,
    ''' including early stops.
    ''' </summary>
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
        Dim dAddrs As Long
        Dim rByteData(Device.IRDA_GETN - 1) As Byte
        Dim answer As Integer
        Dim replyFields() As String
        Dim manipulation As String
        Dim ReceiveString As String
        Dim bSuccess As Boolean

        'initialization
        m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA


        manipulation = "EL"
        Dim subCmd As String = "R"
        Dim tmpAddr, tmpAddrString As String
        tmpAddrString = ""
        ReceiveString = ""

        bSuccess = True

        ' Block numbers go on the wire offset by 8192 as four hex digits, while the file offset
        ' uses the plain block number. For example, sb 5 gives tmpAddr 8197, sent as 2005, and
        ' dAddrs is 5 * IRDA_GETN.
        tmpAddr = CStr(sb + 8192)
        Do
            dAddrs = Device.IRDA_GETN * (CDbl(tmpAddr) - 8192)

            tmpAddrString = Right("0000" & Hex(tmpAddr), 4)
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, tmpAddrString, Chr(4), ReceiveString, "01")

            If answer <> 0 Then
                bSuccess = False
                Exit Do
            End If
            ' The first ten and last four characters of the reply are dropped. Chr(6) acts as the
            ' field separator, so after the replacement field 0 is the echoed address and field 1
            ' is the block data as hex pairs.
            ReceiveString = Mid(ReceiveString, 11)
            ReceiveString = Mid(ReceiveString, 1, Len(ReceiveString) - 4)
            ReceiveString = ReceiveString.Replace(Chr(6), ",")

            replyFields = Split(ReceiveString, ",")

            ' A reply for any other address ends the loop with False before anything is written
            ' for it.
            If replyFields(0) = tmpAddrString Then

                Dim byteIndex As Short = 0
                ' Every two hex characters become one byte; for example, data FF00 sets
                ' rByteData(0) to 255 and rByteData(1) to 0.
                For i As Integer = 1 To replyFields(1).Length Step 2
                    rByteData(byteIndex) = CByte("&H" & Mid(replyFields(1), i, 2))
                    byteIndex = CShort(byteIndex + 1)
                Next


                ' FileMode.Open needs the file to exist already. Closing the BinaryWriter also
                ' closes the FileStream, which flushes the block before inRecord reopens the file
                ' by path.
                Dim FS As New FileStream(FilePath, FileMode.Open)
                Dim BW As New BinaryWriter(FS, System.Text.Encoding.ASCII)
                BW.Seek(dAddrs, SeekOrigin.Begin)
                BW.Write(rByteData)
                BW.Close()


                ' A recsize of 0 means blocks are read through eb with no record check.
                If recsize = 0 Then
                Else
                    If inRecord(dAddrs, recsize, True) <> 2 Then
                        Exit Do
                    End If
                End If

                tmpAddr = CStr(CDbl(tmpAddr) + 1)

                ' eb is inclusive: the loop stops only after the block numbered eb + 8192 has been
                ' handled.
                If CDbl(tmpAddr) > (eb + 8192) Then
                    Exit Do
                End If
            Else
                bSuccess = False
                Exit Do
            End If
        Loop
        GetBinDump2 = bSuccess
    End Function
    ''' <summary>
    ''' Rereads IRDA_GETN bytes at the given byte address from the dump file and walks them in steps
    ''' of recsize; a record whose bytes are all FF counts as blank. Returns hasData * 2 + leng: 1
    ''' when only blank records were seen, 2 when only filled ones, and 3 when both. With break set,
    ''' the scan stops at the first blank record, so a blank first record gives 1. For example, with
    ''' IRDA_GETN 16 and recsize 4, eight data bytes followed by eight FF bytes give 3.
    ''' </summary>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        Dim leng As Integer
        Dim I As Integer
        Dim idx As Integer
        Dim rByteData() As Byte
        Dim FindFULLData As Boolean
        Dim hasData As Integer

        Dim localIntFileNo As Integer
        localIntFileNo = FreeFile()

        localIntFileNo = FreeFile()
        ' The file is opened read-only in legacy binary mode on a free file number, and closed
        ' right after the read so that GetBinDump2 can open it again.
        FileOpen(localIntFileNo, CType(Device, GXForce).mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        rByteData = Device.getFlashDump(localIntFileNo, address, Device.IRDA_GETN)
        FileClose(localIntFileNo)

        leng = 0
        hasData = 0
        For I = 0 To Device.IRDA_GETN - 1 Step recsize
            FindFULLData = False
            For idx = 0 To recsize - 1
                If rByteData(I + idx) <> &HFFS Then
                    FindFULLData = True
                    Exit For
                End If
            Next

            If FindFULLData = False Then
                leng = 1
                If break Then Exit For
            Else
                hasData = 1
            End If

            ' Once both a blank and a filled record have been seen, the result can only be 3, so
            ' the scan ends.
            If leng = 1 And hasData = 1 Then Exit For
        Next
        inRecord = hasData * 2 + leng
    End Function
    ''' <summary>
    ''' Copies the SD log into FilePath, creating or overwriting it. It requests sector 0, 1, 2 and
    ''' so on with command SD/R and the sector number as four hex digits; for example, sector 26 is
    ''' sent as 001A. Each reply, minus its first 15 and last 4 characters and trimmed of spaces, is
    ''' appended as ASCII text. A nonzero send result is returned as is, and the Finally block
    ''' closes the file, keeping what was already written. Exceptions give -9.
    ''' </summary>
    Public Function SDMLogRead(ByVal FilePath As String) As Integer
        Dim exp As Exception
        Dim manipulation, subCmd, answer_str As String
        Dim answer As Integer
        Dim FS As FileStream
        Dim SW As StreamWriter

        Dim address As String
        Dim sector As Integer

        Try
            ' Uses a fixed timeout value of 5.0 here instead of the TimeOutA setting.
            m_CommTimeOut = 5.0#                                       'Initialization
            manipulation = "SD"
            subCmd = "R"
            address = ""
            answer_str = ""
            sector = 0
            FS = New FileStream(FilePath, FileMode.Create)
            SW = New StreamWriter(FS, System.Text.Encoding.ASCII)
            Do
                address = (Hex(sector)).PadLeft(4, CChar("0"))
                answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, address, Chr(4), answer_str, "01")
                If answer <> 0 Then
                    SDMLogRead = answer
                    Exit Function
                End If
                answer_str = answer_str.Substring(15)
                answer_str = answer_str.Substring(0, answer_str.Length - 4)
                answer_str = Trim(answer_str)
                SW.Write(answer_str)
                ' A reply that is only two CR LF pairs marks the end of the log; it is still
                ' written before the loop ends. VB Trim strips only spaces, so those line breaks
                ' remain for the comparison.
                If answer_str = vbCrLf & vbCrLf Then
                    Exit Do
                End If
                sector = sector + 1
            Loop
            SW.Close()
            SDMLogRead = 0
        Catch exp
            SDMLogRead = -9
        Finally
            ' Closing the StreamWriter also closes its FileStream, so FS is closed directly only
            ' when the writer was never created.
            If SW IsNot Nothing Then
                SW.Close()
            ElseIf FS IsNot Nothing Then
                FS.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads three thresholds with AL/R, passing retstr both as the data to send (still empty) and
    ''' as the variable that receives the reply. The cache is replaced before sending, so after any
    ''' failure it holds a fresh structure rather than earlier values.
    ''' </summary>
    Friend Function AlarmCheckThresholdRead() As Integer
        Dim exp As Exception
        Dim manipulation, subCmd As String
        Dim answer As Integer
        Dim retstr As String
        Try
            m_AlarmCheckThreshold = New StructureCommandResponse29
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AL"
            subCmd = "R"
            retstr = ""

            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, retstr, Chr(4), retstr, "01")
            If answer <> 0 Then
                AlarmCheckThresholdRead = answer
                Exit Function
            End If
            ' The reply carries three four-digit hex fields at offsets 10, 15 and 20, one
            ' separator apart. For example, 0064,00C8,012C yields 100, 200 and 300.
            m_AlarmCheckThreshold.Data1 = CInt("&H" & retstr.Substring(10, 4))
            m_AlarmCheckThreshold.Data2 = CInt("&H" & retstr.Substring(15, 4))
            m_AlarmCheckThreshold.Data3 = CInt("&H" & retstr.Substring(20, 4))

            AlarmCheckThresholdRead = 0
        Catch exp
            AlarmCheckThresholdRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the three thresholds and caches the values the instrument echoes back, parsed at the
    ''' same offsets as the read. The cache therefore reflects the reply, not the arguments.
    ''' </summary>
    Friend Function AlarmCheckThresholdWrite(ByVal data1 As Integer, ByVal data2 As Integer, ByVal data3 As Integer) As Integer
        Dim exp As Exception
        Dim manipulation, subCmd, answer_str As String
        Dim answer As Integer
        Dim cmdstr As String
        Try
            m_AlarmCheckThreshold = New StructureCommandResponse29
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                        'Initialization
            manipulation = "AL"
            subCmd = "W"
            ' Each value is sent as at least four hex digits; for example, 100 becomes 0064.
            ' PadLeft never truncates, so values above 65535 (FFFF) or below 0 produce fields
            ' longer than the four digits parsed back.
            cmdstr = Hex(data1).PadLeft(4, CChar("0")) & "," & Hex(data2).PadLeft(4, CChar("0")) & "," & Hex(data3).PadLeft(4, CChar("0"))
            answer_str = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, cmdstr, Chr(4), answer_str, "01")
            If answer <> 0 Then
                AlarmCheckThresholdWrite = answer
                Exit Function
            End If

            m_AlarmCheckThreshold.Data1 = CInt("&H" & answer_str.Substring(10, 4))
            m_AlarmCheckThreshold.Data2 = CInt("&H" & answer_str.Substring(15, 4))
            m_AlarmCheckThreshold.Data3 = CInt("&H" & answer_str.Substring(20, 4))

            AlarmCheckThresholdWrite = 0
        Catch exp
            AlarmCheckThresholdWrite = -9
        End Try
    End Function

    Public Property AutoType() As Integer
        Get
            AutoType = m_AutoType
        End Get
        Set(ByVal Value As Integer)
            m_AutoType = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the auto type with AS/R. Only the single character at offset 10 is parsed, as a
    ''' decimal digit, so values 0 through 9 can be represented. The cached value is zeroed first
    ''' and stays 0 after a failure.
    ''' </summary>
    Friend Function AutoTypeRead() As Integer
        Dim exp As Exception
        Dim manipulation, subCmd As String
        Dim answer As Integer
        Dim retstr As String
        Try
            m_AutoType = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AS"
            subCmd = "R"
            retstr = ""

            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, retstr, Chr(4), retstr, "01")
            If answer <> 0 Then
                AutoTypeRead = answer
                Exit Function
            End If

            m_AutoType = CInt(retstr.Substring(10, 1))

            AutoTypeRead = 0
        Catch exp
            AutoTypeRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the value as plain decimal text and caches the single digit the instrument returns at
    ''' offset 10, so a send of 12 still reads back only one character.
    ''' </summary>
    Friend Function AutoTypeWrite(ByVal data As Integer) As Integer
        Dim exp As Exception
        Dim manipulation, subCmd, answer_str As String
        Dim answer As Integer
        Try
            m_AutoType = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AS"
            subCmd = "W"
            answer_str = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, CStr(data), Chr(4), answer_str, "01")
            If answer <> 0 Then
                AutoTypeWrite = answer
                Exit Function
            End If

            m_AutoType = CInt(answer_str.Substring(10, 1))

            AutoTypeWrite = 0
        Catch exp
            AutoTypeWrite = -9
        End Try
    End Function

    Public Property AutoTime() As StructureCommandResponse29
        Get
            AutoTime = m_AutoTime
        End Get
        Set(ByVal Value As StructureCommandResponse29)
            m_AutoTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads two two-digit decimal fields with AT/R, at offsets 10 and 13 with one separator
    ''' between them, into Data1 and Data2 of a fresh structure.
    ''' </summary>
    Friend Function AutoTimeRead() As Integer
        Dim exp As Exception
        Dim manipulation, subCmd As String
        Dim answer As Integer
        Dim resbuf As String
        Try
            m_AutoTime = New StructureCommandResponse29

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AT"
            subCmd = "R"
            resbuf = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, resbuf, Chr(4), resbuf, "01")
            If answer <> 0 Then
                AutoTimeRead = answer
                Exit Function
            End If

            m_AutoTime.Data1 = CInt(resbuf.Substring(10, 2))
            m_AutoTime.Data2 = CInt(resbuf.Substring(13, 2))


            AutoTimeRead = 0
        Catch exp
            AutoTimeRead = -9
        End Try
    End Function
    Friend Function AutoTimeWrite(ByVal data1 As Integer, ByVal data2 As Integer) As Integer
        Dim exp As Exception
        Dim manipulation, subCmd, manipulation_data, answer_str As String
        Dim answer As Integer
        Try
            m_AutoTime = New StructureCommandResponse29

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            manipulation = "AT"
            subCmd = "W"
            ' Both values are zero-padded to two digits, so 7 and 30 are sent as 07,30. Larger
            ' values are sent in full, but the reply is parsed back two digits per field.
            manipulation_data = CStr(data1).PadLeft(2, "0"c) & "," & CStr(data2).PadLeft(2, "0"c)
            answer_str = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, manipulation_data, Chr(4), answer_str, "01")
            If answer <> 0 Then
                AutoTimeWrite = answer
                Exit Function
            End If

            m_AutoTime.Data1 = CInt(answer_str.Substring(10, 2))
            m_AutoTime.Data2 = CInt(answer_str.Substring(13, 2))

            AutoTimeWrite = 0
        Catch exp
            AutoTimeWrite = -9
        End Try
    End Function

    Public Property AutoWeekly() As String
        Get
            AutoWeekly = m_AutoWeekly
        End Get
        Set(ByVal Value As String)
            m_AutoWeekly = Value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the 13 characters at offset 10 of the AW/R reply as the weekly schedule string,
    ''' without interpreting them. The field is set to Nothing first, so after a failure AutoWeekly
    ''' returns Nothing.
    ''' </summary>
    Friend Function AutoWeeklyRead() As Integer
        Dim exp As Exception
        Dim manipulation, subCmd As String
        Dim answer As Integer
        Dim retstr As String
        Try
            m_AutoWeekly = Nothing

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AW"
            subCmd = "R"
            retstr = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, retstr, Chr(4), retstr, "01")
            If answer <> 0 Then
                AutoWeeklyRead = answer
                Exit Function
            End If
            m_AutoWeekly = retstr.Substring(10, 13)

            AutoWeeklyRead = 0
        Catch exp
            AutoWeeklyRead = -9
        End Try
    End Function
    ''' <summary>
    ''' Sends data unchanged, with no length or format check, and keeps the 13 characters the
    ''' instrument echoes back at offset 10.
    ''' </summary>
    Friend Function AutoWeeklyWrite(ByVal data As String) As Integer
        Dim exp As Exception
        Dim manipulation, answer_str, subCmd As String
        Dim answer As Integer
        Try
            m_AutoWeekly = Nothing

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                                       'Initialization
            manipulation = "AW"
            subCmd = "W"
            answer_str = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, data, Chr(4), answer_str, "01")
            If answer <> 0 Then
                AutoWeeklyWrite = answer
                Exit Function
            End If

            m_AutoWeekly = answer_str.Substring(10, 13)

            AutoWeeklyWrite = 0
        Catch exp
            AutoWeeklyWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' These bump properties are filled by BumpSettingRead; setting one only changes the cached
    ''' value and sends nothing to the instrument.
    ''' </summary>
    Public Property BumpTestAirTime1() As Integer
        Get
            BumpTestAirTime1 = m_BumpTestAirTime1
        End Get
        Set(ByVal Value As Integer)
            m_BumpTestAirTime1 = Value
        End Set
    End Property
    Public Property BumpTestGasTime() As Integer
        Get
            BumpTestGasTime = m_BumpTestGasTime
        End Get
        Set(ByVal Value As Integer)
            m_BumpTestGasTime = Value
        End Set
    End Property
    Public Property BumpTestAirTime2() As Integer
        Get
            BumpTestAirTime2 = m_BumpTestAirTime2
        End Get
        Set(ByVal Value As Integer)
            m_BumpTestAirTime2 = Value
        End Set
    End Property
    Public Property BumpTestThreshold() As Integer
        Get
            BumpTestThreshold = m_BumpTestThreshold
        End Get
        Set(ByVal Value As Integer)
            m_BumpTestThreshold = Value
        End Set
    End Property
    Public Property BumpTestFail2Cal() As Integer
        Get
            BumpTestFail2Cal = m_BumpTestFail2Cal
        End Get
        Set(ByVal Value As Integer)
            m_BumpTestFail2Cal = Value
        End Set
    End Property
    Public Property CheckAlarmAfterBumpTest() As Integer
        Get
            CheckAlarmAfterBumpTest = m_CheckAlarmAfterBumpTest
        End Get
        Set(ByVal Value As Integer)
            m_CheckAlarmAfterBumpTest = Value
        End Set
    End Property
    Public Property FastBump() As Integer
        Get
            FastBump = m_FastBump
        End Get
        Set(ByVal Value As Integer)
            m_FastBump = Value
        End Set
    End Property
    Public Property AutoBumpPastDue() As Integer
        Get
            AutoBumpPastDue = m_AutoBumpPastDue
        End Get
        Set(ByVal Value As Integer)
            m_AutoBumpPastDue = Value
        End Set
    End Property
    Public Property AutoBump() As Integer
        Get
            AutoBump = m_AutoBump
        End Get
        Set(ByVal Value As Integer)
            m_AutoBump = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads all bump-test settings in one BU/R exchange. Every cached value is zeroed first, so a
    ''' failed send leaves them all 0. If parsing fails partway, fields already parsed keep their
    ''' values, the rest stay 0, and -9 is returned.
    ''' </summary>
    Friend Function BumpSettingRead() As Integer
        Dim exp As Exception
        Dim manipulation, subCmd, retstr As String
        Dim answer As Integer
        Try
            m_BumpTestAirTime1 = 0
            m_BumpTestGasTime = 0
            m_BumpTestAirTime2 = 0
            m_BumpTestThreshold = 0
            m_BumpTestFail2Cal = 0
            m_FastBump = 0
            m_CheckAlarmAfterBumpTest = 0
            m_AutoBumpPastDue = 0
            m_AutoBump = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA                               'Initialization
            manipulation = "BU"
            subCmd = "R"
            retstr = ""
            answer = MakeCmdStrAndSendCmdStr(manipulation, subCmd, retstr, Chr(4), retstr, "01")
            If answer <> 0 Then
                BumpSettingRead = answer
                Exit Function
            End If

            ' The reply holds fixed-width decimal fields, each followed by one separator: three
            ' 3-digit times at offsets 10, 14 and 18, a 2-digit threshold at 22, then five single
            ' digits at 25, 27, 29, 31 and 33. For example, 030,060,030,50,1,0,1,0,1 starting at
            ' offset 10 gives 30, 60, 30, 50, then 1, 0, 1, 0 and 1.
            m_BumpTestAirTime1 = CInt(retstr.Substring(10, 3))
            m_BumpTestGasTime = CInt(retstr.Substring(14, 3))
            m_BumpTestAirTime2 = CInt(retstr.Substring(18, 3))
            m_BumpTestThreshold = CInt(retstr.Substring(22, 2))
            m_BumpTestFail2Cal = CInt(retstr.Substring(25, 1))
            m_FastBump = CInt(retstr.Substring(27, 1))
            m_CheckAlarmAfterBumpTest = CInt(retstr.Substring(29, 1))
            m_AutoBumpPastDue = CInt(retstr.Substring(31, 1))
            m_AutoBump = CInt(retstr.Substring(33, 1))

            BumpSettingRead = 0
        Catch exp
            BumpSettingRead = -9
        End Try
    End Function
End Class
