' Drives a two-sensor gas instrument through the serial Cradle link. The constructor sizes every
' per-sensor array for two sensors, fills placeholder gas tables and sets the flash-memory layout.
' MakeCmdStrAndSendCmdStr sends framed ASCII commands and checks the replies, with retries.
' SendStrReceiveBin does the same for binary replies. AllGasDataRead uses the "GJ" command to fill
' the per-sensor name, range and unit fields. Those fields are indexed by sensor, so the arrays
' the constructor sizes must exist before any read fills them.
Imports System.Threading
Imports DockingE2.BaseCommunication

Partial Public Class Welretro
  Inherits BaseDevice

  Private mError As Boolean
  Private Const DEC_LEN As Integer = 8

  Private LastComment As String = ""
  Private LastOperator As String = ""

  Friend mBinDumpPath As String

  Dim GasBase As GasIntervalBaseInfoType
  Dim tmpGasBase As GasIntervalBaseInfoType

  ''' <summary>
  ''' Three list slots (indices 0 to 2), and 2049 event slots below, because VB array bounds are
  ''' upper indices, not counts.
  ''' </summary>
  Friend GasLists(2) As GasIntervalListDataType
  Dim tmpGasLists(2) As GasIntervalListDataType
  Dim GasEvents(2048) As GasIntervalEventType
  Dim TimeCount(5) As Long
  Dim cntEvent As Integer

  Dim curDate As Date
  Dim mUnitEventCount As Long
  Dim mEventCount As Long

  Dim GasDatas(1024) As GasAlarmValuesType
  Dim mDataCount As Long

  Dim SettingDatas(512) As ChangeSettingType
  Dim mSettingCnt As Long

  ''' <summary>
  ''' Two rows (0 and 1) of 31 entries each; the constructor fills every entry with "***" names and
  ''' -101/-121 placeholder numbers until real data replaces them.
  ''' </summary>
  Friend LIData(1, 30) As LIType
  Protected m_TableNo(1) As Integer
  Friend LSData As LSType
  ''' <summary>
  ''' One flag per LIData column (0 to 30); the constructor sets indices 1, 7 and 11 to 1 and every
  ''' other index to 0.
  ''' </summary>
  Friend LP_IsobutaneNO(30) As Integer
  Friend B4data As New B4Type
  Friend GLdata(10) As GLType
  Dim m_lastinterval As LastIDType

#Region "RC"
  '#######################################################################
  '   For Command R_C 
  '#######################################################################
  Protected m_HcTableNo As Integer 'HC.TABLE NO.
  Protected m_CurveNo As Integer 'CURVE NO.
  Protected compen(1, 4) As Single 'COMPENSATION

  Protected m_ThirdAlarm As StructureCommandResponse2
  Protected m_LimitAlarm As StructureCommandResponse5
  Protected m_LimitSTEL As StructureCommandResponse5
  Protected m_LimitTWA As StructureCommandResponse5
  Protected m_LimitCalCons As StructureCommandResponse5
  Protected m_CalGroup(1) As Integer 'CAL.GROUP
  Protected m_SDMSno(1) As String
  Protected m_SDMSnoBump(1) As String
  Protected m_MainteDate(1) As String 'MAINTE DATE
  Protected m_PartsDate(2) As String 'PARTS DATE
  Protected m_IRMno As String
  Protected m_SPENo As StructureCommandResponse9
  Protected m_Type As Integer
  Protected m_HCLongLife As StructureCommandResponse4
  Protected m_HCLongLifeDisp As StructureCommandResponse4
  Protected m_LELType As StructureCommandResponse4
  Protected m_HCmode As StructureCommandResponse4
  Protected m_SpanDisp As StructureCommandResponse4
  Protected m_IRUnit As StructureCommandResponse4
  Protected m_IRAir As Integer
  Protected m_TWA_A1H As StructureCommandResponse4
  Protected m_AlarmFunction As StructureCommandResponse4
  Protected m_Stealth(1) As Integer
  Protected m_buzzer As Integer
  Protected m_SetConfirmationBeep(1) As Integer
  Protected m_BumpReminder As StructureCommandResponse4
  Protected m_BumpPeriodCheckMethod As StructureCommandResponse4
  Protected m_Notice(2) As Integer
  Private m_BLE As Short
  Private m_AnyTimeIrDA As Short
  Protected m_BLEadvertise As Integer
  Protected m_BLEsuspendON As Integer
  Protected m_DevicePriorityData As Integer
  Protected m_DevicePriority As Integer
  Protected m_KeySound As StructureCommandResponse4
  Protected m_DispSetting As StructureCommandResponse4
  Private m_OI(1) As Short
  Protected m_AutoWakeupOnOff As Integer
  Protected m_CalGroupOnOff As Integer
  Protected m_UserPasswordOnOff As StructureCommandResponse4
  Protected m_UserPassword As StructureCommandResponse9
  Protected m_MaintePasswordOnOff As StructureCommandResponse4
  Protected m_MaintePassword As StructureCommandResponse9
  Protected m_PasswordProtectOnOff As StructureCommandResponse4
  Protected m_IRRomNumber As StructureCommandResponse9
  Protected m_BLERomNumber As StructureCommandResponse9
  Protected m_IRSUMValue As StructureCommandResponse9
  Protected m_EN As StructureCommandResponse4
  Protected m_WakeUpDate As String
  Protected m_Onetouch As Integer
  Protected m_N2CalEnable As Boolean
  ''' <summary>
  ''' Starts at -1, which no shown code assigns afterwards, so it can be told apart from any stored
  ''' result.
  ''' </summary>
  Protected m_N2CalResult As Integer = -1
#End Region

  Private m_ErrorOccured As Boolean

  ''' <summary>
  ''' Everything here is sized from SensorCmdCount after m_SensorCmdCount is set to 2, so these
  ''' assignments must stay ahead of the ReDims.
  ''' </summary>
  Public Sub New(ByVal model As String)
    m_startTime = Now
    m_Model = model

    m_SensorCount = 2
    m_SensorCmdCount = 2
    m_SensorDataCount = 2
    m_TrendSuffix = ".Dat"

    ' Each ReDim to SensorCmdCount - 1 gives exactly two elements, index 0 for sensor 1 and index
    ' 1 for sensor 2, matching the cnt - 1 indexing in AllGasDataRead.
    ReDim m_Sensor(SensorCmdCount - 1)
    ReDim m_Point.Read.Point(SensorCmdCount - 1)
    ReDim m_unit.Read.Data(SensorCmdCount - 1)
    ReDim m_SensorType.Read.Type(SensorCmdCount - 1)
    ReDim m_name.Read.Data(SensorCmdCount - 1)
    ReDim m_FullScale.Read.Data(SensorCmdCount - 1)
    ReDim m_digit.Read.Data(SensorCmdCount - 1)

    ' Three calibration values per sensor: 2 * 3 - 1 = 5 as upper bound gives six elements.
    ReDim m_ZeroCalibration.Read.SensorValue(SensorCmdCount * 3 - 1)
    ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
    ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
    ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
    ' A fixed upper bound of 8 gives nine elements, independent of the sensor count.
    ReDim m_GasCalibration.Read.SensorValue(8)
    ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
    ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
    ReDim m_BumpResult.Read.judge(SensorCmdCount - 1)
    ReDim m_BumpResult.Read.result(SensorCmdCount - 1)
    ReDim m_BumpResult.Read.test(SensorCmdCount - 1)
    ReDim m_BumpResult.Read.execDate(SensorCmdCount - 1)

    ' Station and user ID lists hold 128 entries each (indices 0 to 127).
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
    ReDim m_ADValue.Read.Ch(7)
    ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
    ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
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
    ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)

    ' These use SensorCmdCount itself as the upper bound, so they hold three elements, one more
    ' than the number of sensors.
    ReDim m_ZeroSuppress.Data(SensorCmdCount)
    ReDim m_ZeroFollower.Read.Sensor(SensorCmdCount)
    ReDim m_ZeroFollower.keep.Sensor(SensorCmdCount)

    Dim cnt1 As Integer
    Dim cnt2 As Integer

    ReDim m_SDMMailBump(1)
    ReDim m_SDMMailCal(1)
    ReDim m_SDMCal(1)

    m_BumpFunc.Read = 1
    m_BumpInterval.Read = -1

    m_battery.Read = 1
    m_BatteryErrorAlkali = 2202

    m_lastinterval.UserID = ""
    m_lastinterval.StationID = ""
    m_lastinterval.SerialNo = ""

    ' Outer loop over the two rows, inner over all 31 columns; names get asterisks, sizes -101 and
    ' alarm levels -121.
    For cnt2 = 0 To 1
    For cnt1 = 0 To 30
      LIData(cnt2, cnt1).Name3 = "***"
      LIData(cnt2, cnt1).Name = "**********"
      LIData(cnt2, cnt1).FullScale = -101
      LIData(cnt2, cnt1).Digit = -101
      LIData(cnt2, cnt1).Point = -101
      LIData(cnt2, cnt1).Unit = -101
      LIData(cnt2, cnt1).Warn = -121
      LIData(cnt2, cnt1).Alarm = -121
      LIData(cnt2, cnt1).AlarmH = -121
      LIData(cnt2, cnt1).Stel = -121
      LIData(cnt2, cnt1).Twa = -121
      LIData(cnt2, cnt1).AutoCal = -121
      LIData(cnt2, cnt1).AlarmLoLimit = -101
      LIData(cnt2, cnt1).AlarmHiLimit = -101
      LIData(cnt2, cnt1).StelLoLimit = -101
      LIData(cnt2, cnt1).StelHiLimit = -101
      LIData(cnt2, cnt1).TWALoLimit = -101
      LIData(cnt2, cnt1).TWAHiLimit = -101
      LIData(cnt2, cnt1).CalLoLimit = -101
      LIData(cnt2, cnt1).CalHiLimit = -101
    Next
    Next

    ' Clears every flag first, so only the three indices set next are 1.
    For cnt1 = 0 To LP_IsobutaneNO.Length - 1
      LP_IsobutaneNO(cnt1) = 0
    Next

    LP_IsobutaneNO(1) = 1
    LP_IsobutaneNO(7) = 1
    LP_IsobutaneNO(11) = 1
    ' Flash Memory Sector Address

    PowerSectorSp = &H0
    ' A power area of 0x8000 bytes at the start of flash.
    PowerSectorSz = &H8000

    ' Interval area spans 0x4FF00 - 0x3E000 = 0x11F00 bytes, which is 287 blocks of 0x100.
    IntervalSectorSp = &H3E000
    IntervalSectorEp = &H4FF00
    IntervalSectorSz = &H100

    ' Trend area spans 0x2B000 - 0x10000 = 0x1B000 bytes, that is nine 0x3000 blocks; the head
    ' area below uses the same address range.
    AlarmTrendSectorSp = &H10000
    AlarmTrendSectorEp = &H2B000
    AlarmTrendSectorSz = &H3000
    AlarmTrendSectorGap = &H180

    AlarmHeadSectorSp = &H10000
    AlarmHeadSectorEp = &H2B000
    AlarmHeadSectorSz = &H3000

    ' Alarm events, trouble events, calibration and settings each get a 0x8000 area, room for 128
    ' blocks of 0x100.
    EventAlarmSectorSp = &H50000
    EventAlarmSectorSz = &H8000
    EventTroubleSectorSp = &H60000
    EventTroubleSectorSz = &H8000

    CalibrationSectorSp = &H70000
    CalibrationSectorSz = &H8000

    SettingSectorSp = &H80000
    SettingSectorSz = &H8000

    LG_POWER_SZ = &H100
    LG_CALIBRATION_SZ = &H100  ' 256
    LG_ALARM_EVENT_SZ = &H100
    LG_TROUBLE_EVENT_SZ = &H100
    LG_SETTING_REC_SZ = &H100 '256
    LG_ALARM_TREND_SZ = &H4000
    LG_ALARM_HEAD_SZ = &H100
    LG_ALARM_DATA_SZ = &H10
    ' Integer division: 3600 \ 5 = 720.
    LG_ALARM_RECORD = 3600 \ 5
    ' 0x100000 is 1 MiB, and every sector end address above lies inside it.
    FLASH_SIZE = &H100000
    IRDA_GETN = &H100

  End Sub

#Region "Serial Communication with SDM"

  ''' <summary>
  ''' Returns 0 on success, -5 or -6 for the final status replies, or the last failing code once
  ''' MaxRetry attempts are used up; retStr holds the raw reply.
  ''' </summary>
  Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retStr As String,
                                          Optional ByVal chkPos As Short = 10, Optional ByVal chnl As String = "02") As Integer
    Dim devId As String = "00"
    Dim cmdStr As String
    ' Frame is STX, device "00", channel, command, subcommand and data separated by commas, then
    ' ETX; the checksum of all of that and the terminator are appended next.
    cmdStr = STX & devId & chnl & cmd & COMMA & subcmd & COMMA & data & ETX
    cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

    Dim i As Integer
    Dim errStr As String
    Dim ret As Integer

    i = 1
    Do
      ' The check runs at the top of the loop, so exactly MaxRetry sends happen before the last
      ' ret is logged and returned.
      If i > mdlCalibrationStation.g_Setting.MaxRetry Then
        errStr = "Command " & cmd & " "
        Select Case ret
          Case -1
            errStr = errStr & "Timeout error"
          Case -2
            errStr = errStr & "Check sum error"
          Case -3
            errStr = errStr & "Response error"
          Case -4
            errStr = errStr & "Header error"
          Case Else
            errStr = errStr & "COM error"
        End Select
        mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errStr)
        Return ret
      End If
      ' Only repeat attempts are written to the main form list, so a first-try success logs
      ' nothing.
      If i > 1 Then
        mdlCalibrationStation.g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") ]")
      End If
      retStr = ""
      ' Raises the port indicator for the duration of one send and receive.
      mdlCalibrationStation.g_MainForm.SetPortSignal = True
      ret = Cradle.SendCommand(cmdStr, retStr)
      mdlCalibrationStation.g_MainForm.SetPortSignal = False
      If ret = -1 Then
        errStr = "Command " & cmd & " " & "Timeout error"
        mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errStr)
      End If

      If ret = 0 Then
        ' Rejects as a header error (-4) any reply shorter than 10 characters, not starting with
        ' STX, or whose first eight characters differ from the sent frame, so a reply to another
        ' command or channel is not accepted.
        If retStr.Length < 10 Then
          ret = -4
        ElseIf retStr.Substring(0, 1) <> STX Then
          ret = -4
        ElseIf retStr.Substring(0, 8) <> cmdStr.Substring(0, 8) Then
          ret = -4
        End If
      End If
      If ret = 0 Then
        ' Runs only after the header checks, so a short reply never reaches the checksum slicing.
        If Not ChechSum(retStr) Then
          ret = -2
        End If
      End If
      If ret = 0 Then
        ' The status character sits at chkPos (default 10). A NAK maps to -3 and is retried,
        ' except for "LI","R", where it maps to -6 and ends the loop at once.
        If retStr.Substring(chkPos, 1) = NAK Then
          If cmd = "LI" And subcmd = "R" Then
            ret = -6
          Else
            ret = -3 ' NG
          End If
        End If
        If retStr.Substring(chkPos, 1) = SUB1 Then
          ret = -5
        End If
        If retStr.Substring(chkPos, 1) = FF Then
          ret = -6 ' NG
        End If
      End If
      If (i > 1) Or (ret <> 0) Then
        mdlCalibrationStation.g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & ret & " ]")
      End If

      ' -5 and -6 are final answers, not transport failures, so they leave the loop without
      ' retrying.
      If (ret = 0) Or (ret = -5) Or (ret = -6) Then
        Exit Do
      Else
        ' Only checksum errors (-2) and other negative codes from SendCommand put NAK in the data
        ' field of the next frame. Timeouts, NAK replies, header errors and positive codes resend
        ' the original data.
        If ret < 0 And ret <> -1 And ret <> -3 And ret <> -4 Then
          cmdStr = STX & devId & chnl & cmd & COMMA & subcmd & COMMA & NAK & ETX
          cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
        Else
          cmdStr = STX & devId & chnl & cmd & COMMA & subcmd & COMMA & data & ETX
          cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
        End If
      End If
      i += 1
    Loop
    Return ret
  End Function


  ''' <summary>
  ''' Binary counterpart of MakeCmdStrAndSendCmdStr: the channel is fixed at "02", bytelen bytes are
  ''' read into retBin, and only ret = 0 ends the loop early.
  ''' </summary>
  Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer
    Dim devId As String = "00"
    Dim chnl As String = "02"
    Dim cmdStr As String

    cmdStr = STX & devId & chnl & cmd & COMMA & subcmd & COMMA & data & ETX
    cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

    Dim i As Integer
    Dim errStr As String
    Dim ret As Integer
    Dim ret1 As Integer
    Dim retStr As String

    i = 1
    Do
      If i > mdlCalibrationStation.g_Setting.MaxRetry Then
        errStr = "Command " & cmd & " "
        Select Case ret
          Case -1
            errStr = errStr & "Timeout error"
          Case -2
            errStr = errStr & "Check sum error"
          Case -3
            errStr = errStr & "Response error"
          Case -4
            errStr = errStr & "Header error"
          Case Else
            errStr = errStr & "COM error"
        End Select
        mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errStr)
        Return ret
      End If
      If i > 1 Then
        mdlCalibrationStation.g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") ]")
      End If

      mdlCalibrationStation.g_MainForm.SetPortSignal = True
      ' The reply is not header-, checksum- or status-checked here; any nonzero code from
      ' SendCommand triggers a retry.
      ret = Cradle.SendCommand(cmdStr, retBin, bytelen)
      mdlCalibrationStation.g_MainForm.SetPortSignal = False
      If ret = -1 Then
        errStr = "Command " & cmd & " " & "Timeout error"
        mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errStr)
        retStr = ""
        ' After a timeout an "RC","R" command is sent through the ASCII path, with its own
        ' retries. If that also fails, the original timeout code is returned at once without using
        ' the remaining attempts.
        ret1 = MakeCmdStrAndSendCmdStr("RC", "R", "", EOT, retStr)
        If (ret1 <> 0) Then
          Return ret
        End If
      End If

      If (i > 1) Or (ret <> 0) Then
        mdlCalibrationStation.g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & ret & " ]")
      End If

      If ret = 0 Then
        Exit Do
      Else
        ' Rebuilds the same frame as before; no NAK variant is used for binary retries.
        cmdStr = STX & devId & chnl & cmd & COMMA & subcmd & COMMA & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
      End If
      i += 1
    Loop
    Return ret
  End Function


  ''' <summary>
  ''' Returns True when the two characters before the final terminator equal CalculateSum of the
  ''' reply up to and including its first ETX.
  ''' </summary>
  Private Function ChechSum(ByVal cmdStr As String) As Boolean
    Dim cmdstr2 As String
    Dim retStr1 As String
    Dim retStr2 As String

    ' InStr is 1-based, so using its result as a length keeps the ETX itself. If no ETX is
    ' present, InStr gives 0 and an empty string is summed.
    cmdstr2 = cmdStr.Substring(0, InStr(cmdStr, ETX))
    ' Takes the two characters ending one before the last. Example: for a reply ending in ETX,
    ' "3A" and one terminator character, this yields "3A".
    retStr2 = cmdStr.Substring(cmdStr.Length - 3, 2)
    retStr1 = CalculateSum(cmdstr2)

    If retStr1 = retStr2 Then
      Return True
    Else
      Return False
    End If
  End Function
#End Region

  ' ------------------------------------------------
  '  get all gases's information like sensor name, full scale range
#Region " AllGasDataRead()"
  ''' <summary>
  ''' Returns 0 after filling both sensors, the command error code if "GJ","R" fails, or -9 if any
  ''' exception occurs, such as a reply too short for the slicing below.
  ''' </summary>
  Public Overrides Function AllGasDataRead() As Integer
    Try
      Dim ret As Integer
      Dim retStr As String
      Dim cnt As Integer
      Dim cmd As String
      Dim subCmd As String
      Dim DataIn As String

      ' Uses TimeOutA as the communication timeout for this read.
      m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

      cmd = "GJ"
      subCmd = "R"

      DataIn = ""
      retStr = ""
      ret = MakeCmdStrAndSendCmdStr(cmd, subCmd, DataIn, EOT, retStr)

      If ret <> 0 Then
        Return ret
      End If


      ' Each sensor block is 33 characters, with blocks starting 34 apart from offset 10: sensor 1
      ' uses characters 10 to 42 and sensor 2 starts at 44.
      For cnt = 1 To SensorCmdCount
        Dim tmp As String
        tmp = retStr.Substring(10 + (cnt - 1) * 34, 33)

        ' An all-asterisk block means no sensor in that slot. It sets "---" names, -101 sizes,
        ' point 0, unit 0 and type -100, and sets the combination entry to 0 instead of the slot
        ' number.
        If tmp = "".PadRight(33, "*"c) Then
          m_Point.Read.Point(cnt - 1) = 0
          m_AllGasData.Read.GasName(cnt - 1) = "---"
          m_AllGasData.Read.GasName3(cnt - 1) = "---"
          m_AllGasData.Read.Unit(cnt - 1) = ""
          m_AllGasData.Read.FullScale(cnt - 1) = -101
          m_AllGasData.Read.Digit(cnt - 1) = -101
          m_GasCombination.Read.Sensor(cnt - 1) = 0
          m_name.Read.Data(cnt - 1) = "---"
          m_FullScale.Read.Data(cnt - 1) = -101
          m_digit.Read.Data(cnt - 1) = -101
          m_unit.Read.Data(cnt - 1) = 0
          m_SensorType.Read.Type(cnt - 1) = -100
        Else
          ' Mid is 1-based within the block: 1 to 3 short name, 4 to 13 name, 14 to 21 full scale,
          ' 22 to 29 digit and 30 to 33 unit. Characters 22 to 29 also give the decimal point
          ' position used to convert both numbers.
          m_Point.Read.Point(cnt - 1) = mdlCalibrationStation.g_ClsOther.CheckPointPos(Mid(tmp, 22, 8))
          m_AllGasData.Read.GasName(cnt - 1) = Mid(tmp, 4, 10).Trim
          m_AllGasData.Read.GasName3(cnt - 1) = Mid(tmp, 1, 3)
          ' Full scale and digit are each stored twice, in m_AllGasData and in
          ' m_FullScale/m_digit, using the same conversion, so both copies always agree after a
          ' read.
          m_AllGasData.Read.FullScale(cnt - 1) = mdlCalibrationStation.g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 14, 8), m_Point.Read.Point(cnt - 1))
          m_AllGasData.Read.Digit(cnt - 1) = mdlCalibrationStation.g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 22, 8), m_Point.Read.Point(cnt - 1))
          m_AllGasData.Read.Unit(cnt - 1) = Mid(tmp, 30, 4).Trim
          m_GasCombination.Read.Sensor(cnt - 1) = cnt
          m_name.Read.Data(cnt - 1) = Mid(tmp, 4, 10).Trim
          m_FullScale.Read.Data(cnt - 1) = mdlCalibrationStation.g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 14, 8), m_Point.Read.Point(cnt - 1))
          m_digit.Read.Data(cnt - 1) = mdlCalibrationStation.g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 22, 8), m_Point.Read.Point(cnt - 1))
          m_unit.Read.Data(cnt - 1) = mdlCalibrationStation.g_ClsOther.StrUnitCode(Mid(tmp, 30, 4).Trim)
        End If
      Next

      Return 0

    Catch ex As Exception
      ' Logs the message and stack trace to the application log before returning -9.
      mdlCalibrationStation.g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
      Return -9
    End Try

  End Function


  Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer

  End Function

#End Region

End Class
