' Implements the factory, identity and calibration commands of the NineK device class, and a dump
' of its flash memory into a binary file. Nearly every command method follows one pattern. It sets
' the shared m_CommTimeOut to g_Setting.TimeOutA, sends a two-letter command with a subcommand
' letter (R, W, S or E) through MakeCmdStrAndSendCmdStr, then parses fixed-width fields from the
' reply, starting at offset 10, into a member field that a property exposes. Methods return 0 on
' success and pass back any nonzero send code unchanged. Some writes return -5 when their value is
' never echoed back, and any exception returns -9, including a reply too short for the parsing.
' FlashMemoryDumpRead walks the flash areas in a fixed order through EventTypeData and
' GetBinDump2, which write each block into the file at the block's own byte offset, and it returns
' -8 on the first failed read.
Imports DockingE2.General
Imports DockingE2.BaseCommunication.enumFormat
Imports System.IO


Partial Public Class NineK
    Inherits BaseDevice

#Region "Factory data"
#End Region 'Factory data

#Region "GX-6100 Factory"
#Region "SUMValue"
    ''' <summary>
    ''' Reads the SUM value with command VS. The Read field is set to Nothing first, so after a
    ''' failed send or parse it holds no value left over from an earlier call.
    ''' </summary>
    Public Overrides Function SUMValueRead() As Integer
        Dim ret As Integer
        Try
            m_SUMValue.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "VS"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            If response.Substring(10, 1) <> vbACK Then
                '正常
                m_SUMValue.Read = response.Substring(10, 4)
            Else
                ' When the first data character at offset 10 is ACK, the reply carries no value
                ' and four dashes are stored. Otherwise the four characters from offset 10 are the
                ' value.
                m_SUMValue.Read = "----"
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            Return 0
        Catch ex As Exception
            ' Any exception gives -9, for example a reply shorter than 14 characters (offset 10
            ' plus 4) that makes Substring throw.
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Value from the last SUBSUMValueRead; its Read field is Nothing after a failed read.
    ''' </summary>
    Public ReadOnly Property SUBSUMValue() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SUBSUMValue
        End Get
    End Property
    ''' <summary>
    ''' Reads the sub-SUM value with command VT and stores the six characters at offset 10, without
    ''' the ACK test that SUMValueRead applies. A reply under 16 characters ends in -9.
    ''' </summary>
    Public Function SUBSUMValueRead() As Integer
        Dim ret As Integer
        Try
            m_SUBSUMValue.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "VT"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_SUBSUMValue.Read = response.Substring(10, 6)
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region '----SUMValue

#Region "機器シリアル番号"
    ''' <summary>
    ''' Sends RC and, once the exchange succeeds, sets m_Model to the fixed text GX-6100 whatever
    ''' the reply holds.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        '機種
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "RC"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' Substring(10) throws for a reply under 10 characters, which gives -9 before the
            ' model is set.
            Dim device As String = response.Substring(10).Trim
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_Model = "GX-6100"
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the 20-character serial number with command IN, clearing the stored value first.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer
        Dim ret As Integer
        Try
            m_SerialNumber.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            'A,B,C,DataCmdを作る
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "IN"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            If response.Substring(10, 20).Trim = "" Then
                ' A serial field of only spaces is replaced by 20 dashes as a visible placeholder.
                ' Otherwise the 20 characters are kept untrimmed, padding included.
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = response.Substring(10, 20)
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the serial number with IN W and verifies it by the echo. The reply must repeat the
    ''' padded value at offset 10, or the command is sent again.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            'A,B,C,DataCmdを作る
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "IN"
            Dim commandC As String = "W"
            ' Padding to 20 characters matches the fixed field width that SerialNumberRead takes.
            ' PadRight leaves a value already longer than 20 unchanged, and the echo check then
            ' compares that full length.
            Dim dataCmd As String = sno.PadRight(20)
            Dim response As String = ""

            '送信＆受信
            Dim retry As Integer = 1
            ' retry starts at 1 and is tested only after a mismatch, so up to MaxRetry + 1 sends
            ' are made. With MaxRetry = 2, the third mismatch returns -5. A send error leaves the
            ' loop at once with that code.
            Do
                ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                '-------------------------------------------------------------------------
                '-------------------------------------------------------------------------
                If dataCmd = response.Substring(10, dataCmd.Length) Then
                    ' On a matching echo, the stored serial number is refreshed from the reply, so
                    ' it matches the device without a separate read.
                    m_SerialNumber.Read = response.Substring(10, 20)
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retry += 1
                End If
            Loop
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the 20-character manufacture number with command HN and stores it untrimmed. Unlike
    ''' the serial read, a blank field is kept as spaces.
    ''' </summary>
    Public Overrides Function ManufactureNumberRead() As Integer
        Dim ret As Integer
        Try
            m_ManufactureNumber.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            'A,B,C,DataCmdを作る
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "HN"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_ManufactureNumber.Read = response.Substring(10, 20)
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the manufacture number with HN W, using the same 20-character padding, echo check and
    ''' retry count as SerialNumberWrite; -5 means the echo never matched.
    ''' </summary>
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            'A,B,C,DataCmdを作る
            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "HN"
            Dim commandC As String = "W"
            Dim dataCmd As String = sno.PadRight(20)
            Dim response As String = ""

            '送信＆受信
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                '-------------------------------------------------------------------------
                '-------------------------------------------------------------------------
                If dataCmd = response.Substring(10, dataCmd.Length) Then
                    m_ManufactureNumber.Read = response.Substring(10, 20)
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retry += 1
                End If
            Loop
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region '----機器シリアル番号

#Region "BS"
    ''' <summary>
    ''' Value from the last BS read or write, trimmed of padding.
    ''' </summary>
    Public ReadOnly Property SPENo() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SPENo
        End Get
    End Property
    ''' <summary>
    ''' Reads the 10-character BS field and trims it. Unlike most reads here, the old value is not
    ''' cleared first, so after a failure the previous value remains.
    ''' </summary>
    Public Function SPENoRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "BS"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_SPENo.Read = response.Substring(10, 10).Trim
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the BS field padded with spaces to 10 characters. There is no echo comparison or
    ''' retry: whatever the reply holds at offset 10 is stored, trimmed, as the current value.
    ''' </summary>
    Public Function SPENoWrite(ByVal speno As String) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "BS"
            Dim commandC As String = "W"
            Dim dataCmd As String = speno.PadRight(10, " "c)
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_SPENo.Read = response.Substring(10, 10).Trim
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region 'BS

#Region "仕向地"
    ''' <summary>
    ''' Reads the destination setting with UJ as a single character at offset 10.
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer
        Dim ret As Integer
        Try
            ' Reset to 0 so that a failed exchange, or a first data character that IsNumericComma
            ' rejects, leaves 0 rather than an older value.
            m_Destination.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "UJ"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            If (IsNumericComma(response.Substring(10, 1))) Then
                ' Only the first data character is used, so the stored value is a single digit, 0
                ' to 9.
                m_Destination.Read = CInt(response.Substring(10, 1))
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the destination number as decimal text and checks the echo. For example, language 3
    ''' sends "3", and the reply character at offset 10 must be "3".
    ''' </summary>
    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "UJ"
            Dim commandC As String = "W"
            ' A two-digit value such as 12 sends "12" and compares two echoed characters, but only
            ' the first of them is stored afterwards.
            Dim dataCmd As String = CStr(language)
            Dim response As String = ""
            '送信＆受信
            Dim retry As Integer = 1
            ' Same retry scheme as SerialNumberWrite: up to MaxRetry + 1 sends, then -5.
            Do
                ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                '-------------------------------------------------------------------------
                '-------------------------------------------------------------------------
                If dataCmd = response.Substring(10, dataCmd.Length) Then
                    ' CInt on the first echoed character refreshes the stored destination.
                    m_Destination.Read = CInt(response.Substring(10, 1))
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retry += 1
                End If

            Loop
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region '----仕向地

#Region "EN:LCD ON/OFF"
    ''' <summary>
    ''' State from the last EN read or write, held as a single digit.
    ''' </summary>
    Public ReadOnly Property EN As BaseCommunication.StructureCommandResponse4
        Get
            Return m_EN
        End Get
    End Property
    ''' <summary>
    ''' Reads EN as one character at offset 10. A non-digit there makes CInt throw, and the method
    ''' returns -9 with the old value kept.
    ''' </summary>
    Public Function ENRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "EN"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_EN.Read = CInt(response.Substring(10, 1))
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the EN value as decimal text and stores the digit the device answers with. There is no
    ''' echo comparison or retry, so the stored value follows the reply even if it differs from dat.
    ''' </summary>
    Public Function ENWrite(ByVal dat As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "EN"
            Dim commandC As String = "W"
            Dim dataCmd As String = CStr(dat)
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_EN.Read = CInt(response.Substring(10, 1))
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "Buzzer音"
    ''' <summary>
    ''' Buzzer setting from the last BuzzerRead or matched BuzzerWrite; 0 after a failed read.
    ''' </summary>
    Public ReadOnly Property Buzzer() As Integer
        Get
            Return m_buzzer
        End Get
    End Property
    Public Function BuzzerRead() As Integer
        Dim ret As Integer
        Try
            ' Cleared first so that a failed read leaves 0.
            m_buzzer = 0
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "AB"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_buzzer = CInt(response.Substring(10, 1))
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the buzzer type with AB W and resends until the echo at offset 10 matches, at most
    ''' MaxRetry + 1 times, returning -5 otherwise.
    ''' </summary>
    Public Function BuzzerWrite(ByVal typ As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "AB"
            Dim commandC As String = "W"
            Dim dataCmd As String = CStr(typ)
            Dim response As String = ""
            '送信＆受信
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                '-------------------------------------------------------------------------
                '-------------------------------------------------------------------------
                If dataCmd = response.Substring(10, dataCmd.Length) Then
                    ' Only the first echoed character becomes the stored type, so a type above 9
                    ' is stored as its first digit.
                    m_buzzer = CInt(response.Substring(10, 1))
                    Exit Do
                Else
                    If retry > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    retry += 1
                End If
            Loop
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "振動."
    ''' <summary>
    ''' Text of the seventh comma-separated field of the last RM R reply; only AlarmCheckRead sets
    ''' it.
    ''' </summary>
    Public ReadOnly Property vibration() As String
        Get
            Return m_vibration
        End Get
    End Property
    ''' <summary>
    ''' Starts an alarm check with RM S. The caller's data is sent followed by the fixed suffix
    ''' ",00000000"; for example, dat "1" sends "1,00000000".
    ''' </summary>
    Public Overrides Function AlarmCheckStart(dat As String) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "RM"
            Dim commandC As String = "S"
            Dim dataCmd As String = dat & ",00000000"
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_AlarmCheck.Data1 = CInt(response.Substring(10, 1))
            ' The reply holds three single-digit values at offsets 10, 12 and 14, each two
            ' characters apart, with one character between them. Each is parsed with CInt, so a
            ' non-digit throws and yields -9.
            m_AlarmCheck.Data2 = CInt(response.Substring(12, 1))
            m_AlarmCheck.Data3 = CInt(response.Substring(14, 1))
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Ends the check begun by AlarmCheckStart with RM E; only the send result matters and the
    ''' reply is not parsed.
    ''' </summary>
    Public Overrides Function AlarmCheckEnd() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "RM"
            Dim commandC As String = "E"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Reads the alarm check state with RM R. The whole reply, header included, is split on commas.
    ''' </summary>
    Public Function AlarmCheckRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "RM"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            Dim temp As Array = Split(response, ",")
            ' Index 6 is the seventh field counted from the start of the reply, not from offset
            ' 10. A reply with fewer than six commas throws and returns -9.
            m_vibration = temp(6)
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#End Region '----GX-6100 Factory

#Region "GX-300 Calibration"
#Region "バルブポンプ"
    ''' <summary>
    ''' Flag from the second field of the last BP read.
    ''' </summary>
    Public ReadOnly Property BalvePompHI() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BalvePompHI
        End Get
    End Property
    ''' <summary>
    ''' Reads BP and parses two single digits, at offsets 10 and 12, into the main value and the HI
    ''' flag.
    ''' </summary>
    Public Overrides Function BalvePompRead() As Integer
        Dim ret As Integer
        Try
            ' Both are zeroed first, so a failed read leaves 0 in each.
            m_BalvePomp.Read = 0
            m_BalvePompHI.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "BP"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""
            ' BP commands pass "01" as the last argument where every other command here passes
            ' "02".
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "01")
            If ret <> 0 Then
                Return ret
            End If

            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_BalvePomp.Read = CInt(response.Substring(10, 1).Trim)
            ' Trim turns a one-space field into an empty string, which makes CInt throw, so a
            ' blank field gives -9.
            m_BalvePompHI.Read = CInt(response.Substring(12, 1).Trim)
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Single-argument form that writes the value with LoHi 0.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Return BalvePompWrite(value, 0)
    End Function
    ''' <summary>
    ''' Sends value and LoHi as comma-separated decimals; value 1 with LoHi 0 sends "1,0". Only the
    ''' main value is refreshed from the reply, and the HI flag keeps its last read value.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '----------------------------------------------------------------
            '----------------------------------------------------------------
            Dim commandA As String = "BP"
            Dim commandC As String = "W"
            Dim dataCmd As String = CStr(value) & "," & CStr(LoHi)
            Dim response As String = ""
            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "01")
            If ret <> 0 Then
                Return ret
            End If
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------
            m_BalvePomp.Read = CInt(response.Substring(10, 1).Trim)
            '-------------------------------------------------------------------------
            '-------------------------------------------------------------------------

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region 'バルブポンプ

    Public ReadOnly Property BaseFlowSingle() As Single
        Get
            Return m_BaseFlowSingle
        End Get
    End Property

#Region "ADValue"
    ''' <summary>
    ''' Reads 23 channel values with HA into m_ADValue.Read.Ch(0) to Ch(22).
    ''' </summary>
    Public Overrides Function ADValueRead() As Integer
        Dim ret As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim commandA As String = "HA"
            Dim commandC As String = "R"
            Dim dataCmd As String = ""
            Dim response As String = ""

            ret = MakeCmdStrAndSendCmdStr(commandA, commandC, dataCmd, vbEOT, response, 10, "02")
            If ret <> 0 Then
                Return ret
            End If
            ' The last four characters of the reply are dropped, then the 10-character header,
            ' leaving only the comma-separated channel values.
            response = Mid(response, 1, Len(response) - 4)
            response = response.Substring(10)
            Dim adSplit() As String = response.Split(","c)
            ' Exactly 23 fields are copied and any extra fields are ignored. A reply with fewer
            ' than 23 throws and returns -9, leaving the channels already copied in place.
            For adNcount As Integer = 0 To 22
                m_ADValue.Read.Ch(adNcount) = adSplit(adNcount)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region '----ADValue
#End Region '----GX-300 Calibration

    ''' <summary>
    ''' Dumps the whole flash memory into the file at FilePath. The file is first sized to
    ''' FLASH_SIZE, then each area is read in blocks of IRDA_GETN bytes, and block n lands at byte
    ''' offset n * IRDA_GETN. Areas are read in the order power, alarm trend, snapshot, interval,
    ''' alarm event, trouble event, calibration and setting. The first failed read returns -8 and
    ''' skips the rest.
    ''' </summary>
    Public Overrides Function FlashMemoryDumpRead(ByVal FilePath As String) As Integer
        ' EventTypeData reads this field instead of taking the path as an argument, so it must be
        ' set before the first area is read.
        mBinDumpPath = FilePath
        InitializeBinary(FilePath, CInt(FLASH_SIZE))
        Dim result As Boolean
        Dim ep As Integer
        Dim loopCount As Long
        Dim halfBlock As Integer
        Dim ret As Integer
        Dim sp As Integer
        Try
            ' Block numbers are byte positions divided by IRDA_GETN. If IRDA_GETN were 256, a
            ' sector starting at byte 4096 with size 8192 would give sp 16 and ep 16 + 32 - 1 =
            ' 47. CInt rounds, so positions and sizes are expected to be multiples of IRDA_GETN.
            sp = CInt(PowerSectorSp / IRDA_GETN)
            ep = CInt(sp + PowerSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_POWER_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            ' The alarm trend area is walked as ten consecutive sectors. loopCount starts at 1,
            ' and the loop exits once it passes 10, after the tenth pass.
            loopCount = 1
            sp = CInt(AlarmTrendSectorSp / IRDA_GETN)
            Do
                ep = CInt(sp + AlarmTrendSectorSz / IRDA_GETN - 1)
                ' halfBlock is the last block of the sector's first half. With sp 16 and 32 blocks
                ' per sector it is 16 + 16 = 32, so blocks 17 to 32 follow the head and 33 to 47
                ' form the second half.
                halfBlock = CInt(sp + AlarmTrendSectorSz / IRDA_GETN / 2)
                ' The head block of each sector is read on its own first, without record checking.
                result = GetBinDump2(FilePath, sp, sp, 0)
                If Not result Then Return -8
                ' The rest of the sector is read only when inRecord rates the head records 2 or
                ' more; otherwise this sector is skipped and the next is tried.
                If inRecord(sp * IRDA_GETN, LG_ALARM_HEAD_SZ, True) >= 2 Then
                    result = GetBinDump2(FilePath, sp + 1, halfBlock, 0)
                    If Not result Then Return -8
                    ' Only the second half is read with record checking, so it stops at the first
                    ' block whose LG_ALARM_DATA_SZ records inRecord does not rate 2.
                    result = GetBinDump2(FilePath, halfBlock + 1, ep, LG_ALARM_DATA_SZ)
                    If Not result Then Return -8
                End If
                loopCount += 1
                If loopCount > 10 Then
                    Exit Do
                End If
                ' The next pass starts at the block after this sector's last block.
                sp = ep + 1
            Loop
            debugCommanIn("----")

            sp = CInt(SnapSectorSp / IRDA_GETN)
            ep = CInt(sp + SnapSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_SNAP_REC_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            ' The interval area runs from IntervalSectorSp to IntervalSectorEp + IntervalSectorSz.
            ' Its last block is read first to decide how the rest is read.
            sp = CInt(IntervalSectorSp / IRDA_GETN)
            ep = CInt(sp + (IntervalSectorEp + IntervalSectorSz - IntervalSectorSp) / IRDA_GETN - 1)
            result = GetBinDump2(FilePath, ep, ep, 0)
            If Not result Then Return -8
            ' The whole last block is checked as one record. A rating of 2 or more reads the
            ' earlier blocks without checks. Otherwise they are read with IntervalSectorSz records
            ' and stop at the first block not rated 2.
            If inRecord(ep * IRDA_GETN, IRDA_GETN, False) >= 2 Then
                result = GetBinDump2(FilePath, sp, ep - 1, 0)
            Else
                result = GetBinDump2(FilePath, sp, ep - 1, CInt(IntervalSectorSz))
            End If
            If Not result Then Return -8
            debugCommanIn("----")

            sp = CInt(EventAlarmSectorSp / IRDA_GETN)
            ep = CInt(sp + EventAlarmSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_ALARM_EVENT_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            sp = CInt(EventTroubleSectorSp / IRDA_GETN)
            ep = CInt(sp + EventTroubleSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_TROUBLE_EVENT_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            sp = CInt(CalibrationSectorSp / IRDA_GETN)
            ep = CInt(sp + CalibrationSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_CALIBRATION_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            sp = CInt(SettingSectorSp / IRDA_GETN)
            ep = CInt(sp + SettingSectorSz / IRDA_GETN - 1)
            result = EventTypeData(sp, ep, LG_SETTING_REC_SZ)
            If Not result Then Return -8
            debugCommanIn("----")

            ret = 0
        Catch ex As Exception
            ' The exception is logged with its stack trace before returning -9; failed reads
            ' return -8 and are not logged here.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ret = -9
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads one event area, blocks sp to ep, made of lgSz-byte records. Returns False when
    ''' a block read fails, and True when every read succeeds.
    ''' </summary>
    Private Function EventTypeData(ByVal sp As Integer, ByVal ep As Integer, ByVal lgSz As Integer) As Boolean
        '末尾データ読み込み＆確認
        Dim ret As Boolean = GetBinDump2(mBinDumpPath, ep, ep, lgSz)
        ' A failed read of the last block fails the whole area before any other block is read.
        If ret = False Then
            'ユートレース排他中
            Return False
        End If

        ' inRecord's rating of the last block decides how the full range is read.
        Dim irtemp As Integer = inRecord(ep * IRDA_GETN, lgSz, False)
        ' A rating of 1 re-reads the whole range, last block included, with record checking, so
        ' reading stops at the first block not rated 2. Any other rating reads the full range
        ' without checks.
        If irtemp = 1 Then
            '完全未満（データの最終読み出し中にイベントが発生した）
            ret = GetBinDump2(mBinDumpPath, sp, ep, lgSz)
        Else
            ret = GetBinDump2(mBinDumpPath, sp, ep)
        End If
        If ret = False Then Return False

        '読み込み終了
        Return True
    End Function
    ''' <summary>
    ''' Reads blocks sb to eb with EP R and writes each into FilePath at byte offset block *
    ''' IRDA_GETN. With a nonzero recsize, each written block is checked with inRecord, and the loop
    ''' stops early at the first block not rated 2 while still returning True. Returns False only
    ''' when a send fails.
    ''' </summary>
    Private Function GetBinDump2(ByVal FilePath As String, ByVal sb As Integer, ByVal eb As Integer, Optional ByVal recsize As Integer = 0) As Boolean
        m_CommTimeOut = g_Setting.TimeOutA

        ' The current block number is kept as decimal text and converted with CDbl wherever it is
        ' used.
        Dim st_cnt As String = CStr(sb)
        Dim address As Long
        Dim ret As Integer
        Dim WAddress As String
        Dim wdata() As Byte
        Dim RAddress As String
        ' The receive buffer holds a 15-byte header, IRDA_GETN data bytes and 4 more bytes,
        ' IRDA_GETN + 19 in all; wdata holds only the data bytes.
        Dim rdata(IRDA_GETN - 1 + 19) As Byte
        wdata = New Byte(IRDA_GETN - 1) {}
        RAddress = "EP"
        Dim COMMAND_C As String = "R"
        While True
            address = IRDA_GETN * CDbl(st_cnt)
            ' The block number is sent as four uppercase hex digits, zero-padded, so block 26
            ' becomes "001A". Right keeps only the last four, so block numbers must stay within 0
            ' to 65535.
            WAddress = Microsoft.VisualBasic.Right("0000" & Hex(st_cnt), 4)
            Dim flg As Boolean = True
            ' Waits while WaitSendControl or WaitSendStatus is set. On the first pass
            ' WaitSendControl is cleared and the pause is logged, while WaitSendStatus is left for
            ' other code to clear. DoEvents keeps window messages processed during each 10 ms
            ' sleep.
            While WaitSendControl = True Or WaitSendStatus = True
                If flg = True Then
                    debugCommanIn("停止")
                    flg = False
                    WaitSendControl = False
                End If
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            End While
            ret = SendStrReceiveBin(RAddress, COMMAND_C, WAddress, vbEOT, rdata, IRDA_GETN + 19)
            If ret <> 0 Then
                debugCommanIn("ret= " & CStr(ret))
                ' After a send failure, a connection check is sent through Cradle. Its result
                ' overwrites ret, but the method still returns False.
                ret = Cradle.DeviceConnectionConfirmRead()
                Return False
            End If
            ' FileMode.Open needs the file to exist already, and FlashMemoryDumpRead creates it
            ' with InitializeBinary. The file is opened and closed again for every block.
            Dim f As New FileStream(FilePath, FileMode.Open)
            Dim w As New BinaryWriter(f, System.Text.Encoding.ASCII)

            w.Seek(CInt(address), SeekOrigin.Begin)
            ' The data bytes start at offset 15 of the buffer and are written at the block's own
            ' offset, so blocks may be read in any order without disturbing others.
            Array.Copy(rdata, 15, wdata, 0, IRDA_GETN)

            w.Write(wdata)
            w.Close()
            If recsize <> 0 Then
                ' The check runs on the bytes just written at address. A rating other than 2 ends
                ' the read here, and blocks after it up to eb keep their previous content in the
                ' file.
                If inRecord(address, recsize, True) <> 2 Then
                    'ログデータ不揃い
                    debugCommanIn("全て実でない " & st_cnt & ":" & CStr(eb))
                    Exit While
                End If
            End If

            ' Reading ends after block eb. When sb is already above eb, block sb is still read
            ' once, because the test comes after the write.
            st_cnt = CStr(CDbl(st_cnt) + 1)
            If CDbl(st_cnt) > eb Then
                Exit While
            End If
        End While
        ' The log shows the next block number, or the block that stopped a checked read, against
        ' eb.
        debugCommanIn("完了　" & st_cnt & ":" & CStr(eb))
        Return True
    End Function

End Class
