' Reads and writes individual instrument settings over a text command protocol and caches the
' results in member fields, which the properties expose. Each exchange sets m_CommTimeOut and then
' calls MakeCmdStrAndSendCmdStr with a two-character command, an option of "R", "W" or "C" and a
' data string. Values are then sliced from fixed offsets of the reply, where echoed data begins at
' offset 10. Most write methods resend until the reply echoes the sent data, giving up after
' g_Setting.MaxRetry repeats. The return codes are 0 for success, the send result unchanged when
' it is nonzero, -5 for a failed echo check or an ACK-only density reply, and -9 for any
' exception, including a reply too short to slice.
Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' Resets the cache to 0 before sending, so a failed or short reply leaves 0 instead of the
    ''' previous value.
    ''' </summary>
    Function KeySoundRead() As Integer
        Try
            m_KeySound.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "JZ"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ' A nonzero result from the send is passed back unchanged, and m_KeySound.Read stays
            ' 0.
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' Offset 10 is where reply data starts, which is the same offset the write methods use
            ' for their echo check.
            m_KeySound.Read = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' OnOff is converted implicitly to text, so 1 is sent as "1".
    ''' </summary>
    Function KeySoundWrite(ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "JZ"
            Dim strOPT As String = "W"
            Dim strDAT As String = OnOff, strRet As String = ""

            Dim cnt As Integer = 1
            ' This loop sends MaxRetry + 1 times at most. With MaxRetry = 2, the sends happen at
            ' cnt 1, 2 and 3, and a mismatch at cnt 3 returns -5.
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                ' A reply shorter than 10 plus the data length makes Substring throw, and the
                ' method returns -9.
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            ' The cache is taken from the confirmed reply, not from the argument, so it reflects
            ' the device.
            m_KeySound.Read = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ReadOnly Property AnyTimeIrDA() As Int16
        Get
            ' This field is Int16, so it holds 0 until a read succeeds.
            Return m_AnyTimeIrDA
        End Get
    End Property
    Function AnyTimeIrDARead() As Integer
        Try
            ' Assigning Nothing to the Int16 field stores 0.
            m_AnyTimeIrDA = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "U7"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' The reply character is converted implicitly to Int16. A non-digit throws, and the
            ' method returns -9.
            m_AnyTimeIrDA = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Follows the same echo-and-retry pattern as KeySoundWrite under command U7. isOn becomes the
    ''' one-character data string.
    ''' </summary>
    Function AnyTimeIrDAWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "U7"
            Dim strOPT As String = "W"
            Dim strDAT As String = isOn, strRet As String = ""

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            ' Caches the echoed digit, which CInt converts and which is then narrowed into the
            ' Int16 field.
            m_AnyTimeIrDA = CInt(strRet.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ReadOnly Property RadioRuleString(ByVal Index As Integer) As BaseCommunication.StructureCommandResponse9
        Get
            Return m_RadioRuleString(Index)
        End Get
    End Property
    ''' <summary>
    ''' Index selects both the array slot and the rule the device is asked for. An Index outside
    ''' m_RadioRuleString throws before anything is sent, and the method returns -9.
    ''' </summary>
    Function RadioRuleStringRead(ByVal Index As Integer) As Integer
        Try
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "V0"
            Dim strOPT As String = "R"
            ' The index is sent as data, and the reply echoes it before the text.
            Dim strDAT As String = Index, strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' For a one-digit index, the reply holds the index at offset 10 and a comma at 11. The
            ' 30-character text field therefore spans offsets 12 to 41, and trailing padding is
            ' trimmed off.
            m_RadioRuleString(Index).Read = strRet.Substring(12, 30).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other writers, this sends once with no echo comparison or retry. The cache is
    ''' refreshed from the reply.
    ''' </summary>
    Function RadioRuleStringWrite(ByVal Index As Integer, ByVal dat As String) As Integer
        Try
            m_RadioRuleString(Index).Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "V0"
            Dim strOPT As String = "W"
            ' Pads the text to the fixed 30-character field. For example, Index 2 with "ABC" sends
            ' "2," followed by "ABC" and 27 spaces. Text longer than 30 characters is not cut.
            Dim strDAT As String = Index & "," & dat.PadRight(30, " "c), strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            m_RadioRuleString(Index).Read = strRet.Substring(12, 30).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Setting this changes only the local cache and sends nothing to the device.
    ''' </summary>
    Property cmdV1(ByVal idx As Integer) As Byte
        Get
            Return m_V1(idx)
        End Get
        Set(ByVal Value As Byte)
            m_V1(idx) = Value
        End Set
    End Property
    Function V1Read(ByVal mk As Integer) As Integer
        Try
            ' Clears only the slot for mk. Other slots keep their last values.
            m_V1(mk) = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "V1"
            Dim strOPT As String = "R"
            Dim strDAT As String = mk, strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' The flag digit sits at offset 12, after the echoed one-digit mk and its comma.
            m_V1(mk) = CInt(strRet.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function V1Write(ByVal mk As Integer, ByVal OnOff As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "V1"
            Dim strOPT As String = "W"
            ' For mk 4 and OnOff 1, the data is "4,1". The echo check compares the whole "4,1" at
            ' offsets 10 to 12, and offset 12 is the OnOff digit cached below.
            Dim strDAT As String = mk & "," & OnOff, strRet As String = ""

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            m_V1(mk) = CInt(strRet.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Overrides Function AutoZeroRead() As Integer
        Try
            ' Starts from Nothing, so a rejected reply character leaves the cache empty even
            ' though 0 is returned.
            m_AutoZero.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "SJ"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' The reply character is stored only when IsNumericComma accepts it. Otherwise the
            ' read still reports success.
            If IsNumericComma(strRet.Substring(10, 1)) Then m_AutoZero.Read = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "SJ"
            Dim strOPT As String = "W"
            ' AutoZero is sent as its decimal text. The cached value is copied from the echo
            ' without the IsNumericComma check used by the read.
            Dim strDAT As String = AutoZero, strRet As String = ""

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            m_AutoZero.Read = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Overrides Function DemandZeroRead() As Integer
        Try
            m_DemandZero = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "SG"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' Prefixing "&H" turns the hex digit into a Visual Basic hex literal string. For
            ' example, a reply of "A" becomes "&HA", which converts to 10.
            m_DemandZero = "&H" & strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "SG"
            Dim strOPT As String = "W"
            ' The value is sent in hexadecimal, so 12 goes out as "C" and is echoed and cached as
            ' "&HC".
            Dim strDAT As String = Hex(DemandZero), strRet As String = ""

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            m_DemandZero = "&H" & strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Property cmdM9() As ResponseM9
        Get
            Return m_M9
        End Get
        Set(ByVal Value As ResponseM9)
            m_M9 = Value
        End Set
    End Property

    Function M9Read() As Integer
        Try
            ' Clears the whole cached response before parsing.
            m_M9 = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "M9"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun

            ' Drops the last four characters of the reply before splitting, so they do not end up
            ' inside the final field.
            strRet = Mid(strRet, 1, Len(strRet) - 4)
            ' The first two comma-separated fields are skipped. Fields 2, 3 and 4 carry the three
            ' values. A reply with fewer than five fields throws, and the method returns -9.
            Dim parts As Array = Split(strRet, ",")
            m_M9.R.NC_TE = parts(2)
            m_M9.R.SH_SM1 = parts(3)
            m_M9.R.SH_SM2 = parts(4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function M9Write(ByVal dat As ResponseM9) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "M9"
            Dim strOPT As String = "W"
            Dim strDAT As String = "", strRet As String = ""
            ' Builds the three values as one comma-separated string. The whole string must appear
            ' in the reply from offset 10 for the write to count as confirmed.
            strDAT &= dat.R.NC_TE & ","
            strDAT &= dat.R.SH_SM1 & ","
            strDAT &= dat.R.SH_SM2

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            ' The confirmed reply is parsed exactly like M9Read, so the cache holds what the
            ' device reports.
            strRet = Mid(strRet, 1, Len(strRet) - 4)
            Dim parts As Array = Split(strRet, ",")
            m_M9.R.NC_TE = parts(2)
            m_M9.R.SH_SM1 = parts(3)
            m_M9.R.SH_SM2 = parts(4)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Property cmdFF() As BaseCommunication.ResponseByte
        Get
            Return m_FF
        End Get
        Set(ByVal Value As BaseCommunication.ResponseByte)
            m_FF = Value
        End Set
    End Property
    Function FFRead() As Integer
        Try
            m_FF = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "FF"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            ' Stores the single reply character at offset 10 in the R member.
            m_FF.R = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function FFWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "FF"
            Dim strOPT As String = "W"
            ' dat is sent as decimal text. Only the first echoed character is cached, at the line
            ' below the loop.
            Dim strDAT As String = dat, strRet As String = ""

            Dim cnt As Integer = 1
            Do
                ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
                If ResWORun <> 0 Then Return ResWORun
                If strDAT = strRet.Substring(10, strDAT.Length) Then Exit Do
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            m_FF.R = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Read-only, because only HBRead fills this value and no write method exists for HB.
    ''' </summary>
    ReadOnly Property cmdHB() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_HB
        End Get
    End Property
    ''' <summary>
    ''' Clears Read first, so a failed exchange leaves it empty.
    ''' </summary>
    Function HBRead() As Integer
        Try
            m_HB.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "HB"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun
            m_HB.Read = strRet.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Property cmdDN() As ResponseDN
        Get
            Return m_DN
        End Get
        Set(ByVal Value As ResponseDN)
            m_DN = Value
        End Set
    End Property

    ''' <summary>
    ''' get density value from sensor
    ''' </summary>
    Overrides Function NowDensityValueRead() As Integer
        ' Unlike the other readers, this does not clear m_DN first, so an error return leaves the
        ' previous density values in place.
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "DN"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""

            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun

            ' A reply whose data position holds only ACK (character 6) carries no readings and is
            ' reported as -5.
            If strRet.Substring(10, 1) <> ChrW(6) Then
                strRet = Mid(strRet, 1, Len(strRet) - 4)
                Dim sdec As Array = Split(strRet, ",")
                ' Channel i reads field i + 2. The first character of each field is the range, and
                ' the rest is the value. For example, a field of "3123.4" gives RangeStr "3" and
                ' Data "123.4".
                For i As Integer = 0 To m_DN.R.Ch.Length - 1
                    m_DN.R.Ch(i).RangeStr = Mid(sdec(i + 2), 1, 1)
                    m_DN.R.Ch(i).Data = Mid(sdec(i + 2), 2)
                Next
                ' Field 8 follows the channel fields and is stored as CP. A reply with fewer
                ' fields throws, and the method returns -9.
                m_DN.R.CP = sdec(8)
            Else
                Return -5
            End If

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    ReadOnly Property FlowValueThreshold() As BaseCommunication.StructureCommandResponse21
        Get
            Return m_FlowValueThreshold
        End Get
    End Property
    Function FlowValueThresholdRead() As Integer
        Try
            m_FlowValueThreshold.Read = Nothing
            ' OptRead is cleared here, but nothing in this method fills it.
            m_FlowValueThreshold.OptRead = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ResWORun As Integer
            Dim strCMD As String = "CP"
            Dim strOPT As String = "R"
            Dim strDAT As String = "", strRet As String = ""
            ResWORun = MakeCmdStrAndSendCmdStr(strCMD, strOPT, strDAT, EOT, strRet, 10, "02")
            If ResWORun <> 0 Then Return ResWORun

            ' The threshold occupies four characters at offset 10. An all-blank field leaves Read
            ' as Nothing while the method still returns 0.
            Dim tmp As String = strRet.Substring(10, 4).Trim
            If tmp <> "" Then m_FlowValueThreshold.Read = tmp

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' This override has no body, so it sends nothing and returns the default Integer value 0. The
    ''' same is true of the other empty overrides below.
    ''' </summary>
    Overrides Function IDVisibleOnOffRead() As Integer
    End Function
    Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Overrides Function DataLogOverwriteOnOffRead() As Integer
    End Function
    Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    ''' <summary>
    ''' Has no body, so the display is not refreshed and 0 is returned.
    ''' </summary>
    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer
    End Function

    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean
        'Reads operation status. Performed on standard face menu when instrument is powered up
        '0000: Operation completed
        '0001: Operation in progress (meaning instrument not ready for next operation)
        'Check pump turns on / off & Daily Check in progress, not ready to go to previos of current screen
        'Some commands may take longer to complete than others.
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strOPT As String = "C"
            Dim strDAT As String = "", strRet As String = ""
            ' Sends the caller's command code with option "C" and no data, so any command can be
            ' polled with this method.
            Dim ResWORun As Integer = MakeCmdStrAndSendCmdStr(cmd, strOPT, strDAT, EOT, strRet, 10, "02")
            ' Keeps the raw send result so callers can tell which kind of failure left the
            ' operation incomplete.
            m_Complete.Ret = ResWORun
            If ResWORun = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            ' An exception reports the operation as complete, so a polling caller stops waiting.
            Return True
        End Try
    End Function
    Friend Overrides Function DownloadLogs() As Integer
        ' Builds the path under the startup directory's log folder from the cleaned serial number,
        ' the model and the trend suffix, then passes it to the overload that takes a path.
        Dim strPath As String = StartupDirectory & "\log\" & ValideName(SerialNo) & "_" & Model & m_TrendSuffix 'filename like SN_Model-T.dat
        Return DownloadLogs(strPath)
    End Function

End Class
