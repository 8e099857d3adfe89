' Reads and writes identity and setting values on a connected device, using one two-letter command
' code per value, each sent through MakeCmdStrAndSendCmdStr with the payload read back from offset
' 10 of ResponseRW. Each command method first sets m_CommTimeOut from g_Setting.TimeOutA, then
' sends, then parses fixed offsets of the reply into a cached field whose Read member the caller
' inspects afterwards. Several writes confirm the write by comparing the echoed payload with what
' they sent, resending up to g_Setting.MaxRetry extra times. Results follow one convention: 0 on
' success, the send routine's nonzero code passed through unchanged, -5 when the echo never
' matches, and -9 for any exception, including a reply too short for Substring.
Partial Public Class GXForce
    Inherits BaseDevice
    ''' <summary>
    ''' Each of these six fields caches the last value the device returned for one command. It is
    ''' filled by the matching Read or Write method and exposed read-only by the property of the
    ''' same name without the m_ prefix.
    ''' </summary>
    Protected m_SPENo As BaseCommunication.StructureCommandResponse9
    Protected m_HCLongLife As BaseCommunication.StructureCommandResponse4
    Protected m_HCLongLifeDisp As BaseCommunication.StructureCommandResponse4
    Protected m_LELType As BaseCommunication.StructureCommandResponse4
    Protected m_HCmode As BaseCommunication.StructureCommandResponse4
    Protected m_SpanDisp As BaseCommunication.StructureCommandResponse4

    ''' <summary>
    ''' Sends six values joined by commas as one W9 write and, once the device echoes them back,
    ''' splits the echo into m_PartsDate. dat must hold at least six elements: a shorter array
    ''' throws inside the loop and ends in -9, and elements past index 5 are ignored.
    ''' </summary>
    Public Function PartsDateWrite(ByVal dat() As String) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "W9"
            Dim RW As String = "W"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer = 1
            Dim k As String = ""
            ' Builds "a,b,c,d,e,f": k is empty for the first element and a comma afterwards, so
            ' there is no leading or trailing comma.
            For i As Integer = 0 To 5
                Atm = Atm & k & dat(i)
                k = ","
            Next

            Dim Ret As Integer

' Each pass resends the same payload. RetryCount starts at 1 and is checked only after a mismatch,
' so with MaxRetry = 2 the command goes out at most three times before -5 is returned.
TryAgain:

            Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            ' The echo starting at offset 10 must equal the sent text character for character. A
            ' reply shorter than 10 + Atm.Length throws and gives -9 rather than a retry.
            If Atm = ResponseRW.Substring(10, Atm.Length) Then
                GoTo RetVal
            End If

            If RetryCount > g_Setting.MaxRetry Then
                PartsDateWrite = -5
                Exit Function
            End If

            RetryCount += 1
            GoTo TryAgain
RetVal:
            ' Reads back fixed slices at 10, 17, 24, 31, 38 and 45, six characters each, so each
            ' slice skips the comma before it. These slices line up with the echo only when every
            ' element of dat was six characters long.
            For i As Integer = 0 To 5
                m_PartsDate(i) = ResponseRW.Substring(10 + i * 7, 6)
            Next
            PartsDateWrite = 0
        Catch ex As Exception
            PartsDateWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Clears m_SerialNumber.Read first so that any failure leaves it Nothing rather than a stale
    ''' value, then takes 20 characters from offset 10.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer

        Try
            m_SerialNumber.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "IN"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            ' An all-blank field is stored as twenty dashes, so callers see a visible placeholder
            ' instead of spaces. A non-blank value is kept untrimmed, padding included.
            If ResponseRW.Substring(10, 20).Trim = "" Then
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = ResponseRW.Substring(10, 20)
            End If
            Return 0
        Catch ex As Exception

            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Pads sno with spaces to the 20-character width that SerialNumberRead reads back. PadRight
    ''' never shortens, so a longer sno is sent as is, and its full length must come back in the
    ''' echo.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "IN"
            Dim RW As String = "W"
            Dim Atm As String = sno.PadRight(20)
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer = 1

            Dim Ret As Integer

TryAgain:

            Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            If Atm = ResponseRW.Substring(10, Atm.Length) Then
                GoTo RetVal
            End If

            If RetryCount > g_Setting.MaxRetry Then
                Return -5
            End If

            RetryCount += 1
            GoTo TryAgain
RetVal:
            ' The cache is updated from the device's echo, not from sno, so it holds what the
            ' device reported after the write.
            m_SerialNumber.Read = ResponseRW.Substring(10, 20)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same shape as SerialNumberRead but with the HN command, except that blank fields are stored
    ''' as they arrive, without the dash placeholder.
    ''' </summary>
    Public Overrides Function ManufactureNumberRead() As Integer

        Try
            m_ManufactureNumber.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "HN"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_ManufactureNumber.Read = ResponseRW.Substring(10, 20)

            Return 0
        Catch ex As Exception

            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Mirrors SerialNumberWrite for HN, including the 20-character padding and the echo-verified
    ''' retries with at most MaxRetry + 1 sends.
    ''' </summary>
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "HN"
            Dim RW As String = "W"
            Dim Atm As String = sno.PadRight(20)
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer = 1

            Dim Ret As Integer

TryAgain:

            Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            If Atm = ResponseRW.Substring(10, Atm.Length) Then
                GoTo RetVal
            End If

            If RetryCount > g_Setting.MaxRetry Then
                Return -5
            End If

            RetryCount += 1
            GoTo TryAgain
RetVal:
            m_ManufactureNumber.Read = ResponseRW.Substring(10, 20)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Fills all 128 slots of m_UserID.Read.List by sending one read per index, addressed by two
    ''' hex digits: 10 becomes "0A" and 127 becomes "7F". The first nonzero send result stops the
    ''' loop and is returned, leaving lower slots refreshed and higher slots holding whatever they
    ''' had before.
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XZ"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""
            Dim Ret As Integer
            For i As Integer = 0 To 127
                Atm = Hex(i).PadLeft(2, "0")
                Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
                If Ret <> 0 Then Return Ret
                ' As in the write form "0A,name", offset 13 skips the two index characters and the
                ' comma that start at offset 10, leaving the 16-character entry.
                m_UserID.Read.List(i) = ResponseRW.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends "**" in place of a slot index and stores the 16-character entry in m_User instead of
    ''' the list.
    ''' </summary>
    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XZ"
            Dim RW As String = "R"
            Dim Atm As String = "**"
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_User = ResponseRW.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes lst(0) onward to slots 0, 1, 2 and so on, in order, each as "index,name" with the
    ''' name padded to 16. For example, slot 3 with "AB" sends "03,AB" followed by 14 spaces. Each
    ''' slot gets its own retry budget because RetryCount is reset per entry. A slot whose echo
    ''' never matches ends the whole call with -5, and the slots before it stay written.
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XZ"
            Dim RW As String = "W"
            Dim Atm As String
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer
            Dim Ret As Integer
            For i As Integer = 0 To (lst.Length - 1)
                Atm = Hex(i).PadLeft(2, "0") & "," & lst(i).PadRight(16)
                RetryCount = 1
                ' Same echo comparison and retry limit as the single-value writes, written as a
                ' loop instead of GoTo.
                Do
                    Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
                    If Ret <> 0 Then Return Ret
                    If Atm = ResponseRW.Substring(10, Atm.Length) Then
                        Exit Do
                    End If
                    If RetryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    RetryCount += 1
                Loop
                m_UserID.Read.List(i) = ResponseRW.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Single-shot write to the "**" entry. Unlike the list overload there is no echo comparison,
    ''' so m_User holds whatever the device returned at offset 13.
    ''' </summary>
    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XZ"
            Dim RW As String = "W"
            Dim Atm As String = "**," & user.PadRight(16, " ")
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_User = ResponseRW.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same per-slot hex-indexed read as UserIDRead, but with XS into m_StationID.Read.List.
    ''' Exceptions are also written to g_AppLog before -9 is returned.
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XS"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""
            Dim Ret As Integer
            For i As Integer = 0 To 127
                Atm = Hex(i).PadLeft(2, "0")
                ' Resets the buffer before each send so that no text from the previous slot is
                ' left in it.
                ResponseRW = ""
                Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

                If Ret <> 0 Then Return Ret
                m_StationID.Read.List(i) = ResponseRW.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the "**" entry into m_Station, like the single-entry UserIDRead overload, but also
    ''' logs exceptions to g_AppLog.
    ''' </summary>
    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XS"
            Dim RW As String = "R"
            Dim Atm As String = "**"
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_Station = ResponseRW.Substring(13, 16)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' List write for XS with the same per-slot padding, echo check and per-slot RetryCount reset
    ''' as UserIDWrite.
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal lst() As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XS"
            Dim RW As String = "W"
            Dim Atm As String
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer
            Dim Ret As Integer
            For i As Integer = 0 To (lst.Length - 1)
                Atm = Hex(i).PadLeft(2, "0") & "," & lst(i).PadRight(16)
                RetryCount = 1
                Do
                    Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
                    If Ret <> 0 Then Return Ret
                    If Atm = ResponseRW.Substring(10, Atm.Length) Then
                        Exit Do
                    End If
                    If RetryCount > g_Setting.MaxRetry Then
                        Return -5
                    End If
                    RetryCount += 1
                Loop
                m_StationID.Read.List(i) = ResponseRW.Substring(13, 16)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Unverified single write of the "**" entry for XS, mirroring the single-user UserIDWrite
    ''' overload.
    ''' </summary>
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XS"
            Dim RW As String = "W"
            Dim Atm As String = "**," & Station.PadRight(16, " ")
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_Station = ResponseRW.Substring(13, 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property SPENo() As BaseCommunication.StructureCommandResponse9
        Get
            Return m_SPENo
        End Get
    End Property

    ''' <summary>
    ''' Reads a 10-character field at offset 10 and stores it trimmed, which removes the padding
    ''' added by SPENoWrite. Read is not cleared first, so a failed call keeps the previous value.
    ''' </summary>
    Public Function SPENoRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "BS"
            Dim RW As String = "R"
            Dim Formula As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Formula, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_SPENo.Read = ResponseRW.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Pads speno to 10 characters to fill the field. There is no echo check: the trimmed reply is
    ''' cached directly.
    ''' </summary>
    Public Function SPENoWrite(ByVal speno As String) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "BS"
            Dim RW As String = "W"
            Dim Formula As String = speno.PadRight(10, " ")
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Formula, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_SPENo.Read = ResponseRW.Substring(10, 10).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Only the single character at offset 10 is used, and only when IsNumericComma accepts it.
    ''' Otherwise Read stays Nothing even though the method returns 0, so callers must check Read as
    ''' well as the return code.
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer

        Try
            m_Destination.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "UJ"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            If IsNumericComma(ResponseRW.Substring(10, 1)) = True Then m_Destination.Read = ResponseRW.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' language is converted to its decimal text (2 becomes "2"), and the echo is compared over
    ''' that whole text. Only the first echoed character is cached, matching the one-character read
    ''' in DestinationRead.
    ''' </summary>
    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "UJ"
            Dim RW As String = "W"
            Dim Atm As String = language
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer = 1

TryAgain:
            ' Ret is declared after the label, so each GoTo TryAgain runs the send again and
            ' reassigns Ret on every pass.
            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            If Atm = ResponseRW.Substring(10, Atm.Length) Then
                GoTo RetVal
            End If

            If RetryCount > g_Setting.MaxRetry Then
                Return -5
            End If

            RetryCount += 1
            GoTo TryAgain
RetVal:
            m_Destination.Read = ResponseRW.Substring(10, 1)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' The backlight value arrives as two hex digits and is converted using the &amp;H prefix, so
    ''' "1E" becomes 30. Non-hex text throws, giving -9 with Read left Nothing.
    ''' </summary>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        Try
            m_LCDBacklightTime.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XT"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_LCDBacklightTime.Read = CInt("&H" & ResponseRW.Substring(10, 2))
            Return 0
        Catch ex As Exception

            Return -9
        End Try
    End Function

    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "XT"
            Dim RW As String = "W"
            ' Encodes time as hex padded to at least two digits: 5 becomes "05" and 30 becomes
            ' "1E". Only values 0 to 255 fit the two digits that are read back after the echo
            ' matches.
            Dim Atm As String = Hex(time).PadLeft(2, "0")
            Dim ResponseRW As String = ""
            Dim RetryCount As Integer = 1

TryAgain:
            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            If Atm = ResponseRW.Substring(10, Atm.Length) Then
                GoTo RetVal
            End If

            If RetryCount > g_Setting.MaxRetry Then
                Return -5
            End If

            RetryCount += 1
            GoTo TryAgain
RetVal:
            ' The cached number is parsed from the echo rather than taken from time. When time
            ' fits in two hex digits, it equals time.
            m_LCDBacklightTime.Read = CInt("&H" & ResponseRW.Substring(10, 2).Trim)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property HCLongLife() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_HCLongLife
        End Get
    End Property

    ''' <summary>
    ''' Reads one decimal digit at offset 10. CInt throws on anything else, which returns -9 with
    ''' Read left Nothing.
    ''' </summary>
    Public Function HCLongLifeRead() As Integer
        Try
            m_HCLongLife.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "GT"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_HCLongLife.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' dat is sent as its decimal text with no echo check or retry. The cache takes the digit the
    ''' device replies with, not dat itself.
    ''' </summary>
    Public Function HCLongLifeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "GT"
            Dim RW As String = "W"
            Dim Atm As String = dat
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_HCLongLife.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property HCLongLifeDisp() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_HCLongLifeDisp
        End Get
    End Property

    ''' <summary>
    ''' Same one-digit read as the other settings, except that a -3 from the send routine sets Read
    ''' to -1 before that code is returned. This lets callers tell that result apart from other
    ''' failures, which leave Read as Nothing.
    ''' </summary>
    Public Function HCLongLifeDispRead() As Integer
        Try
            m_HCLongLifeDisp.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "GY"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then
                If Ret = -3 Then
                    m_HCLongLifeDisp.Read = -1
                End If
                Return Ret
            End If

            m_HCLongLifeDisp.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' One-digit write for GY with no echo comparison. On a nonzero send result the cache is left
    ''' as it was.
    ''' </summary>
    Public Function HCLongLifeDispWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "GY"
            Dim RW As String = "W"
            Dim Atm As String = dat
            Dim ResponseRW As String = ""
            Dim Ret As Integer

            Ret = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")

            If Ret <> 0 Then Return Ret

            m_HCLongLifeDisp.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property LELType() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_LELType
        End Get
    End Property
    ''' <summary>
    ''' One-digit read for LJ. Read is cleared before sending, so a failed call never leaves an
    ''' earlier value in place.
    ''' </summary>
    Public Function LELTypeRead() As Integer
        Try
            m_LELType.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "LJ"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_LELType.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' One-digit write for LJ with no echo comparison. A multi-digit dat is sent in full, but only
    ''' the first character of the reply is cached.
    ''' </summary>
    Public Function LELTypeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "LJ"
            Dim RW As String = "W"
            Dim Atm As String = dat
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_LELType.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property HCmode() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_HCmode
        End Get
    End Property
    ''' <summary>
    ''' Same one-digit read pattern for LK. A non-digit at offset 10 makes CInt throw and the method
    ''' return -9.
    ''' </summary>
    Public Function HCmodeRead() As Integer
        Try
            m_HCmode.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "LK"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_HCmode.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' LK write following the LELTypeWrite pattern: decimal text out, first reply digit cached, no
    ''' retry.
    ''' </summary>
    Public Function HCmodeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "LK"
            Dim RW As String = "W"
            Dim Atm As String = dat
            Dim ResponseRW As String = ""

            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret

            m_HCmode.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property SpanDisp() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_SpanDisp
        End Get
    End Property

    ''' <summary>
    ''' One-digit read for PN into m_SpanDisp, clearing Read first like the other setting readers.
    ''' </summary>
    Public Function SpanDispRead() As Integer
        Try
            m_SpanDisp.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "PN"
            Dim RW As String = "R"
            Dim Atm As String = ""
            Dim ResponseRW As String = ""
            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret
            m_SpanDisp.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' One-digit write for PN. A nonzero send result is returned unchanged and the cache is left
    ''' untouched in that case.
    ''' </summary>
    Public Function SpanDispWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Command As String = "PN"
            Dim RW As String = "W"
            Dim Atm As String = dat
            Dim ResponseRW As String = ""
            Dim Ret As Integer = MakeCmdStrAndSendCmdStr(Command, RW, Atm, EOT, ResponseRW, 10, "02")
            If Ret <> 0 Then Return Ret
            m_SpanDisp.Read = CInt(ResponseRW.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


End Class
