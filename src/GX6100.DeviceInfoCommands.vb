' Implements the GX6100 device's commands as request/response exchanges. Each command method sets
' the shared timeout and sends a two-letter code with a control letter (R, W, S or E) through
' MakeCmdStrAndSendCmdStr. It then reads fixed-position fields from the reply, starting at
' character 10, into cached fields that the read-only properties expose. The Integer command
' methods return 0 on success and pass any nonzero transport result through unchanged; they return
' -5 when a verified write's echo keeps differing, and -9 when parsing or anything else throws.
' FlashMemoryDumpRead copies flash into a preallocated file region by region, using EventTypeData
' and GetBinDump2 to fetch blocks with EP, write each at its own offset and ask inRecord where
' reading can stop.
Imports System.IO

Partial Public Class GX6100
    Inherits BaseDevice

#Region "定数等"

#Region "デバイス限定"

    ''' <summary>
    ''' Clears the cached value first, so a failed exchange leaves it empty. When the character at
    ''' offset 10 is not CH_ACK, the next four characters are stored; a payload starting with CH_ACK
    ''' is stored as the placeholder "----". A non-ACK reply shorter than 14 characters throws in
    ''' Substring and returns -9.
    ''' </summary>
    Public Overrides Function SUMValueRead() As Integer
        Try
            m_SUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "VS"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            If ReStr2.Substring(10, 1) <> CH_ACK Then
                m_SUMValue.Read = ReStr2.Substring(10, 4)
            Else
                m_SUMValue.Read = "----"
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Exposes the structure whose Read member SUBSUMValueRead fills; after a failed read that
    ''' member is Nothing.
    ''' </summary>
    Public ReadOnly Property SUBSUMValue() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SUBSUMValue
        End Get
    End Property
    Public Function SUBSUMValueRead() As Integer
        Const MODULENAME As String = "GX6100:SUBSUMValueRead"
        Try
            m_SUBSUMValue.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "VT"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            ' Takes exactly six characters from offset 10 with no trimming or placeholder, so a
            ' reply shorter than 16 characters ends in -9 with Read left cleared.
            m_SUBSUMValue.Read = ReStr2.Substring(10, 6)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region
#Region "共通"
    ''' <summary>
    ''' Only checks that the device answers: after any successful exchange m_Model is set to the
    ''' fixed text "GX-6100" whatever the reply contains. A reply shorter than 10 characters makes
    ''' Substring(10) throw, returning -9 with m_Model unchanged.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        Const MODULENAME As String = "GX6100:DeviceConnectionConfirmRead"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "RC"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            Dim cmd As String = ReStr2.Substring(10).Trim
            m_Model = "GX-6100"
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function SerialNumberRead() As Integer
        Const MODULENAME As String = "GX6100:SerialNumberRead"
        Try
            m_SerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "IN"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            ' The serial field is a fixed 20 characters at offset 10. An all-blank field is stored
            ' as 20 dashes, while a failed read leaves Read as Nothing.
            If ReStr2.Substring(10, 20).Trim = "" Then
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = ReStr2.Substring(10, 20)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes, then verifies by comparing the echoed payload with what was sent, resending on
    ''' mismatch. loopcnt starts at 1 and is tested after each mismatch, so MaxRetry + 1 sends
    ''' happen before -5. For example, with MaxRetry = 2, sends 1, 2 and 3 mismatch and the test
    ''' after the third sees 3 &gt; 2. A transport failure ends the loop at once with its own code,
    ''' and an echo shorter than the payload throws and returns -9.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Const MODULENAME As String = "GX6100:SerialNumberWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "IN"
            Const CMDTRL As String = "W"
            ' PadRight fills the fixed 20-character field, e.g. "A123" becomes "A123" plus 16
            ' spaces; the echo is compared over that whole length, so the trailing spaces must
            ' come back too.
            Dim CommStr As String = sno.PadRight(20)
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            Dim loopcnt As Integer = 1
            Do
                ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
                If ret2 <> 0 Then
                    Return ret2
                End If
                If CommStr = ReStr2.Substring(10, CommStr.Length) Then
                    Exit Do
                End If
                If loopcnt > g_Setting.MaxRetry Then
                    Return -5 '個体識別番号不一致
                End If
                loopcnt += 1
            Loop
            ' Caches the verified echo rather than the argument, so Read holds the padded
            ' 20-character form.
            m_SerialNumber.Read = ReStr2.Substring(10, 20)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Uses the same 20-character field at offset 10 as the serial number, but stores it as
    ''' received, with no placeholder for a blank field.
    ''' </summary>
    Public Overrides Function ManufactureNumberRead() As Integer
        Const MODULENAME As String = "GX6100:ManufactureNumberRead"
        Try
            m_ManufactureNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "HN"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_ManufactureNumber.Read = ReStr2.Substring(10, 20)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Follows the same steps as SerialNumberWrite with code HN: pad to 20, resend until the echo
    ''' matches, return -5 after MaxRetry + 1 mismatches, then cache the echo.
    ''' </summary>
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        Const MODULENAME As String = "GX6100:ManufactureNumberWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "HN"
            Const CMDTRL As String = "W"
            Dim CommStr As String = sno.PadRight(20)
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            Dim loopcnt As Integer = 1
            Do
                ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
                If ret2 <> 0 Then
                    Return ret2
                End If
                If CommStr = ReStr2.Substring(10, CommStr.Length) Then
                    Exit Do
                End If
                If loopcnt > g_Setting.MaxRetry Then
                    Return -5 '個体識別番号不一致
                End If
                loopcnt += 1
            Loop
            m_ManufactureNumber.Read = ReStr2.Substring(10, 20)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "Alarm set"
    ''' <summary>
    ''' Exposes the value cached by both SPENoRead and SPENoWrite; it is stored trimmed, so padding
    ''' spaces never appear in it.
    ''' </summary>
    Public ReadOnly Property SPENo() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SPENo
        End Get
    End Property
    ''' <summary>
    ''' Does not clear the cache first, so after a failure SPENo still holds the previous value. The
    ''' field is 10 characters at offset 10, trimmed.
    ''' </summary>
    Public Function SPENoRead() As Integer
        Const MODULENAME As String = "GX6100:SPENoRead"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "BS"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_SPENo.Read = ReStr2.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the value padded to 10 characters in a single exchange, with no echo comparison or
    ''' retry, and caches the device's echo trimmed. For example, "AB" goes out as "AB" plus eight
    ''' spaces and is stored as "AB".
    ''' </summary>
    Public Function SPENoWrite(ByVal speno As String) As Integer
        Const MODULENAME As String = "GX6100:SPENoWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "BS"
            Const CMDTRL As String = "W"
            Dim CommStr As String = speno.PadRight(10, " "c)
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_SPENo.Read = ReStr2.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads a single character at offset 10. When IsNumericComma rejects it, nothing is assigned
    ''' and Read stays Nothing while the method still returns 0, so a 0 return alone does not mean a
    ''' value was obtained.
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer
        Const MODULENAME As String = "GX6100:DestinationRead"
        Try
            m_Destination.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "UJ"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            If IsNumericComma(ReStr2.Substring(10, 1)) Then
                m_Destination.Read = CType(ReStr2.Substring(10, 1), Integer)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the number as decimal text and compares the echo over that text's length, making up to
    ''' MaxRetry + 1 sends in total before -5. Only the first echoed character is cached, e.g.
    ''' writing 3 sends "3" and stores 3.
    ''' </summary>
    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer
        Const MODULENAME As String = "GX6100:DestinationWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "UJ"
            Const CMDTRL As String = "W"
            Dim CommStr As String = CStr(language)
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            Dim loopcnt As Integer = 1
            Do
                ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
                If ret2 <> 0 Then
                    Return ret2
                End If
                If CommStr = ReStr2.Substring(10, CommStr.Length) Then
                    Exit Do
                End If
                If loopcnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopcnt += 1
            Loop
            m_Destination.Read = CType(ReStr2.Substring(10, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "TOP"
    ''' <summary>
    ''' Exposes the value cached by ENRead and ENWrite; neither clears it before the exchange, so a
    ''' failed call leaves the previous value in place.
    ''' </summary>
    Public ReadOnly Property EN() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_EN
        End Get
    End Property
    Public Function ENRead() As Integer
        Const MODULENAME As String = "GX6100:ENRead"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "EN"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            ' CType converts the single character at offset 10; a non-digit such as a space throws
            ' and becomes -9.
            m_EN.Read = CType(ReStr2.Substring(10, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Makes one exchange with no echo comparison or retry; the cache is set from the digit the
    ''' device echoes, not from dat.
    ''' </summary>
    Public Function ENWrite(ByVal dat As Integer) As Integer
        Const MODULENAME As String = "GX6100:ConnectionWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "EN"
            Const CMDTRL As String = "W"
            Dim CommStr As String = CStr(dat)
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_EN.Read = CType(ReStr2.Substring(10, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public ReadOnly Property Buzzer() As Integer
        Get
            Return m_buzzer
        End Get
    End Property
    Public Function BuzzerRead() As Integer
        Const MODULENAME As String = "GX6100:BuzzerRead"
        Try
            ' Nothing assigned to an Integer is 0, so after a failed read Buzzer reads 0, which
            ' looks the same as a successful read of 0.
            m_buzzer = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "AB"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_buzzer = CType(ReStr2.Substring(10, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Uses the same echo-verified loop as DestinationWrite: resend while the echo differs, return
    ''' -5 once loopcnt exceeds MaxRetry, then cache the first echoed digit.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Const MODULENAME As String = "GX6100:BuzzerWrite"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "AB"
            Const CMDTRL As String = "W"
            Dim CommStr As String = CStr(typ)
            Dim ret2 As Integer
            Dim ReStr2 As String = ""
            Dim loopcnt As Integer = 1
            Do
                ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
                If ret2 <> 0 Then
                    Return ret2
                End If
                If CommStr = ReStr2.Substring(10, CommStr.Length) Then
                    Exit Do
                End If
                If loopcnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopcnt += 1
            Loop
            m_buzzer = CType(ReStr2.Substring(10, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Holds the text that AlarmCheckRead takes from the seventh comma-separated field of the
    ''' reply.
    ''' </summary>
    Public ReadOnly Property vibration() As String
        Get
            Return m_vibration
        End Get
    End Property
    ''' <summary>
    ''' Sends RM with control letter S, followed by dat and a fixed ",00000000" suffix, e.g. "1"
    ''' becomes "1,00000000". Three one-digit values are read at offsets 10, 12 and 14, skipping the
    ''' character between each. If one is not numeric the method returns -9, after the fields before
    ''' it were already stored in m_AlarmCheck.
    ''' </summary>
    Public Overrides Function AlarmCheckStart(ByVal dat As String) As Integer
        Const MODULENAME As String = "GX6100:AlarmCheck"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "RM"
            Const CMDTRL As String = "S"
            Dim CommStr As String = dat + ",00000000"
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_AlarmCheck.Data1 = CType(ReStr2.Substring(10, 1), Integer)
            m_AlarmCheck.Data2 = CType(ReStr2.Substring(12, 1), Integer)
            m_AlarmCheck.Data3 = CType(ReStr2.Substring(14, 1), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends RM with control letter E and an empty payload; the reply is only checked for transport
    ''' success, and nothing is parsed or cached.
    ''' </summary>
    Public Overrides Function AlarmCheckEnd() As Integer
        Const MODULENAME As String = "GX6100:AlarmCheck"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "RM"
            Const CMDTRL As String = "E"
            Dim CommStr As String = ""
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function AlarmCheckRead() As Integer
        Const MODULENAME As String = "GX6100:AlarmCheck"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "RM"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            ' Splits the whole reply, header included, on commas, so index 6 counts fields from
            ' the start of the response, not from offset 10. A reply with fewer than seven fields
            ' throws and returns -9 with m_vibration unchanged.
            Dim buf() As String = Split(ReStr2, ",")
            m_vibration = buf(6)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "Control monitor"
    ''' <summary>
    ''' Exposes the second flag of the BP reply; only BalvePompRead sets it, because BalvePompWrite
    ''' updates just m_BalvePomp.
    ''' </summary>
    Public ReadOnly Property BalvePompHI() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BalvePompHI
        End Get
    End Property

    ''' <summary>
    ''' Passes "01" instead of "02" as the last argument to MakeCmdStrAndSendCmdStr. Both caches are
    ''' cleared, then one-character flags at offsets 10 and 12 are trimmed and converted. A space
    ''' trims to an empty string, which CType rejects, giving -9.
    ''' </summary>
    Public Overrides Function BalvePompRead() As Integer
        Const MODULENAME As String = "GX6100:ReadBalvePomp"
        Try
            m_BalvePomp.Read = Nothing
            m_BalvePompHI.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "BP"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "01")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_BalvePomp.Read = CType(ReStr2.Substring(10, 1).Trim, Integer)
            m_BalvePompHI.Read = CType(ReStr2.Substring(12, 1).Trim, Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Delegates to the two-argument overload with LoHi fixed at 0.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Return BalvePompWrite(value, 0)
    End Function
    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer
        Const MODULENAME As String = "GX6100:WriteBalvePomp"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "BP"
            Const CMDTRL As String = "W"
            ' Joins the arguments as "value,LoHi", e.g. 1 and 0 give "1,0". The single exchange
            ' has no echo check, and m_BalvePomp is taken from the reply's first character after
            ' offset 10.
            Dim CommStr As String = CStr(value) + "," + CStr(LoHi)
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "01")
            If ret2 <> 0 Then
                Return ret2
            End If
            m_BalvePomp.Read = CType(ReStr2.Substring(10, 1).Trim, Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public ReadOnly Property BaseFlowSingle() As Single
        Get
            Return m_BaseFlowSingle
        End Get
    End Property

#End Region

#Region "センサ調整不用"
    ''' <summary>
    ''' Strips the last four characters and then the ten-character header, splits the rest on
    ''' commas, and copies fields 0 to 22 (23 values) as text into m_ADValue.Read.Ch. A reply with
    ''' fewer than 23 fields throws partway through, returning -9 with the earlier channels already
    ''' overwritten; extra fields are ignored.
    ''' </summary>
    Public Overrides Function ADValueRead() As Integer
        Const MODULENAME As String = "GX6100:Analog"
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const MESCODE As String = "HA"
            Const CMDTRL As String = "R"
            Dim CommStr As String = ""
            Dim ReStr2 As String = ""
            Dim ret2 As Integer
            ret2 = MakeCmdStrAndSendCmdStr(MESCODE, CMDTRL, CommStr, EndCodeEOT, ReStr2, 10, "02")
            If ret2 <> 0 Then
                Return ret2
            End If
            ' Mid is 1-based, so a 40-character reply keeps characters 1 to 36; a reply under four
            ' characters gives a negative length, which throws and returns -9.
            ReStr2 = Mid(ReStr2, 1, Len(ReStr2) - 4)
            ReStr2 = ReStr2.Substring(10)
            Dim datnow() As String = ReStr2.Split(","c)
            For i As Integer = 0 To 22
                m_ADValue.Read.Ch(i) = datnow(i)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#End Region

#Region "デバイス固有"
    ''' <summary>
    ''' Returns 0 when every region is read. It returns -8 as soon as a region read reports failure;
    ''' later regions are not attempted, and the file keeps what was already written.
    ''' InitializeBinary runs before the Try, so an exception there reaches the caller instead of
    ''' becoming -9, and mBinDumpPath is set first because EventTypeData writes through that field.
    ''' </summary>
    Public Overrides Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
            Const MODULENAME As String = "D5100:FlashMemoryDumpRead"
            '出力ファイル初期化

            mBinDumpPath = FilePath
            InitializeBinary(FilePath, CType(FLASH_SIZE, Integer))
            Try
                Dim ret As Boolean
                Dim sb As Integer
                Dim eb As Integer
                Dim mb As Integer
                '--------------------------------------
                '電源断記録
                '--------------------------------------
                sb = CType((PowerSectorSp / IRDA_GETN), Integer)
                ' Byte offsets divided by IRDA_GETN give block indexes, and the end block is start
                ' plus block count minus 1. For example, a start of 8192 and a size of 4096 with
                ' 256-byte blocks give sb 32 and eb 47. CType rounds the Double quotient, so an
                ' offset that is not a block multiple moves to the nearest block.
                eb = CType((sb) + (PowerSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_POWER_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                '２４時間記録
                '--------------------------------------
                Dim i As Long = 1
                ' The alarm trend area is read as consecutive sub-areas of AlarmTrendSectorSz
                ' bytes; i is tested after it is incremented, so exactly ten passes run.
                sb = CType(AlarmTrendSectorSp / IRDA_GETN, Integer)
                Do
                    eb = CType(sb + AlarmTrendSectorSz / IRDA_GETN - 1, Integer)
                    ' mb is the midpoint block: a 16-block sub-area starting at sb = 100 has eb
                    ' 115 and mb 108.
                    mb = CType(sb + (AlarmTrendSectorSz / IRDA_GETN) / 2, Integer)
                    ret = GetBinDump2(FilePath, sb, sb)
                    If ret = False Then
                        Return -8
                    End If
                    ' Only sub-areas whose first block gets 2 or more from inRecord are read
                    ' further. Blocks sb + 1 to mb are read without a record check, and mb + 1 to
                    ' eb with LG_ALARM_DATA_SZ, which stops at the first block not rated 2. Any
                    ' other sub-area contributes only its first block.
                    If inRecord(sb * IRDA_GETN, LG_ALARM_HEAD_SZ, True) >= 2 Then
                        ret = GetBinDump2(FilePath, sb + 1, mb)
                        If ret = False Then
                            Return -8
                        End If
                        ret = GetBinDump2(FilePath, mb + 1, eb, LG_ALARM_DATA_SZ)
                        If ret = False Then
                            Return -8
                        End If
                    End If
                    i += 1
                    If i > 10 Then Exit Do
                    ' The next sub-area starts right after this one's end block.
                    sb = eb + 1
                Loop
                debugCommanIn("----")

                '--------------------------------------
                '定期記録
                '--------------------------------------
                sb = CType((SnapSectorSp / IRDA_GETN), Integer)
                eb = CType((sb) + (SnapSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_SNAP_REC_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                'インターバル記録
                '最後のデータ設定まで、必ず読み込む
                '--------------------------------------
                sb = CType((IntervalSectorSp / IRDA_GETN), Integer)
                ' The span runs from IntervalSectorSp to IntervalSectorEp plus one
                ' IntervalSectorSz, converted to blocks the same way as the other regions.
                eb = CType((sb) + ((IntervalSectorEp + IntervalSectorSz - IntervalSectorSp) / IRDA_GETN) - 1, Integer)
                ret = GetBinDump2(FilePath, eb, eb) '最後の空きレコードまで必ず読み込む
                If ret = False Then
                    Return -8
                End If
                ' After the last block is read, a rating of 2 or more makes blocks sb to eb - 1
                ' read unconditionally; otherwise they are read with IntervalSectorSz as record
                ' size, so the loop can stop early.
                If inRecord(eb * IRDA_GETN, IRDA_GETN, False) >= 2 Then
                    ret = GetBinDump2(FilePath, sb, eb - 1)
                Else
                    ret = GetBinDump2(FilePath, sb, eb - 1, CInt(IntervalSectorSz))
                End If
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                'アラーム設定変更イベント
                '--------------------------------------
                sb = CType((EventAlarmSectorSp / IRDA_GETN), Integer)
                eb = CType((sb) + (EventAlarmSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_ALARM_EVENT_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                'トラブル発生イベント
                '--------------------------------------
                sb = CType((EventTroubleSectorSp / IRDA_GETN), Integer)
                eb = CType((sb) + (EventTroubleSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_TROUBLE_EVENT_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                '校正値記録
                '--------------------------------------
                sb = CType((CalibrationSectorSp / IRDA_GETN), Integer)
                eb = CType((sb) + (CalibrationSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_CALIBRATION_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

                '--------------------------------------
                '設定値変更
                '--------------------------------------
                sb = CType((SettingSectorSp / IRDA_GETN), Integer)
                eb = CType((sb) + (SettingSectorSz / IRDA_GETN) - 1, Integer)
                ret = EventTypeData(sb, eb, LG_SETTING_REC_SZ)
                If ret = False Then
                    Return -8
                End If
                debugCommanIn("----")

            Catch ex As Exception
                ' Logs any exception from the region reads with its stack trace and returns -9,
                ' including file errors from GetBinDump2, which has no handler of its own.
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                Return -9
            End Try
            Return 0
    End Function

    '----------------------------------------------------------------------
    '名称　：EventTypeData
    '返り値：正常の時は、true。異常の時は、False
    '----------------------------------------------------------------------
    Private Function EventTypeData(ByVal sp As Integer, ByVal ep As Integer, ByVal lgSz As Integer) As Boolean
            Const MODULENAME As String = "GX6100:EventTypeData"
            ' The result becomes True once the final block has been fetched; the outcome of the
            ' range read that follows does not change it.
            Dim r As Boolean = False
            Dim retGet As Boolean
            '最終レコードを読む
            retGet = GetBinDump2(mBinDumpPath, ep, ep, lgSz)
            If retGet = False Then
                Return r
            End If
            ' inRecord is checked at the final block's byte offset. A result of exactly 1 reads sp
            ' to ep with lgSz, stopping at the first block not rated 2; any other result reads the
            ' whole range unchecked. Either way, ep is fetched a second time as part of the range.
            Dim retIn As Integer = inRecord(ep * IRDA_GETN, lgSz, False)
            If retIn = 1 Then
                GetBinDump2(mBinDumpPath, sp, ep, lgSz)
            Else
                GetBinDump2(mBinDumpPath, sp, ep, 0)
            End If
            r = True
            Return r
    End Function

    '----------------------------------------------------------------------
    '名称　：GetBinDump2
    '機能　：Flash上の指定したレコードを読む
    '返り値：正常の時は、true。異常の時は、False
    '----------------------------------------------------------------------
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
            Const MODULENAME As String = "GX6100:GetBinDump2"
            m_CommTimeOut = g_Setting.TimeOutA

            Const MESCODE As String = "EP"
            Const CMDTRL As String = "R"

            ' The reply buffer holds one block plus 19 bytes: the 15 bytes before the data and the
            ' 4 after it are not copied to the file.
            Dim ReStr2(IRDA_GETN - 1 + 19) As Byte
            Dim buf(IRDA_GETN - 1) As Byte
            Dim ret2 As Integer
            Dim i As Long
            Dim adrs As String

            ' Reads blocks sb to eb inclusive, one EP exchange each. The end test comes after the
            ' first pass, so block sb is read even when sb exceeds eb.
            Dim n As Long = sb
            Do
                ' i is the block's byte offset in both flash and the output file, e.g. block 47
                ' with 256-byte blocks lands at 12032.
                i = IRDA_GETN * n

                ' The address is the block index as four uppercase hex digits: n = 47 gives Hex
                ' "2F", which becomes "00002F" and then "002F".
                adrs = Right("0000" + Hex(n), 4)
                Dim WaitFlg As Boolean = True
                ' Waits while either flag is set. WaitSendControl is cleared on the first pass
                ' only, so the loop ends when WaitSendStatus is cleared elsewhere; DoEvents lets
                ' window messages run during each 10 ms pause.
                While WaitSendControl Or WaitSendStatus
                    If WaitFlg = True Then
                        debugCommanIn("停止")
                        WaitFlg = False
                        WaitSendControl = False
                    End If
                    Threading.Thread.Sleep(10)
                    Application.DoEvents()
                End While
                ' On a failed exchange the block is not written and False is returned;
                ' Cradle.DeviceConnectionConfirmRead is called first, and its result does not
                ' affect the return.
                ret2 = SendStrReceiveBin(MESCODE, CMDTRL, adrs, EndCodeEOT, ReStr2, IRDA_GETN + 19)
                If ret2 <> 0 Then
                    debugCommanIn("ret= " & ret2.ToString)
                    ret2 = Cradle.DeviceConnectionConfirmRead()
                    Return False
                End If

                ' FileMode.Open requires an existing file, which InitializeBinary creates in
                ' FlashMemoryDumpRead. The file is opened and closed once per block, and an
                ' exception here propagates to the caller.
                Dim stream As New FileStream(FilePath, FileMode.Open)
                Dim writer As New BinaryWriter(stream, System.Text.Encoding.ASCII)
                writer.Seek(CType(i, Integer), SeekOrigin.Begin)
                ' Copies exactly IRDA_GETN bytes from reply offset 15 and writes them over the
                ' same block of the preallocated file.
                Array.Copy(ReStr2, 15, buf, 0, IRDA_GETN)
                writer.Write(buf)
                writer.Close()

                ' A nonzero recsize enables early stopping: after the block is written, inRecord
                ' is checked at its offset, and any result other than 2 ends the loop, yet True is
                ' still returned. With recsize 0, every block through eb is read.
                If recsize Then
                    If inRecord(i, recsize, True) <> 2 Then
                        debugCommanIn("全て実でない " + n.ToString + ":" + eb.ToString)
                        Exit Do
                    End If
                End If

                n += 1
                If n > eb Then Exit Do
            Loop

            debugCommanIn("完了　" + n.ToString + ":" + eb.ToString)
        Return True
    End Function

#End Region

End Class
