' Reads and writes individual device settings over a text command protocol, addressing each
' setting by a two-character command code and caching the decoded answer in a field that a
' property exposes. Every method sets m_CommTimeOut from the TimeOutA setting, passes a command
' code, an R or W function letter and a payload to MakeCmdStrAndSendCmdStr, and takes the answer's
' data from character offset 10 of the response. The writes with a retry loop resend until the
' device echoes the payload or the MaxRetry limit is passed, then return RTN_XERR; the other
' writes send once and store whatever comes back. A failure code from the send routine is returned
' unchanged, and any exception, such as a response too short for the substring taken, becomes
' RTN_ERR. Most reads reset their cached field first, so after a failed read the property shows
' the reset value rather than the old one.
Option Explicit On


Partial Public Class GX6100
    Inherits BaseDevice

#Region "メンテナンスカード情報"

    ''' <summary>
    ''' メンテナンス情報の書き込み
    ''' </summary>
    Public Function MainteDateWrite(ByVal dat() As String) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim szCmd As String = "PS"
            Dim szFunc As String = "W"
            Dim szWrite As String = ""
            Dim szRead As String = ""
            Dim lRtn, lRty, i As Integer
            Dim tmp As String = ""

            ' lRty counts attempts from 1, and the loop gives up with RTN_XERR once it exceeds
            ' MaxRetry. With MaxRetry = 2 the payload is sent three times; with MaxRetry = 0 it is
            ' sent once. Every retrying write in this file counts the same way.
            lRty = 1
            ' Joins the first four entries of dat with commas, for example A,B,C,D. dat needs at
            ' least four elements, otherwise the index throws and RTN_ERR is returned; entries
            ' past index 3 are ignored.
            For i = 0 To 3
                szWrite &= tmp & dat(i)
                tmp = ","
            Next i
            Do
                ' The response is taken from szRead after this call. A non-OK status is returned
                ' straight away and is not retried.
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                ' The device must echo the payload at offset 10, and a mismatch causes a resend. A
                ' response shorter than 10 plus the payload length makes Substring throw, which
                ' ends in RTN_ERR rather than another attempt.
                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop

            For i = 0 To 3
                ' Reads the four echoed values at a stride of seven (six characters plus a
                ' separator), at offsets 10, 17, 24 and 31. This lines up only when each entry of
                ' dat was six characters long.
                m_MainteDate(i) = szRead.Substring(10 + (i * 7), 6)
            Next i

            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "ROM版数読み出し"
    ''' <summary>
    ''' ROM版数
    ''' </summary>
    Public ReadOnly Property BLERomNumber() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_BLERomNumber
        End Get
    End Property

    ''' <summary>
    ''' ROM版数読み出し
    ''' </summary>
    Public Function BLERomNumberRead() As Integer
        Try
            ' Cleared first so a failed or throwing read leaves Read empty instead of holding the
            ' previous value.
            m_BLERomNumber.Read = Nothing
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "VN"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            ' A read request with an empty payload. Every read in this file uses this same call
            ' shape.
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' Takes eight characters from offset 10 and trims surrounding blanks, so a shorter
            ' value padded with spaces comes back without them.
            m_BLERomNumber.Read = szRead.Substring(10, 8).Trim
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "BLE設定"
    ''' <summary>
    ''' Holds the value decoded by BLERead or BLEWrite. BLERead sets it to 0 before its exchange.
    ''' </summary>
    Public ReadOnly Property BLE() As Short
        Get
            Return m_BLE
        End Get
    End Property
    ''' <summary>
    ''' BLE設定読み出し
    ''' </summary>
    Public Function BLERead() As Integer
        Try
            m_BLE = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "U0"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' The setting is the single character at offset 10. A non-numeric character makes
            ' CShort throw, so the method returns RTN_ERR with m_BLE left at 0.
            m_BLE = CShort(szRead.Substring(10, 1))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' Sends isOn as decimal text, for example 1 becomes "1", and retries until the device echoes
    ''' it. m_BLE is not cleared beforehand, so it keeps its previous value on failure. Only the
    ''' first echoed character is stored, so isOn is expected to be a single digit.
    ''' </summary>
    Public Function BLEWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "U0"
            Dim szFunc As String = "W"
            Dim szWrite As String = CStr(isOn)
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop
            m_BLE = CInt(szRead.Substring(10, 1))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "スリープ情報"

    ''' <summary>
    ''' パワーマネジメントON/OFF
    ''' </summary>
    Public ReadOnly Property BLEsuspendON() As Integer
        Get
            Return m_BLEsuspendON
        End Get
    End Property
    Public Function ReadBLEsuspendON() As Integer
        Try
            ' -1 marks a value that has not been read. It remains when the exchange fails or the
            ' character cannot be converted, which separates a failure from a real 0.
            m_BLEsuspendON = -1

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "O4"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            ' Trim turns a blank at offset 10 into an empty string, which CInt rejects, so a blank
            ' answer also ends in RTN_ERR.
            m_BLEsuspendON = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' Sends dat once, without the echo comparison and retry loop that BLEWrite uses. The first
    ''' character the device returns is stored even if it differs from dat.
    ''' </summary>
    Public Function WriteBLEsuspendON(ByVal dat As Integer) As Integer
        Try
            ' Reset to 0 rather than the -1 used by the read, so after a failed write the property
            ' reads 0.
            m_BLEsuspendON = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "O4"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "W"

            szWrite = CStr(dat)
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_BLEsuspendON = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "エラー対応"
    ''' <summary>
    ''' エラー対応ON/OFF
    ''' </summary>
    Public Property cmdOG() As BaseCommunication.ResponseByte
        Get
            Return m_OG
        End Get
        Set(ByVal value As BaseCommunication.ResponseByte)
            m_OG = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the OG value as a byte encoded in two hex digits.
    ''' </summary>
    Public Function OGRead() As Integer
        Try
            ' Only the R member is reset; the other members of m_OG are left as they were.
            m_OG.R = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "OG"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' The &H prefix makes CByte parse the two characters as hex: "1F" becomes 31 and "FF"
            ' becomes 255. Non-hex characters throw and give RTN_ERR.
            m_OG.R = CByte("&H" + szRead.Substring(10, 2))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    Public Function OGWrite(ByVal tm As Byte) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "OG"
            Dim szFunc As String = "W"
            ' X2 formats tm as two uppercase hex digits, for example 10 becomes "0A". A Byte
            ' always yields exactly two digits, matching what the read side parses.
            Dim szWrite As String = tm.ToString("X2")
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop
            ' After a matching echo, the stored value comes from the device's response and is
            ' parsed the same way as in OGRead.
            m_OG.R = CByte("&H" + szRead.Substring(10, 2))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "BLEアドバタイズ"

    Public ReadOnly Property BLEadvertise() As Integer
        Get
            Return m_BLEadvertise
        End Get
    End Property
    ''' <summary>
    ''' Resets the cache to 0 rather than -1, so a failed read cannot be told apart from a stored 0
    ''' through the property alone.
    ''' </summary>
    Public Function ReadBLEadvertise() As Integer
        Try
            m_BLEadvertise = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "O7"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_BLEadvertise = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function


    ''' <summary>
    ''' Sends dat once with no echo check or retry, and stores the first character of the reply.
    ''' </summary>
    Public Function WriteBLEadvertise(ByVal dat As Integer) As Integer
        Try
            m_BLEadvertise = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "O7"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "W"

            szWrite = CStr(dat)
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_BLEadvertise = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

#End Region

#Region "アラームウォーニング設定"
    ''' <summary>
    ''' アラームウォーニング設定読み込み
    ''' </summary>
    Public Property cmdAN() As RespAN
        Get
            Return m_AN
        End Get
        Set(ByVal value As RespAN)
            m_AN = value
        End Set
    End Property
    ''' <summary>
    ''' m_AN is not reset here, so after a failure its fields keep whatever the last successful
    ''' ANRead or ANWrite stored.
    ''' </summary>
    Public Function ANRead() As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "AN"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            ' Cuts the last four characters off the whole response before splitting it on commas.
            ' Fields are then taken by position, not by offset 10.
            szRead = Mid(szRead, 1, Len(szRead) - 4)
            Dim TempAry As Array
            TempAry = Split(szRead, ",")

            ' Elements 0 and 1 are skipped and elements 2 to 6 are used. The response must split
            ' into at least seven parts, otherwise indexing throws and RTN_ERR is returned.
            m_AN.PanicOnOff = TempAry(2)
            m_AN.ManDownOnOff = TempAry(3)
            ' The three times arrive as hex text. Prefixing "&H" gives, for example, "&H003C",
            ' which converts to 60 when assigned to the numeric field.
            m_AN.ManDownPre1Time = "&H" & TempAry(4)
            m_AN.ManDownPre2Time = "&H" & TempAry(5)
            m_AN.ManDownTime = "&H" & TempAry(6)

            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    Public Function ANWrite(ByVal dat As RespAN) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "AN"
            Dim szFunc As String = "W"
            Dim szWrite As String = ""
            ' Builds five comma-separated fields: the two flags as text, then the three times as
            ' four-digit uppercase hex. For example, flags 1 and 0 with times 30, 60 and 120 give
            ' "1,0,001E,003C,0078".
            szWrite &= dat.PanicOnOff & ","
            szWrite &= dat.ManDownOnOff & ","
            szWrite &= dat.ManDownPre1Time.ToString("X4") & ","
            szWrite &= dat.ManDownPre2Time.ToString("X4") & ","
            szWrite &= dat.ManDownTime.ToString("X4")
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                ' The whole five-field string must come back unchanged at offset 10 before the
                ' loop ends.
                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop

            ' After the echo matches, m_AN is refreshed from the response using the same
            ' positional parse as ANRead. It therefore reflects what the device returned, not dat.
            szRead = Mid(szRead, 1, Len(szRead) - 4)
            Dim TempAry As Array
            TempAry = Split(szRead, ",")

            m_AN.PanicOnOff = TempAry(2)
            m_AN.ManDownOnOff = TempAry(3)
            m_AN.ManDownPre1Time = "&H" & TempAry(4)
            m_AN.ManDownPre2Time = "&H" & TempAry(5)
            m_AN.ManDownTime = "&H" & TempAry(6)

            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "ビープ設定"
    ''' <summary>
    ''' ビープON/OFF
    ''' </summary>
    Public Property cmdEB() As BaseCommunication.ResponseByte
        Get
            Return m_EB
        End Get
        Set(ByVal value As BaseCommunication.ResponseByte)
            m_EB = value
        End Set
    End Property

    Public Function EBRead() As Integer
        Try
            ' Only R is reset before the exchange, as in OGRead.
            m_EB.R = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "EB"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' EB is a single decimal character, unlike the two-digit hex used by OG, so "1"
            ' becomes 1.
            m_EB.R = CByte(szRead.Substring(10, 1))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' Sends isOn as decimal text and retries until it is echoed, then stores the first echoed
    ''' character.
    ''' </summary>
    Public Function EBWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "EB"
            Dim szFunc As String = "W"
            Dim szWrite As String = CStr(isOn)
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop
            m_EB.R = CByte(szRead.Substring(10, 1))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' ブザーSilence設定
    ''' </summary>
    Public ReadOnly Property BuzzerSilence() As Integer
        Get
            Return m_BuzzerSilence
        End Get
    End Property
    Public Function ReadBuzzerSilence() As Integer
        Try
            ' Uses -1 as the not-read marker, as ReadBLEsuspendON does, so a failure stays
            ' distinguishable from 0.
            m_BuzzerSilence = -1

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "XA"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_BuzzerSilence = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' Resets the cache to 0, sends dat once without an echo comparison, and stores the first
    ''' returned character.
    ''' </summary>
    Public Function WriteBuzzerSilence(ByVal dat As Integer) As Integer
        Try
            m_BuzzerSilence = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "XA"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "W"

            szWrite = CStr(dat)
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_BuzzerSilence = CInt(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

    ''' <summary>
    ''' Sends AJ with function R and no payload. The response content is not examined, so the result
    ''' is only the send routine's status, or RTN_ERR on an exception.
    ''' </summary>
    Public Function RecoveryAlarmSettings() As Integer
        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "AJ"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

    ''' <summary>
    ''' Same command as RecoveryAlarmSettings but with function W. Again only the status is
    ''' returned, and no field of this class changes.
    ''' </summary>
    Public Function SaveAlarmSettings() As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "AJ"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "W"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

#End Region

#Region "リボン選択"
    'RibbonColor
    Public Property cmdOH() As BaseCommunication.ResponseByte

        Get
            Return m_OH
        End Get
        Set(ByVal value As BaseCommunication.ResponseByte)
            m_OH = value
        End Set
    End Property

    Public Function OHRead() As Integer

        Try
            ' Clears m_OH as a whole before R is filled in below, whereas OHWrite resets only its
            ' R member.
            m_OH = Nothing '初期化

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim lRtn As Integer
            Dim szCmd As String = "OH"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' A single decimal character at offset 10, trimmed before CByte converts it.
            m_OH.R = CByte(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    ''' <summary>
    ''' Sends dat once with no echo check or retry, and stores the first returned character in R.
    ''' </summary>
    Public Function OHWrite(ByVal dat As Integer) As Integer
        Try
            m_OH.R = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim lRtn As Integer
            Dim szCmd As String = "OH"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "W"

            szWrite = CStr(dat)
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

            m_OH.R = CByte(szRead.Substring(10, 1).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "ステルスモード"
    ''' <summary>
    ''' Only indices 0 and 1 are filled, by StealthRead and StealthWrite.
    ''' </summary>
    Public ReadOnly Property Stealth(ByVal Index As Integer) As Integer
        Get
            Return m_Stealth(Index)
        End Get
    End Property

    Public Function StealthRead() As Integer
        Try
            ' Both values are zeroed so a failed read leaves 0 in each.
            m_Stealth(0) = 0
            m_Stealth(1) = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "B0"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' The two values are single characters at offsets 10 and 12, with a separator at 11.
            ' For example, "1,0" starting at offset 10 gives 1 and 0.
            m_Stealth(0) = CInt(szRead.Substring(10, 1))
            m_Stealth(1) = CInt(szRead.Substring(12, 1))

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "B0"
            Dim szFunc As String = "W"
            ' Forms "typ,moter", for example 2 and 1 give "2,1". Both must be single digits for
            ' the read-back offsets 10 and 12 to land on them.
            Dim szWrite As String = CStr(typ) & "," & CStr(moter)
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop
            m_Stealth(0) = CInt(szRead.Substring(10, 1))
            m_Stealth(1) = CInt(szRead.Substring(12, 1))
            Return RTN_OK

        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "バックライト"
    ''' <summary>
    ''' Overrides the base implementation, reading the value as two hex digits from offset 10.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        Try
            m_LCDBacklightTime.Read = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim lRtn As Integer
            Dim szCmd As String = "XT"
            Dim szWrite As String
            Dim szRead As String
            Dim szFunc As String = "R"

            szWrite = ""
            szRead = ""
            lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
            If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn
            ' For example, "1E" gives 30 and "FF" gives 255.
            m_LCDBacklightTime.Read = CInt("&H" & szRead.Substring(10, 2))

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim szCmd As String = "XT"
            Dim szFunc As String = "W"
            ' X2 gives at least two uppercase hex digits, for example 5 becomes "05" and 30
            ' becomes "1E". The read-back below takes two digits, which covers 0 to 255.
            Dim szWrite As String = time.ToString("X2")
            Dim szRead As String = ""

            Dim lRtn As Integer
            Dim lRty As Integer = 1

            Do
                lRtn = MakeCmdStrAndSendCmdStr(szCmd, szFunc, szWrite, EndCodeEOT, szRead, 10, "02")
                If lRtn <> mdlCalibrationStation.RTN_OK Then Return lRtn

                If szWrite = szRead.Substring(10, szWrite.Length) Then Exit Do

                If lRty > mdlCalibrationStation.g_Setting.MaxRetry Then Return RTN_XERR
                lRty += 1
            Loop
            ' After a matching echo, the value is parsed back from the response into
            ' m_LCDBacklightTime.Read.
            m_LCDBacklightTime.Read = CInt("&H" & szRead.Substring(10, 2).Trim)

            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function
#End Region

#Region "ボタン音"
#Region "プロパティ"

    'プロパティ：ボタン音
    Public ReadOnly Property KeySound() As BaseCommunication.StructureCommandResponse4
        Get
            ' Returns m_KeySound as stored; the getter sends no command to the device.
            Return m_KeySound
        End Get
    End Property

    '生情報：ボタン音

#End Region
#End Region


End Class
