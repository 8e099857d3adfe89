' Drives the GW3 device's command set over the cradle link. Each command method sets m_CommTimeOut
' from g_Setting.TimeOutA. It then passes a two-letter command, a one-letter mode ("R", "W", "S",
' "E" or "C") and optional data to MakeCmdStrAndSendCmdStr, and parses fixed character positions
' of the reply into member fields. A non-zero send result is returned unchanged, and most methods
' map any exception to -9. Bump results are also copied into the m_SDMMailBump entries marked Yes.
' Log download runs in order: the flash dump is written to a file, ReadLog loads that file into
' the database in one transaction, and the device then returns to standby.
Option Strict Off
Option Explicit On
Imports DockingE2.General
Partial Public Class GW3
    Inherits BaseDevice



    ''' <summary>
    ''' Returns the text cached by the last successful JH read or write; the device is not queried
    ''' here.
    ''' </summary>
    Public ReadOnly Property WakeUpDate() As String
        Get
            WakeUpDate = m_WakeUpDate
        End Get
    End Property
    ''' <summary>
    ''' Sends JH in read mode and caches the 10 characters at reply index 10 as the wake-up date.
    ''' Send failures return their code, and a reply shorter than 20 characters throws and returns
    ''' -9.
    ''' </summary>
    Public Function WakeUpDateRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim sdat As String

            Dim cmd As String = "JH"
            Dim sttr As String
            Dim rcvt As String

            sttr = "R"
            sdat = ""
            rcvt = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret

            ' The reply is read from rcvt after the send; as in the other methods, the payload
            ' parsed here starts at character index 10.
            m_WakeUpDate = rcvt.Substring(10, 10)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends JH in write mode with dat as the data. It then caches the 10 characters the device
    ''' returns at index 10, so WakeUpDate reflects the device's reply rather than the argument.
    ''' </summary>
    Public Function WakeUpDateWrite(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim ret As Integer
            Dim sdat As String
            Dim revl As Integer

            Dim cmd As String = "JH"
            Dim sttr As String
            Dim rcvt As String

            sttr = "W"
            sdat = dat
            rcvt = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret

            m_WakeUpDate = rcvt.Substring(10, 10)
            Return CALIBRATION_OK

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Exposes the value cached by OnetouchRead or OnetouchWrite.
    ''' </summary>
    Public ReadOnly Property Onetouch() As Integer
        Get
            Onetouch = m_Onetouch
        End Get
    End Property
    ''' <summary>
    ''' Sends SE in read mode and takes two reply characters at index 10 as a hexadecimal byte.
    ''' </summary>
    Public Function OnetouchRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim sdat As String

            Dim cmd As String = "SE"
            Dim sttr As String
            Dim rcvt As String

            sttr = "R"
            sdat = ""
            rcvt = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret

            ' Prefixing "&H" lets the implicit conversion under Option Strict Off parse the two
            ' characters as hex, e.g. reply digits "1F" become 31; non-hex characters throw and
            ' return -9.
            m_Onetouch = "&H" & rcvt.Substring(10, 2)

            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the setting as two hex digits and caches the value the device echoes back in the same
    ''' hex form as OnetouchRead.
    ''' </summary>
    Public Function OnetouchWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim ret As Integer
            Dim sdat As String
            Dim revl As Integer

            Dim cmd As String = "SE"
            Dim sttr As String
            Dim rcvt As String

            sttr = "W"
            ' Hex gives uppercase digits without a prefix and PadLeft makes single digits two
            ' wide, e.g. 10 becomes "0A"; values above 255 give more than two characters.
            sdat = Hex(dat).PadLeft(2, "0"c)
            rcvt = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret

            m_Onetouch = "&H" & rcvt.Substring(10, 2)
            Return CALIBRATION_OK

        Catch ex As Exception
            Return -9
        End Try
    End Function

 

#Region "off()"
    ''' <summary>
    ''' Sends RO in write mode. It returns CALIBRATION_OK whenever the exchange succeeds, and
    ''' m_PowerOff.Write records whether the device acknowledged.
    ''' </summary>
    Public Overrides Function PowerOffWrite() As Integer

        Try
            Dim ret As Integer
            ' Clearing first means every early return, failed send or exception leaves the flag
            ' False.
            m_PowerOff.Write = False        'Powerをoffする前にfalseにする。

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd1 As String = "RO"
            Dim sttr, sdat, rcvt As String

            sttr = "W"
            sdat = ""
            rcvt = ""
            ret = MakeCmdStrAndSendCmdStr(cmd1, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret
            ' Only an ACK character at reply index 10 counts as accepted; any other character
            ' leaves the flag False.
            If rcvt.Substring(10, 1) = ACK Then
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If

            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "bump()"
    ''' <summary>
    ''' Has no body, so it sends nothing and returns the Integer default 0.
    ''' </summary>
    Public Overrides Function BumpExec() As Integer

    End Function

    ''' <summary>
    ''' Runs a D2 bump exchange. The request is the cradle serial padded to 20 characters, the bump
    ''' threshold as a two-wide integer, and one 8-character field per sensor. The reply supplies
    ''' per-sensor judge characters, readings and a timestamp, and each is also copied to
    ''' m_SDMMailBump for sensors marked Yes.
    ''' </summary>
    Public Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret, revl, I As Integer
            Dim strtr As String
            Dim sdat As String
            Dim stdat, strcv, strcv2, rcvt As String

            Dim cmd1 As String = "D2"
            Dim sttr As String = "W"

            ' CType to Integer rounds the threshold, e.g. 49.6 becomes " 50" after PadLeft(2) is
            ' applied to "50"; values of three digits are not truncated.
            strtr = Cradle.SerialNumber.Read.PadRight(20) _
            & "," & CType(g_Setting.BumpTestThreshold, Integer).ToString.PadLeft(2)
            stdat = ""
            strcv = ""
            rcvt = ""

            ' sensorValue must hold at least SensorCmdCount entries; a shorter array throws and
            ' returns -9.
            For I = 0 To SensorCmdCount - 1
                ' -1 marks a sensor without a value and is sent as eight asterisks.
                If sensorValue(I) = -1 Then
                    stdat = stdat & strcv & "*".PadRight(8, "*"c)
                Else
                    strcv2 = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(I), m_Point.Read.Point(I), 8)
                    stdat = stdat & strcv & strcv2
                    If strcv2 <> "*****" Then m_SDMMailBump(I).Yes = True
                End If

                ' The separator is empty for the first sensor and a comma afterwards, so fields
                ' are comma-joined without a leading comma; after the loop it is "," and joins the
                ' threshold to the sensor fields.
                strcv = ","
            Next I
            strtr = strtr & strcv & stdat
            revl = MakeCmdStrAndSendCmdStr(cmd1, sttr, strtr, EOT, rcvt, 10, "02")
            If revl <> 0 Then Return revl

            For I = 1 To SensorCmdCount
                ' Judge characters are consecutive from index 10, e.g. with three sensors they sit
                ' at indexes 10, 11 and 12.
                m_BumpResult.Read.judge(I - 1) = rcvt.Substring(10 + I - 1, 1)
                If m_SDMMailBump(I - 1).Yes Then m_SDMMailBump(I - 1).PassFail = m_BumpResult.Read.judge(I - 1)
            Next I

            'Before Test Gas,After Test
            For I = 1 To SensorCmdCount
                ' Each sensor's block is 18 characters wide, with the result at offset 13 and the
                ' test gas at offset 22. Sensor 1 uses indexes 13 and 22, and sensor 2 uses 31 and
                ' 40.
                sdat = rcvt.Substring(13 + (I - 1) * 18, 8)
                If sdat = "********" Then
                    ' A starred field is stored as -121 instead of being parsed.
                    m_BumpResult.Read.result(I - 1) = -121
                Else
                    m_BumpResult.Read.result(I - 1) = CSngComma(rcvt.Substring(13 + (I - 1) * 18, 8))
                End If
                If m_SDMMailBump(I - 1).Yes Then m_SDMMailBump(I - 1).After_TestResult = m_BumpResult.Read.result(I - 1)
                sdat = rcvt.Substring(22 + (I - 1) * 18, 8)
                If sdat = "********" Then
                    m_BumpResult.Read.test(I - 1) = -121
                Else
                    m_BumpResult.Read.test(I - 1) = CSngComma(rcvt.Substring(22 + (I - 1) * 18, 8))
                End If
                If m_SDMMailBump(I - 1).Yes Then m_SDMMailBump(I - 1).Before_TestGas = m_BumpResult.Read.test(I - 1)
            Next
            For I = 1 To SensorCmdCount
                With m_BumpResult
                    ' Every sensor gets the same timestamp, the 12 characters at index 49 read as
                    ' yyMMddHHmmss.
                    .Read.execDate(I - 1) = yyMMddHHmmss2DateTime(rcvt.Substring(49, 12))
                    If m_SDMMailBump(I - 1).Yes Then m_SDMMailBump(I - 1).ResultTime = m_BumpResult.Read.execDate(I - 1)
                End With
            Next I
            Return CALIBRATION_OK
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

#End Region

#Region "D201:blnow()"
    ''' <summary>
    ''' Sends DN in read mode and stores one reading per sensor. A starred field is stored as 56797,
    ''' and other values are converted with each sensor's decimal point setting.
    ''' </summary>
    Public Overrides Function NowDensityValueRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret, revl, I As Integer
            Dim stdat As String

            Dim sdat As String
            Dim cmd1 As String = "DN"
            Dim sttr As String = "R"

            sdat = ""
            stdat = ""

            ret = MakeCmdStrAndSendCmdStr(cmd1, sttr, sdat, EOT, stdat, 10, "02")
            If ret <> 0 Then Return ret

            ' An ACK character at index 10 is treated as no data and returns -5 before any value
            ' is parsed.
            If stdat.Substring(10, 1) = ACK Then Return -5
            For I = 1 To SensorCmdCount
                ' Fields are 9 characters apart (8 value characters plus a separator), e.g. sensor
                ' 3 starts at index 28. The "+" sign and surrounding spaces are removed before
                ' checking for the star placeholder.
                Dim value As String = stdat.Substring(10 + (I - 1) * 9, 8).Replace("+", "").Trim
                If value <> "********" Then
                    m_NowDensityValue.Read.SensorValue(I - 1) = g_ClsOther.CheckToGasValuePoint(True, value, m_Point.Read.Point(I - 1))
                Else
                    m_NowDensityValue.Read.SensorValue(I - 1) = 56797
                End If
            Next

            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "ha()  A/D Value(ch00-ch07)"
    ''' <summary>
    ''' Sends HA in read mode and stores eight comma-separated A/D values in Ch(0) through Ch(7) as
    ''' text.
    ''' </summary>
    Public Overrides Function ADValueRead() As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd1 As String = "HA"
            Dim sttr, sdat, rcvt As String
            Dim revl, i As Integer
            Dim adv() As String

            sttr = "R"
            sdat = ""
            rcvt = ""

            revl = MakeCmdStrAndSendCmdStr(cmd1, sttr, sdat, EOT, rcvt, 10, "02")
            If revl <> 0 Then Return revl

            ' Drops the 10-character header, then the last 4 characters, leaving only the comma
            ' list.
            rcvt = rcvt.Substring(10)
            rcvt = Mid(rcvt, 1, Len(rcvt) - 4)

            ' Fewer than eight fields throw on the missing index and return -9; fields after the
            ' eighth are ignored.
            adv = rcvt.Split(","c)
            For i = 0 To 7
                m_ADValue.Read.Ch(i) = adv(i)
            Next

            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "rc() connectionconfirm()"
    ''' <summary>
    ''' Sends RC in read mode and then runs TypeRead. This method returns 0 only when both steps
    ''' succeed, otherwise the first non-zero code.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd1 As String = "RC"
            Dim sttr, sdat, rcvt As String
            Dim confirmValue As String
            Dim ret As Integer

            sttr = "R"
            sdat = ""
            rcvt = ""
            ret = MakeCmdStrAndSendCmdStr(cmd1, sttr, sdat, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret
            confirmValue = rcvt.Substring(10, 8).Trim
            ret = TypeRead()  '接続確認値を読み込み後に、TypeRead する
            If ret <> 0 Then Return ret

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "rm setAlarm start()"
    ''' <summary>
    ''' Sends RM with mode "S" and dat as data. It then stores the single digits at reply indexes
    ''' 10, 12 and 14 in Data1 through Data3.
    ''' </summary>
    Public Overrides Function AlarmCheckStart(ByVal dat As String) As Integer
        '設定値またはall
        Dim ret, revl As Integer
        Dim command1 As String = "RM"
        Dim cmdtr, cmdt, cmdrc As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdtr = "S"
            cmdt = dat
            cmdrc = ""
            revl = MakeCmdStrAndSendCmdStr(command1, cmdtr, cmdt, EOT, cmdrc, 10, "02")
            If revl <> 0 Then Return revl
            ' Each CInt converts one character, so a non-digit at any of these positions throws
            ' and the method returns -9.
            m_AlarmCheck.Data1 = CInt(cmdrc.Substring(10, 1))
            m_AlarmCheck.Data2 = CInt(cmdrc.Substring(12, 1))
            m_AlarmCheck.Data3 = CInt(cmdrc.Substring(14, 1))
            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "rm setAlarm end()"
    ''' <summary>
    ''' Sends RM with mode "E" and no data; the reply content is not examined.
    ''' </summary>
    Public Overrides Function AlarmCheckEnd() As Integer
        Dim ret As Integer
        Dim command1 As String = "RM"
        Dim cmdtr, cmdt, cmdrc As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdtr = "E"
            cmdt = ""
            cmdrc = ""

            ret = MakeCmdStrAndSendCmdStr(command1, cmdtr, cmdt, EOT, cmdrc, 10, "02")
            If ret <> 0 Then Return ret
            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " Battery"
    ''' <summary>
    ''' Has no body, so it sends nothing and returns 0.
    ''' </summary>
    Public Overrides Function BatteryRead() As Integer

    End Function
#End Region

#Region "D3: fast bump record   net workGW3.m_Bump()"
    ''' <summary>
    ''' Sends a D3 record built from the first history row of each sensor. Each sensor contributes a
    ''' before value, an after value and a 0/1 judge. The device's timestamp is returned through
    ''' recDateTime and also stored in mDates(0).
    ''' </summary>
    Public Function FastBumpRecord(ByRef recDateTime As DateTime) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim I As Integer
            Dim ret As Integer

            Dim command1 As String = "D3"
            Dim sttr As String = "W"
            Dim strtr As String = Cradle.SerialNumber.Read.PadRight(20)
            Dim strtd As String
            Dim stdat As String
            Dim rcvt As String
            Dim stdsend As String

            strtd = ""
            stdat = ""
            rcvt = ""
            For I = 0 To SensorCmdCount - 1
                ' -101 marks a missing before value, which is sent as eight asterisks; only a
                ' present before value sets Yes on the mail entry.
                If GasDataHist(I, 0).Before = -101 Then
                    Dim buf As String = "*".PadRight(8, "*"c)
                    strtd = strtd & stdat & buf
                Else
                    stdsend = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(I, 0).Before, m_Point.Read.Point(I), 8)
                    m_SDMMailBump(I).Yes = True
                    m_SDMMailBump(I).Before_TestGas = GasDataHist(I, 0).Before
                    strtd = strtd & stdat & stdsend
                End If
                ' Becomes a comma after the first field, so the first sensor's before value has no
                ' leading comma while every later field does, e.g.
                ' "<before>,<after>,1,<before>,...".
                stdat = ","

                If GasDataHist(I, 0).After = -101 Then
                    Dim buf As String = "*".PadRight(8, "*"c)
                    strtd = strtd & stdat & buf
                Else
                    stdsend = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(I, 0).After, m_Point.Read.Point(I), 8)
                    m_SDMMailBump(I).After_TestResult = GasDataHist(I, 0).After
                    strtd = strtd & stdat & stdsend
                End If

                ' Only a BumpJudge of exactly 1 is sent as 1; every other value, including
                ' negatives, is sent as 0.
                strtd = strtd & (stdat & IIf(GasDataHist(I, 0).BumpJudge <> 1, 0, 1))
                If m_SDMMailBump(I).Yes Then
                    If GasDataHist(I, 0).BumpJudge <> 1 Then
                        m_SDMMailBump(I).PassFail = 0
                    Else
                        m_SDMMailBump(I).PassFail = 1
                    End If
                End If
            Next

            ' The separator is "," here, joining the 20-character cradle serial to the sensor
            ' fields.
            strtr = strtr & stdat & strtd
            ret = MakeCmdStrAndSendCmdStr(command1, sttr, strtr, EOT, rcvt, 10, "02")
            If ret <> 0 Then Return ret

            ' The 12 characters at reply index 10 are read as yyMMddHHmmss; that time is copied to
            ' every mail entry marked Yes.
            recDateTime = yyMMddHHmmss2DateTime(rcvt.Substring(10, 12))
            For I = 0 To SensorCmdCount - 1
                If m_SDMMailBump(I).Yes Then m_SDMMailBump(I).ResultTime = recDateTime
            Next

            mDates(0) = recDateTime                                 'LastDate
            GasBase.LunchBreak = 1                                  ' 測定ガスのイベント記録

            Return CALIBRATION_OK

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region "BalvePomp() read"
    ''' <summary>
    ''' Sends BP in read mode and stores the single trimmed reply character at index 10.
    ''' </summary>
    Public Overrides Function BalvePompRead() As Integer
        Try
            ' Cleared first so a failed exchange leaves no value from an earlier read.
            m_BalvePomp.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Const cmd1 As String = "BP"
            Dim rcvt, cmdtr, sdat As String

            sdat = ""
            cmdtr = "R"
            rcvt = ""
            ' The final argument here is "01", where most other commands in this class pass "02".
            ret = MakeCmdStrAndSendCmdStr(cmd1, cmdtr, sdat, EOT, rcvt, 10, "01")
            If ret <> 0 Then Return ret
            m_BalvePomp.Read = rcvt.Substring(10, 1).Trim
            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "BalvePomp() write"
    ''' <summary>
    ''' Sends value as decimal text with BP in write mode, then stores the device's reply character
    ''' as in BalvePompRead.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim ret As Integer
            Const cmd1 As String = "BP"
            Dim rcvt, cmdtr, sdat As String

            ' Concatenating with an empty string turns the Integer into its decimal text, e.g. 3
            ' becomes "3".
            sdat = "" & value
            cmdtr = "W"
            rcvt = ""
            ret = MakeCmdStrAndSendCmdStr(cmd1, cmdtr, sdat, EOT, rcvt, 10, "01")
            If ret <> 0 Then Return ret

            m_BalvePomp.Read = rcvt.Substring(10, 1).Trim()

            Return CALIBRATION_OK
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Has no body, so it sends nothing and returns 0.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer

    End Function
#End Region

#Region "CheckComplete"
    ''' <summary>
    ''' Sends cmd with mode "C" and reports True only when the exchange returns CALIBRATION_OK.
    ''' m_Complete keeps both the raw code and the flag.
    ''' </summary>
    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean
        Try
            ' <ENQ>RM0C0B<EOT>
            ' <ACK>  Busy
            ' <NAK>  Complete

            Dim ret As Integer
            Dim sdat As String
            Dim rcvt As String
            Dim sttr As String = "C"

            m_CommTimeOut = g_Setting.TimeOutA

            sdat = ""
            rcvt = ""

            ret = MakeCmdStrAndSendCmdStr(cmd, sttr, sdat, EOT, rcvt, 10, "02")
            m_Complete.Ret = ret
            If ret = CALIBRATION_OK Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            ' An exception is reported as True, the same as completion.
            Return True
        End Try
    End Function
#End Region


#Region "Download("
    ''' <summary>
    ''' Builds the default log file path from the serial number and model.
    ''' </summary>
    Friend Overrides Function DownloadLogs() As Integer
        Dim str As String
        ' The log file path is StartupDirectory\log\<ValideName(SerialNo)>_<Model><m_TrendSuffix>.
        ' The overload's result is passed on to the caller.
        str = StartupDirectory & "\log\" & ValideName(SerialNo) & "_" & Model & m_TrendSuffix
        Return DownloadLogs(str)
    End Function   'abstruct method()
 
    ''' <summary>
    ''' Dumps flash memory to filename, parses it into the database with ReadLog, and then restores
    ''' the device and cradle state. Only a failed dump returns early with its code. Otherwise
    ''' execution falls through to the Integer default 0, and Downloaded holds the outcome of
    ''' ReadLog.
    ''' </summary>
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer
        Dim strtr As String
        Dim ret As Integer
        Dim tim As DateTime

        Try
            strtr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message548"), Trim(SerialNo), "", "")
            g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, strtr)
            ' Set before the dump so that only an explicit failure here, or a failed reader in
            ' ReadLog, clears it.
            Downloaded = True       'download成立

            ret = FlashMemoryDumpRead(filename)
            If ret <> 0 Then
                Downloaded = False
                strtr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Trim(SerialNo), "", "")
                g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, strtr)
                Return ret
            Else
                ' Busy and cradle polling are set only after a successful dump. An exception in
                ' this block is swallowed, and ReadLog still runs.
                Me.Status = EnumStatus.Busy
                Cradle.EnablePolling = True
            End If
        Catch ex As Exception
        End Try

        ReadLog(filename)

        Try
            ' Standby is set whether or not ReadLog succeeded.
            Me.Status = EnumStatus.Standby

            g_MainForm.RefreshDeviceList()

            ' The CAL and BUMP LEDs are each set to orange separately, so a failure on one is
            ' logged with the port and the other is still attempted.
            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL)
            If ret <> 0 Then
                strtr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, strtr)
            End If

            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.BUMP)
            If ret <> 0 Then
                strtr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, strtr)
            End If

            ' Starts the auto power-off countdown from the end of the download.
            AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
        End Try
    End Function
#End Region


#Region "Read Log Data from Flash"
    ''' <summary>
    ''' Parses the dumped file with seven readers inside one database transaction under a shared
    ''' lock. It logs success or failure by serial number and returns -9 only on an exception. The
    ''' connection is always disconnected in Finally.
    ''' </summary>
    Friend Function ReadLog(ByVal filename As String) As Integer
        Dim str As String
        Dim ret As Integer
        Dim AccDB As DockingE2.General.OleDbCon = Nothing

        Try
            ' A missing ROM number is replaced with "99999" before the readers run.
            If m_RomNumber.Read Is Nothing Then m_RomNumber.Read = "99999"

            AccDB = New DockingE2.General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

            Dim devId As Integer = ID

            'ロックAccessdb 経由のatomyデータベースアクセス
            SyncLock "DB_PASSWORD_PLACEHOLDER"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " & SerialNo)

                Try
                    Dim intResult As Integer = 0
                    AccDB.BeginTrans()
                    ' Only the interval trend reader sets Downloaded to True; each later reader
                    ' can only clear it. intResult adds a distinct bit per failed reader, e.g.
                    ' alarm trend and trouble event failing give 2 + 8 = 10.
                    mDataCount = 0
                    ret = IntervalTrendFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 1 Else Downloaded = True
                    ret = AlarmTrendFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 2
                    ret = AlarmEventFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 4
                    ret = TroubleEventFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 8
                    ret = CalibrationHistoryFileRead("", #12/31/1899#, AccDB, filename, True) : If ret <> 0 Then Downloaded = False : intResult += 16

                    ret = PowerOnOffEventFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 32
                    ret = SettingEventFileRead(devId, AccDB, filename) : If ret <> 0 Then Downloaded = False : intResult += 64

                    ' The transaction is committed even when some readers return non-zero; it is
                    ' rolled back only on an exception.
                    AccDB.CommitTrans()
                    If Downloaded Then
                        str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, str)
                    Else
                        str = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message121"), Trim(SerialNo), "", "")
                        ' The bit total is appended to the failure message only in DEBUG log mode.
                        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then str &= " " & intResult
                        g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, str)
                    End If

                Catch exThread As System.Threading.ThreadAbortException
                    'nop:Stop() において System.Threading.Thread.CurrentThread.Abort() を使用しているため
                Catch ex4 As Exception
                    g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex4.Message & ControlChars.CrLf & ex4.StackTrace)
                    AccDB.RollbackTrans()
                    Downloaded = False
                    str = g_ClsAppMessage.GetMessage("Message568")
                    g_MainForm.WriteLogList(DockingE2.General.AppLog.EnumLogMode.RELEASE, str)

                    Return -9
                End Try

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " & SerialNo)
            End SyncLock
        Finally
            If AccDB IsNot Nothing Then
                AccDB.Disconnect()
                AccDB = Nothing
            End If
        End Try

    End Function
#End Region


#Region "Trend File from Flash"
    ''' <summary>
    ''' Packs the path, cradle and PC calibration date into an Object array and starts
    ''' FlashMemoryPartRead on a new background thread. It returns at once with the default 0, and
    ''' the thread ends with the process.
    ''' </summary>
    Friend Overrides Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As Date) As Integer
        Dim m_Message As Object
        threadFlashMemoryPartRead = New System.Threading.Thread(AddressOf Parameterized)
        m_Message = New Object() {FilePath, cradle, calDatePc}
        threadFlashMemoryPartRead.IsBackground = True
        threadFlashMemoryPartRead.Start(m_Message)
    End Function

    ''' <summary>
    ''' Unpacks the array in the order threadFlashRead built it. Exceptions are swallowed because an
    ''' unhandled exception on a thread would terminate the process.
    ''' </summary>
    Private Sub Parameterized(ByVal obj As Object)
        Try
            Dim o As Object() = CType(obj, Object())
            FlashMemoryPartRead(CStr(o(0)), CStr(o(1)), CDate(o(2)))
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
