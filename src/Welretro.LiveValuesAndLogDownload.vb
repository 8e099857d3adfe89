' Implements the Welretro device's command exchanges. Each method sets the communication timeout,
' builds a two-letter command, a subcommand and a comma-separated data string, and sends them
' through MakeCmdStrAndSendCmdStr. It then reads fixed-position fields from the reply, starting at
' index 10 or later. The bump methods push sensor readings and copy the device's verdicts into
' m_BumpResult and the per-sensor m_SDMMailBump records. Log download runs in a fixed order: dump
' flash memory to a file, import that file into the database through ReadLog, then restore standby
' status and the cradle LEDs. Most methods return 0 on success, pass a non-zero send result
' through, and return -9 when an exception is caught.
Imports DockingE2.General
Imports DockingE2.General.ClsCommon
Imports System.Threading

Partial Public Class Welretro
    Inherits BaseDevice

#Region "Member Variables"
#End Region

#Region "Subroutines"


#Region "for SDM"
    '***********************************************************************    
    ' Procedure   : BumpExec
    ' Description : Bump Exec
    ' Arguments   : 
    ' Returns     : 
    ' Note        : virtualize On Bump
    '***********************************************************************
    Public Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer
        ' Sends the sensor readings for a bump test and parses the device's verdict into
        ' m_BumpResult. The verdict is also copied into m_SDMMailBump for each sensor that was
        ' sent a real value. A sensorValue entry of -1 sends a field of eight asterisks instead of
        ' a reading. Returns 0 on success, the send result if it is non-zero, or -9 after logging
        ' an exception, such as a reply too short for the fixed offsets below.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "D2"                            ' command
            Dim subcmd As String = "W"                              ' subcmd
            '* Send data setup 
            Dim dat As String = Cradle.SerialNumber.Read.PadRight(20)   ' No,1
            ' The request starts with the cradle serial number padded to 20 characters, then a
            ' comma and the bump threshold right-aligned in 2 characters, so a threshold of 5
            ' becomes " 5".
            dat = dat & "," & CType(g_Setting.BumpTestThreshold, String).PadLeft(2, " ") ' BumpTest threshold,2
            Dim dat_sen As String = ""
            '* Receive data
            Dim ls As String = ""                               ' receive data

            Dim con As String = "" 'conma
            Dim str As String
            ' Builds one field per sensor; con is empty only before the first field, so dat_sen
            ' never starts with a comma.
            For i As Integer = 0 To SensorCmdCount - 1
                If sensorValue(i) = -1 Then     ' Skip
                    dat_sen &= con & "*".PadRight(8, "*")
                Else
                    str = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                    dat_sen &= con & str
                    ' A formatted value of five asterisks is still sent but leaves the sensor out
                    ' of the mail record.
                    If str = "*****" Then
                        'NOP
                    Else
                        m_SDMMailBump(i).Yes = True
                    End If
                End If
                con = ","

            Next
            ' After the loop con is ",", so the sensor fields are joined to the threshold with a
            ' comma.
            dat &= con & dat_sen

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret

            ' Each sensor's verdict is one digit starting at index 10, so sensor 1 is read at 10
            ' and sensor 3 at 12. A non-digit there makes CInt throw and the call returns -9.
            For i As Integer = 1 To SensorCmdCount
                m_BumpResult.Read.judge(i - 1) = CInt(ls.Substring(10 + (i - 1), 1))
                If m_SDMMailBump(i - 1).Yes = True Then
                    m_SDMMailBump(i - 1).PassFail = m_BumpResult.Read.judge(i - 1)
                End If
            Next

            ' Each sensor has an 18-character block: an 8-character result at 13+(i-1)*18 and an
            ' 8-character test value 9 characters later. For sensor 2 the result is at 31 and the
            ' test value at 40. Eight asterisks store -121.0 instead of a converted number.
            For i As Integer = 1 To SensorCmdCount
                Dim strBuf As String = ls.Substring(13 + (i - 1) * 18, 8)
                If strBuf = "********" Then
                    m_BumpResult.Read.result(i - 1) = -121.0
                Else
                    m_BumpResult.Read.result(i - 1) = CSngComma(ls.Substring(13 + (i - 1) * 18, 8))
                End If
                If m_SDMMailBump(i - 1).Yes = True Then
                    m_SDMMailBump(i - 1).After_TestResult = m_BumpResult.Read.result(i - 1)
                End If

                strBuf = ls.Substring(22 + (i - 1) * 18, 8)
                If strBuf = "********" Then
                    m_BumpResult.Read.test(i - 1) = -121.0
                Else
                    m_BumpResult.Read.test(i - 1) = CSngComma(ls.Substring(22 + (i - 1) * 18, 8))
                End If
                If m_SDMMailBump(i - 1).Yes = True Then
                    m_SDMMailBump(i - 1).Before_TestGas = m_BumpResult.Read.test(i - 1)
                End If
            Next

            For i As Integer = 1 To SensorCmdCount
                ' The timestamp comes from the fixed offset 49 for every sensor, so all sensors
                ' get the same execution date, decoded from yyMMddHHmmss.
                m_BumpResult.Read.execDate(i - 1) = yyMMddHHmmss2DateTime(ls.Substring(49, 12))
                If m_SDMMailBump(i - 1).Yes = True Then
                    m_SDMMailBump(i - 1).ResultTime = m_BumpResult.Read.execDate(i - 1)
                End If
            Next

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
            Return -9
        End Try
    End Function

    '***********************************************************************    
    ' Procedure   : FastBumpRecord
    ' Description : FastBumpRecord
    ' Arguments   : 
    ' Returns     : 
    ' Note        : virtualize On FastBump
    '***********************************************************************
    Public Overloads Function FastBumpRecord(ByRef recDateTime As DateTime) As Integer
        ' Sends the before and after readings and the pass/fail judgement held in GasDataHist(i,
        ' 0) for each sensor. The device's record time comes back through recDateTime. A reading
        ' of -101 is sent as eight asterisks. Returns 0 on success, the send result if non-zero,
        ' or -9 after logging an exception.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "D3"                            ' command
            Dim subcmd As String = "W"                              ' subcmd
            '* Send data setup 
            Dim dat As String = Cradle.SerialNumber.Read.PadRight(20)   ' No,1
            Dim dat_sen As String = ""
            '* Receive data
            Dim ls As String = ""                               ' receive data

            Dim con As String = "" 'conma
            Dim str As String
            ' Each sensor contributes three comma-separated fields in order: before value, after
            ' value and judgement, such as "before,after,1".
            For i As Integer = 0 To SensorCmdCount - 1
                If GasDataHist(i, 0).Before = -101 Then     ' Skip
                    dat_sen &= con & "*".PadRight(8, "*")
                Else
                    str = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).Before, m_Point.Read.Point(i), 8)
                    ' Only a present before reading marks the sensor for the mail record, yet the
                    ' after reading is copied into m_SDMMailBump even for an unmarked sensor.
                    m_SDMMailBump(i).Yes = True
                    m_SDMMailBump(i).Before_TestGas = GasDataHist(i, 0).Before
                    dat_sen &= con & str
                End If
                con = ","
                If GasDataHist(i, 0).After = -101 Then     ' Skip
                    dat_sen &= con & "*".PadRight(8, "*")
                Else
                    str = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).After, m_Point.Read.Point(i), 8)
                    m_SDMMailBump(i).After_TestResult = GasDataHist(i, 0).After
                    dat_sen &= con & str
                End If

                ' Any BumpJudge other than 1 is sent and recorded as 0, so values such as 2 or -1
                ' count as fail.
                dat_sen &= con & IIf(GasDataHist(i, 0).BumpJudge <> 1, 0, 1)
                If m_SDMMailBump(i).Yes Then
                    If GasDataHist(i, 0).BumpJudge <> 1 Then
                        m_SDMMailBump(i).PassFail = 0
                    Else
                        m_SDMMailBump(i).PassFail = 1
                    End If
                End If
            Next
            dat &= con & dat_sen

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret

            ' The reply carries a 12-character yyMMddHHmmss timestamp at index 10. It becomes the
            ' result time of every marked sensor and mDates(0).
            recDateTime = yyMMddHHmmss2DateTime(ls.Substring(10, 12))

            For i As Integer = 0 To SensorCmdCount - 1
                If m_SDMMailBump(i).Yes Then
                    m_SDMMailBump(i).ResultTime = recDateTime
                End If
            Next
            mDates(0) = recDateTime
            GasBase.LunchBreak = 1

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
            Return -9
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Sends the caller's data with the EX command and repeats it until the character at index 10
    ''' of the reply is ACK. A non-zero send result returns at once without a retry. The counter
    ''' starts at 1 and is tested after each non-ACK reply, so with MaxRetry 2 the command is sent
    ''' three times before -5 is returned.
    ''' </summary>
    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '* Command
            Dim cmd As String = "EX"                  ' command
            Dim subcmd As String = "W"                              ' subcmd
            Dim ls As String = ""
            Dim cntRetry As Integer = 1
            While True
                '* Cmd&Dat Make & Send
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
                If ret <> 0 Then Return ret
                If vbACK = ls.Substring(10, 1) Then
                    Exit While
                End If
                If cntRetry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntRetry += 1
            End While
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the current value of every sensor. Here an ACK at index 10 returns -5, and any other
    ''' reply is parsed as data from index 10.
    ''' </summary>
    Public Overrides Function NowDensityValueRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            ' op command set
            Dim cmd As String = "DN"
            Dim subcmd As String = "R"

            Dim dat As String = ""
            Dim ls As String = ""
            ' command Write
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            ' Command Error
            If ret <> 0 Then Return ret
            If ls.Substring(10, 1) <> vbACK Then
                Dim strBuf As String
                For i As Integer = 1 To SensorCmdCount
                    ' Fields are 8 characters plus a one-character separator, so sensor 3 is read
                    ' at 10+2*9=28. Plus signs and spaces are stripped before the value is
                    ' converted with the sensor's point setting.
                    strBuf = ls.Substring(10 + (i - 1) * 9, 8).Replace("+", "").Trim
                    If strBuf <> "********" Then
                        m_NowDensityValue.Read.SensorValue(i - 1) = g_ClsOther.CheckToGasValuePoint(True, strBuf, m_Point.Read.Point(i - 1))
                    Else
                        ' A field of eight asterisks stores 56797 rather than a converted value.
                        m_NowDensityValue.Read.SensorValue(i - 1) = 56797
                    End If
                Next
            Else
                Return -5
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads eight AD channel values. The reply after index 10 loses its last 4 characters and is
    ''' split on commas. Fewer than eight fields make the indexing throw and return -9; extra fields
    ''' are ignored.
    ''' </summary>
    Public Overrides Function ADValueRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "HA"                  ' command
            Dim subcmd As String = "R"                              ' subcmd

            Dim dat As String = ""
            Dim ls As String = ""

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret

            ls = ls.Substring(10)
            ls = Mid(ls, 1, Len(ls) - 4)
            Dim bufStr() As String
            bufStr = ls.Split(","c)

            For i As Integer = 0 To 7
                m_ADValue.Read.Ch(i) = bufStr(i)
            Next
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' The model name is a 12-character field at index 19 of the reply, trimmed and stored in
    ''' m_Model. A shorter reply throws and returns -9.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "RC"                  ' command
            Dim subcmd As String = "R"                              ' subcmd

            '* Send data setup 
            ' subcmd Read
            Dim dat As String = ""
            '* Receive data
            Dim ls As String = ""

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret
            '  Data(1) = ModelName(12byte)
            Dim strTmp As String

            strTmp = ls.Substring(19, 12).Trim
            Me.m_Model = strTmp

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the caller's data with RM/S and stores three single-character flags from indexes 10,
    ''' 12 and 14, that is, every other character of a comma-separated reply.
    ''' </summary>
    Public Overrides Function AlarmCheckStart(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "RM"                  ' command
            Dim subcmd As String = "S"                              ' subcmd

            '* Receive data
            Dim ls As String = ""

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret

            m_AlarmCheck.Data1 = ls.Substring(10, 1)
            m_AlarmCheck.Data2 = ls.Substring(12, 1)
            m_AlarmCheck.Data3 = ls.Substring(14, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends RM/E with no data. Only the send result is checked; the reply is not parsed.
    ''' </summary>
    Public Overrides Function AlarmCheckEnd() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "RM"                  ' command
            Dim subcmd As String = "E"                              ' subcmd
            '* Send data setup 
            ' subcmd Read
            Dim dat As String = ""
            '* Receive data
            Dim ls As String = ""
            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            If ret <> 0 Then Return ret
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function BatteryRead() As Integer

    End Function

    ''' <summary>
    ''' m_BalvePomp.Read is cleared to 0 before sending, so after a failed send or a short reply it
    ''' holds 0 rather than an older value. The state is the single character at index 10.
    ''' </summary>
    Public Overrides Function BalvePompRead() As Integer
        Try
            m_BalvePomp.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            '* Command
            Dim cmd As String = "BP"                  ' command
            Dim subcmd As String = "R"                              ' subcmd
            '* Send data setup 
            ' subcmd Read
            Dim dat As String = ""
            '* Receive data
            Dim ls As String = ""

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "01")
            If ret <> 0 Then Return ret
            m_BalvePomp.Read = ls.Substring(10, 1).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends value as decimal text with BP/W and stores the one-character state echoed at index 10,
    ''' the same field BalvePompRead reads.
    ''' </summary>
    Public Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            '* Command
            Dim cmd As String = "BP"                  ' command
            Dim subcmd As String = "W"                              ' subcmd

            '* Send data setup 
            Dim dat As String = CType(value, String)
            '* Receive data
            Dim ls As String = ""

            '* Cmd&Dat Make & Send
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "01")
            If ret <> 0 Then Return ret
            m_BalvePomp.Read = ls.Substring(10, 1).Trim
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer
        Return 0
    End Function


    ''' <summary>
    ''' Sends the caller's command with subcommand C and keeps the send result in m_Complete.Ret.
    ''' The command counts as complete exactly when that result is 0.
    ''' </summary>
    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            ' op command set
            Dim subcmd As String = "C"
            Dim dat As String = ""
            Dim ls As String = ""
            ' command Write
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, vbEOT, ls, 10, "02")
            ' Command Error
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

    ''' <summary>
    ''' Builds the path StartupDirectory\log\ plus the cleaned serial number, an underscore, the
    ''' model and m_TrendSuffix, then downloads into it.
    ''' </summary>
    Friend Overrides Function DownloadLogs() As Integer
        Dim strSerialNO As String = modTrendFile.ValideName(Me.SerialNo)
        Dim filename As String = StartupDirectory & "\log\" & strSerialNO & "_" & Model & m_TrendSuffix
        Return DownloadLogs(filename)
    End Function


    ''' <summary>
    ''' Dumps the device's flash memory to filename, imports the file with ReadLog, then restores
    ''' standby status and sets both cradle LEDs to orange. A failed dump returns its code before
    ''' any import. Otherwise the function ends with no explicit Return and so yields 0, whatever
    ''' ReadLog or the LED writes report.
    ''' </summary>
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer
        Dim msg As String
        Dim ret As Integer
        Try
            '----------------------------------------------------------
            'Get Trend file from Device
            '----------------------------------------------------------
            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message548"), Trim(SerialNo), "", "")
            g_MainForm.WriteLogList(1, msg)
            ' Downloaded is set before the dump and cleared only if the dump fails; ReadLog then
            ' sets it from the import results.
            Downloaded = True          ' for Follow from logic error

            ret = FlashMemoryDumpRead(filename)
            If ret <> 0 Then
                Downloaded = False

                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Trim(SerialNo), "", "")
                g_MainForm.WriteLogList(1, msg)
                Return ret
            Else
                ' A successful dump marks the device busy and enables cradle polling; the status
                ' goes back to standby after the import.
                Status = EnumStatus.Busy
                Cradle.EnablePolling = True
            End If
        Catch ex As Exception
        End Try

        ' Read database
        ReadLog(filename)

        ' Update device info at listview
        ' change color of LEDs at cradle
        Try

            Status = EnumStatus.Standby
            g_MainForm.RefreshDeviceList()

            ' A failed write of either LED is only logged with the cradle's port, so the remaining
            ' steps still run.
            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL)
            If ret <> 0 Then
                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, msg)
            End If

            ret = Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.BUMP)
            If ret <> 0 Then
                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, msg)
            End If
            ' Restarts the auto power-off deadline from now; a setting of 300 seconds puts it five
            ' minutes ahead.
            AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Imports every section of the downloaded file into the database in one transaction, under a
    ''' lock shared by all instances, so only one import runs at a time. Returns 0 when it finishes,
    ''' even if some sections failed, and -9 after rolling back on an exception.
    ''' </summary>
    Friend Function ReadLog(ByVal filename As String) As Integer
        Dim con As OleDbCon = Nothing

        Dim msg As String
        Dim ret As Integer
        Try
            ' A missing ROM number is given the default "99999" before the section readers run.
            If m_RomNumber.Read Is Nothing Then
                m_RomNumber.Read = "99999"
            End If
            con = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            ' ID is captured once so every section is stored against the same value.
            Dim currentID As Integer = ID
            SyncLock "<db-password>"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " & SerialNo)
                Try
                    ' jj gathers one bit per failed section, from 1 for the interval trend up to
                    ' 64 for setting events. Failures in the alarm trend and power on/off sections
                    ' give 2+32=34, which is appended to the failure message only in debug log
                    ' mode.
                    Dim jj As Integer = 0
                    con.BeginTrans()

                    mDataCount = 0
                    ret = IntervalTrendFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H1
                    Else
                        ' Only the interval trend reader sets Downloaded to True, and any later
                        ' failure clears it, so it ends True only when all seven readers return 0.
                        Downloaded = True
                    End If

                    ret = AlarmTrendFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H2
                    End If

                    ret = AlarmEventFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H4
                    End If

                    ret = TroubleEventFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H8
                    End If

                    ' The calibration history reader gets an empty string, a fixed 12/31/1899 date
                    ' and True instead of the current ID.
                    ret = CalibrationHistoryFileRead("", #12/31/1899#, con, filename, True)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H10
                    End If

                    ret = PowerOnOffEventFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H20
                    End If

                    ret = SettingEventFileRead(currentID, con, filename)
                    If ret <> 0 Then
                        Downloaded = False
                        jj = jj + &H40
                    End If

                    ' The commit runs even when some sections failed, so successful sections are
                    ' kept; only an exception rolls the whole import back.
                    con.CommitTrans()
                    If Downloaded Then
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, msg)
                    Else
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message121"), Trim(SerialNo), "", "")
                        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                            msg = msg & " " & CType(jj, String)
                        End If
                        g_MainForm.WriteLogList(1, msg)
                    End If
                Catch thex As System.Threading.ThreadAbortException

                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + ControlChars.CrLf + ex.StackTrace)
                    ' Returning here still leaves the SyncLock block, which releases the lock, and
                    ' the Finally below disconnects.
                    con.RollbackTrans()
                    Downloaded = False
                    msg = g_ClsAppMessage.GetMessage("Message568")
                    g_MainForm.WriteLogList(1, msg)
                    Return -9
                End Try
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " & SerialNo)
            End SyncLock
        Finally
            ' The connection is disconnected on every exit path, including the error return.
            If Not con Is Nothing Then
                con.Disconnect()
                con = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Raw Log Read.
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function threadFlashRead(ByVal FilePath As String _
    , ByVal cradle As String _
    , ByVal calDatePc As DateTime _
    ) As Integer


        'Thread Start()
        threadFlashMemoryPartRead = New Thread(AddressOf Parameterized)
        ' A VB array declared with bound 2 holds three elements. They travel as one object because
        ' a parameterized thread start takes a single argument.
        Dim arr(2) As Object

        arr(0) = FilePath
        arr(1) = cradle
        arr(2) = calDatePc
        Dim args As Object = arr
        ' As a background thread it does not keep the process alive at exit. The function returns
        ' 0 at once without waiting for the read to finish.
        threadFlashMemoryPartRead.IsBackground = True
        threadFlashMemoryPartRead.Start(args)
    End Function
    ''' <summary>
    ''' Unpacks the arguments in the order threadFlashRead packed them (file path, cradle,
    ''' calibration date) and runs the partial flash read; any exception is swallowed so none
    ''' escapes the thread.
    ''' </summary>
    Private Sub Parameterized(ByVal obj As Object)
        Try
            Dim args() As Object = CType(obj, Array)
            Call FlashMemoryPartRead(CType(args(0), String), CType(args(1), String), CType(args(2), DateTime))
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
