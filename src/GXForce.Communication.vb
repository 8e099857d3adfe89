Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Log file kinds passed to SetHeader as typ: interval trend 0, alarm trend 1, and the
    ''' snapshot/calibration-completed records 3 (the numbers the siblings' SetHeader tests).
    ''' </summary>
    Private Enum LogFileType
        Interval = 0
        Alarm = 1
        CalCompleted = 3
    End Enum

    ''' <summary>
    ''' Event code of an interval or alarm record with no event (the siblings clear these to 0).
    ''' </summary>
    Private Enum TypeEvents
        NoAction = 0
    End Enum

    ''' <summary>
    ''' Sensor type by channel position: channel 0 isobutane (HC), channel 1 FREON11 (F1), the
    ''' others the standard sensor (SX); the same 0, 1 and 6 the sibling classes store.
    ''' </summary>
    Private Enum ESensorType
        HC = 0
        F1 = 1
        SX = 6
    End Enum

    ''' <summary>
    ''' Sampling mode held in GasBase.Sampling. SetHeader stores BaseDevice.SamplingType values
    ''' there, so these equal SamplingType.SamplingNormal and SamplingType.SamplingFast.
    ''' </summary>
    Private Enum SamplingModeEnums
        modeNormal = SamplingType.SamplingNormal
        modeFastSTEL = SamplingType.SamplingFast
    End Enum

    ''' <summary>Database password for the log database; also the lock that serialises log writes.</summary>
    Private DBPass As String = "<db-password>"

    ''' <summary>When True, BalvePompWrite only traces the command instead of sending it.</summary>
    Private SimDebugOut As Boolean

    ''' <summary>
    ''' Four sensors. Sizes the per-sensor arrays the reads fill, marks table entry 0 of every
    ''' channel unused, and sets the flash log areas. The flash map and block size are those of
    ''' the GX-6100 generation, whose EP reply form (STX 0002EP,R,XXXX, then IRDA_GETN bytes)
    ''' this class reads.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_startTime = Now()
        m_Model = "GX-Force"

        m_SensorCount = 4
        m_SensorCmdCount = 4
        m_SensorDataCount = 4

        ReDim m_Sensor(SensorCmdCount - 1)
        ReDim m_Point.Read.Point(SensorCmdCount - 1)
        ReDim m_unit.Read.Data(SensorCmdCount - 1)
        ReDim m_SensorType.Read.Type(SensorCmdCount - 1)
        ReDim m_name.Read.Data(SensorCmdCount - 1)
        ReDim m_FullScale.Read.Data(SensorCmdCount - 1)
        ReDim m_digit.Read.Data(SensorCmdCount - 1)

        ReDim m_ZeroCalibration.Read.SensorValue(SensorCmdCount * 3 - 1)
        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
        ReDim m_GasCalibration.Read.SensorValue(8)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)

        ReDim m_BumpResult.Read.judge(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.result(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.test(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.execDate(SensorCmdCount - 1)

        ReDim m_StationID.Read.List(127)
        ReDim m_UserID.Read.List(127)

        ReDim m_GasCombination.Read.Sensor(SensorCmdCount - 1)
        ReDim m_GasCombination.keep.Sensor(SensorCmdCount - 1)

        ReDim m_FirstAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_FirstAlarm.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_SecondAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_SecondAlarm.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_ThirdAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_ThirdAlarm.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_STELAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_STELAlarm.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_TWAAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_TWAAlarm.Write.SensorValue(SensorCmdCount - 1)

        ReDim m_AutoCALDensity.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_NowDensityValue.Read.SensorValue(SensorCmdCount - 1)

        ReDim m_LimitAlarm.Under.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitAlarm.Upper.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitSTEL.Under.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitSTEL.Upper.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitTWA.Under.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitTWA.Upper.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitCalCons.Under.SensorValue(SensorCmdCount - 1)
        ReDim m_LimitCalCons.Upper.SensorValue(SensorCmdCount - 1)

        ' HA R answers 22 channels.
        ReDim m_ADValue.Read.Ch(21)

        ReDim m_LastCalibration.Read.Before(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.After(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.CalDate(SensorCmdCount - 1)
        ReDim m_LastBump.Read.Before(SensorCmdCount - 1)
        ReDim m_LastBump.Read.After(SensorCmdCount - 1)
        ReDim m_LastBump.Read.CalDate(SensorCmdCount - 1)

        ReDim m_AllGasData.Read.GasName3(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)

        ' Zero suppress and zero follower carry one entry more than the sensors.
        ReDim m_ZeroSuppress.Data(SensorCmdCount)
        ReDim m_ZeroFollower.Read.Sensor(SensorCmdCount)
        ReDim m_ZeroFollower.keep.Sensor(SensorCmdCount)

        ReDim m_SDMMailBump(SensorCmdCount - 1)
        ReDim m_SDMMailCal(SensorCmdCount - 1)
        ReDim m_SDMCal(SensorCmdCount - 1)

        ' This class's own per-sensor and log buffers.
        ReDim LIData(SensorCmdCount - 1, 30)
        ReDim m_TableNo(SensorCmdCount - 1)
        ReDim LP_IsobutaneNO(30)
        ReDim m_A7(SensorCmdCount - 1)
        ReDim m_CalGroup(SensorCmdCount - 1)
        ReDim m_SDMSno(SensorCmdCount - 1)
        ReDim m_SDMSnoBump(SensorCmdCount - 1)
        ReDim m_MainteDate(SensorCmdCount - 1)
        ReDim m_PartsDate(5)
        ReDim m_Stealth(1)
        ReDim m_SetConfirmationBeep(1)
        ReDim m_Notice(2)
        ReDim m_OI(1)
        ReDim m_RadioRuleString(5)
        ' The log tables take one gas group more than the sensors.
        ReDim GasLists(SensorCount)
        ReDim tmpGasLists(SensorCount)
        ReDim GasEvents(2048)
        ReDim TimeCount(5)
        ReDim GasDatas(1024)
        ReDim SettingDatas(512)
        ReDim GasDatasSnap(6)

        m_BumpFunc.Read = 1
        m_BumpInterval.Read = -1
        m_battery.Read = 1
        m_BatteryErrorAlkali = 2202

        m_lastinterval.UserID = ""
        m_lastinterval.StationID = ""
        m_lastinterval.SerialNo = ""

        Dim idx As Integer
        Dim pos As Integer = 0
        For idx = 0 To SensorCmdCount - 1
            LIData(idx, pos).Name3 = "***"
            LIData(idx, pos).Name = "**********"
            LIData(idx, pos).FullScale = -101
            LIData(idx, pos).Digit = -101
            LIData(idx, pos).Point = -101
            LIData(idx, pos).Unit = CStr(-101)
            LIData(idx, pos).Warn = -121
            LIData(idx, pos).Alarm = -121
            LIData(idx, pos).AlarmH = -121
            LIData(idx, pos).Stel = -121
            LIData(idx, pos).Twa = -121
            LIData(idx, pos).AutoCal = -121
            LIData(idx, pos).AlarmLoLimit = -101
            LIData(idx, pos).AlarmHiLimit = -101
            LIData(idx, pos).StelLoLimit = -101
            LIData(idx, pos).StelHiLimit = -101
            LIData(idx, pos).TWALoLimit = -101
            LIData(idx, pos).TWAHiLimit = -101
            LIData(idx, pos).CalLoLimit = -101
            LIData(idx, pos).CalHiLimit = -101
        Next
        LP_IsobutaneNO(1) = 1
        LP_IsobutaneNO(7) = 1
        LP_IsobutaneNO(11) = 1

        IntervalSectorSp = &HA0000
        IntervalSectorEp = &HBFF00
        IntervalSectorSz = &H100
        CalibrationSectorSp = &H80000
        CalibrationSectorSz = &H20000
        AlarmTrendSectorSp = &H20000
        AlarmTrendSectorEp = &H44000
        AlarmTrendSectorSz = &H4000
        AlarmTrendSectorGap = &H980
        AlarmHeadSectorSp = &H20000
        AlarmHeadSectorEp = &H44000
        AlarmHeadSectorSz = &H4000
        EventAlarmSectorSp = &H60000
        EventAlarmSectorSz = &H10000
        EventTroubleSectorSp = &H70000
        EventTroubleSectorSz = &H10000
        SnapSectorSp = &H4F000
        SnapSectorSz = &H11000
        SettingSectorSp = &H10000
        SettingSectorSz = &H10000
        PowerSectorSp = &H0
        PowerSectorSz = &H10000

        LG_POWER_SZ = &H100
        LG_CALIBRATION_SZ = &H200
        LG_ALARM_EVENT_SZ = &H100
        LG_TROUBLE_EVENT_SZ = &H100
        LG_SNAP_REC_SZ = &H100
        LG_SETTING_REC_SZ = &H200
        LG_ALARM_HEAD_SZ = &H100
        LG_ALARM_DATA_SZ = &H10
        LG_ALARM_RECORD = 720
        LG_ALARM_TREND_SZ = LG_ALARM_RECORD * LG_ALARM_DATA_SZ
        FLASH_SIZE = &H100000
        IRDA_GETN = &H200
    End Sub

    ''' <summary>
    ''' Builds one frame and sends it up to g_Setting.MaxRetry times. The frame is STX + "00" +
    ''' channel + cmd + "," + subcmd + "," + data + ETX + two-character checksum + endStr. Returns 0
    ''' on success, -1 for a timeout, -2 for a checksum error, -3 for NAK, -4 for a bad header, -5
    ''' for SUB and -6 for FF (or NAK to LI R) in the status position. -5 and -6 are not retried.
    ''' </summary>
    Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retStr As String, Optional ByVal chkPos As Short = 10, Optional ByVal chnl As String = "02") As Integer
        Dim addr As String = "00"
        Dim cmdStr As String
        Dim cntr As Integer
        Dim returnValue As Integer
        Dim str As String

        cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

        For cntr = 1 To g_Setting.MaxRetry
            If cntr > 1 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") ]")
            End If
            retStr = ""
            g_MainForm.SetPortSignal = True
            returnValue = Cradle.SendCommand(cmdStr, retStr)
            g_MainForm.SetPortSignal = False
            If returnValue = -1 Then
                str = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)
            End If
            If returnValue = 0 Then
                If retStr.Length < 10 Then returnValue = -4
                If retStr.Substring(0, 1) <> STX Then returnValue = -4
                If retStr.Substring(0, 8) <> cmdStr.Substring(0, 8) Then returnValue = -4
            End If
            If returnValue = 0 Then
                If Not ChechSum(retStr) Then returnValue = -2
            End If
            If returnValue = 0 Then
                If retStr.Substring(chkPos, 1) = NAK Then
                    If cmd = "LI" And subcmd = "R" Then
                        returnValue = -6
                    Else
                        returnValue = -3
                    End If
                End If
                If retStr.Substring(chkPos, 1) = ChrW(26) Then returnValue = -5
                If retStr.Substring(chkPos, 1) = ChrW(12) Then returnValue = -6
            End If
            If cntr > 1 Or returnValue <> 0 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") -> " & returnValue & " ]")
            End If
            If returnValue = 0 Or returnValue = -5 Or returnValue = -6 Then
                Return returnValue
            End If
            ' A checksum error or another negative code sends NAK in place of the data next time;
            ' timeouts, NAK replies and header errors resend the frame unchanged.
            If returnValue < 0 And returnValue <> -1 And returnValue <> -3 And returnValue <> -4 Then
                cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & NAK & ETX
                cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            Else
                cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
                cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            End If
        Next

        str = "Command " & cmd & " "
        Select Case returnValue
            Case -1
                str = str & "Timeout error"
            Case -2
                str = str & "Check sum error"
            Case -3
                str = str & "Response error"
            Case -4
                str = str & "Header error"
            Case Else
                str = str & "COM error"
        End Select
        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)
        Return returnValue
    End Function

    ''' <summary>
    ''' Sends a text command on channel "02" and reads bytelen raw bytes into retBin. Only the
    ''' transfer status counts; after a timeout an RC R is sent before the next try, and if that
    ''' fails too the timeout is returned at once.
    ''' </summary>
    Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer
        Dim addr As String = "00"
        Dim chnl As String = "02"
        Dim cmdStr As String
        Dim cntr As Integer
        Dim returnValue As Integer
        Dim str As String

        cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

        For cntr = 1 To g_Setting.MaxRetry
            If cntr > 1 Then
                g_MainForm.WriteLogList(2, "#" & chnl & " [ " & cmd & " " & subcmd & " (" & cntr & ") ]")
            End If
            g_MainForm.SetPortSignal = True
            returnValue = Cradle.SendCommand(cmdStr, retBin, bytelen)
            g_MainForm.SetPortSignal = False
            If returnValue = -1 Then
                str = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)
                Dim resetStr As String = ""
                If MakeCmdStrAndSendCmdStr("RC", "R", "", EOT, resetStr) <> 0 Then
                    Return returnValue
                End If
            End If
            If cntr > 1 Or returnValue <> 0 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") -> " & returnValue & " ]")
            End If
            If returnValue = 0 Then
                Return returnValue
            End If
        Next

        str = "Command " & cmd & " "
        Select Case returnValue
            Case -1
                str = str & "Timeout error"
            Case -2
                str = str & "Check sum error"
            Case -3
                str = str & "Response error"
            Case -4
                str = str & "Header error"
            Case Else
                str = str & "COM error"
        End Select
        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)
        Return returnValue
    End Function

    ''' <summary>
    ''' The sum covers everything up to and including the first ETX; the received sum is the two
    ''' characters before the one-character terminator.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim chkstr As String = cmdStr.Substring(0, InStr(cmdStr, ETX))
        Dim buff As String = cmdStr.Substring(cmdStr.Length - 3, 2)
        Return CalculateSum(chkstr) = buff
    End Function

    ''' <summary>
    ''' Reads every sensor's gas (GJ R): per sensor a 33-character block, blocks 34 apart from
    ''' offset 10: short name (3), name (10), full scale (8), resolution (8), unit (4). A block of
    ''' asterisks is an unused channel. Returns 0, the send code, or -9 on a malformed reply.
    ''' </summary>
    Public Overrides Function AllGasDataRead() As Integer
        Dim retStr As String = ""
        Dim rtn As Integer
        Dim intCnt As Integer
        Dim buff As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            rtn = MakeCmdStrAndSendCmdStr("GJ", "R", "", EOT, retStr, 10, "02")
            If rtn <> 0 Then Return rtn

            For intCnt = 1 To SensorCmdCount
                buff = retStr.Substring(10 + (intCnt - 1) * 34, 33)
                If buff = "".PadRight(33, "*"c) Then
                    m_Point.Read.Point(intCnt - 1) = 0
                    m_AllGasData.Read.GasName(intCnt - 1) = "---"
                    m_AllGasData.Read.GasName3(intCnt - 1) = "---"
                    m_AllGasData.Read.Unit(intCnt - 1) = ""
                    m_AllGasData.Read.FullScale(intCnt - 1) = -101
                    m_AllGasData.Read.Digit(intCnt - 1) = -101
                    m_GasCombination.Read.Sensor(intCnt - 1) = 0

                    m_name.Read.Data(intCnt - 1) = "---"
                    m_FullScale.Read.Data(intCnt - 1) = -101
                    m_digit.Read.Data(intCnt - 1) = -101
                    m_unit.Read.Data(intCnt - 1) = CStr(0)
                    m_SensorType.Read.Type(intCnt - 1) = -100
                Else
                    m_Point.Read.Point(intCnt - 1) = g_ClsOther.CheckPointPos(Mid(buff, 22, 8))
                    m_AllGasData.Read.GasName(intCnt - 1) = Mid(buff, 4, 10).Trim
                    m_AllGasData.Read.GasName3(intCnt - 1) = Mid(buff, 1, 3)
                    m_AllGasData.Read.FullScale(intCnt - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(buff, 14, 8), m_Point.Read.Point(intCnt - 1))
                    m_AllGasData.Read.Digit(intCnt - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(buff, 22, 8), m_Point.Read.Point(intCnt - 1))
                    m_AllGasData.Read.Unit(intCnt - 1) = Mid(buff, 30, 4).Trim
                    m_GasCombination.Read.Sensor(intCnt - 1) = intCnt

                    m_name.Read.Data(intCnt - 1) = Mid(buff, 4, 10).Trim
                    m_FullScale.Read.Data(intCnt - 1) = m_AllGasData.Read.FullScale(intCnt - 1)
                    m_digit.Read.Data(intCnt - 1) = m_AllGasData.Read.Digit(intCnt - 1)
                    m_unit.Read.Data(intCnt - 1) = CStr(g_ClsOther.StrUnitCode(Mid(buff, 30, 4).Trim))
                    Select Case intCnt - 1
                        Case 0
                            m_SensorType.Read.Type(intCnt - 1) = ESensorType.HC
                        Case 1
                            m_SensorType.Read.Type(intCnt - 1) = ESensorType.F1
                        Case Else
                            m_SensorType.Read.Type(intCnt - 1) = ESensorType.SX
                    End Select
                End If
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Gas selection is written by table number through AllGasIndexWrite; like every sibling
    ''' class this writes nothing.
    ''' </summary>
    Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
        Return 0
    End Function

    Public Overrides Sub InsertLastCalHist(ByVal logOleDB As General.OleDbCon)
        WriteLastCalHist(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortCal(ByVal logOleDB As General.OleDbCon)
        WritePortCal(logOleDB)
    End Sub

    Public Overrides Sub UpdatePortBump(ByVal logOleDB As General.OleDbCon)
        WritePortBump(logOleDB)
    End Sub

End Class
