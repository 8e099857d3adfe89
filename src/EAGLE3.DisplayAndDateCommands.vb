' Implements the EAGLE3 device commands for a valve/pump write, the flow threshold read, display
' inversion and contrast, the EB flag, date format, the real-time clock and gas table entries.
' Each method sets m_CommTimeOut and builds a two-letter command with an "R" or "W" subcommand and
' a data string. It sends these through MakeCmdStrAndSendCmdStr and parses the reply from
' character 10 onward into a backing field that a property exposes. Every method returns 0 on
' success, passes through any nonzero code from the send unchanged, and returns -9 after logging
' an exception. EBWrite alone also returns -5 when its echo check runs out of retries.
Option Strict Off
Option Explicit On



Partial Public Class EAGLE3
    Inherits DockingE2.BaseDevice

    ''' <summary>
    ''' Sends value and LoHi as comma-separated decimal text, for example 3 and 1 become "3,1", then
    ''' stores the single reply character as the new read state.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "BP"
            Dim strSubCmd As String = "W"
            Dim strData As String = CStr(value) & "," & CStr(LoHi)
            Dim strResp As String = ""

            ' A nonzero send result goes back to the caller as is, so the caller can tell a
            ' transport failure from the -9 parse or exception result.
            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "01")
            If retch <> 0 Then
                Return retch
            End If
            ' Trim lets a space pad pass, but a blank or non-digit character makes CInt throw,
            ' which ends in the Catch and a return of -9.
            m_BalvePomp.Read = CInt(strResp.Substring(10, 1).Trim)

            Return 0
        Catch exp As Exception
            ' Any failure is caught here, such as a reply shorter than the offset plus length so
            ' that Substring throws, or text that will not convert.
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    Public ReadOnly Property FlowValueThreshold As DockingE2.BaseCommunication.StructureCommandResponse21
        Get
            Return m_FlowValueThreshold
        End Get
    End Property
    ''' <summary>
    ''' Clears both Read and OptRead before sending, so a failed call leaves zeros instead of an
    ''' earlier reading, and only Read is ever filled from the reply.
    ''' </summary>
    Public Function FlowValueThresholdRead() As Integer
        Try
            m_FlowValueThreshold.Read = 0
            m_FlowValueThreshold.OptRead = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "CP"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If

            ' The threshold takes up to four reply characters; if they are all blank Read stays 0
            ' instead of throwing in CInt.
            Dim dat As String = strResp.Substring(10, 4).Trim
            If dat <> "" Then
                m_FlowValueThreshold.Read = CInt(dat)
            End If

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function


#Region " Real Time Clock "

#End Region

#Region " cmdU5 "
    Public Property cmdU5() As DockingE2.BaseCommunication.ResponseByte
        Get
            Return m_U5
        End Get
        Set(ByVal Value As DockingE2.BaseCommunication.ResponseByte)
            m_U5 = Value
        End Set
    End Property
    ''' <summary>
    ''' Clears R first, so any failed read leaves 0 in the cached value.
    ''' </summary>
    Public Function LCDInverseRead() As Integer
        Try

            m_U5.R = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "U5"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' The reply holds one hexadecimal digit, so "A" gives 10 and "F" gives 15.
            m_U5.R = CInt("&H" & strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the value as hexadecimal and then caches the device's echoed digit rather than the
    ''' argument itself.
    ''' </summary>
    Public Function LCDInverseWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "U5"
            Dim strSubCmd As String = "W"
            ' Hex(10) gives "A", but a value above 15 gives two digits, for example Hex(26) is
            ' "1A", and only the first returned character is read back.
            Dim strData As String = Hex(dat)
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            m_U5.R = CInt("&H" & strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

#End Region

#Region "contrast"
    Public Property contrast() As Integer
        Get
            Return m_contrast
        End Get
        Set(ByVal Value As Integer)
            m_contrast = Value
        End Set
    End Property
    ''' <summary>
    ''' Does not reset m_contrast first, so after a failure the property still holds the last good
    ''' value.
    ''' </summary>
    Friend Function contrastRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "UL"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' Two reply characters are read as a decimal number, for example "07" gives 7.
            m_contrast = CInt(strResp.Substring(10, 2))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Sends the contrast as two decimal digits and caches the two digits echoed in the reply.
    ''' </summary>
    Friend Function contrastWrite(ByVal dat As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "UL"
            Dim strSubCmd As String = "W"
            ' A one-digit value is padded, so 5 becomes "05"; a value of 100 or more stays three
            ' digits while only two are read back.
            Dim strData As String = CStr(dat).PadLeft(2, "0"c)
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            m_contrast = CInt(strResp.Substring(10, 2))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try

    End Function
#End Region

#Region "cmdEB "
    Public Property cmdEB() As DockingE2.BaseCommunication.ResponseByte
        Get
            Return m_EB
        End Get
        Set(ByVal Value As DockingE2.BaseCommunication.ResponseByte)
            m_EB = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the EB flag as a single decimal digit into R, which is cleared to 0 beforehand.
    ''' </summary>
    Public Function EBRead() As Integer
        Try

            m_EB.R = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "EB"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' CByte accepts only a numeric character here; anything else throws and the method
            ' returns -9.
            m_EB.R = CByte(strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other writes, this one resends until the reply echoes the data that was sent.
    ''' </summary>
    Public Function EBWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "EB"
            Dim strSubCmd As String = "W"
            Dim strData As String = CStr(isOn)
            Dim strResp As String = ""

            ' i counts the attempts, so the loop sends at most MaxRetry + 1 times; with MaxRetry 2
            ' the third mismatch returns -5.
            Dim i As Integer = 1
            Do
                Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
                If retch <> 0 Then
                    Return retch
                End If
                ' The echo check compares as many reply characters as were sent, so a two-digit
                ' isOn is checked in full even though only one digit is cached below.
                If strData = strResp.Substring(10, strData.Length) Then
                    Exit Do
                End If
                ' With MaxRetry 0 a single mismatched reply is enough to give -5.
                If i > g_Setting.MaxRetry Then
                    Return -5
                End If
                i += 1
            Loop
            m_EB.R = CByte(strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "cmdUW"
    Public ReadOnly Property DateFormat() As DockingE2.BaseCommunication.StructureCommandResponse4
        Get
            Return m_DateFormat
        End Get
    End Property

    ''' <summary>
    ''' Reads a single decimal digit for the date format, after resetting Read to 0.
    ''' </summary>
    Public Function DateFormatRead() As Integer
        Try
            m_DateFormat.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "UW"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' Only the first data character counts, so the format code must be one digit.
            m_DateFormat.Read = CInt(strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the format as decimal text and caches the digit the device echoes back.
    ''' </summary>
    Public Function DateFormatWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "UW"
            Dim strSubCmd As String = "W"
            Dim strData As String = CStr(dat)
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            m_DateFormat.Read = CInt(strResp.Substring(10, 1))

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "cmdHC"
    ''' <summary>
    ''' Reads twelve clock characters and converts them with yyMMddHHmmss2DateTime.
    ''' </summary>
    Public Overrides Function DateTimeRead() As Integer
        Try
            ' Puts in a fixed reset value first, so a failed read leaves that value and not a
            ' stale time.
            m_DateTime.Read = New Date(630901440000000000L)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "HC"
            Dim strSubCmd As String = "R"
            Dim strData As String = ""
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' The twelve characters are two digits each for year, month, day, hour, minute and
            ' second.
            Dim dat As String = strResp.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(dat)

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the given time and, on success, caches it as Read; the reply is checked only through
    ''' the send result.
    ''' </summary>
    Public Overrides Function DateTimeWrite(ByVal dateTimeData As Date) As Integer
        Try
            ' Write is cleared to DateTime.MinValue and is not set again in this method.
            m_DateTime.Write = New Date(0)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "HC"
            Dim strSubCmd As String = "W"
            ' Format gives two-digit fields with a two-digit year, so the century of dateTimeData
            ' is not sent.
            Dim strData As String = Format(dateTimeData, "yyMMddHHmmss")
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' The cached time is parsed back from the sent string, so it matches what was sent to
            ' the seconds and drops fractions of a second.
            Dim dat As String = strData
            m_DateTime.Read = yyMMddHHmmss2DateTime(dat)

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "cmdL9"
#Region "   Structures"
#End Region

    ''' <summary>
    ''' Maps indexes 0 to 6 onto the seven L9 tables; any other index falls through both Selects, so
    ''' Get returns the type's default value and Set has no effect.
    ''' </summary>
    Default Public Property cmdL9(ByVal Idx As Integer) As EAGLE3.ResponseL9
        Get
            Select Case Idx
                Case 0
                    Return m_L9F1
                Case 1
                    Return m_L9F2
                Case 2
                    Return m_L9F3
                Case 3
                    Return m_L9F4
                Case 4
                    Return m_L9F5
                Case 5
                    Return m_L9F6
                Case 6
                    Return m_L9F7
            End Select
        End Get
        Set(ByVal Value As EAGLE3.ResponseL9)
            Select Case Idx
                Case 0
                    m_L9F1 = Value
                Case 1
                    m_L9F2 = Value
                Case 2
                    m_L9F3 = Value
                Case 3
                    m_L9F4 = Value
                Case 4
                    m_L9F5 = Value
                Case 5
                    m_L9F6 = Value
                Case 6
                    m_L9F7 = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Reads one gas-table entry, chosen by Gas and entry number no, and stores it in the table and
    ''' slot that the reply names.
    ''' </summary>
    Public Function GasTableRead(ByVal Gas As Integer, ByVal no As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim strCmd As String = "L9"
            Dim strSubCmd As String = "R"
            ' Gas is two decimal digits and no is four hexadecimal digits, so Gas 1 and no 26 give
            ' "01,001A".
            Dim strData As String = CStr(Gas).PadLeft(2, "0"c) & "," & Hex(no).PadLeft(4, "0"c) '"01,0000"
            Dim strResp As String = ""

            Dim retch As Integer = MakeCmdStrAndSendCmdStr(strCmd, strSubCmd, strData, CHAR_EOT, strResp, 10, "02")
            If retch <> 0 Then
                Return retch
            End If
            ' Cuts the last four reply characters before splitting, so they are not joined onto
            ' the last ratio field.
            strResp = Mid(strResp, 1, Len(strResp) - 4)
            Dim dat As String() = Split(strResp, ",")
            ' Field 2 of the reply is the decimal table index (0-6) and field 3 is the hexadecimal
            ' entry index, for example "001A" is 26.
            Dim idx As Integer = CInt(dat(2))
            Dim gidx As UShort = CUShort("&H" & dat(3))

            ' ReDim Preserve sets the list's upper bound to gidx, so reading entries in rising
            ' order keeps the earlier ones, while reading a lower number later shrinks the list
            ' and drops the higher ones.
            Select Case idx
                Case 0
                    ReDim Preserve m_L9F1.R.List(gidx)
                Case 1
                    ReDim Preserve m_L9F2.R.List(gidx)
                Case 2
                    ReDim Preserve m_L9F3.R.List(gidx)
                Case 3
                    ReDim Preserve m_L9F4.R.List(gidx)
                Case 4
                    ReDim Preserve m_L9F5.R.List(gidx)
                Case 5
                    ReDim Preserve m_L9F6.R.List(gidx)
                Case 6
                    ReDim Preserve m_L9F7.R.List(gidx)
            End Select
            ' Goes through the indexed property, so the same 0-6 mapping picks the table; fields 4
            ' and 5 are names, and fields 6 to 8 are hexadecimal ratios parsed as unsigned values.
            With Me.cmdL9(idx).R
                .List(gidx).GasName3 = dat(4)
                .List(gidx).GasName = dat(5)

                .List(gidx).ratioISO = CUInt("&H" & dat(6))
                .List(gidx).ratioIEC = CUInt("&H" & dat(7))
                .List(gidx).ratioSTN = CUInt("&H" & dat(8))
            End With

            Return 0
        Catch exp As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Return -9
        End Try
    End Function


#End Region

#Region "cmdBL"
#End Region

#Region "LeakType"
    'LeakType Test 2013 0516
#End Region


End Class
