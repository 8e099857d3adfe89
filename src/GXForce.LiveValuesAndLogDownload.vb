' Implements the GXForce commands for live readings, device settings, bump recording and log
' download over the cradle link. Each command method sets the timeout to TimeOutA, passes a
' two-letter command, a one-letter mode such as R for reads and W for writes, and a payload to
' MakeCmdStrAndSendCmdStr, and returns that call's nonzero code unchanged. Reply fields are read
' from character 10 onward and cached in m_ fields that read-only properties expose. Most methods
' return -9 on an exception. DownloadLogs dumps flash memory to a file and then has ReadLog load
' it into the database in one transaction. threadFlashRead runs FlashMemoryPartRead on a
' background thread, which dumps only the calibration sectors; both database steps lock on DBPass.
Option Strict Off
Option Explicit On
Imports DockingE2.BaseCommunication
Imports DockingE2.General
Imports DockingE2.BaseDevice
Imports DockingE2.BaseCradle
Imports System.Threading
Partial Public Class GXForce
    Inherits BaseDevice
    ''' <summary>
    ''' FastBumpRecord sets LunchBreak on this to 1 after a bump record succeeds.
    ''' </summary>
    Private GasBase As GasIntervalBaseInfoType
    ''' <summary>
    ''' ReadLog resets this to 0 at the start of each transaction, before any file reader runs.
    ''' </summary>
    Private mDataCount As Long


    '**
    '* Function:   FastBumpRecord
    '* 
    '* @param:      
    '* @return:    RecDateTime
    '* @return:    0=Normal Complete
    '*             >0=Comm Error
    '*             -9=Code Error
    '* Description:  Fast Bump Start
    '**

    Public Function FastBumpRecord(ByRef recDateTime As Date) As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim ResponseText As String
        Try
            m_commTimeOut = g_Setting.TimeOutA
            InText = "D3"
            StrDate = "W"
            ' The payload starts with the cradle serial number, padded with spaces to 20
            ' characters, so the sensor fields begin at a fixed position.
            OutText = Cradle.SerialNumber.Read.PadRight(20)
            Dim Text As String = ""
            Dim TmpText As String = ""
            ResponseText = ""
            Dim Value As String
            Dim i As Integer
            For i = 0 To SensorCmdCount - 1
                ''avoid Base Value for cylinder type which can not be read
                If GasDataHist(i, 0).Before = -101 Then 'cylinder error
                    Text = Text & TmpText & "*".PadRight(8, "*"c)
                Else
                    Value = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).Before, m_Point.Read.Point(i), 8)
                    m_SDMMailBump(i).Yes = True
                    m_SDMMailBump(i).Before_TestGas = GasDataHist(i, 0).Before
                    Text = Text & TmpText & Value
                End If

                ' TmpText is empty only for the first field, so no comma goes in front of it. With
                ' two sensors, Text becomes "b0,a0,j0,b1,a1,j1", and each b and a field is 8
                ' characters wide.
                TmpText = ","
                If GasDataHist(i, 0).After = -101 Then
                    Text = Text & TmpText & "*".PadRight(8, "*"c)
                Else
                    Value = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).After, m_Point.Read.Point(i), 8)
                    m_SDMMailBump(i).After_TestResult = GasDataHist(i, 0).After
                    Text = Text & TmpText & Value
                End If

                ' The judge field is 1 only when BumpJudge equals exactly 1. Any other value,
                ' including 0 or -1, is sent as 0.
                Text = Text & TmpText & IIf(GasDataHist(i, 0).BumpJudge <> 1, 0, 1)

                ' PassFail is written only for sensors marked Yes. After_TestResult, by contrast,
                ' is stored whenever After is readable.
                If m_SDMMailBump(i).Yes = True Then
                    If GasDataHist(i, 0).BumpJudge <> 1 Then
                        m_SDMMailBump(i).PassFail = 0 'fail
                    Else
                        m_SDMMailBump(i).PassFail = 1 'pass
                    End If
                End If
            Next i

            ' The final payload is serial(20),b0,a0,j0,... and the comma joins the serial number
            ' to the first sensor field.
            OutText = OutText & TmpText & Text
            ' On a communication error the code leaves the Try with the return value set to Ret,
            ' so ResultTime, mDates and GasBase stay unchanged.
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, ResponseText, 10, "02")
            If Ret <> 0 Then
                FastBumpRecord = Ret
                Exit Try
            End If
            ' The device replies with its record time as 12 characters in yyMMddHHmmss form,
            ' starting at character 10. A reply shorter than 22 characters throws and the method
            ' returns -9.
            recDateTime = yyMMddHHmmss2DateTime(ResponseText.Substring(10, 12))
            For i = 0 To SensorCmdCount - 1
                If m_SDMMailBump(i).Yes = True Then
                    m_SDMMailBump(i).ResultTime = recDateTime
                End If
            Next i
            ' The device time is copied to the sensors marked Yes, to mDates(0) and to
            ' GasBase.LunchBreak only after a successful reply.
            mDates(0) = recDateTime
            GasBase.LunchBreak = 1
            FastBumpRecord = 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return -9
        End Try
    End Function

    '**
    '* Function:   RefreshDisplay
    '* 
    '* @param: dat
    '* @return: 0=Normal Complete
    '*          >0=Comm Error
    '* Description:RefreshDisplay
    '*              RefreshDisplay cmd send
    '**
    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer
        Dim InText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim OutText As String
        Dim Retry As Integer
        Try
            m_commTimeOut = g_Setting.TimeOutA
            InText = "EX"
            StrDate = "W"
            Dim InDate As String = dat
            OutText = ""

            ' Retry starts at 1 and is checked after each failed acknowledgement, so there are
            ' MaxRetry + 1 sends in all. With MaxRetry = 3, sends 1 to 3 increment Retry to 4, and
            ' the fourth unacknowledged send returns -5.
            Retry = 1
            Do
                Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, InDate, EOT, OutText, 10, "02")
                If Ret <> 0 Then
                    RefreshDisplay = Ret
                    Exit Try
                End If
                ' An ACK character (Chr(6)) at character 10 of the reply means the device accepted
                ' the display data.
                If Chr(6) = OutText.Substring(10, 1) Then
                    Exit Do 'Cmd success
                End If
                If Retry > g_Setting.MaxRetry Then
                    RefreshDisplay = -5
                    Exit Function
                Else
                    Retry += 1
                End If
            Loop
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '**
    '* Function:   BalvePompRead
    '* 
    '* @return:    0=Normal Complete
    '*             >0=Comm Error
    '*             -9=Code Error
    '* Description:  Read Balve Pomp state
    '**
    Public Overrides Function BalvePompRead() As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Try
            ' Clearing the cached state first means a failed read leaves 0 rather than the
            ' previous value.
            m_BalvePomp.Read = 0
            m_commTimeOut = g_Setting.TimeOutA

            InText = "BP"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "01")
            If Ret <> 0 Then
                Return Ret
            End If
            ' The valve or pump state is a single character at reply position 10.
            m_BalvePomp.Read = CInt(OutText.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    '*************************************************************
    '*Open Close Balve every channel
    'Function:  BalvePompWrite(byval value as integer)
    '* 
    '* @param: Value integer (0=Close,1=Open)
    '*
    '* @return:    0=Normal Complete
    '*             >0=Comm Error
    '*             -9   = Code Error
    'Description: Open or Close Balve
    '*************************************************************
    Public Overrides Function BalvePompWrite(ByVal value As Integer) As Integer
        Dim Ret As Integer
        Dim CmdStr, ValueStr, ResponseStr, StrDate As String
        Try

            m_commTimeOut = g_Setting.TimeOutA

            ' In simulation-debug mode the command is only recorded through debugCommanIn. Nothing
            ' is sent and m_BalvePomp is not updated, yet the method returns 0.
            If SimDebugOut = True Then
                debugCommanIn("BP,W")
            Else
                CmdStr = "BP"
                StrDate = "W"
                ValueStr = value
                ResponseStr = ""

                ' The integer value (0 close, 1 open) is sent as its string form, and the state
                ' the device reports back replaces the cached state.
                Ret = MakeCmdStrAndSendCmdStr(CmdStr, StrDate, ValueStr, EOT, ResponseStr, 10, "01")
                If Ret <> 0 Then
                    Return Ret
                End If
                m_BalvePomp.Read = CInt(ResponseStr.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
    Public Overrides Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer

    End Function

    Protected m_FlowValueThreshold As StructureCommandResponse21
    Public ReadOnly Property FlowValueThreshold() As StructureCommandResponse21
        Get
            Return m_FlowValueThreshold
        End Get
    End Property
    Public Function FlowValueThresholdRead() As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Try
            ' Both Read and OptRead are cleared first, so a failed or blank reply leaves 0.
            m_FlowValueThreshold.Read = 0
            m_FlowValueThreshold.OptRead = 0

            m_commTimeOut = g_Setting.TimeOutA

            InText = "CP"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            ' The threshold occupies 4 characters from position 10. A field of only spaces trims
            ' to empty and leaves Read at 0.
            Dim tmp As String = OutText.Substring(10, 4).Trim
            If tmp <> "" Then
                m_FlowValueThreshold.Read = CInt(tmp)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function NowDensityValueRead() As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim I As Integer
        Dim Sensor As String
        Try
            m_commTimeOut = g_Setting.TimeOutA

            InText = "DN"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            ' An ACK in place of data means no readings are available, which is reported as -5.
            If OutText.Substring(10, 1) <> Chr(6) Then

                For I = 1 To SensorCmdCount

                    Sensor = OutText.Substring(10 + (I - 1) * 9, 8).Replace("+", "").Trim
                    If Sensor <> "********" Then
                        m_NowDensityValue.Read.SensorValue(I - 1) = _
                        g_ClsOther.CheckToGasValuePoint(True, Sensor, m_Point.Read.Point(I - 1))
                    Else
                        ' A field of eight asterisks has no reading, and the fixed value 56797 is
                        ' stored for that sensor in its place.
                        m_NowDensityValue.Read.SensorValue(I - 1) = 56797
                    End If
                Next I
            Else
                Return -5
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property BaseFlowSingle() As Single
        Get
            Return m_BaseFlowSingle
        End Get
    End Property

    Protected m_BaseFlowSingle As Single

    Public Overrides Function ADValueRead() As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim Idx As Integer
        Dim ValueAry() As String
        Try

            m_commTimeOut = g_Setting.TimeOutA

            InText = "HA"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If

            ' The last 4 characters of the reply are dropped before the fields are split, so they
            ' do not become part of the final channel value.
            OutText = Mid(OutText, 1, Len(OutText) - 4)
            OutText = OutText.Substring(10)
            ValueAry = OutText.Split(","c)

            ' Exactly 22 channels (0 to 21) are copied. A reply with fewer comma-separated fields
            ' raises IndexOutOfRangeException, and the method returns -9.
            For Idx = 0 To 21
                m_ADValue.Read.Ch(Idx) = ValueAry(Idx)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function DeviceConnectionConfirmRead() As Integer

        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim DtectModel As String
        Try
            m_commTimeOut = g_Setting.TimeOutA
            InText = "RC"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            DtectModel = OutText.Substring(10).Trim 'ModelName check
            ' m_Model changes only when the reply contains "GX-Force". Any other model text leaves
            ' it as it was, and the method still returns 0.
            If InStr(DtectModel, "GX-Force") <> 0 Then
                m_Model = "GX-Force"
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function AlarmCheckStart(ByVal dat As String) As Integer  'Alarm Setting Check
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Try

            m_commTimeOut = g_Setting.TimeOutA

            InText = "RM"
            StrDate = "S"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, dat, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            ' The reply holds three one-digit results at positions 10, 12 and 14, each separated
            ' by one character. A non-digit there throws and the method returns -9.
            m_AlarmCheck.Data1 = CInt(OutText.Substring(10, 1))
            m_AlarmCheck.Data2 = CInt(OutText.Substring(12, 1))
            m_AlarmCheck.Data3 = CInt(OutText.Substring(14, 1))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function AlarmCheckEnd() As Integer  'Alarm Setting Check
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String

        Try
            m_commTimeOut = g_Setting.TimeOutA

            InText = "RM"
            StrDate = "E"
            OutText = ""
            ' The end command sends no payload, and its reply is not parsed; only the
            ' communication result matters.
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            'success
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    'LeakDispType 20111018
    Protected m_LeakDispType As Integer
    Public ReadOnly Property LeakDispType() As Integer
        Get
            Return m_LeakDispType
        End Get
    End Property
    Public Function ReadLeakDispType() As Integer
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Try
            ' -1 marks an unknown type, so any failure below leaves the property at -1.
            m_LeakDispType = -1 'Read Error


            m_commTimeOut = g_Setting.TimeOutA

            InText = "UO"
            StrDate = "R"
            OutText = ""
            Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, OutText, EOT, OutText, 10, "02")
            If Ret <> 0 Then
                Return Ret
            End If
            '0,1
            m_LeakDispType = CInt(OutText.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function WriteLeakDispType(ByVal dtype As Integer) As Integer
        Dim InText As String
        Dim Ret As Integer
        Dim StrDate As String
        Dim StrValue As String
        Dim OutText As String
        Dim Retry As Integer
        Try

            m_commTimeOut = g_Setting.TimeOutA

            InText = "UO"
            StrDate = "W"
            StrValue = dtype
            OutText = ""
            Retry = 1
            Do
                Ret = MakeCmdStrAndSendCmdStr(InText, StrDate, StrValue, EOT, OutText, 10, "02")
                If Ret <> 0 Then
                    Return Ret
                End If
                ' Success means the device echoes the written value at position 10. For dtype 1,
                ' the reply must carry "1" there, or the command is resent until MaxRetry is
                ' exceeded and -5 is returned.
                If StrValue = OutText.Substring(10, StrValue.Length) Then
                    Exit Do
                End If
                If Retry > g_Setting.MaxRetry Then
                    Return -5
                Else
                    Retry += 1
                End If
            Loop

            ' The cached type comes from the device's echo, not from dtype.
            m_LeakDispType = CInt(OutText.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean
        Dim InText, OutText As String
        Dim Ret As Integer
        Dim StrDate As String
        Try
            m_commTimeOut = g_Setting.TimeOutA

            StrDate = "C"
            InText = ""
            OutText = ""
            ' The caller's command code is sent with mode C and an empty payload. A zero result
            ' counts as complete, and the raw code is kept in m_Complete.Ret.
            Ret = MakeCmdStrAndSendCmdStr(cmd, StrDate, InText, EOT, OutText, 10, "02")
            m_Complete.Ret = Ret
            If Ret = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            ' An exception returns True and bypasses the normal setting of m_Complete.
            Return True
        End Try
    End Function

#Region " Connect Files "
    Friend Overrides Function DownloadLogs() As Integer
        Dim Filename As String
        ' For serial "A/1", for example, the name is built from ValideName(SerialNo), an
        ' underscore, Model and m_TrendSuffix inside the log folder under StartupDirectory.
        Filename = StartupDirectory & "\log\" & ValideName(SerialNo) & "_" & Model & m_TrendSuffix
        Return DownloadLogs(Filename)
    End Function
    Friend Overloads Function DownloadLogs(ByVal filename As String) As Integer
        Dim Text As String
        Dim Ret As Integer
        Try
            Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message548"), Trim(SerialNo), "", "")
            g_MainForm.WriteLogList(1, Text)
            ' Downloaded is set before the dump so that ReadLog can clear it when a reader fails.
            ' A failed dump clears it and returns before any log parsing.
            Downloaded = True

            Ret = FlashMemoryDumpRead(filename)
            If Ret <> 0 Then
                Downloaded = False
                Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), Trim(SerialNo), "", "")
                g_MainForm.WriteLogList(1, Text)
                Return Ret
            End If

            ' The device is marked busy and cradle polling is turned on while the dumped file is
            ' parsed.
            Status = EnumStatus.Busy
            Cradle.EnablePolling = True
        Catch ex As Exception

        End Try
        ' ReadLog runs outside the first Try, so it still runs if an exception was swallowed
        ' above. Its return value is not checked.
        ReadLog(filename)
        Try
            Status = EnumStatus.Standby
            g_MainForm.RefreshDeviceList()

            ' Both the CAL and BUMP LEDs are set to orange. A failure of either is logged with the
            ' cradle port, and the rest of the sequence continues.
            Ret = Cradle.CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.CAL)
            If Ret <> 0 Then
                Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, Text)
            End If
            Ret = Cradle.CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.BUMP)
            If Ret <> 0 Then
                Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Cradle.CommPort, "", "")
                g_MainForm.WriteLogList(1, Text)
            End If

            ' NCI status is read only after the clear command succeeds.
            Ret = ClearNCIRead()
            If Ret = 0 Then
                NCIstatusRead()
            End If

            ' The auto power-off deadline restarts from now after each download.
            AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Function

    Friend Function ReadLog(ByVal filename As String) As Integer
        Dim Text As String
        Dim tmp As Integer
        Dim ErrorCode As Integer
        Dim conSQL As OleDbCon = Nothing
        Dim ErrorCollect As Integer
        Try

            ' A missing ROM number is replaced with "99999" before the file readers run.
            If m_RomNumber.Read Is Nothing Then m_RomNumber.Read = "99999"

            conSQL = New OleDbCon(g_Setting.DataLocation, DBPass, 1000, 10)
            Dim ID As Integer = Me.ID

            ' FlashMemoryPartRead locks the same DBPass object, so the two never write to the
            ' database at the same time.
            SyncLock DBPass 'thread-safe
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start ReadLog " + SerialNo)
                Try
                    ErrorCollect = 0

                    conSQL.BeginTrans()

                    mDataCount = 0

                    ' The interval-trend result sets Downloaded for this load, overriding the
                    ' value DownloadLogs set. Any later reader failure can only clear it.
                    tmp = IntervalTrendFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 1
                    Else
                        Downloaded = True
                    End If

                    'Snapshot
                    tmp = SnapshotFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ' Each reader adds its own bit to ErrorCollect: interval 1, alarm trend 2,
                        ' alarm event 4, trouble event 8, calibration 16, power on/off 32, setting
                        ' 64, snapshot 128.
                        ErrorCollect += 128
                    End If

                    tmp = AlarmTrendFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 2
                    End If

                    tmp = AlarmEventFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 4
                    End If

                    tmp = TroubleEventFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 8
                    End If

                    ' This call passes an empty cradle, the date 12/31/1899 and True.
                    ' FlashMemoryPartRead calls the same reader with the real cradle, the PC
                    ' calibration date and False.
                    tmp = CalibrationHistoryFileRead("", #12/31/1899#, conSQL, filename, True) 'Current Information Calbration
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 16
                    End If

                    tmp = PowerOnOffEventFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 32
                    End If


                    tmp = SettingEventFileRead(ID, conSQL, filename)
                    If tmp <> 0 Then
                        Downloaded = False
                        ErrorCollect += 64
                    End If

                    ' The transaction is committed even when some readers returned nonzero, so
                    ' records from the readers that succeeded are kept.
                    conSQL.CommitTrans()

                    If Downloaded Then
                        Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), Trim(SerialNo), "", "")
                        g_MainForm.WriteLogList(1, Text)
                    Else
                        Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message121"), Trim(SerialNo), "", "")
                        ' In DEBUG log mode the failure message carries the ErrorCollect sum. For
                        ' example, failed alarm-event and setting reads show 4 + 64 = 68.
                        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then Text = Text & " " & ErrorCollect
                        g_MainForm.WriteLogList(1, Text)
                    End If

                Catch ex As System.Threading.ThreadAbortException
                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                    ' Only an unexpected exception rolls back the whole transaction. A thread
                    ' abort is caught by the empty handler above, so it skips this rollback and
                    ' reporting.
                    conSQL.RollbackTrans()

                    Downloaded = False
                    Text = g_ClsAppMessage.GetMessage("Message568")
                    g_MainForm.WriteLogList(1, Text)
                    Return -9
                End Try

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end ReadLog " + SerialNo)
            End SyncLock 'thread-safe

        Finally

            ' The connection is closed on every exit path, including the -9 return. The success
            ' path returns the default 0.
            If Not conSQL Is Nothing Then
                conSQL.Disconnect()
                conSQL = Nothing
            End If

        End Try
    End Function

#End Region

#Region "FlashMemory threadFlashRead "
    Friend Overrides Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, _
                                   ByVal calDatePc As Date) As Integer
        ' The worker thread is kept in threadFlashMemoryPartRead. It is a background thread, so it
        ' does not keep the application running on exit.
        threadFlashMemoryPartRead = New Threading.Thread(AddressOf Parameterized)

        Dim obj As Object
        Dim ret As Integer

        ' The array order (path, cradle, date) must match how Parameterized unpacks it.
        Dim Ary(2) As Object

        Ary(0) = FilePath
        Ary(1) = cradle
        Ary(2) = calDatePc
        obj = Ary

        threadFlashMemoryPartRead.IsBackground = True
        threadFlashMemoryPartRead.Start(obj)
        ' The method returns 0 right after the thread starts; the outcome of the dump is not
        ' reported to the caller.
        Return ret
    End Function
    Private Sub Parameterized(ByVal obj As Object)
        Try
            ' Any exception from the cast or from the read is swallowed here, because nothing on
            ' this thread could receive it.
            Dim lp As Object() = CType(obj, Object())
            FlashMemoryPartRead(CType(lp(0), String), CType(lp(1), String), CType(lp(2), Date))
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "FlashMemory Threading Dump"
    'Data Dump: calibration sectors
    Friend Overrides Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, _
                                              ByVal calDatePc As Date) As Integer

        Dim conSQL As OleDbCon = Nothing
        Dim tmp As Integer
        Dim StartSector As Integer
        Dim EndSector As Integer
        Dim StartBlockEndPoint As Integer
        Dim EndBlockEndPoint As Integer
        Dim Power As Boolean

        mBinDumpPath = FilePath

        ' The binary file is initialised at the full flash size before any sectors are read into
        ' it.
        InitializeBinary(FilePath, FLASH_SIZE)

        Try
            ' Addresses are converted to sector indexes by dividing by IRDA_GETN. For example, an
            ' address of 4096 with IRDA_GETN 256 gives sector 16, and a size of 1024 gives that
            ' block an end sector of 16 + 4 - 1 = 19.
            StartSector = CalibrationSectorSp / IRDA_GETN
            EndSector = CalibrationSectorEp / IRDA_GETN

            StartBlockEndPoint = StartSector + CalibrationSectorSz / IRDA_GETN - 1
            EndBlockEndPoint = EndSector + CalibrationSectorSz / IRDA_GETN - 1

            GetBinDump2(FilePath, StartSector, StartSector, 0)
            ' The first start sector is read alone so inRecord can decide where the calibration
            ' records are. Case 1 reads the end area, case 2 reads the rest of the start area, and
            ' case 3 reads nothing more.
            Select Case inRecord(CalibrationSectorSp, LG_CALIBRATION_SZ, False)
                Case 1
                    GetBinDump2(FilePath, EndSector, EndBlockEndPoint, LG_CALIBRATION_SZ)
                Case 2
                    GetBinDump2(FilePath, StartSector + 1, StartBlockEndPoint, LG_CALIBRATION_SZ)
                Case 3

            End Select
            ' The connection is opened inside the DBPass lock, and no transaction is used for this
            ' single reader.
            SyncLock DBPass 'thread-safe
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock start FlashMemoryPartRead " + SerialNo)
                Try
                    conSQL = New OleDbCon(g_Setting.DataLocation, DBPass, 1000, 10)
                    Power = False
                    ' The reader's result in tmp is not checked. Errors surface only as
                    ' exceptions, which are logged with marker 1 inside the lock and marker 2
                    ' outside it.
                    tmp = CalibrationHistoryFileRead(cradle, calDatePc, conSQL, FilePath, Power)
                Catch ex As System.Threading.ThreadAbortException
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                Catch ex As Exception
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 1")
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                End Try
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end FlashMemoryPartRead " + SerialNo)
            End SyncLock 'thread-safe
        Catch ex As System.Threading.ThreadAbortException
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "FlashMemoryPartRead 2")
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
        Finally
            ' The connection is released whether or not the dump or the database step failed.
            If Not conSQL Is Nothing Then
                conSQL.Disconnect()
                conSQL = Nothing
            End If
        End Try
    End Function
#End Region

End Class
