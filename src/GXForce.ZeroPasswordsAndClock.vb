' Reads and writes device settings through a two-letter text command protocol: zero modes,
' initial-go flags, display, buzzer, leak, password, trend, log, radio-rule, clock and ROM-version
' values. Each method sets m_CommTimeOut from g_Setting.TimeOutA, sends its command with function
' "R" or "W" through MakeCmdStrAndSendCmdStr, and parses the reply returned in recData, whose
' payload starts at character 10. The parsed reply, not the caller's argument, is stored in the
' backing field that the matching read-only property exposes. Methods return 0 on success, the
' sender's nonzero code unchanged, -5 after exhausted write retries, or -9 on any exception, such
' as a short reply or an unconvertible field.
Imports DockingE2.BaseCommunication

Partial Public Class GXForce
    Inherits BaseDevice

#Region "Calibration Station"

#Region "From PT Manaul to other Settings don't have command in PT Manual"

#Region " Zero "
    ''' <summary>
    ''' Sends the value as decimal text and repeats the send until the device echoes it back at
    ''' offset 10. A nonzero sender code ends the loop at once without retrying. The loop allows
    ''' MaxRetry + 1 sends: with MaxRetry = 2, mismatches on sends 1 and 2 raise retry to 2 and then
    ''' 3, and a third mismatch returns -5.
    ''' </summary>
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SJ"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(AutoZero)
            Dim recData As String = ""
            Dim retry As Integer = 1
            Do While (True)
                Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
                If ret <> 0 Then Return ret
                ' Only as many reply characters as were sent are compared, so the check is exact
                ' for the text produced by CStr above.
                If cmdData = recData.Substring(10, cmdData.Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry = retry + 1
            Loop
            ' Only the single character at offset 10 is kept, so the stored value is one decimal
            ' digit taken from the device's echo.
            m_AutoZero.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Overloads Overrides Function DemandZeroRead() As Integer
        Try
            ' Zeroed before sending so that any failure leaves 0 rather than a stale value from an
            ' earlier read.
            m_DemandZero = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SG"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""
            Dim retVal As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The one-character field is hexadecimal: prefixing "&H" makes CInt turn "A" into 10
            ' and "7" into 7.
            m_DemandZero = CInt("&H" & recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SG"
            Dim cmdFun As String = "W"
            ' Hex gives uppercase hexadecimal text, e.g. 11 becomes "B", and that exact text is
            ' what the echo check below compares against.
            Dim cmdData As String = Hex(DemandZero)
            Dim recData As String = ""
            Dim retry As Integer = 1
            Do While (True)
                Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
                If ret <> 0 Then Return ret
                ' Same echo-and-retry rule as AutoZeroWrite: up to MaxRetry + 1 sends, then -5.
                If cmdData = recData.Substring(10, cmdData.Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry = retry + 1
            Loop
            ' Re-reads the echoed character as hex, so the stored value reflects what the device
            ' reports rather than the argument.
            m_DemandZero = CInt("&H" & recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
#End Region

    '初期GO
    Private m_OI() As Short
    ''' <summary>
    ''' Index 0 holds the first reply field and index 1 the second; any other index throws from the
    ''' array. Both hold -1 after InitialGoRead or InitialGoWrite fails once its reset has run.
    ''' </summary>
    Public ReadOnly Property InitialGo(ByVal typ As Integer) As Short
        Get
            Return m_OI(typ)
        End Get
    End Property
    Public Function InitialGoRead() As Integer
        Try
            ' Both entries are set to -1 first so a failed exchange is visible to callers; if m_OI
            ' has fewer than two elements this line throws and the method returns -9.
            m_OI(0) = -1
            m_OI(1) = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "OI"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The reply carries two one-digit fields at offsets 10 and 12 with one character
            ' between them, matching the "bump,cal" form InitialGoWrite sends, e.g. a payload of
            ' "1,0" stores 1 and 0.
            m_OI(0) = CShort(recData.Substring(10, 1))
            m_OI(1) = CShort(recData.Substring(12, 1))

            Return 0
        Catch ex As Exception
        End Try
        Return -9

    End Function
    ''' <summary>
    ''' Sends "bump,cal", e.g. 1 and 0 as "1,0", in a single exchange with no echo comparison;
    ''' whatever the device returns is what gets stored.
    ''' </summary>
    Public Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Try
            m_OI(0) = -1
            m_OI(1) = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "OI"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(bump) & "," & CStr(cal)
            Dim recData As String = ""
            Dim retry As Integer = 1
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If ret <> 0 Then Return ret
            m_OI(0) = CShort(recData.Substring(10, 1))
            m_OI(1) = CShort(recData.Substring(12, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Protected m_PumpOffDisplay As StructureCommandResponse4
    Public ReadOnly Property PumpOffDisplay() As StructureCommandResponse4
        Get
            Return m_PumpOffDisplay
        End Get
    End Property
    Public Function PumpOffDisplayRead() As Integer
        Try
            ' Unlike most reads here, the field is not reset first, so a failure leaves the
            ' previous value in place.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "X8"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_PumpOffDisplay.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Function PumpOffDisplayWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "X8"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(isOn)
            Dim recData As String = ""

            ' The device's reply digit, not isOn, becomes the stored value, and no echo check or
            ' retry is made.
            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_PumpOffDisplay.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Protected m_BuzzerSilence As Integer

    Public ReadOnly Property BuzzerSilence() As Integer
        Get
            Return m_BuzzerSilence
        End Get
    End Property
    Public Function ReadBuzzerSilence() As Integer
        Try
            ' -1 marks a read that failed or did not reach the parse step.
            m_BuzzerSilence = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XA"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Trim turns a space into an empty string, which CInt cannot convert, so a blank digit
            ' ends in -9 with the field still at -1.
            m_BuzzerSilence = CInt(recData.Substring(10, 1).Trim())
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Function WriteBuzzerSilence(ByVal dat As Integer) As Integer
        Try
            ' Reset to 0 here, unlike the -1 used by ReadBuzzerSilence, so after a failed write
            ' the property reads 0.
            m_BuzzerSilence = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XA"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(dat)
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_BuzzerSilence = CInt(recData.Substring(10, 1).Trim())
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function


    '診断プログラム
    Protected m_WB As WBStructure
    ''' <summary>
    ''' Returns the three leak fields last parsed by LeakRead or LeakWrite; nothing resets them
    ''' before an exchange.
    ''' </summary>
    Public ReadOnly Property Leak() As WBStructure
        Get
            Return m_WB
        End Get
    End Property
    ''' <summary>
    ''' Leak Setting Read(WB)
    ''' </summary>
    Public Function LeakRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "WB"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Three one-digit fields sit at offsets 10, 12 and 14, each followed by a separator,
            ' e.g. payload "1,0,1" gives on/off 1, FS 0 and buzzer 1. They are assigned one by
            ' one, so if a later conversion throws, the earlier fields already hold new values
            ' while the method returns -9.
            m_WB.LeakOnOff = CInt(recData.Substring(10, 1))
            m_WB.LeakFS = CInt(recData.Substring(12, 1))
            m_WB.LeakBuzzer = CInt(recData.Substring(14, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    ''' <summary>
    ''' Leak Setting Write(WB)
    ''' </summary>
    Public Function LeakWrite(ByVal isOn As Integer, ByVal fs As Integer, ByVal buzzer As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "WB"
            Dim cmdFun As String = "W"
            ' Builds the same comma-separated layout the reply uses, e.g. 1, 0 and 1 become
            ' "1,0,1".
            Dim cmdData As String = CStr(isOn) & "," & CStr(fs) & "," & CStr(buzzer)
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_WB.LeakOnOff = CInt(recData.Substring(10, 1))
            m_WB.LeakFS = CInt(recData.Substring(12, 1))
            m_WB.LeakBuzzer = CInt(recData.Substring(14, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' Flag half of the MO setting; it is refreshed in the same exchange as m_UserPassword, so the
    ''' two always come from one reply.
    ''' </summary>
    Protected m_UserPasswordOnOff As StructureCommandResponse4
    ''' <summary>
    ''' User Password On/Off
    ''' </summary>
    Public ReadOnly Property UserPasswordOnOff() As StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    Protected m_UserPassword As StructureCommandResponse9
    ''' <summary>
    ''' User Password 
    ''' </summary>
    Public ReadOnly Property UserPassword() As StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property

    ''' <summary>
    ''' User Password Set Read(MO)
    ''' </summary>
    Public Function UserPasswordSetRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MO"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The payload is a one-digit on/off flag at 10 and a four-character password at 12 to
            ' 15, kept as text so leading zeros survive.
            m_UserPasswordOnOff.Read = CInt(recData.Substring(10, 1))
            m_UserPassword.Read = recData.Substring(12, 4)
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' User Password Set Write(MO)
    ''' </summary>
    Public Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MO"
            Dim cmdFun As String = "W"
            ' dat is sent as given after "isOn,"; only four characters of the reply's password
            ' field are stored, whatever length was sent, and no echo check is made.
            Dim cmdData As String = CStr(isOn) & "," & dat
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_UserPasswordOnOff.Read = CInt(recData.Substring(10, 1))
            m_UserPassword.Read = recData.Substring(12, 4)
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Protected m_MaintePasswordOnOff As StructureCommandResponse4
    ''' <summary>
    ''' Maintenance Password On/Off
    ''' </summary>
    Public ReadOnly Property MaintePasswordOnOff() As StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    Protected m_MaintePassword As StructureCommandResponse9
    ''' <summary>
    ''' Maintenance Password 
    ''' </summary>
    Public ReadOnly Property MaintePassword() As StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property

    ''' <summary>
    ''' Password Set Read(MP)
    ''' </summary>
    Public Function MaintePasswordSetRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MP"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Same layout as MO: flag at offset 10, four-character password at offset 12; the
            ' reply must be at least 16 characters long or the method returns -9.
            m_MaintePasswordOnOff.Read = CInt(recData.Substring(10, 1))
            m_MaintePassword.Read = recData.Substring(12, 4)
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' Password Set Write(MP)
    ''' </summary>
    Public Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "MP"
            Dim cmdFun As String = "W"
            ' Writes through MP, the same command MaintePasswordSetRead reads, and refreshes both
            ' maintenance fields from the reply.
            Dim cmdData As String = CStr(isOn) & "," & dat
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_MaintePasswordOnOff.Read = CInt(recData.Substring(10, 1))
            m_MaintePassword.Read = recData.Substring(12, 4)
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Protected m_PasswordProtectOnOff As StructureCommandResponse4
    ''' <summary>
    ''' Password Set On/Off
    ''' </summary>
    Public ReadOnly Property PasswordProtectOnOff() As StructureCommandResponse4
        Get
            Return m_PasswordProtectOnOff
        End Get
    End Property

    ''' <summary>
    ''' Password Set Read(PG)
    ''' </summary>
    Public Function PasswordProtectRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "PG"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' PG carries only the one-digit on/off flag, with no password text.
            m_PasswordProtectOnOff.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    ''' <summary>
    ''' Password Set Write(PG)
    ''' </summary>
    Public Function PasswordProtectWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "PG"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(isOn)
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Stores the device's reply digit, with no echo check or retry.
            m_PasswordProtectOnOff.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Public Overrides Function IntervalTrendCycleRead() As Integer
        Try
            ' Reset to 0 so that a failed read shows as 0.
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XP"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Three-character field at offset 10, space-padded on the left, converted to an
            ' integer.
            m_IntervalTrendCycle.Read = CInt(recData.Substring(10, 3))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XP"
            Dim cmdFun As String = "W"
            ' PadLeft pads with spaces to width three, e.g. 5 becomes "  5" and 120 stays "120";
            ' the echo check below compares exactly this text.
            Dim cmdData As String = CStr(intervalTrendCycle).PadLeft(3)
            Dim recData As String = ""
            Dim retry As Integer = 1
            Do While (True)
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
                If ret <> 0 Then Return ret
                If cmdData = recData.Substring(10, cmdData.Length) Then Exit Do
                ' Same retry limit as the other verified writes: MaxRetry + 1 sends before -5.
                If retry > g_Setting.MaxRetry Then Return -5
                retry = retry + 1
            Loop

            ' The stored value comes from the three reply characters that just matched the echo.
            m_IntervalTrendCycle.Read = CInt(recData.Substring(10, 3))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Public Overrides Function DataLogOverwriteOnOffRead() As Integer
        Try
            ' Reset to 0 so both a failed read and an acknowledgment-only reply show as 0.
            m_DataLogOverwriteOnOff.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XW"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Chr(6) is the ASCII ACK control character; when it occupies the data position
            ' instead of a digit, the value stays at the 0 set above and the method still returns
            ' 0.
            If recData.Substring(10, 1) <> Chr(6) Then
                m_DataLogOverwriteOnOff.Read = CInt(recData.Substring(10, 1))
            End If
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    ''' <summary>
    ''' Unlike the read, the field is not reset first, and an ACK in place of the digit fails the
    ''' echo check, so it is retried like any other mismatch.
    ''' </summary>
    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XW"
            Dim cmdFun As String = "W"
            Dim cmdData As String = CStr(isOn)
            Dim recData As String = ""
            Dim retry As Integer = 1
            Do While (True)
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
                If ret <> 0 Then Return ret
                If cmdData = recData.Substring(10, cmdData.Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry = retry + 1
            Loop
            m_DataLogOverwriteOnOff.Read = CInt(recData.Substring(10, 1))
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' One entry per rule index, addressed directly by the Index passed to the property and to both
    ''' methods.
    ''' </summary>
    Protected m_RadioRuleString() As StructureCommandResponse9
    ''' <summary>
    ''' Radio Rule 
    ''' </summary>
    Public ReadOnly Property RadioRuleString(ByVal Index As Integer) As StructureCommandResponse9
        Get
            Return m_RadioRuleString(Index)
        End Get
    End Property

    ''' <summary>
    ''' Read Radio Rule (V0)
    ''' </summary>
    Public Function RadioRuleStringRead(ByVal Index As Integer) As Integer
        Try
            ' Cleared inside the Try, so an out-of-range Index or an unallocated array ends in -9
            ' instead of throwing to the caller.
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "V0"
            Dim cmdFun As String = "R"
            ' The index is sent as the request data, and the reply echoes it before the rule text.
            Dim cmdData As String = CStr(Index)
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Offset 12 skips the one-character index echo and its separator; the next 30
            ' characters are the rule text, trimmed of padding. A reply shorter than 42 characters
            ' throws and returns -9.
            m_RadioRuleString(Index).Read = recData.Substring(12, 30).Trim()
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    ''' <summary>
    ''' Write Radio Rule (V0)
    ''' </summary>
    Public Function RadioRuleStringWrite(ByVal Index As Integer, ByVal dat As String) As Integer
        Try
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "V0"
            Dim cmdFun As String = "W"
            ' The text is padded with spaces to fill the 30-character field, e.g. index 2 and
            ' "ABC" send "2," then "ABC" plus 27 spaces; PadRight never shortens, so longer text
            ' goes out whole.
            Dim cmdData As String = CStr(Index) & "," & dat.PadRight(30, " "c)
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            m_RadioRuleString(Index).Read = recData.Substring(12, 30).Trim()
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Public Overrides Function DateTimeRead() As Integer
        Try
            ' A fixed placeholder date is stored first, so that is what the property shows after a
            ' failed read.
            m_DateTime.Read = New Date(2000, 4, 1)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "HC"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The clock is 12 characters from offset 10 in yyMMddHHmmss order, two digits each for
            ' year, month, day, hour, minute and second, and yyMMddHHmmss2DateTime turns it into a
            ' Date.
            Dim timerd As String = recData.Substring(10, 12)
            m_DateTime.Read = Me.yyMMddHHmmss2DateTime(timerd)

            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function
    Public Overrides Function DateTimeWrite(ByVal dateTimeData As Date) As Integer
        Try
            m_DateTime.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "HC"
            Dim cmdFun As String = "W"
            ' Format$ writes the same 12-digit yyMMddHHmmss form the read parses, so only the last
            ' two digits of the year are sent.
            Dim cmdData As String = Format$(dateTimeData, "yyMMddHHmmss")
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            Dim timerd As String = recData.Substring(10, 12)
            ' The device's reported time goes into Read, while Write stays at the Nothing set at
            ' the start of the method.
            m_DateTime.Read = Me.yyMMddHHmmss2DateTime(timerd)
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Public Overrides Function RomNumberRead() As Integer
        Try
            m_RomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "VP"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Five characters from offset 10, trimmed; a shorter reply throws and returns -9.
            m_RomNumber.Read = recData.Substring(10, 5).Trim()
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' Exposed through SUBRomSUMVer below and filled only by SUBRomNumberRead in this file.
    ''' </summary>
    Protected m_SUBRomNumber As StructureCommandResponse9
    ''' <summary>
    ''' SUBRom Verからの追加
    ''' </summary>
    Public ReadOnly Property SUBRomSUMVer() As StructureCommandResponse9
        Get
            Return m_SUBRomNumber
        End Get
    End Property
    ''' <summary>
    ''' SUBRom VersionRead(VER)
    ''' </summary>
    Public Function SUBRomNumberRead() As Integer
        Try
            m_SUBRomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "VQ"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' The VQ version is a 17-character field from offset 10, trimmed, so the reply must be
            ' at least 27 characters long.
            m_SUBRomNumber.Read = recData.Substring(10, 17).Trim()
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    Protected m_BLERomNumber As StructureCommandResponse9
    ''' <summary>
    ''' BLE RomからのCAL DataRevision
    ''' </summary>
    Public ReadOnly Property BLERomNumber() As StructureCommandResponse9
        Get
            Return m_BLERomNumber
        End Get
    End Property
    ''' <summary>
    ''' BLE Rom VersionRead(VER)
    ''' </summary>
    Public Function BLERomNumberRead() As Integer
        Try
            m_BLERomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "VN"
            Dim cmdFun As String = "R"
            Dim cmdData As String = ""
            Dim recData As String = ""

            Dim retVal As Integer = MakeCmdStrAndSendCmdStr(cmd, cmdFun, cmdData, EOT, recData, 10, "02")
            If retVal <> 0 Then Return retVal
            ' Eight-character field from offset 10, trimmed; a shorter reply throws and returns
            ' -9.
            m_BLERomNumber.Read = recData.Substring(10, 8).Trim()
            Return 0
        Catch ex As Exception
        End Try
        Return -9
    End Function

    ''' <summary>
    ''' A plain String, unlike the response structures above, so callers get the text itself with no
    ''' Read member.
    ''' </summary>
    Protected m_GasTableVer As String
    Public ReadOnly Property GasTableVer() As String
        Get
            Return m_GasTableVer
        End Get
    End Property
#End Region
#End Region
End Class
