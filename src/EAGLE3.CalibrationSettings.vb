' Reads and writes calibration-related settings on the device through one shared send routine.
' Each method builds a two-letter command with method R or W, sends it through
' MakeCmdStrAndSendCmdStr and parses the reply starting at character index 10 into a member field.
' Writes resend until the device echoes back the same payload, with the retry limit taken from
' g_Setting.MaxRetry. Each method first sets m_CommTimeOut from g_Setting.TimeOutA, and any
' exception is logged and returned as NackSystemError. LastBumpRead falls back to copying m_SO,
' which LastCalibrationRead fills, so the fallback only holds device data after
' LastCalibrationRead has succeeded.
Option Strict Off
Option Explicit On

Imports SDM.SystemConfig
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Sends BO R and fills m_BO with the CAT unit and seven channels of Hi and Lo records. If the
    ''' command fails, the record is copied from m_SO instead. In both cases the method returns
    ''' NoError, so callers cannot tell from the result which source was used.
    ''' </summary>
    Public Overrides Function LastBumpRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdPro As String = "BO", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""
            Dim I As Integer, nRet As Integer
            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")
            ' The last four characters are removed only on success, so that the final
            ' comma-separated field does not carry the reply trailer.
            If nRet = CommandResponseState.NoError Then CmdReceive = Mid(CmdReceive, 1, Len(CmdReceive) - 4)

            ' Split runs on both paths, but its result is used only in the success branch.
            Dim Temp As Array = Split(CmdReceive, ",")
            ' On a failed command, every field of all seven channels is copied from the last
            ' calibration record, so m_BO ends up mirroring m_SO.
            If nRet <> CommandResponseState.NoError Then
                m_BO.R.CATunit = m_SO.R.CATunit
                For I = 0 To 6
                    m_BO.R.Ch(I).Hi.Dates = m_SO.R.Ch(I).Hi.Dates
                    m_BO.R.Ch(I).Hi.Before.RangeStr = m_SO.R.Ch(I).Hi.Before.RangeStr           ' Span
                    m_BO.R.Ch(I).Hi.Before.Data = m_SO.R.Ch(I).Hi.Before.Data                   ' Span value
                    m_BO.R.Ch(I).Hi.After.RangeStr = m_SO.R.Ch(I).Hi.After.RangeStr
                    m_BO.R.Ch(I).Hi.After.Data = m_SO.R.Ch(I).Hi.After.Data
                    m_BO.R.Ch(I).Lo.Dates = m_SO.R.Ch(I).Lo.Dates
                    m_BO.R.Ch(I).Lo.Before.RangeStr = m_SO.R.Ch(I).Lo.Before.RangeStr       ' Zero
                    m_BO.R.Ch(I).Lo.Before.Data = m_SO.R.Ch(I).Lo.Before.Data
                    m_BO.R.Ch(I).Lo.After.RangeStr = m_SO.R.Ch(I).Lo.After.RangeStr
                    m_BO.R.Ch(I).Lo.After.Data = m_SO.R.Ch(I).Lo.After.Data
                Next


            Else
                ' Each channel takes six consecutive fields after index 2: Hi date, Hi before, Hi
                ' after, Lo date, Lo before and Lo after. For example, channel 2 starts at
                ' Temp(2*6+3)=Temp(15), and its Lo after is Temp(20). The highest index read is
                ' 6*6+8=44, so a reply with fewer than 45 fields throws and ends as
                ' NackSystemError.
                Dim recLen As Integer = 6
                m_BO.R.CATunit = Temp(2)
                For I = 0 To 6
                    m_BO.R.Ch(I).Hi.Dates = yyMMddHHmmss2DateTime(Temp(I * recLen + 3))
                    ' Mid is 1-based. The first character of a value field goes to RangeStr and
                    ' the remainder to Data, so a field "A123" gives RangeStr "A" and Data "123".
                    m_BO.R.Ch(I).Hi.Before.RangeStr = Mid(Temp(I * recLen + 4), 1, 1)
                    m_BO.R.Ch(I).Hi.Before.Data = Mid(Temp(I * recLen + 4), 2)
                    m_BO.R.Ch(I).Hi.After.RangeStr = Mid(Temp(I * recLen + 5), 1, 1)
                    m_BO.R.Ch(I).Hi.After.Data = Mid(Temp(I * recLen + 5), 2)

                    m_BO.R.Ch(I).Lo.Dates = yyMMddHHmmss2DateTime(Temp(I * recLen + 6))
                    m_BO.R.Ch(I).Lo.Before.RangeStr = Mid(Temp(I * recLen + 7), 1, 1)
                    m_BO.R.Ch(I).Lo.Before.Data = Mid(Temp(I * recLen + 7), 2)
                    m_BO.R.Ch(I).Lo.After.RangeStr = Mid(Temp(I * recLen + 8), 1, 1)
                    m_BO.R.Ch(I).Lo.After.Data = Mid(Temp(I * recLen + 8), 2)
                Next
            End If

            Return CommandResponseState.NoError
        Catch Ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, Ex.Message + vbCrLf + Ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Sends SC R. Read is reset to 0 first, so a failed command or an ACK-only reply leaves 0 in
    ''' place.
    ''' </summary>
    Public Overrides Function CalibrationIntervalRead() As Integer
        Try
            m_CalibrationInterval.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "SC", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            ' An ACK at the first payload position means the device sent no value. Otherwise four
            ' hex digits are parsed, so "001E" becomes &H001E = 30. A reply shorter than 14
            ' characters throws and is caught.
            If CmdReceive.Substring(10, 1) <> ACK Then
                m_CalibrationInterval.Read = CInt("&H" + CmdReceive.Substring(10, 4))
            End If

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Writes the interval as four upper-case hex digits, so 30 becomes "1E" and then "001E".
    ''' PadLeft never truncates, so a value above &amp;HFFFF sends more than four digits.
    ''' </summary>
    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "SC", CmdMeth As String = "W"
            Dim CmdSend As String = Hex(calibrationPeriod).PadLeft(4, "0"c)
            Dim CmdReceive As String = ""
            Dim i As Integer

            i = 1
            ' i starts at 1 and is tested only after a mismatching echo, so the command is sent up
            ' to MaxRetry+1 times. With MaxRetry = 3, the sends happen at i = 1, 2, 3 and 4, and
            ' the fourth mismatch returns NackOutOfRange. A send error returns at once without
            ' retrying.
            Do

                nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

                If nRet <> CommandResponseState.NoError Then
                    Return nRet
                End If

                ' The echo is compared over exactly the length that was sent, starting at index
                ' 10.
                If CmdSend = CmdReceive.Substring(10, CmdSend.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return CommandResponseState.NackOutOfRange
                End If

                i += 1
            Loop

            ' Read is refreshed from the confirmed echo, so it matches the device without needing
            ' a separate read.
            m_CalibrationInterval.Read = CInt("&H" + CmdReceive.Substring(10, 4))

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Sends SD R and stores the single character at index 10, unless it is ACK. Read is cleared to
    ''' 0 beforehand, so a failure leaves 0.
    ''' </summary>
    Public Overrides Function CalibrationReminderRead() As Integer
        Try
            m_CalibrationReminder.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "SD", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            If CmdReceive.Substring(10, 1) <> ACK Then
                m_CalibrationReminder.Read = CmdReceive.Substring(10, 1)
            End If

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try

    End Function

    ''' <summary>
    ''' isOn is converted implicitly to its decimal text under Option Strict Off, so 1 is sent as
    ''' "1". The retry scheme is the same as in CalibrationIntervalWrite.
    ''' </summary>
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "SD", CmdMeth As String = "W"
            Dim CmdSend As String = isOn
            Dim CmdReceive As String = ""
            Dim i As Integer

            i = 1
            Do

                nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

                If nRet <> CommandResponseState.NoError Then
                    Return nRet
                End If

                If CmdSend = CmdReceive.Substring(10, CmdSend.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return CommandResponseState.NackOutOfRange
                End If

                i += 1
            Loop

            ' Only the first echoed character is stored, although the comparison above checks the
            ' full sent length.
            m_CalibrationReminder.Read = CmdReceive.Substring(10, 1)
            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Sends SM R. The single payload character is trimmed before storing, so a space becomes an
    ''' empty string. ACK leaves the reset value 0.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        Try
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "SM", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            If CmdReceive.Substring(10, 1) <> ACK Then
                m_CalibrationPeriodCheckMethod.Read = CmdReceive.Substring(10, 1).Trim
            End If

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Sends the check method as decimal text with the same echo-and-retry loop as the other
    ''' writes. The confirmed character is then trimmed into Read.
    ''' </summary>
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA


            Dim nRet As Integer
            Dim CmdPro As String = "SM", CmdMeth As String = "W"
            Dim CmdSend As String = checkMethod
            Dim CmdReceive As String = ""
            Dim i As Integer

            i = 1
            Do

                nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

                If nRet <> CommandResponseState.NoError Then
                    Return nRet
                End If

                If CmdSend = CmdReceive.Substring(10, CmdSend.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return CommandResponseState.NackOutOfRange
                End If

                i += 1
            Loop

            m_CalibrationPeriodCheckMethod.Read = CmdReceive.Substring(10, 1).Trim
            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function

    ''' <summary>
    ''' Exposes m_SW, which SWRead and SWWrite fill with one byte per channel.
    ''' </summary>
    Public Property cmdSW() As ResponseByteChCmd
        Get
            Return m_SW
        End Get
        Set(ByVal Value As ResponseByteChCmd)
            m_SW = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends SW R. The reply packs one digit per channel at consecutive positions from index 10, so
    ''' channel 0 is at 10 and channel 1 at 11. A non-digit or a short reply throws and is caught as
    ''' NackSystemError.
    ''' </summary>
    Public Function SWRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdPro As String = "SW", CmdMeth As String = "R", CmdSend As String = ""
            Dim CmdReceive As String = "", nRet As Integer, CH As Integer

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")
            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            For CH = 0 To SensorCmd7Count - 1
                m_SW.R.Ch(CH) = CByte(CInt(CmdReceive.Substring(10 + CH, 1)))
            Next

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try

    End Function
    ''' <summary>
    ''' Sends the first SensorCmd7Count values as a comma-separated list, so {1,0,2} becomes
    ''' "1,0,2". An array shorter than SensorCmd7Count throws before anything is sent. Unlike the
    ''' other writes, this one sends only once and does not compare the echo.
    ''' </summary>
    Public Function SWWrite(ByVal sensorPlusOne As Integer()) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdPro As String = "SW", CmdMeth As String = "W", CmdSend As String = ""
            Dim CmdReceive As String = "", nRet As Integer, CH As Integer
            Dim separator As String = ""

            For CH = 0 To SensorCmd7Count - 1
                CmdSend &= separator & sensorPlusOne(CH)
                separator = ","
            Next


            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")
            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            For CH = 0 To SensorCmd7Count - 1
                ' The echo is read over the same length as the sent list and split on commas
                ' again. This differs from the packed-digit layout used by SWRead, and each piece
                ' is stored through CInt and then CByte.
                m_SW.R.Ch(CH) = CByte(CInt(Split(CmdReceive.Substring(10, CmdSend.Length), ",")(CH)))
            Next

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try

    End Function

#Region "Response - SO - Last Calibration"
    ''' <summary>
    ''' Exposes m_SO, the last calibration record that LastBumpRead copies when its own read fails.
    ''' </summary>
    Public Property cmdSO() As ResponseSBO_E3
        Get
            Return m_SO
        End Get
        Set(ByVal value As ResponseSBO_E3)
            m_SO = value
        End Set
    End Property
    ''' <summary>
    ''' Sends SO R and parses the reply with the same CAT unit and six-fields-per-channel layout as
    ''' LastBumpRead. On a send error it returns at once and leaves m_SO unchanged.
    ''' </summary>
    Public Overrides Function LastCalibrationRead() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdPro As String = "SO", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""
            Dim I As Integer, nRet As Integer
            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            ' Removes the four-character trailer before splitting, so the last Lo after field
            ' holds only its value. A reply shorter than four characters makes Mid throw.
            CmdReceive = Mid(CmdReceive, 1, Len(CmdReceive) - 4)
            Dim Temp As Array = Split(CmdReceive, ",")

            Dim recLen As Integer = 6
            m_SO.R.CATunit = Temp(2)
            For I = 0 To 6
                m_SO.R.Ch(I).Hi.Dates = yyMMddHHmmss2DateTime(Temp(I * recLen + 3))
                m_SO.R.Ch(I).Hi.Before.RangeStr = Mid(Temp(I * recLen + 4), 1, 1)
                m_SO.R.Ch(I).Hi.Before.Data = Mid(Temp(I * recLen + 4), 2)
                m_SO.R.Ch(I).Hi.After.RangeStr = Mid(Temp(I * recLen + 5), 1, 1)
                m_SO.R.Ch(I).Hi.After.Data = Mid(Temp(I * recLen + 5), 2)

                m_SO.R.Ch(I).Lo.Dates = yyMMddHHmmss2DateTime(Temp(I * recLen + 6))
                m_SO.R.Ch(I).Lo.Before.RangeStr = Mid(Temp(I * recLen + 7), 1, 1)
                m_SO.R.Ch(I).Lo.Before.Data = Mid(Temp(I * recLen + 7), 2)
                m_SO.R.Ch(I).Lo.After.RangeStr = Mid(Temp(I * recLen + 8), 1, 1)
                m_SO.R.Ch(I).Lo.After.Data = Mid(Temp(I * recLen + 8), 2)
            Next
            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
#End Region

#Region "Response - AP - Alarm Pattern"
    ''' <summary>
    ''' Sends AP R. The single payload character is stored unless it is ACK; after a reset to 0, a
    ''' failure or an ACK-only reply leaves 0.
    ''' </summary>
    Public Overrides Function AlarmPatternRead() As Integer
        Try
            m_AlarmPattern.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "AP", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            If CmdReceive.Substring(10, 1) <> ACK Then
                m_AlarmPattern.Read = CmdReceive.Substring(10, 1)
            End If

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
    ''' <summary>
    ''' Writes the alarm pattern as decimal text using the shared echo-and-retry loop. Read is then
    ''' set from the first confirmed character.
    ''' </summary>
    Public Overrides Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "AP", CmdMeth As String = "W"
            Dim CmdSend As String = isOn
            Dim CmdReceive As String = ""
            Dim i As Integer

            i = 1
            Do

                nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

                If nRet <> CommandResponseState.NoError Then
                    Return nRet
                End If

                If CmdSend = CmdReceive.Substring(10, CmdSend.Length) Then
                    Exit Do
                End If

                If i > g_Setting.MaxRetry Then
                    Return CommandResponseState.NackOutOfRange
                End If

                i += 1
            Loop

            m_AlarmPattern.Read = CmdReceive.Substring(10, 1)

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function

#End Region

#Region "Response - AF - Alarm Function"
    ''' <summary>
    ''' Read-only access to m_AlarmFunction, which only AlarmFunctionRead updates.
    ''' </summary>
    Public ReadOnly Property AlarmFunction() As StructureCommandResponse4
        Get
            Return m_AlarmFunction
        End Get
    End Property
    ''' <summary>
    ''' Sends AF R and parses one hex digit at index 10, so "A" gives 10. Unlike the other readers,
    ''' there is no ACK test here, so any non-hex character throws and ends as NackSystemError with
    ''' Read still 0.
    ''' </summary>
    Public Function AlarmFunctionRead() As Integer
        Try
            m_AlarmFunction.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            Dim nRet As Integer
            Dim CmdPro As String = "AF", CmdMeth As String = "R"
            Dim CmdSend As String = "", CmdReceive As String = ""

            nRet = MakeCmdStrAndSendCmdStr(CmdPro, CmdMeth, CmdSend, CHAR_EOT, CmdReceive, 10, "02")

            If nRet <> CommandResponseState.NoError Then
                Return nRet
            End If

            m_AlarmFunction.Read = CInt("&H" + CmdReceive.Substring(10, 1))

            Return CommandResponseState.NoError
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CommandResponseState.NackSystemError
        End Try
    End Function
#End Region


End Class
