' Reads and writes a set of device settings, each identified by a two-letter command, through
' MakeCmdStrAndSendCmdStr in either "R" (read) or "W" (write) mode. Each method sets the shared
' m_CommTimeOut to g_Setting.TimeOutA before its exchange, parses the reply payload starting at
' character offset 10, and caches the parsed value in a member field that a matching property
' exposes. Many write methods resend until the device echoes the sent data back, while the rest
' send once and store whatever comes back. Every method returns 0 on success, passes through any
' nonzero result from the send, returns -5 when echo retries run out and -9 on any exception. A
' cached property is only meaningful after its Read or Write has returned 0.
Imports System.Windows.Forms
Imports JRO

Partial Public Class NineK
    Inherits BaseDevice
#Region "Member variables"


#End Region
    'ｹﾒﾝﾃ
    Public Function MainteDateWrite(ByVal dat() As String) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim i As Integer
        Dim strCnt As Integer
        Dim strRetryChk As String
        Dim strSep As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "PS"
            strRetryChk = "W"
            strCmdData = ""
            strBuff = ""
            strCnt = 1
            strSep = ""
            ' Joins dat(0) to dat(3) with commas and no trailing separator; for example, four
            ' six-character values give a 27-character payload.
            For i = 0 To 3
                strCmdData = strCmdData & strSep & dat(i)
                strSep = ","
            Next
            ' Retry loop: a send error returns at once, a matching echo exits, and a mismatch
            ' resends. strCnt starts at 1 and is tested before incrementing, so with MaxRetry = 2
            ' the third mismatching reply returns -5, giving MaxRetry + 1 sends in all; MaxRetry =
            ' 0 allows one send.
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                ' The reply payload starts at offset 10 and must reproduce the sent text exactly;
                ' a reply too short for this Substring throws, and the Catch turns that into -9.
                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop

            ' Each field is six characters followed by a one-character separator, so field i
            ' starts at 10 + 7 * i: offsets 10, 17, 24 and 31.
            For i = 0 To 3
                m_MainteDate(i) = strBuff.Substring(10 + (i * 7), 6)
            Next
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'ROM番号取得
    Public ReadOnly Property BLERomNumber() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_BLERomNumber
        End Get
    End Property
    ''' <summary>
    ''' Reads the value for command "VN" and stores the eight characters at offset 10, trimmed, in
    ''' m_BLERomNumber.Read.
    ''' </summary>
    Public Function BLERomNumberRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            ' Cleared first, so a failed read leaves Nothing rather than a stale value from an
            ' earlier call.
            m_BLERomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "VN"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BLERomNumber.Read = strBuff.Substring(10, 8).Trim()
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ＢＬＥ設定 U0
    Public ReadOnly Property BLE() As Short
        Get
            Return m_BLE
        End Get
    End Property
    ''' <summary>
    ''' Reads command "U0" and stores the single character at offset 10 as a Short in m_BLE, which
    ''' is reset to 0 first so a failure leaves 0.
    ''' </summary>
    Public Function BLERead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BLE = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "U0"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            ' A non-numeric character makes CShort throw, which returns -9 with m_BLE still 0.
            m_BLE = CShort(strBuff.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes isOn as decimal text under "U0", with the same echo-and-retry loop as
    ''' MainteDateWrite; m_BLE is updated only after a matching echo. Only the first echoed
    ''' character is stored, so it reflects single-digit values.
    ''' </summary>
    Public Function BLEWrite(ByVal isOn As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim strCnt As Integer
        Dim strRetryChk As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "U0"
            strRetryChk = "W"
            strCmdData = CStr(isOn)
            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            m_BLE = CShort(CInt(strBuff.Substring(10, 1)))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ＢＬＥ一部機能制限時自動ON設定の有無(O4)
    Public ReadOnly Property BLEsuspendON() As Integer
        Get
            Return m_BLEsuspendON
        End Get
    End Property
    ''' <summary>
    ''' Reads command "O4" into m_BLEsuspendON, which is reset to -1 first so a failed read can be
    ''' told apart from a stored 0.
    ''' </summary>
    Public Function ReadBLEsuspendON() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BLEsuspendON = -1
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "O4"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BLEsuspendON = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends dat once under "O4" in write mode with no echo comparison and stores the first reply
    ''' character. Unlike the read, the field is reset to 0, so a failed write leaves 0 rather than
    ''' -1.
    ''' </summary>
    Public Function WriteBLEsuspendON(ByVal dat As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BLEsuspendON = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "O4"
            strCmdData = CStr(dat)
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "W", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BLEsuspendON = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The setter lets callers overwrite the cached value directly; nothing is sent to the device.
    ''' </summary>
    Public Property cmdOG() As BaseCommunication.ResponseByte
        Get
            Return m_OG
        End Get
        Set(ByVal Value As BaseCommunication.ResponseByte)
            m_OG = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads command "OG" and parses two hexadecimal characters at offset 10 into a byte, for
    ''' example "1F" gives 31.
    ''' </summary>
    Public Function OGRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            ' Reset to Nothing so a failed read leaves R at its default of 0.
            m_OG = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "OG"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_OG.R = CByte("&H" & strBuff.Substring(10, 2))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends tm as two uppercase hex digits, for example 10 becomes "0A", and resends until the
    ''' device echoes those two characters; m_OG is left unchanged if the retries run out.
    ''' </summary>
    Public Function OGWrite(ByVal tm As Byte) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim strCnt As Integer
        Dim strRetryChk As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "OG"
            strRetryChk = "W"
            strCmdData = tm.ToString("X2")
            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            m_OG.R = CByte("&H" & strBuff.Substring(10, 2))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'Ｗ－ＬＡＮＢＬＥ広告停止はする0(1)/しない1(0)
    Public ReadOnly Property BLEadvertise() As Integer
        Get
            Return m_BLEadvertise
        End Get
    End Property
    ''' <summary>
    ''' Reads command "O7" into m_BLEadvertise from the single character at offset 10; the field is
    ''' reset to 0 first.
    ''' </summary>
    Public Function ReadBLEadvertise() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "O7"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BLEadvertise = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends dat once under "O7" in write mode, with no echo check, and stores whatever single
    ''' character the device replies with.
    ''' </summary>
    Public Function WriteBLEadvertise(ByVal dat As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "O7"
            strCmdData = CStr(dat)
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "W", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BLEadvertise = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ﾊﾟﾆｯｸｱﾗｰﾑ初期設定  AN
    Public Property cmdAN() As RespAN
        Get
            Return m_AN
        End Get
        Set(ByVal Value As RespAN)
            m_AN = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads command "AN" and splits the reply on commas into five settings, the last three of
    ''' which are four-digit hexadecimal durations.
    ''' </summary>
    Public Function ANRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim aCmds As Array

        Try
            ' Only PanicOnOff is reset here, so after a failure the other four fields keep their
            ' previous values.
            m_AN.PanicOnOff = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "AN"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If

            ' Drops the last four characters of the reply before splitting, so they do not end up
            ' in element 6.
            strBuff = Mid(strBuff, 1, Len(strBuff) - 4)

            aCmds = Split(strBuff, ",")

            ' Elements 0 and 1 are skipped; the settings come from elements 2 to 6. For example,
            ' elements "1","0","001E","003C","012C" give flags 1 and 0 and times 30, 60 and 300.
            m_AN.PanicOnOff = CByte(aCmds(2))
            m_AN.ManDownOnOff = CByte(aCmds(3))
            m_AN.ManDownPre1Time = CUShort("&H" & aCmds(4))
            m_AN.ManDownPre2Time = CUShort("&H" & aCmds(5))
            m_AN.ManDownTime = CUShort("&H" & aCmds(6))

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Builds the payload as two decimal flags followed by three four-digit hex times, all
    ''' comma-separated. For example, flags 1 and 0 with times 30, 60 and 300 give
    ''' "1,0,001E,003C,012C". It resends until the echo at offset 10 matches that whole string.
    ''' </summary>
    Public Function ANWrite(ByVal dat As RespAN) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim strCnt As Integer
        Dim strRetryChk As String
        Dim aCmds As Array

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "AN"
            strRetryChk = "W"
            strCmdData = ""
            strCmdData = strCmdData & dat.PanicOnOff & ","
            strCmdData = strCmdData & dat.ManDownOnOff & ","
            strCmdData = strCmdData & dat.ManDownPre1Time.ToString("X4") & ","
            strCmdData = strCmdData & dat.ManDownPre2Time.ToString("X4") & ","
            strCmdData = strCmdData & dat.ManDownTime.ToString("X4")

            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If
                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            ' After the echo matches, the reply is parsed the same way as in ANRead, so m_AN holds
            ' what the device reported rather than dat itself.
            strBuff = Mid(strBuff, 1, Len(strBuff) - 4)

            aCmds = Split(strBuff, ",")

            m_AN.PanicOnOff = CByte(aCmds(2))
            m_AN.ManDownOnOff = CByte(aCmds(3))
            m_AN.ManDownPre1Time = CUShort("&H" & aCmds(4))
            m_AN.ManDownPre2Time = CUShort("&H" & aCmds(5))
            m_AN.ManDownTime = CUShort("&H" & aCmds(6))


            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    'パニックON/OFF読み込み処理 EB
    Public Property cmdEB() As BaseCommunication.ResponseByte
        Get
            Return m_EB
        End Get
        Set(ByVal Value As BaseCommunication.ResponseByte)
            m_EB = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads command "EB" and stores the single character at offset 10 as a byte, for example "1"
    ''' gives 1.
    ''' </summary>
    Public Function EBRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_EB = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "EB"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_EB.R = CByte(strBuff.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes isOn as decimal text under "EB" with echo-and-retry, then stores the first echoed
    ''' character in m_EB.R.
    ''' </summary>
    Public Function EBWrite(ByVal isOn As Integer) As Integer
        Dim strCmd As String                                                                        '送信するコマンド
        Dim intRet As Integer                                                                       '復帰値
        Dim strBuff As String                                                                       '受信データ
        Dim strCmdData As String                                                                    '送信データ
        Dim strCnt As Integer                                                                       'リトライ回数
        Dim strRetryChk As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "EB"
            strRetryChk = "W"
            strCmdData = CStr(isOn)
            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            m_EB.R = CByte(strBuff.Substring(10, 1))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ブザー閉じるスイッチ無効化時の自動OFF設定(XA)
    Public ReadOnly Property BuzzerSilence() As Integer
        Get
            Return m_BuzzerSilence
        End Get
    End Property
    ''' <summary>
    ''' Reads command "XA" into m_BuzzerSilence, reset to -1 beforehand so a failed read is
    ''' distinguishable from 0.
    ''' </summary>
    Public Function ReadBuzzerSilence() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BuzzerSilence = -1
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "XA"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BuzzerSilence = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Single write under "XA" with no echo check; the field is reset to 0 before sending and set
    ''' from the first reply character.
    ''' </summary>
    Public Function WriteBuzzerSilence(ByVal dat As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_BuzzerSilence = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "XA"
            strCmdData = CStr(dat)
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "W", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_BuzzerSilence = CInt(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'パニックアラーム復帰 AJ R/W
    Public Function RecoveryAlarmSettings() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "AJ"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "AJ" in write mode with an empty payload and returns only the send status.
    ''' </summary>
    Public Function SaveAlarmSettings() As Integer
        Dim strCmd As String                                                                        '送信するコマンド
        Dim intRet As Integer                                                                       '復帰値
        Dim strBuff As String                                                                       '受信データ
        Dim strCmdData As String                                                                    '送信データ

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "AJ"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "W", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ボタン輝度 OH
    Public Property cmdOH() As BaseCommunication.ResponseByte
        Get
            Return m_OH
        End Get
        Set(ByVal Value As BaseCommunication.ResponseByte)
            m_OH = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads command "OH" and stores the trimmed character at offset 10 as a byte in m_OH.R.
    ''' </summary>
    Public Function OHRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_OH = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "OH"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_OH.R = CByte(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends dat once under "OH" in write mode. m_OH is cleared first, so a failed write leaves R
    ''' at 0 rather than the previous value.
    ''' </summary>
    Public Function OHWrite(ByVal dat As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_OH = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "OH"
            strCmdData = CStr(dat)
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "W", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_OH.R = CByte(strBuff.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    'ステレス設定 B0
    Public ReadOnly Property Stealth(ByVal Index As Integer) As Integer
        Get
            Return m_Stealth(Index)
        End Get
    End Property
    ''' <summary>
    ''' Reads command "B0" and takes two single-character values at offsets 10 and 12, skipping the
    ''' character at offset 11 between them.
    ''' </summary>
    Public Function StealthRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            ' Both slots are zeroed first so a failed read leaves 0 in each.
            m_Stealth(0) = 0
            m_Stealth(1) = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "B0"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If
            m_Stealth(0) = CInt(strBuff.Substring(10, 1))
            m_Stealth(1) = CInt(strBuff.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends typ and moter as "typ,moter", for example "1,0", and resends until that text is echoed
    ''' at offset 10; both values are then re-read from the echo.
    ''' </summary>
    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim strCnt As Integer
        Dim strRetryChk As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "B0"
            strRetryChk = "W"
            strCmdData = CStr(typ) & "," & CStr(moter)

            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            m_Stealth(0) = CInt(strBuff.Substring(10, 1))
            m_Stealth(1) = CInt(strBuff.Substring(12, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Reads command "XT" and parses the two hex characters at offset 10, for example "3C" gives
    ''' 60, into m_LCDBacklightTime.Read, which is zeroed first.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String

        Try
            m_LCDBacklightTime.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "XT"
            strCmdData = ""
            strBuff = ""
            intRet = MakeCmdStrAndSendCmdStr(strCmd, "R", strCmdData, EOT, strBuff, 10, "02")
            If intRet <> 0 Then
                Return intRet
            End If

            m_LCDBacklightTime.Read = CInt("&H" & strBuff.Substring(10, 2))

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends time as uppercase hex, where values 0 to 255 give exactly two digits (60 gives "3C"),
    ''' and resends until the echo matches; the stored value is re-parsed from the first two echoed
    ''' characters.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        Dim strCmd As String
        Dim intRet As Integer
        Dim strBuff As String
        Dim strCmdData As String
        Dim strCnt As Integer
        Dim strRetryChk As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "XT"
            strRetryChk = "W"
            strCmdData = time.ToString("X2")
            strBuff = ""
            strCnt = 1
            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmd, strRetryChk, strCmdData, EOT, strBuff, 10, "02")
                If intRet <> 0 Then
                    Return intRet
                End If

                If strCmdData = strBuff.Substring(10, strCmdData.Length) Then
                    Exit Do
                End If
                If strCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                strCnt += 1
            Loop
            m_LCDBacklightTime.Read = CInt("&H" & strBuff.Substring(10, 2).Trim())

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Returns the cached m_KeySound structure as it stands; reading this property sends nothing to
    ''' the device.
    ''' </summary>
    Public ReadOnly Property KeySound() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_KeySound
        End Get
    End Property

End Class
