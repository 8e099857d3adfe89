' Wraps two-letter device commands (JZ, U7, V0, V1, SJ, SG, M9, FF, HB, DN, CP) as read and write
' methods on GX6100. Each one sends through MakeCmdStrAndSendCmdStr with the EOT end code and
' caches the parsed reply in a member field that a property exposes. Each exchanging method first
' loads m_CommTimeOut from g_Setting.TimeOutA, so that setting governs every exchange here. Most
' write methods resend until the reply echoes the sent data at offset 10. Results are 0 for
' success, the helper's nonzero code passed through, -5 for an echo or acknowledgement failure,
' and -9 for any exception, including a reply too short to slice.
Imports System
Imports System.Math
Imports DockingE2.BaseCommunication
Partial Public Class GX6100
    Inherits BaseDevice

    Public Function KeySoundRead() As Integer
        Try
            ' Clears the cache before sending, so a failed exchange leaves 0 rather than a stale
            ' setting.
            m_KeySound.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("JZ", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' The setting is the single character at offset 10 of the reply, converted implicitly
            ' to the field's type; a reply shorter than 11 characters throws and is reported as
            ' -9.
            m_KeySound.Read = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function KeySoundWrite(ByVal OnOff As Integer) As Integer
        Try
            Dim strRes As String = ""
            Dim ret As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            Dim retry As Integer = 1
            ' Retry loop shared by the echo-checked writes: retry starts at 1 and is tested only
            ' after a mismatch, so with MaxRetry = 3 the command is sent four times before -5 is
            ' returned; with MaxRetry = 0 it is sent once.
            Do
                ret = MakeCmdStrAndSendCmdStr("JZ", "W", OnOff, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                ' Compares the sent value's text with the same number of reply characters from
                ' offset 10, e.g. OnOff = 1 checks one character for "1".
                If CStr(OnOff) = strRes.Substring(10, CStr(OnOff).Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            ' The cache is refreshed from the device's echo, not from the argument, so it reflects
            ' what the device reported.
            m_KeySound.Read = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Value last parsed by AnyTimeIrDARead or AnyTimeIrDAWrite; it is 0 after a failed read.
    ''' </summary>
    Public ReadOnly Property AnyTimeIrDA() As Short
        Get
            Return m_AnyTimeIrDA
        End Get
    End Property
    Public Function AnyTimeIrDARead() As Integer
        Try
            m_AnyTimeIrDA = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer
            ret = MakeCmdStrAndSendCmdStr("U7", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            m_AnyTimeIrDA = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function AnyTimeIrDAWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr("U7", "W", isOn, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If CStr(isOn) = strRes.Substring(10, CStr(isOn).Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            ' Stores the echoed digit explicitly converted with CInt, so a non-digit at offset 10
            ' raises an exception and the method returns -9.
            m_AnyTimeIrDA = CInt(strRes.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Index is used directly as the array subscript with no bounds check in this getter.
    ''' </summary>
    Public ReadOnly Property RadioRuleString(ByVal Index As Integer) As StructureCommandResponse9
        Get
            Return m_RadioRuleString(Index)
        End Get
    End Property
    Public Function RadioRuleStringRead(ByVal Index As Integer) As Integer
        Try
            ' An out-of-range Index throws here, before anything is sent, and the method returns
            ' -9.
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("V0", "R", Index, EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' The rule text occupies a fixed 30-character field starting at offset 12, and
            ' trailing padding is trimmed away.
            m_RadioRuleString(Index).Read = strRes.Substring(12, 30).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function RadioRuleStringWrite(ByVal Index As Integer, ByVal dat As String) As Integer
        Try
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            ' Sends "Index,text" with the text padded to 30 characters to match the fixed field
            ' the read parses, e.g. Index 3 and "ABC" give "3,ABC" followed by 27 spaces; there is
            ' no echo comparison or retry for this command.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("V0", "W", Index & "," & dat.PadRight(30, " "c), EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            m_RadioRuleString(Index).Read = strRes.Substring(12, 30).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writing through this property changes only the cached array and sends nothing to the device.
    ''' </summary>
    Public Property cmdV1(ByVal idx As Integer) As Byte
        Get
            Return m_V1(idx)
        End Get
        Set(ByVal Value As Byte)
            m_V1(idx) = Value
        End Set
    End Property
    Public Function V1Read(ByVal mk As Integer) As Integer
        Try
            m_V1(mk) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("V1", "R", mk, EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' The flag digit is taken at offset 12, after the echoed "mk," prefix, which puts it
            ' there when mk is a single digit.
            m_V1(mk) = CInt(strRes.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function V1Write(ByVal mk As Integer, ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            ' Builds "mk,OnOff", e.g. mk = 2 and OnOff = 1 give "2,1", and the whole string must
            ' come back at offset 10 for the write to count as accepted.
            Dim data As String = mk & "," & OnOff
            Dim strRes As String = ""
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr("V1", "W", data, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If data = strRes.Substring(10, data.Length) Then
                    Exit Do
                End If
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            ' For "2,1" the characters at offsets 10 to 12 are '2', ',' and '1', so offset 12
            ' yields the on/off flag 1.
            m_V1(mk) = CInt(strRes.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function AutoZeroRead() As Integer
        Try
            m_AutoZero.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Res As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("SJ", "R", "", EndCodeEOT, Res, 10, "02")
            If ret <> 0 Then Return ret
            ' The character is stored only when IsNumericComma accepts it; otherwise the cache
            ' stays 0 and the method still returns 0.
            If IsNumericComma(Res.Substring(10, 1)) Then m_AutoZero.Read = Res.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr("SJ", "W", AutoZero, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If CStr(AutoZero) = strRes.Substring(10, CStr(AutoZero).Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            m_AutoZero.Read = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function DemandZeroRead() As Integer
        Try
            m_DemandZero = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("SG", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' The reply carries one hexadecimal digit, and prefixing "&H" lets the implicit
            ' conversion read it as hex, e.g. "A" becomes 10.
            m_DemandZero = "&H" & strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ' The value is sent in hexadecimal, e.g. 10 is sent as "A", and the echo is
                ' compared in the same form.
                ret = MakeCmdStrAndSendCmdStr("SG", "W", Hex(DemandZero), EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If Hex(DemandZero) = strRes.Substring(10, Hex(DemandZero).Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            m_DemandZero = CInt("&H" & strRes.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Property cmdM9() As ResponseM9
        Get
            Return m_M9
        End Get
        Set(ByVal Value As ResponseM9)
            m_M9 = Value
        End Set
    End Property
    Public Function M9Read() As Integer
        Try
            ' Resets the whole cached structure so fields from an earlier reply do not survive a
            ' failure.
            m_M9 = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim strResAry As Array
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("M9", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' Drops the last four characters of the reply before splitting, so the final field
            ' holds only data.
            strRes = Mid(strRes, 1, Len(strRes) - 4)
            strResAry = Split(strRes, ",")
            ' Fields 0 and 1 of the comma-split reply are skipped; the three values are fields 2,
            ' 3 and 4, and a reply with fewer fields throws and is reported as -9.
            m_M9.R.NC_TE = strResAry(2)
            m_M9.R.SH_SM1 = strResAry(3)
            m_M9.R.SH_SM2 = strResAry(4)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function M9Write(ByVal dat As ResponseM9) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim data As String = ""
            ' Joins the three values in the same order the read parses them, e.g. "1,0,5", and
            ' that exact string must be echoed at offset 10.
            data = data & dat.R.NC_TE & ","
            data = data & dat.R.SH_SM1 & ","
            data = data & dat.R.SH_SM2
            Dim strRes As String = ""
            Dim strResAry As Array
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr("M9", "W", data, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If data = strRes.Substring(10, data.Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            strRes = Mid(strRes, 1, Len(strRes) - 4)
            strResAry = Split(strRes, ",")
            m_M9.R.NC_TE = strResAry(2)
            m_M9.R.SH_SM1 = strResAry(3)
            m_M9.R.SH_SM2 = strResAry(4)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Property cmdFF() As ResponseByte
        Get
            Return m_FF
        End Get
        Set(ByVal Value As ResponseByte)
            m_FF = Value
        End Set
    End Property
    Public Function FFRead() As Integer
        Try
            ' Resets the cached structure, so a failed read leaves it at its default.
            m_FF = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("FF", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            m_FF.R = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function FFWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer
            Dim retry As Integer = 1
            Do
                ret = MakeCmdStrAndSendCmdStr("FF", "W", dat, EndCodeEOT, strRes, 10, "02")
                If ret <> 0 Then Return ret
                If CStr(dat) = strRes.Substring(10, CStr(dat).Length) Then Exit Do
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop
            m_FF.R = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public ReadOnly Property cmdHB() As StructureCommandResponse4
        Get
            Return m_HB
        End Get
    End Property
    Public Function HBRead() As Integer
        Try
            m_HB.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("HB", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret
            ' Takes the single status character at offset 10, converted implicitly to the field's
            ' type.
            m_HB.Read = strRes.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Property cmdDN() As ResponseDN
        Get
            Return m_DN
        End Get
        Set(ByVal Value As ResponseDN)
            m_DN = Value
        End Set
    End Property
    Public Overrides Function NowDensityValueRead() As Integer
        Try
            ' Unlike the other reads, the DN cache is not cleared first, so after a failure it
            ' keeps the previous values.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim strResAry As Array
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("DN", "R", "", EndCodeEOT, strRes, 10, "02")
            If ret <> 0 Then Return ret

            ' A reply whose character at offset 10 is CH_ACK carries no density data and is
            ' reported as -5.
            If strRes.Substring(10, 1) <> CH_ACK Then
                '構成コマンドの返信フォーマットが異なるため取得処理は独立させる
                strRes = Mid(strRes, 1, Len(strRes) - 4)
                strResAry = Split(strRes, ",")

                Dim i As Integer
                ' The loop count comes from the Ch array itself, and channel i reads split field i
                ' + 2.
                For i = 0 To m_DN.R.Ch.Length - 1
                    ' Each field packs a one-character range code before the value, e.g. "3123.4"
                    ' gives RangeStr "3" and Data "123.4".
                    m_DN.R.Ch(i).RangeStr = Mid(strResAry(i + 2), 1, 1)
                    m_DN.R.Ch(i).Data = Mid(strResAry(i + 2), 2)
                Next
                ' CP is taken from a fixed position, field 8, whatever the channel count is.
                m_DN.R.CP = strResAry(8)

            Else
                Return -5
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public ReadOnly Property FlowValueThreshold() As StructureCommandResponse21
        Get
            Return m_FlowValueThreshold
        End Get
    End Property
    Public Function FlowValueThresholdRead() As Integer
        Try
            ' Both values are cleared, but only Read is filled by this command.
            m_FlowValueThreshold.Read = 0
            m_FlowValueThreshold.OptRead = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Res As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr("CP", "R", "", EndCodeEOT, Res, 10, "02")
            If ret <> 0 Then Return ret
            ' The threshold is a 4-character field at offset 10; a blank field leaves Read at 0
            ' while the method still returns 0.
            Dim tmp As String = Res.Substring(10, 4).Trim
            If tmp <> "" Then m_FlowValueThreshold.Read = tmp
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function IDVisibleOnOffRead() As Integer

    End Function
    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer

    End Function
    Public Overrides Function DataLogOverwriteOnOffRead() As Integer

    End Function
    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer

    End Function
    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer

    End Function
    ''' <summary>
    ''' Sends cmd with the "C" action and no data, and takes a zero result from the helper as
    ''' completion. Both the raw code and the flag are kept in m_Complete. An exception returns True
    ''' without updating m_Complete.
    ''' </summary>
    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strRes As String = ""
            Dim dat As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, "C", dat, EndCodeEOT, strRes, 10, "02")
            m_Complete.Ret = ret
            If ret = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            Return True
        End Try
    End Function
    Friend Overrides Function DownloadLogs() As Integer
        Dim strFolder As String
        ' Builds the log folder under the application's startup directory as log\ followed by the
        ' serial number passed through ValideName, an underscore, the model and m_TrendSuffix,
        ' then delegates the download to the overload that takes a folder.
        strFolder = StartupDirectory & "\log\" & ValideName(SerialNo) & "_" & Model & m_TrendSuffix
        Return DownloadLogs(strFolder)
    End Function
End Class
