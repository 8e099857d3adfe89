' Reads and writes settings on a GW3 device by sending two-letter commands through
' MakeCmdStrAndSendCmdStr in "R" (read) or "W" (write) mode. Each reply is parsed at fixed
' character positions starting at index 10, and the results go into m_ fields that the read-only
' properties expose. Methods return 0 on success, pass on any nonzero send result unchanged,
' return -5 when a verified write exhausts its retries and return -9 when an exception is caught,
' which includes a reply too short for the Substring calls. FlashMemoryDumpRead prepares the dump
' file and hands off to GetBinDump2. GetBinDump2 fetches the flash memory block by block with the
' "EP" command and writes each block at its offset in that file, optionally using inRecord to stop
' at the first block holding a blank record.
Option Strict Off
Option Explicit On

Imports DockingE2.BaseDevice
Imports DockingE2.BaseCommunication
Imports DockingE2.General
Imports System.Threading

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Sends "OI" with the two arguments joined by a comma. For example, bump 1 and cal 0 give
    ''' "1,0". The single characters at reply indexes 10 and 12 are stored in m_OI.
    ''' </summary>
    Public Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Try
            ' Both entries are reset to -1 before any I/O, so a failed or thrown call leaves -1
            ' rather than the previous reply.
            m_OI(0) = -1
            m_OI(1) = -1
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            Dim RetryCountMax As Integer

            CmdStr = "OI"
            DatStr = CStr(bump) + "," + CStr(cal)
            response = ""
            RetryCountMax = 1

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            ' Option Strict Off lets these one-character strings convert implicitly to m_OI's
            ' element type. The character at 11 is skipped, which matches the comma layout of the
            ' data sent.
            m_OI(0) = response.Substring(10, 1)
            m_OI(1) = response.Substring(12, 1)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property AutoWakeupOnOff() As Boolean
        Get
            Return m_AutoWakeupOnOff
        End Get
    End Property

    ''' <summary>
    ''' Queries "JW" and sets m_AutoWakeupOnOff from the flag character at reply index 10.
    ''' </summary>
    Public Function AutoWakeupRead() As Integer
        Try
            ' The field is cleared first, so a nonzero result or an exception doesn't leave the
            ' previous reading in AutoWakeupOnOff.
            m_AutoWakeupOnOff = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "JW"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            ' Only an exact "1" yields True. "0" or any other character yields False.
            m_AutoWakeupOnOff = IIf(response.Substring(10, 1) = "1", True, False)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes "1" or "0" to "JW". The field is then taken from the device's reply rather than from
    ''' aw, so the property reports what the device confirmed.
    ''' </summary>
    Public Function AutoWakeupWrite(ByVal aw As Boolean) As Integer
        Try
            m_AutoWakeupOnOff = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            Dim RetryCountMax As Integer

            CmdStr = "JW"
            DatStr = IIf(aw, "1", "0")
            response = ""
            RetryCountMax = 1
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_AutoWakeupOnOff = IIf(response.Substring(10, 1) = "1", True, False)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property CalGroupOnOff() As Boolean
        Get
            Return m_CalGroupOnOff
        End Get
    End Property

    ''' <summary>
    ''' Same layout as AutoWakeupRead, but for the "LW" setting. The flag is at index 10, and "1"
    ''' means on.
    ''' </summary>
    Public Function CalGroupOnOffRead() As Integer
        Try
            m_CalGroupOnOff = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "LW"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_CalGroupOnOff = IIf(response.Substring(10, 1) = "1", True, False)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes "1" or "0" to "LW" and stores the flag the device echoes back at index 10.
    ''' </summary>
    Public Function CalGroupOnOffWrite(ByVal aw As Boolean) As Integer
        Try
            m_CalGroupOnOff = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            Dim RetryCountMax As Integer

            CmdStr = "LW"
            DatStr = IIf(aw, "1", "0")
            response = ""
            RetryCountMax = 1
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_CalGroupOnOff = IIf(response.Substring(10, 1) = "1", True, False)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property UserPasswordOnOff() As StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    Public ReadOnly Property UserPassword() As StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property
    ''' <summary>
    ''' Queries "MO". The reply carries a one-character on/off flag at index 10 and a four-character
    ''' password at indexes 12 to 15.
    ''' </summary>
    Public Function UserPasswordSetRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "MO"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            ' Only the Read members of the response structures are updated. Nothing is cleared
            ' beforehand, so a failed call keeps the earlier values.
            m_UserPasswordOnOff.Read = response.Substring(10, 1)
            m_UserPassword.Read = response.Substring(12, 4)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Builds "isOn,dat". For example, isOn 1 and dat "1234" give "1,1234". Both fields are then
    ''' refreshed from the device's reply, not from the arguments.
    ''' </summary>
    Public Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "MO"
            ' dat isn't checked for length here, but only four characters of the reply are read
            ' back.
            DatStr = CStr(isOn) & "," & dat
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_UserPasswordOnOff.Read = response.Substring(10, 1)
            m_UserPassword.Read = response.Substring(12, 4)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property MaintePasswordOnOff() As StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    Public ReadOnly Property MaintePassword() As StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property

    ''' <summary>
    ''' Reads the "MP" settings with the same layout as "MO": a flag at index 10 and a
    ''' four-character password at 12.
    ''' </summary>
    Public Function MaintePasswordSetRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "MP"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_MaintePasswordOnOff.Read = response.Substring(10, 1)
            m_MaintePassword.Read = response.Substring(12, 4)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the "MP" flag and password as "isOn,dat", then refreshes the Mainte fields from the
    ''' reply.
    ''' </summary>
    Public Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "MP"
            DatStr = CStr(isOn) & "," & dat
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_MaintePasswordOnOff.Read = response.Substring(10, 1)
            m_MaintePassword.Read = response.Substring(12, 4)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property PasswordProtectOnOff() As StructureCommandResponse4
        Get
            Return m_PasswordProtectOnOff
        End Get
    End Property

    ''' <summary>
    ''' Queries "PG" and keeps only the one-character flag at reply index 10.
    ''' </summary>
    Public Function PasswordProtectRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "PG"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_PasswordProtectOnOff.Read = response.Substring(10, 1)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends isOn as text, for example 1 gives "1", and stores the device's echoed flag.
    ''' </summary>
    Public Function PasswordProtectWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "PG"
            DatStr = CStr(isOn)
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_PasswordProtectOnOff.Read = response.Substring(10, 1)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the "XP" interval as the raw three-character field at index 10. Any leading spaces are
    ''' kept, because the text isn't trimmed.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleRead() As Integer
        Try
            m_IntervalTrendCycle.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "XP"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_IntervalTrendCycle.Read = response.Substring(10, 3)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the interval and resends until the reply echoes exactly what was sent. The first send
    ''' uses RetryCount 1, and -5 is returned once RetryCount exceeds MaxRetry after a mismatch, so
    ''' at most MaxRetry + 1 sends occur. For example, MaxRetry 2 allows three sends.
    ''' </summary>
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
        Try
            m_IntervalTrendCycle.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            Dim rtn As Integer
            Dim RetryCount As Integer

            CmdStr = "XP"
            ' Right-aligns the value in three characters: 5 becomes "  5" and 60 becomes " 60".
            ' PadLeft never truncates, so 1000 would stay four characters, and the echo check
            ' below uses that full length.
            DatStr = CStr(intervalTrendCycle).PadLeft(3)

            response = ""

            RetryCount = 1
            Do
                rtn = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")
                If rtn <> 0 Then
                    Return rtn
                End If
                ' Compares the echo at index 10 over the length of DatStr. A mismatch falls
                ' through to the retry count.
                If DatStr = response.Substring(10, DatStr.Length) Then
                    Exit Do
                End If
                If RetryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                RetryCount = RetryCount + 1
            Loop
            m_IntervalTrendCycle.Read = response.Substring(10, 3)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the "XW" overwrite setting. If index 10 holds ACK instead of a value, Read stays 0.
    ''' </summary>
    Public Overrides Function DataLogOverwriteOnOffRead() As Integer
        Try
            m_DataLogOverwriteOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "XW"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then
                Return rtn
            End If
            If response.Substring(10, 1) <> ACK Then
                m_DataLogOverwriteOnOff.Read = response.Substring(10, 1)
            End If
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Uses the same verified-write loop as IntervalTrendCycleWrite. The one-character value, for
    ''' example "1", must come back at index 10 before the field is updated.
    ''' </summary>
    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            Dim rtn As Integer
            Dim RetryCount As Integer

            CmdStr = "XW"
            DatStr = CStr(isOn)
            response = ""

            RetryCount = 1
            Do
                rtn = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")
                If rtn <> 0 Then
                    Return rtn
                End If
                If DatStr = response.Substring(10, DatStr.Length) Then
                    Exit Do
                End If
                If RetryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                RetryCount = RetryCount + 1
            Loop
            m_DataLogOverwriteOnOff.Read = response.Substring(10, 1)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the device clock as twelve characters in yyMMddHHmmss order at index 10 and converts
    ''' them with yyMMddHHmmss2DateTime.
    ''' </summary>
    Public Overrides Function DateTimeRead() As Integer
        Try
            ' Read is preset to a fixed tick value before the request, so a failed call leaves
            ' that value instead of the previous clock reading.
            m_DateTime.Read = New DateTime(630901440000000000)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "HC"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn

            Dim work1 As String

            work1 = response.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(work1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the time as twelve digits in two-digit year, month, day, hour, minute and second
    ''' order. The device's echoed time is stored in Read, while Write is only cleared.
    ''' </summary>
    Public Overrides Function DateTimeWrite(ByVal dateTimeData As DateTime) As Integer
        Try
            m_DateTime.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "HC"
            DatStr = Format(dateTimeData, "yyMMddHHmmss")
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn

            Dim work1 As String

            work1 = response.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(work1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads a five-character "VP" field at index 10 with surrounding spaces trimmed.
    ''' </summary>
    Public Overrides Function RomNumberRead() As Integer
        Try
            m_RomNumber.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "VP"
            DatStr = ""
            response = ""

            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            m_RomNumber.Read = response.Substring(10, 5).Trim
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads a four-character "VS" value. When the device answers with ACK at index 10 instead of a
    ''' value, "----" is stored.
    ''' </summary>
    Public Overrides Function SUMValueRead() As Integer
        Try
            m_SUMValue.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "VS"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            If response.Substring(10, 1) <> ACK Then
                m_SUMValue.Read = response.Substring(10, 4)
            Else
                m_SUMValue.Read = "----"
            End If
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "DW" in write mode with no data. The reply isn't inspected, so 0 only means the
    ''' exchange itself succeeded.
    ''' </summary>
    Public Overrides Function EEPROMWrite() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String
            CmdStr = "DW"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Records the dump path for inRecord and initialises the file to FLASH_SIZE before the Try, so
    ''' exceptions from that setup reach the caller. Only failures inside the Try are logged.
    ''' </summary>
    Public Overrides Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
        mBinDumpPath = FilePath
        InitializeBinary(FilePath, FLASH_SIZE)

        Try
            ' The last block index is FLASH_SIZE / IRDA_GETN - 1. For example, 8192 and 256 would
            ' request blocks 0 to 31. recsize is 0, so every block is fetched without record
            ' checks.
            If Not GetBinDump2(FilePath, 0, CInt(FLASH_SIZE / IRDA_GETN - 1), 0) Then Return -9

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Fetches blocks sb to eb with "EP". Each block's data is written at offset block × IRDA_GETN
    ''' in FilePath. Returns False on the first communication failure and True otherwise, including
    ''' an early stop from the record check.
    ''' </summary>
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
        m_CommTimeOut = g_Setting.TimeOutA

        Dim adr As Long
        ' i holds the block index as text. The multiplication, the increment and the comparison
        ' with eb all rely on Option Strict Off converting it to a number, and the log messages
        ' concatenate it as a string.
        Dim i As String
        Dim sbuf(IRDA_GETN - 1) As Byte
        ' Holds the full received frame: 10 bytes ahead of the block, IRDA_GETN data bytes, and 4
        ' trailing bytes. This matches the length passed to SendStrReceiveBin.
        Dim datbuf(IRDA_GETN - 1 + 14) As Byte
        Dim CmdStr As String
        Dim DatStr As String

        Dim rtn As Integer
        CmdStr = "EP"
        DatStr = "R"
        Dim hexStr As String
        i = CStr(sb)

        Do
            adr = IRDA_GETN * i
            ' The block index goes out as four uppercase hex digits, for example block 26 becomes
            ' "001A". Right keeps only the last four digits.
            hexStr = Microsoft.VisualBasic.Right("0000" & Hex(i), 4)
            Dim flg As Boolean = True

            ' Waits while another send is pending. On the first pass it logs once and clears
            ' waitSendControl. It then keeps polling every 10 ms until waitSendStatus also clears,
            ' and DoEvents keeps the UI responsive meanwhile.
            While waitSendControl Or waitSendStatus
                If flg Then
                    debugCommanIn("停止")
                    flg = False
                    waitSendControl = False
                End If
                Thread.Sleep(10)
                Application.DoEvents()
            End While

            rtn = SendStrReceiveBin(CmdStr, DatStr, hexStr, EOT, datbuf, 10 + IRDA_GETN + 4)
            If rtn <> 0 Then
                debugCommanIn("ret= " + CStr(rtn))
                ' The connection check is run after a failure, but its result isn't used. The
                ' function returns False regardless.
                rtn = Me.Cradle.DeviceConnectionConfirmRead
                Return False
            End If

            ' FileMode.Open requires the file to exist, which InitializeBinary provides. Each
            ' block opens, seeks, writes and closes the file, so data already written stays on
            ' disk if a later block fails.
            Dim fst = New System.IO.FileStream(FilePath, System.IO.FileMode.Open)
            Dim bw = New System.IO.BinaryWriter(fst, System.Text.Encoding.ASCII)
            bw.Seek(adr, System.IO.SeekOrigin.Begin)
            ' Skips the 10-byte header and copies only the IRDA_GETN data bytes into the file.
            Array.Copy(datbuf, 10, sbuf, 0, IRDA_GETN)
            bw.Write(sbuf)
            bw.Close()
            If recsize <> 0 Then
                ' inRecord is called with break True, so it returns 2 only when every record in
                ' the block contains data. Any blank record gives 1 or 3, and the dump stops after
                ' this block.
                If inRecord(adr, recsize, True) <> &H2 Then
                    debugCommanIn("全て実でない " + i + ":" + CStr(eb))
                    Exit Do
                End If
            End If
            i = i + 1
            If i > eb Then Exit Do

        Loop
        debugCommanIn("完了　" + i + ":" + CStr(eb))
        Return True
    End Function

    ''' <summary>
    ''' Reads back the IRDA_GETN-byte block at address from the dump file and classifies its
    ''' recsize-byte records. A record counts as blank when all of its bytes are &amp;HFF. The
    ''' result is all × 2 + any, where all is set by a non-blank record and any by a blank one: 0
    ''' means no records were examined, 1 means blank only, 2 means data only and 3 means both.
    ''' </summary>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        Dim fp As Integer = FreeFile()
        Dim b() As Byte
        Dim b第1号電極 As Boolean

        fp = FreeFile()
        FileOpen(fp, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        b = getFlashDump(fp, address, IRDA_GETN)
        FileClose(fp)

        Dim any As Integer = 0
        Dim all As Integer = 0

        ' Record starts step by recsize, so, for example, IRDA_GETN 64 and recsize 16 give records
        ' at 0, 16, 32 and 48.
        For j As Integer = 0 To IRDA_GETN - 1 Step recsize
            b第1号電極 = False
            For i As Integer = 0 To recsize - 1
                ' One byte other than &HFF is enough to mark the record as containing data, so the
                ' inner scan stops there.
                If b(j + i) <> &HFF Then
                    b第1号電極 = True
                    Exit For
                End If
            Next i
            If Not b第1号電極 Then
                any = 1
                ' With break set, the first blank record ends the scan. If no data record came
                ' before it, the result is 1.
                If break Then Exit For
            Else
                all = 1
            End If
            ' Once both kinds have been seen the result can only be 3, so scanning further is
            ' pointless.
            If any = 1 And all = 1 Then
                Exit For
            End If
        Next j
        Return all * 2 + any
    End Function

    ''' <summary>
    ''' Sends "XC" to clear the data log. Complete is set to True only when the reply has ACK at
    ''' index 10. Otherwise it keeps the value it was reset to.
    ''' </summary>
    Public Overrides Function DataLogClearExec() As Integer
        Try
            m_DataLogClear.Complete = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "XC"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            If response.Substring(10, 1) = ACK Then
                m_DataLogClear.Complete = True
            End If
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "FB" in read mode without inspecting the reply. Only the exchange result is returned.
    ''' </summary>
    Public Function RecoveryFactorySettings() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "FB"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "FB" in write mode with no data. Success means only that the exchange returned 0.
    ''' </summary>
    Public Function SaveFactorySettings() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "FB"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "AJ" in read mode. The reply isn't parsed, so the caller learns only whether the
    ''' exchange succeeded.
    ''' </summary>
    Public Function RecoveryAlarmSettings() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "AJ"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "R", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "AJ" in write mode with no data and returns the exchange result.
    ''' </summary>
    Public Function SaveAlarmSettings() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim response As String
            Dim CmdStr As String
            Dim DatStr As String

            CmdStr = "AJ"
            DatStr = ""
            response = ""
            Dim rtn As Integer = MakeCmdStrAndSendCmdStr(CmdStr, "W", DatStr, EOT, response, 10, "02")

            If rtn <> 0 Then Return rtn
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function


End Class
