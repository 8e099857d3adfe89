' Talks to a six-sensor instrument over a serial cradle link and keeps the values it reads in the
' many m_ fields declared here. A request is framed as STX, ID "00", a channel, the command, a
' comma, the subcommand, a comma, the data and ETX, followed by a two-character checksum and a
' terminator. MakeCmdStrAndSendCmdStr frames the request and retries it, then checks the reply's
' header, checksum and status character. The read and write methods set m_CommTimeOut to TimeOutA
' and call it. They then take fixed-position fields from offset 10 of the reply and return 0, the
' transport status, or -9 if an exception is thrown. SendStrReceiveBin handles binary replies. New
' sizes the per-sensor arrays, fills placeholder log entries and sets the flash sector layout.
Partial Public Class NineK
    Inherits BaseDevice

    Private mError As Boolean 'True ... NG, False ... OK

    Private Const DEC_LEN As Integer = 8
    '-----------------------------------------------------------------------------
    'Interval Data
    '-----------------------------------------------------------------------------
    Private LastComment As String = "" '一個前のイベントコメント（動作OPライン用）
    Private LastOperator As String = ""
    Friend mBinDumpPath As String

    ''' <summary>
    ''' Sentinel stored by New in the Warn, Alarm, AlarmH, Stel, Twa and AutoCal fields of the
    ''' placeholder LIData entries; each sentinel has a paired fixed-width string constant.
    ''' </summary>
    Private Const enumGasEventIMPOSSIBLE As Integer = -10254
    Private Const enumGasEventIMPOSSIBLEStr As String = "--------"
    Private Const enumGasEventNODATA As Integer = -10253
    Private Const enumGasEventNODATAStr As String = "********"

    Private GasBase As GasIntervalBaseInfoType
    Private tmpGasBase As GasIntervalBaseInfoType
    ''' <summary>
    ''' Indices 0 to 5 give six entries, one per sensor block of a log header (SensorCount).
    ''' </summary>
    Friend GasLists(5) As GasIntervalListDataType
    Private tmpGasLists(5) As GasIntervalListDataType
    ''' <summary>
    ''' A VB upper bound of 2048 gives 2049 slots, indices 0 to 2048; the same holds for GasDatas
    ''' (1025) and SettingDatas (513).
    ''' </summary>
    Private GasEvents(2048) As GasIntervalEventType '仮
    Private TimeCount(5) As Long '各LIの経過時間を保持する
    Private cntEvent As Integer
    Private curDate As DateTime
    Private mUnitEventCount As Long 'ユニットイベント数
    Private mEventCount As Long     'LIイベント数合計
    Private GasDatas(1024) As GasAlarmValuesType
    Private mDataCount As Long
    Private SettingDatas(512) As ChangeSettingType
    Private mSettingCnt As Long
    ''' <summary>
    ''' Five rows by 31 columns; New fills column 0 of every row with placeholder values.
    ''' </summary>
    Friend LIData(4, 30) As LIType
    Protected m_TableNo(4) As Integer
    ''' <summary>
    ''' 31 entries; New clears all of them to 0 and then sets indices 1, 7 and 11 to 1.
    ''' </summary>
    Friend LP_IsobutaneNO(30) As Integer
    Private m_lastinterval As LastIDType
    Private GasDatasSnap(6) As SnapValuesType
    '-----------------------------------------------------------------------------
    'Setting
    '-----------------------------------------------------------------------------
    'Date Format
    Protected m_DateFormat As StructureCommandResponse4
    Public ReadOnly Property DateFormat() As StructureCommandResponse4
        Get
            Return m_DateFormat
        End Get
    End Property

    'SUB/SUM Value
    Protected m_SUBSUMValue As StructureCommandResponse9
    'France Certificate
    Protected m_SPENo As StructureCommandResponse9
    'EN Code
    Protected m_EN As StructureCommandResponse4

    'Buzzer(Loud/Moderate)
    Protected m_buzzer As Integer
    'Vibration
    Protected m_vibration As String
    'Pump Sampling Speed
    Protected m_BalvePompHI As StructureCommandResponse4
    'Base Flow
    Protected m_BaseFlowSingle As Single

    'N2 Cal Result
    Protected m_N2CalResult As String
    'GJ
    Private m_GJ As ResponseGJ
    'HC mode
    Protected m_HCmode As StructureCommandResponse4
    Protected m_HcTableStr As String
    Protected m_HcTableNo As Integer 'HC Table Select 0～2/3回の場合(Table 0 for LIB, 1 for Octane, 2 for Propane, 3 for Nonane)
    'LEL Type
    Protected m_LELType As StructureCommandResponse4
    'Life test E-Cap/Li-ion
    Protected m_LifeTimeCheck As StructureCommandResponse4
    'Life time Date(Flag)
    Protected m_LifeTimeFlag As StructureCommandResponse9
    'Alarm Function
    Protected m_AlarmFunction As StructureCommandResponse4
    'ZEROS
    Private m_A7(5) As ResponseA7 'sensor
    Private m_A3 As ResponseA7 'comb
    'ALPHA
    Private m_B9(5) As ResponseB9 'LEL,CO,H2S,O2,IR,PID
    'Vapor Cal By Standard Value
    Private m_A4 As ResponseA4
    'PSV val (No selction by sensor)
    Private m_VQ As ResponsePSV
    'Sensor Type
    Private m_I2C(6) As Byte
    Private m_I2(6) As Byte
    '调节系数的读取方式为Float...
    Private m_I2D(6) As Single
    'Cal Group
    Protected m_CalGroup(6) As Integer
    Private m_LY As ResponseLY
    'Set Confirmation Beep
    Protected m_SetConfirmationBeep(1) As Integer
    'Clear Non-Critical items
    Protected m_ClearNCI As String
    Protected m_NCItype As Integer
    Protected m_NCIstatus As String
    'Toggle Button
    Private m_U5 As ResponseByte
    'LCD Upside Down
    Protected m_LCDUpsideDown As StructureCommandResponse4
    Friend m_contrast As Integer
    Protected m_IRAir As Integer
    Private m_P7 As UInt32
    'Monitor Point(LP)
    Private m_UG As ResponseByteChCmd
    Protected m_LeakDispType As Integer
    Private m_IG(2, 6) As String
    Private m_L9F1 As ResponseL9
    Private m_L9F2 As ResponseL9
    Private m_L9F3 As ResponseL9
    Private m_L9F4 As ResponseL9
    Private m_L9F5 As ResponseL9
    Private m_L9F6 As ResponseL9
    Private m_L9F7 As ResponseL9
    'DT limit
    Private m_SA(6) As ResponseSA
    'Zero Limit
    Private m_S4(6) As ResponseS4
    'User Password
    Protected m_UserPasswordOnOff As StructureCommandResponse4
    Protected m_UserPassword As StructureCommandResponse9
    Protected m_MaintePasswordOnOff As StructureCommandResponse4
    Protected m_MaintePassword As StructureCommandResponse9
    Protected m_PasswordProtectOnOff As StructureCommandResponse4
    'Language
    Friend m_Language As Integer
    Friend m_EnableChinese As Boolean
    'Display Settings
    Protected m_DispSetting As StructureCommandResponse4
    'Vapor in Water&Sand
    Private m_OI(1) As Short
    'Water Proof Reset
    Protected m_WB As WBStructure
    'Bump Reminder
    Protected m_BumpReminder As StructureCommandResponse4
    'Variable Bump Test
    Protected m_BumpPeriodCheckMethod As StructureCommandResponse4
    Private m_SW As ResponseByteChCmd
    Private m_SO As ResponseSBO
    'Bump Test Failur Setup
    Private m_BW As ResponseByteChCmd
    Private m_BO As ResponseSBO
    'Maint Due Date Setting
    Private m_MR As ResponseMR
    Protected m_MainteDate(6) As String
    'Wireless Setup
    Protected m_BLERomNumber As StructureCommandResponse9
    Private m_BLE As Short 'Output
    Protected m_BLEsuspendON As Integer 'Suspend
    'Alternated Alarm Time
    Private m_OG As ResponseByte
    'Bluetooth Advertising
    Protected m_BLEadvertise As Integer
    Private m_AN As RespAN
    Private m_EB As ResponseByte
    'Buzzer Silence Mode
    Protected m_BuzzerSilence As Integer
    Private m_OH As ResponseByte
    'Stealth Mode
    Protected m_Stealth(1) As Integer
    'Key Sound
    Protected m_KeySound As StructureCommandResponse4
    'Radio Rule Table string
    Private m_AnyTimeIrDA As Short 'ir
    Protected m_RadioRuleString(5) As StructureCommandResponse9
    Private m_V1(2) As Byte
    Private m_M9 As ResponseM9
    'Connect/Disconnect the body from Docking
    Private m_FF As ResponseByte
    'Heart Beat Setup
    Protected m_HB As StructureCommandResponse4
    'Dock Null Calibration
    Private m_DN As ResponseDN
    Protected m_FlowValueThreshold As StructureCommandResponse21
    Private m_ErrorOccured As Boolean
    Protected m_ThirdAlarm As StructureCommandResponse2


#Region "basic"
    ''' <summary>
    ''' Sets the model string and the sensor counts, then sizes every per-sensor array from them. It
    ''' also writes placeholder LIData values and sets the start, end and size of each flash log
    ''' region.
    ''' </summary>
    Public Sub New()
        m_startTime = Now
        m_Model = "GX-6100"
        ' Arrays sized as (SensorCmdCount - 1) get indices 0 to 5, so six entries. Arrays sized as
        ' (SensorCmd7Count - 1) get indices 0 to 6, so seven entries.
        m_SensorCmdCount = &H6
        m_SensorCmd7Count = &H7
        m_SensorCount = 6
        m_SensorDataCount = 6

        m_TrendSuffix = ".Das"
        ReDim m_Sensor(m_SensorCmdCount - 1)

        ReDim m_Point.Read.Point(SensorCmdCount - 1)

        ReDim m_unit.Read.Data(SensorCmdCount - 1)

        ReDim m_SensorType.Read.Type(SensorCmdCount - 1)

        ReDim m_name.Read.Data(SensorCmdCount - 1)

        ReDim m_FullScale.Read.Data(SensorCmdCount - 1)

        ReDim m_digit.Read.Data(SensorCmdCount - 1)

        ReDim m_digit.Read.Data(SensorCmdCount - 1)

        ReDim m_AllGasData.Read.GasName(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.GasName3(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.FullScale(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Digit(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Unit(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Type(SensorCmd7Count - 1)

        ReDim m_GJ.R.Ch(6)

        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmd7Count - 1)
        ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmd7Count - 1)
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
        ' Upper bound &H16 is 22, so the AD channel array holds 23 entries.
        ReDim m_ADValue.Read.Ch(&H16)

        ReDim m_UG.R.Ch(SensorCmdCount - 1)
        ' Runs after the ReDim of the same array above, so SensorIsOK ends with six entries (0 to
        ' 5), not seven.
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.Before(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.After(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.CalDate(SensorCmdCount - 1)
        ReDim m_LastBump.Read.Before(SensorCmdCount - 1)
        ReDim m_LastBump.Read.After(SensorCmdCount - 1)
        ReDim m_LastBump.Read.CalDate(SensorCmdCount - 1)

        ' These ReDims run after the SensorCmd7Count ones, so GasName, GasName3, Unit, FullScale
        ' and Digit end with indices 0 to 5. Type keeps indices 0 to 6.
        ReDim m_AllGasData.Read.GasName3(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)

        ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)

        ReDim m_ZeroSuppress.Data(SensorCmd7Count - 1)
        ReDim m_ZeroFollower.Read.Sensor(SensorCmd7Count - 1)
        ReDim m_ZeroFollower.keep.Sensor(SensorCmd7Count - 1)
        ReDim m_SDMMailBump(SensorCmd7Count - 1)
        ReDim m_SDMMailCal(SensorCmd7Count - 1)
        ReDim m_SDMCal(SensorCmd7Count - 1)

        ' Default state before anything is read from the device: the bump function is On with no
        ' interval, and the battery reading is 0.
        m_BumpFunc.Read = BumpFunctionStatus.On
        m_BumpInterval.Read = BumpFunctionInterval.none

        m_battery.Read = 0
        m_BatteryErrorLi_ion = 3400

        m_lastinterval.UserID = ""
        m_lastinterval.StationID = ""
        m_lastinterval.SerialNo = ""

        '無効値クリア
        Dim i As Integer = 0
        Dim idx As Integer = 0
        ' 0 To 5 - 1 covers rows 0 to 4, every row of LIData's first dimension, but only column
        ' idx = 0. Text fields get asterisk strings, numeric settings and limits get -101, and
        ' alarm values get the no-data sentinel.
        For i = 0 To 5 - 1
            LIData(i, idx).Name3 = "***"
            LIData(i, idx).Name = "**********"
            LIData(i, idx).FullScale = -101
            LIData(i, idx).Digit = -101
            LIData(i, idx).Point = -101
            LIData(i, idx).Unit = CStr(-101)
            LIData(i, idx).Warn = enumGasEventNODATA
            LIData(i, idx).Alarm = enumGasEventNODATA
            LIData(i, idx).AlarmH = enumGasEventNODATA
            LIData(i, idx).Stel = enumGasEventNODATA
            LIData(i, idx).Twa = enumGasEventNODATA
            LIData(i, idx).AutoCal = enumGasEventNODATA
            LIData(i, idx).AlarmLoLimit = -101
            LIData(i, idx).AlarmHiLimit = -101
            LIData(i, idx).StelLoLimit = -101
            LIData(i, idx).StelHiLimit = -101
            LIData(i, idx).TWALoLimit = -101
            LIData(i, idx).TWAHiLimit = -101
            LIData(i, idx).CalLoLimit = -101
            LIData(i, idx).CalHiLimit = -101
        Next
        ' Every entry is cleared first, so only the three indices set below end up at 1.
        For idx = 0 To LP_IsobutaneNO.Length - 1
            LP_IsobutaneNO(idx) = 0
        Next
        LP_IsobutaneNO(1) = 1
        LP_IsobutaneNO(7) = 1
        LP_IsobutaneNO(11) = 1

        '各領域の開始、終了アドレスと各領域の構造体単位のサイズを定義
        IntervalSectorSp = &HA0000
        IntervalSectorEp = &HBFF00
        IntervalSectorSz = &H100

        ' The calibration size &H20000 divided by LG_CALIBRATION_SZ (&H200) gives 256 blocks. The
        ' end address is set equal to the start.
        CalibrationSectorSp = &H80000
        CalibrationSectorSz = &H20000
        CalibrationSectorEp = &H80000

        'Alarm EventセクターエントリーLogの直下に設けた(バンクNo)-----------------------------
        AlarmTrendSectorSp = &H20000 '131072(&H20000)...70000_Free6Sector9～256(&H100)*720=184320(&H2D000)
        AlarmTrendSectorEp = &H44000 '278528(&H44000)
        AlarmTrendSectorSz = 16384   '&H100*&H40(256*64)
        AlarmTrendSectorGap = 2432

        AlarmHeadSectorSp = &H20000 '131072(&H20000)...70000_Free6Sector1_Unit Events
        AlarmHeadSectorEp = &H44000 '278528(&H44000)
        AlarmHeadSectorSz = 16384   '&H100*&H40(256*64)

        ' The alarm and trouble event regions are each &H10000 bytes. In &H100-byte records that
        ' is 256 records per region.
        EventAlarmSectorSp = &H60000
        EventAlarmSectorSz = &H10000
        EventAlarmSectorEp = &H60000

        EventTroubleSectorSp = &H70000
        EventTroubleSectorSz = &H10000
        EventTroubleSectorEp = &H70000

        ' The snapshot region &H11000 divided by &H100 gives 272 blocks. The setting region
        ' &H10000 divided by &H200 gives 128. The power region &H10000 divided by &H100 gives 256.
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
        ' One-megabyte image size (&H100000). Every region end set above lies below it, the
        ' highest being &HBFF00.
        FLASH_SIZE = &H100000
        IRDA_GETN = &H200
    End Sub

    ''' <summary>
    ''' Returns 0 on success and the raw reply in retStr. chkPos is the offset of the status
    ''' character. For cmd "HC", subcmd "R" the frame is STX, "0002", "HC", ",", "R", ",", so offset
    ''' 10 is the first character after the second comma. Negative codes: -1 timeout, -2 checksum,
    ''' -3 NAK, -4 header, -5 SUB_ reply, -6 FF reply (or NAK to LP,G).
    ''' </summary>
    Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, _
                                           ByVal endStr As String, ByRef retStr As String, _
                                           Optional ByVal chkPos As Short = 10, _
                                           Optional ByVal chnl As String = "02") As Integer 'Verでも動作
        Dim ID As String = "00"
        ' CalculateSum covers everything from STX through ETX inclusive. endStr is appended after
        ' the checksum, so it is not part of the sum.
        Dim cmdstr As String = STX & ID & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdstr = cmdstr & CalculateSum(cmdstr) & endStr

        Dim cnt As Integer = 1
        Dim errStatus As Integer
        Dim errString As String
        While True
            ' Attempts count from 1, so at most MaxRetry sends are made. The log text is chosen
            ' from the last attempt's status, and that status is returned. If MaxRetry is below 1,
            ' the loop exits at once with errStatus still at its default 0.
            If cnt > g_Setting.MaxRetry Then
                errString = "Command " & cmd & " "
                Select Case errStatus
                    Case -1
                        errString = errString & "Timeout error"
                    Case -2
                        errString = errString & "Check sum error"
                    Case -3
                        errString = errString & "Response error"
                    Case -4
                        errString = errString & "Header error"
                    Case Else
                        errString = errString & "COM error"
                End Select
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errString)
                Return errStatus
            End If
            If cnt > 1 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & CStr(cnt) & ") ]")
            End If
            ' Cleared before each attempt so a failed send cannot leave a previous reply for the
            ' checks below.
            retStr = ""
            g_MainForm.SetPortSignal = True
            errStatus = Cradle.SendCommand(cmdstr, retStr)
            g_MainForm.SetPortSignal = False
            If errStatus = -1 Then
                errString = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errString)
            End If

            ' The reply must be at least 10 characters and start with STX. Its first 8 characters
            ' must equal the request's: STX, ID "00", the channel, the two-letter command and the
            ' comma. So the device must echo the ID, channel and command, otherwise the status is
            ' -4.
            If errStatus = 0 Then
                If retStr.Length < 10 Then
                    errStatus = -4
                ElseIf retStr.Substring(0, 1) <> STX Then
                    errStatus = -4
                ElseIf retStr.Substring(0, 8) <> cmdstr.Substring(0, 8) Then
                    errStatus = -4
                End If
            End If
            If errStatus = 0 Then
                ' Only replies that passed the header check reach the checksum test.
                If Not ChechSum(retStr) Then
                    errStatus = -2
                End If
            End If

            ' &HFFFFFFFA, &HFFFFFFFB, &HFFFFFFFD and &HFFFFFFFC are Integer literals for -6, -5,
            ' -3 and -4. A NAK normally gives -3, but for LP with subcommand G it gives -6, which
            ' is returned at once below instead of being retried.
            If errStatus = 0 Then
                If retStr.Substring(chkPos, 1) = NAK Then
                    If cmd = "LP" And subcmd = "G" Then
                        errStatus = &HFFFFFFFA
                    Else
                        errStatus = &HFFFFFFFD
                    End If
                End If
                If retStr.Substring(chkPos, 1) = SUB_ Then
                    errStatus = &HFFFFFFFB
                End If
                If retStr.Substring(chkPos, 1) = FF Then
                    errStatus = &HFFFFFFFA
                End If
            End If

            If cnt > 1 Or errStatus <> 0 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & CStr(cnt) & ") -> " & CStr(errStatus) & " ]")
            End If


            ' Success, SUB_ (-5) and FF or LP,G NAK (-6) end the loop without retry. The caller
            ' has to test for these non-zero codes itself.
            If errStatus = 0 Or errStatus = &HFFFFFFFB Or errStatus = &HFFFFFFFA Then
                Return errStatus
            End If
            ' Not binds tighter than And, so this is true for negative statuses other than -1, -3
            ' and -4: a checksum failure (-2) or another negative transport code. In that case the
            ' next attempt sends NAK in the data field, so a -2 leads to a resend of STX 00 02
            ' cmd,subcmd,NAK ETX sum.
            If Not ((errStatus >= 0) OrElse (errStatus = -1)) And (errStatus <> &HFFFFFFFD) And (errStatus <> &HFFFFFFFC) Then
                cmdstr = STX & ID & chnl & cmd & "," & subcmd & "," & NAK & ETX
                cmdstr = cmdstr & CalculateSum(cmdstr) & endStr
            Else
                cmdstr = STX & ID & chnl & cmd & "," & subcmd & "," & data & ETX
                cmdstr = cmdstr & CalculateSum(cmdstr) & endStr
            End If
            cnt += 1
        End While
    End Function

    ''' <summary>
    ''' Sends the same framed request on fixed channel "02", but expects bytelen raw bytes in retBin
    ''' instead of a text reply. Success is judged only by the status SendCommand returns; no header
    ''' or checksum test is applied here.
    ''' </summary>
    Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, _
                                      ByVal endStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer
        Dim ID As String = "00"
        Dim chnl As String = "02"
        Dim cmdstr As String = STX & ID & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdstr = cmdstr & CalculateSum(cmdstr) & endStr

        Dim cnt As Integer = 1
        Dim errStatus As Integer
        Dim errString As String
        While True
            If cnt > g_Setting.MaxRetry Then
                errString = "Command " & cmd & " "
                Select Case errStatus
                    Case -1
                        errString = errString & "Timeout error"
                    Case -2
                        errString = errString & "Check sum error"
                    Case -3
                        errString = errString & "Response error"
                    Case -4
                        errString = errString & "Header error"
                    Case Else
                        errString = errString & "COM error"
                End Select
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errString)
                Return errStatus
            End If
            If cnt > 1 Then
                g_MainForm.WriteLogList(2, "#" & chnl & " [ " & cmd & " " & subcmd & " (" & CStr(cnt) & ") ]")
            End If
            g_MainForm.SetPortSignal = True
            errStatus = Cradle.SendCommand(cmdstr, retBin, bytelen)
            g_MainForm.SetPortSignal = False
            ' After a timeout, an RC,R command goes through the text path, which does its own
            ' retries. If that fails, the timeout status is returned at once. Otherwise the loop
            ' goes on to resend the original request.
            If errStatus = -1 Then
                errString = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errString)
                'Reset
                Dim tmp As String = ""
                Dim ret As Integer = MakeCmdStrAndSendCmdStr("RC", "R", "", EOT, tmp)
                If ret <> 0 Then
                    Return errStatus
                End If
            End If
            If cnt > 1 Or errStatus <> 0 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & CStr(cnt) & ") -> " & CStr(errStatus) & " ]")
            End If
            If errStatus = 0 Then
                Return errStatus
            End If

            ' Every retry resends the original data, unlike the text path, which may substitute
            ' NAK.
            cmdstr = STX & ID & chnl & cmd & "," & subcmd & "," & data & ETX
            cmdstr = cmdstr & CalculateSum(cmdstr) & endStr
            cnt += 1
        End While
    End Function

    ''' <summary>
    ''' InStr is 1-based, so its result used as a length keeps the characters up to and including
    ''' ETX. The expected sum is the two characters just before the last one, so the reply must end
    ''' with the checksum and exactly one terminator character.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim tmpStr As String
        Dim tmpSum As String
        tmpStr = cmdStr.Substring(0, InStr(cmdStr, ETX, CompareMethod.Binary))
        tmpSum = cmdStr.Substring(cmdStr.Length - 3, 2)
        If CalculateSum(tmpStr) = tmpSum Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The read value is preset to 1 April 2000 before sending, so any failure leaves that value in
    ''' place.
    ''' </summary>
    Public Overrides Function DateTimeRead() As Integer
        Try
            m_DateTime.Read = #4/1/2000#
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HC"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim errStr As String = ""
            Dim errStatus As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, errStr)
            If errStatus <> 0 Then
                Return errStatus
            End If
            ' The reply carries the clock as 12 characters, yyMMddHHmmss, starting at offset 10. A
            ' shorter or non-numeric reply throws and returns -9.
            Dim tmpStr As String = errStr.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(tmpStr)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The date is sent as yyMMddHHmmss. The clock the device echoes back is stored in
    ''' m_DateTime.Read, while m_DateTime.Write is left as Nothing.
    ''' </summary>
    Public Overrides Function DateTimeWrite(ByVal dateTimeData As Date) As Integer
        Try
            m_DateTime.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HC"
            Dim subcmd As String = "W"
            Dim data As String = Format(dateTimeData, "yyMMddHHmmss")
            Dim errStr As String = ""
            Dim errStatus As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, errStr)
            If errStatus <> 0 Then
                Return errStatus
            End If
            Dim tmpStr As String = errStr.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(tmpStr)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' The format is a single character at offset 10. A non-digit there makes CInt throw, so the
    ''' method returns -9 and Read stays at the 0 set above.
    ''' </summary>
    Public Function DateFormatRead() As Integer
        Try
            m_DateFormat.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UW"
            Dim subcmd As String = "R"
            Dim dat As String = ""
            Dim errStr As String = ""
            Dim errStatus As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, dat, EOT, errStr)
            If errStatus <> 0 Then
                Return errStatus
            End If
            m_DateFormat.Read = CInt(errStr.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Only the first reply character at offset 10 is stored, so the value kept is what the device
    ''' echoes, not what was sent.
    ''' </summary>
    Public Function DateFormatWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "UW"
            Dim subcmd As String = "W"
            Dim data As String = CStr(dat)
            Dim errStr As String = ""
            Dim errStatus As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, errStr)
            If errStatus <> 0 Then
                Return errStatus
            End If
            m_DateFormat.Read = CInt(errStr.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' Cleared to Nothing first, so a failed read leaves no stale value behind.
    ''' </summary>
    Public Overrides Function RomNumberRead() As Integer
        Try
            m_RomNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "VP"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim errStr As String = ""
            Dim errStatus As Integer = MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, errStr)
            If errStatus <> 0 Then
                Return errStatus
            End If
            '対象コマンドはシリアルNo取得ではなくソフトバージョンだったため修正
            m_RomNumber.Read = errStr.Substring(10, 5).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region
End Class
