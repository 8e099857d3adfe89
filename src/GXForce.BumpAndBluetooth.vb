' Adds device settings to GXForce, each read or written through one command exchange made by
' MakeCmdStrAndSendCmdStr, with the reply payload parsed from character 10 onward. Read methods
' clear their cached field, send an "R" request and parse the reply. Most write methods send a "W"
' request and resend until the reply echoes the sent data, but BumpCondWrite, WriteBLEadvertise
' and WriteBLEsuspendON send only once. Results are cached in fields exposed through read-only
' properties, so a property reflects the device only after its read or write call returned 0.
' Return codes are the send routine's nonzero code passed through, -5 when the echo retries run
' out, or -9 when an exception is caught.
Partial Public Class GXForce
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Writes the bump reminder value with "BJ"/"W" and caches the echoed digit; a reply too short
    ''' for Substring or a non-digit at offset 10 throws and ends as -9.
    ''' </summary>
    Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer

        Try
            ' m_CommTimeOut is shared class state; every method here reloads it from TimeOutA
            ' before its exchange, so the value in use does not depend on which command ran last.
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "BJ"
            Const trans As String = "W"
            ' The Integer converts implicitly to its decimal text, so 1 becomes "1", and the echo
            ' check compares exactly that many characters.
            Dim dat As String = isOn
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            ' reTry starts at 1 and is tested only after a mismatch, so with MaxRetry = 3 the
            ' command is sent up to four times (reTry 1 to 4) before -5; a send error leaves the
            ' loop at once.
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                ' The payload starts at character 10; a match means the device took the value, and
                ' a mismatch resends the same string.
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop
            ' Only the first payload character is cached, so the value is expected to be a single
            ' digit.
            m_BumpReminder.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached bump period check method, filled through its Read member by both the read and the
    ''' write method below.
    ''' </summary>
    Protected m_BumpPeriodCheckMethod As BaseCommunication.StructureCommandResponse4
    Public ReadOnly Property BumpPeriodCheckMethod() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpPeriodCheckMethod
        End Get
    End Property

    Public Function BumpPeriodCheckMethodRead() As Integer
        Try
            ' Cleared first so that a failed read leaves 0 rather than an older value.
            m_BumpPeriodCheckMethod.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "BL"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            ' If the device answers with ACK instead of data, Read stays 0 and the method still
            ' returns 0; otherwise the trimmed character at offset 10 is parsed, and a non-digit
            ' throws and ends as -9.
            If res.Substring(10, 1) <> ACK Then
                m_BumpPeriodCheckMethod.Read = CInt(res.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Same echo-and-retry write as BumpReminderWrite, using "BL"; the cache is updated only once
    ''' the echo matches.
    ''' </summary>
    Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "BL"
            Const trans As String = "W"
            Dim dat As String = checkMethod
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop

            ' Parses the echoed character, which the loop has already shown equals the first
            ' character of the sent value.
            m_BumpPeriodCheckMethod.Read = CInt(res.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Holds three values from the "MR" reply: index 0 a four-digit hex number, indexes 1 and 2
    ''' single digits; the array must already have at least three slots, or both Notice methods end
    ''' in -9.
    ''' </summary>
    Protected m_Notice() As Integer
    Public ReadOnly Property Notice(ByVal Index As Integer) As Integer
        Get
            ' An Index outside the array throws straight to the caller, since there is no Try
            ' here.
            Return m_Notice(Index)
        End Get
    End Property

    Public Function NoticeRead() As Integer
        Try
            ' Every slot is zeroed before the exchange, so an error return leaves zeros rather
            ' than older values.
            For i As Integer = 0 To m_Notice.Length - 1
                m_Notice(i) = 0
            Next

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "MR"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            ' The reply has hex at 10 to 13 and single digits at 15 and 17, with separators
            ' between; the payload "00FF,1,0" yields 255, 1 and 0.
            m_Notice(0) = CInt("&H" & res.Substring(10, 4))
            m_Notice(1) = CInt(res.Substring(15, 1))
            m_Notice(2) = CInt(res.Substring(17, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' dat must hold at least three elements, with dat(0) within four hex digits (0 to 65535) and
    ''' dat(1), dat(2) one digit each, so the echo lines up with the fixed positions parsed
    ''' afterward.
    ''' </summary>
    Public Function NoticeWrite(ByVal dat() As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "MR"
            Const trans As String = "W"
            Dim sendDat As String = ""
            ' Example: {255, 1, 0} gives "00FF,1,0", and 10 in dat(0) gives "000A"; PadLeft only
            ' adds zeros and never cuts a longer hex string.
            sendDat = Hex(dat(0)).PadLeft(4, "0"c) & "," & dat(1) & "," & dat(2)
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, sendDat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                ' The whole sent string must come back at offset 10, not only its first character.
                If sendDat = res.Substring(10, sendDat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop

            ' Parsed again from the echo rather than copied from dat, so the cache holds what the
            ' device reported.
            m_Notice(0) = CInt("&H" & res.Substring(10, 4))
            m_Notice(1) = CInt(res.Substring(15, 1))
            m_Notice(2) = CInt(res.Substring(17, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function BumpCondRead() As Integer
        Try
            ' A new instance replaces the cache before the exchange, so a failed read leaves all
            ' four fields at their defaults.
            m_BumpCond = New BaseCommunication.StructureCommandResponse40

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "BU"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_BumpCond.BumpTime = CInt("&H" & res.Substring(10, 2).Trim)
            ' The reply has two-digit hex fields at 10, 13 and 16 and a decimal digit at 19; the
            ' payload "1E,32,05,1" yields BumpTime 30, threshold 50, BumpFailCalTime 5 and
            ' BumpFailCal 1.
            m_BumpCond.threshold = CInt("&H" & res.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & res.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(res.Substring(19, 1).Trim)
            Return 0
        Catch ex As Exception
            ' Unlike most methods here, the exception is logged in RELEASE mode before -9 is
            ' returned.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends all four bump conditions in one "BU" write without the echo retry loop, then parses
    ''' the reply with the same layout as BumpCondRead.
    ''' </summary>
    Public Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
        Try
            m_BumpCond = New BaseCommunication.StructureCommandResponse40

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "BU"
            Const trans As String = "W"
            ' Each hex field is zero-padded to two digits, so values 0 to 255 keep the fixed reply
            ' positions; (30, 50, 5, 1) is sent as "1E,32,05,1".
            Dim dat As String = Hex(BumpTime).PadLeft(2, "0"c) & "," & Hex(threshold).PadLeft(2, "0"c) & "," & Hex(BumpFailCalTime).PadLeft(2, "0"c) & "," & BumpFailCal
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            ' A nonzero code returns with m_BumpCond already reset to defaults, not holding the
            ' values that were asked for.
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_BumpCond.BumpTime = CInt("&H" & res.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & res.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & res.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(res.Substring(19, 1).Trim)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached one-digit Bluetooth LE setting from the "U0" command, set by both BLERead and
    ''' BLEWrite.
    ''' </summary>
    Private m_BLE As Short
    Public ReadOnly Property BLE() As Short
        Get
            Return m_BLE
        End Get
    End Property
    Public Function BLERead() As Integer
        Try
            m_BLE = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "U0"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            ' CShort parses the single character; a non-digit throws and returns -9, with m_BLE
            ' left at 0.
            m_BLE = CShort(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Echo-and-retry write of the "U0" setting; on success m_BLE holds the digit the device
    ''' echoed.
    ''' </summary>
    Public Function BLEWrite(ByVal isOn As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "U0"
            Const trans As String = "W"
            Dim dat As String = isOn
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop
            ' Parsed through CInt and then narrowed to Short, which gives the same digit as the
            ' direct CShort in BLERead.
            m_BLE = CShort(CInt(res.Substring(10, 1)))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Cached one-digit "U7" setting; the read clears it to 0 before each exchange.
    ''' </summary>
    Private m_AnyTimeIrDA As Short
    Public ReadOnly Property AnyTimeIrDA() As Short
        Get
            Return m_AnyTimeIrDA
        End Get
    End Property
    Public Function AnyTimeIrDARead() As Integer
        Try
            m_AnyTimeIrDA = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "U7"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            ' A non-digit at offset 10 throws, so the method returns -9 and the cache stays 0.
            m_AnyTimeIrDA = CShort(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same echo-and-retry pattern as BLEWrite, using "U7".
    ''' </summary>
    Public Function AnyTimeIrDAWrite(ByVal isOn As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "U7"
            Const trans As String = "W"
            Dim dat As String = isOn
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop
            m_AnyTimeIrDA = CShort(CInt(res.Substring(10, 1)))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached "O7" setting; after a successful read it is always 0 or 1.
    ''' </summary>
    Protected m_BLEadvertise As Integer
    Public ReadOnly Property BLEadvertise() As Integer
        Get
            Return m_BLEadvertise
        End Get
    End Property

    Public Function ReadBLEadvertise() As Integer
        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "O7"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            m_BLEadvertise = CInt(res.Substring(10, 1).Trim)
            ' Any digit above 1 is clamped, so a reply of "3" is stored as 1; a blank or non-digit
            ' character throws instead and returns -9.
            If m_BLEadvertise > 1 Then
                m_BLEadvertise = 1
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Single "O7" write with no retry; dat is cached only when the reply has ACK at offset 10, and
    ''' any other reply still returns 0 but leaves BLEadvertise at 0, so callers must check the
    ''' property.
    ''' </summary>
    Public Function WriteBLEadvertise(ByVal dat As Integer) As Integer

        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "O7"
            Const trans As String = "W"
            ' The Integer is sent as its decimal text, for example 1 as "1".
            Dim dtsType As String = dat
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dtsType, EOT, res, 10, "02")
            If e <> 0 Then Return e
            If res.Substring(10, 1) = ACK Then
                m_BLEadvertise = dat
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached "O4" setting, filled by the read and the write below.
    ''' </summary>
    Protected m_BLEsuspendON As Integer
    Public ReadOnly Property BLEsuspendON() As Integer
        Get
            Return m_BLEsuspendON
        End Get
    End Property

    Public Function ReadBLEsuspendON() As Integer
        Try
            ' Preset to -1 rather than 0, so a failed read can be told apart from a device
            ' reporting 0; the write method presets 0 instead.
            m_BLEsuspendON = -1

            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "O4"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e
            m_BLEsuspendON = CInt(res.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Single "O4" write with no echo check; the cached value is whatever digit the reply carries
    ''' at offset 10, which need not equal dat.
    ''' </summary>
    Public Function WriteBLEsuspendON(ByVal dat As Integer) As Integer

        Try
            m_BLEsuspendON = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Const cmd As String = "O4"
            Const trans As String = "W"
            Dim data As String = dat
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, data, EOT, res, 10, "02")
            If e <> 0 Then Return e

            m_BLEsuspendON = CInt(res.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the "XI" setting into m_IDVisibleOnOff.Read, which is zeroed first so that an error
    ''' leaves 0.
    ''' </summary>
    Public Overrides Function IDVisibleOnOffRead() As Integer
        Try
            m_IDVisibleOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "XI"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_IDVisibleOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ' ----- Identification display Write
    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer
        ' Same echo-and-retry write as the others: for MaxRetry of 0 or more, up to MaxRetry + 1
        ' mismatched attempts before -5.
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "XI"
            Const trans As String = "W"
            Dim dat As String = isOn
            Dim res As String = ""
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop
            ' ----- 応答データの解析
            m_IDVisibleOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the "XL" setting into m_LaunchBreakOnOff.Read, zeroed first so that an error leaves 0.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Try
            m_LaunchBreakOnOff.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "XL"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_LaunchBreakOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Echo-and-retry write of "XL"; the cache is set from the echo only after a match.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "XL"
            Const trans As String = "W"
            Dim dat As String = isOn
            Dim res As String = ""
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop

            m_LaunchBreakOnOff.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached "JZ" setting, one digit in its Read member.
    ''' </summary>
    Protected m_KeySound As BaseCommunication.StructureCommandResponse4
    Public ReadOnly Property KeySound() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_KeySound
        End Get
    End Property
    ''' <summary>
    ''' A non-digit or short reply throws and returns -9 with Read left at 0.
    ''' </summary>
    Public Function KeySoundRead() As Integer
        Try
            m_KeySound.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "JZ"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_KeySound.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Echo-and-retry write of "JZ"; OnOff becomes its decimal text, and only the first echoed
    ''' character is cached.
    ''' </summary>
    Public Function KeySoundWrite(ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "JZ"
            Const trans As String = "W"
            Dim dat As String = OnOff
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop

            ' ----- 応答データの解析
            m_KeySound.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Cached "U8" setting, one digit in its Read member.
    ''' </summary>
    Protected m_DispSetting As BaseCommunication.StructureCommandResponse4
    Public ReadOnly Property DispSetting() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_DispSetting
        End Get
    End Property
    ''' <summary>
    ''' Read is zeroed before the exchange, so an error return leaves 0.
    ''' </summary>
    Public Function DispSettingRead() As Integer
        Try
            m_DispSetting.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "U8"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            m_DispSetting.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Echo-and-retry write of "U8", following the same return codes as the other writes.
    ''' </summary>
    Public Function DispSettingWrite(ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "U8"
            Const trans As String = "W"
            Dim dat As String = OnOff
            Dim res As String = ""
            ' ----- Command processing
            Dim reTry As Integer = 1
            Do
                Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
                If e <> 0 Then Return e
                If dat = res.Substring(10, dat.Length) Then Exit Do
                If reTry > g_Setting.MaxRetry Then Return -5
                reTry += 1
            Loop

            m_DispSetting.Read = CInt(res.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the "SJ" setting into m_AutoZero.Read after zeroing it, and guards the parse with
    ''' IsNumericComma instead of relying on the exception.
    ''' </summary>
    Public Overrides Function AutoZeroRead() As Integer
        Try
            m_AutoZero.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const cmd As String = "SJ"
            Const trans As String = "R"
            Const dat As String = ""
            Dim res As String = ""
            ' ----- Command processing
            Dim e As Integer = MakeCmdStrAndSendCmdStr(cmd, trans, dat, EOT, res, 10, "02")
            If e <> 0 Then Return e

            ' ----- 応答データの解析
            If IsNumericComma(res.Substring(10, 1)) Then
                ' Reached only when IsNumericComma accepts the character; otherwise Read stays 0
                ' and the method still returns 0, so a rejected reply looks the same as a device
                ' value of 0.
                m_AutoZero.Read = CInt(res.Substring(10, 1))
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
End Class
