' EAGLE3 talks to an instrument over a serial cradle using framed ASCII commands, and lays out the
' sensor arrays and flash memory map that the rest of the class relies on. The constructor sizes
' the per-sensor buffers for seven command slots and six sensors, puts placeholders in the gas
' list table, and sets the start, end and record sizes of each flash region.
' MakeCmdStrAndSendCmdStr builds a frame from STX, channel, command, subcommand, data, ETX,
' checksum and terminator, sends it with retries, and checks the reply's header, checksum and
' status byte. The read and write methods set m_CommTimeOut first, send one command each, and read
' the reply from character 10 onward. SendStrReceiveBin sends the same kind of frame but expects a
' fixed-length binary reply.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports DockingE2.BaseCommunication
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

    Private mError As Boolean
    Private Const DEC_LEN As Integer = 8
    Private LastComment As String = ""
    Private LastOperator As String = ""
    Friend mBinDumpPath As String
    ''' <summary>
    ''' Sentinel values, each with the display text used in its place. The NODATA value -10253 is
    ''' the same number the constructor writes into the alarm fields of the gas list placeholders.
    ''' </summary>
    Private Const enumGasEventIMPOSSIBLE As Integer = -10254
    Private Const enumGasEventIMPOSSIBLEStr As String = "--------"
    Private Const enumGasEventNODATA As Integer = -10253
    Private Const enumGasEventNODATAStr As String = "********"


    '@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@

    Private GasBase As GasIntervalBaseInfoType
    Private tmpGasBase As GasIntervalBaseInfoType
    ''' <summary>
    ''' Upper bound 5, so there are six entries, one per sensor (m_SensorCount is 6).
    ''' </summary>
    Friend GasLists(5) As GasIntervalListDataType
    Private tmpGasLists(5) As GasIntervalListDataType
    ''' <summary>
    ''' Upper bound 2048 gives 2049 event slots. cntEvent and mEventCount count entries in this
    ''' buffer.
    ''' </summary>
    Private GasEvents(2048) As GasIntervalEventType
    Private TimeCount(5) As Long
    Private cntEvent As Integer
    Private curDate As System.DateTime
    Private mUnitEventCount As Long
    Private mEventCount As Long
    Private GasDatas(1024) As GasAlarmValuesType
    Private mDataCount As Long
    Private SettingDatas(512) As ChangeSettingType
    Private mSettingCnt As Long
    ''' <summary>
    ''' Six sensor rows (0..5) by 31 columns (0..30). The constructor fills only column 0 of each
    ''' row.
    ''' </summary>
    Friend LIData(5, 30) As LIType

    Protected m_TableNo(5) As Integer

    ''' <summary>
    ''' One flag per index 0..30. The constructor sets indexes 1, 7 and 11 to 1 and leaves every
    ''' other index at 0.
    ''' </summary>
    Friend LP_IsobutaneNO(30) As Integer

    Private m_lastinterval As LastIDType

    Private GasDatasSnap(6) As SnapValuesType

    Protected m_HB As BaseCommunication.StructureCommandResponse4
    Protected m_BaseFlowSingle As Single
    Protected m_BLERomNumber As BaseCommunication.StructureCommandResponse9
    Protected m_SUBSUMValue As BaseCommunication.StructureCommandResponse9
    Private m_VQ As ResponsePSV
    Private m_DN As ResponseDN
    Protected m_buzzer As Integer
    Protected m_KeySound As BaseCommunication.StructureCommandResponse4
    Protected m_BalvePompHI As BaseCommunication.StructureCommandResponse4
    Protected m_FlowValueThreshold As BaseCommunication.StructureCommandResponse21     'LM
    Private m_U5 As BaseCommunication.ResponseByte
    Friend m_contrast As Integer
    Private m_EB As BaseCommunication.ResponseByte
    Protected m_DateFormat As BaseCommunication.StructureCommandResponse4

    Private m_L9F1 As ResponseL9
    Private m_L9F2 As ResponseL9
    Private m_L9F3 As ResponseL9
    Private m_L9F4 As ResponseL9
    Private m_L9F5 As ResponseL9
    Private m_L9F6 As ResponseL9
    Private m_L9F7 As ResponseL9

    Protected m_AllGasData_LO As BaseCommunication.StructureCommandResponse15
    Protected m_Point_LO As BaseCommunication.StructureCommandResponse22
    '2008.02.14 Ｘ==================================
    Private m_IG(2, 6) As String
    Private m_I2C(6) As Byte
    Private m_I2(6) As Byte '2008.06.18 Error date
    Private m_I2D(6) As Single
    '================================================
    Protected m_UserPasswordOnOff As BaseCommunication.StructureCommandResponse4
    Protected m_UserPassword As BaseCommunication.StructureCommandResponse9
    Protected m_MaintePasswordOnOff As BaseCommunication.StructureCommandResponse4
    Protected m_MaintePassword As BaseCommunication.StructureCommandResponse9
    Private m_UG As BaseCommunication.ResponseByteChCmd
    Protected m_SetConfirmationBeep(1) As Integer
    Protected m_ClearNCI As String
    Protected m_NCItype As Integer
    Protected m_NCIstatus As String
    Friend m_Language As Integer
    Protected m_LELType As BaseCommunication.StructureCommandResponse4
    Protected m_IRAir As Integer
    Private m_OI(1) As Short
    Private m_BLE As Short
    Protected m_BLEsuspendON As Integer
    Protected m_BLEadvertise As Integer
    Protected m_BumpReminder As BaseCommunication.StructureCommandResponse4
    Protected m_BumpPeriodCheckMethod As BaseCommunication.StructureCommandResponse4
    Private m_BW As BaseCommunication.ResponseByteChCmd
    Private m_BO As ResponseSBO_E3
    Private m_SW As BaseCommunication.ResponseByteChCmd
    Private m_SO As ResponseSBO_E3
    Protected m_AlarmFunction As BaseCommunication.StructureCommandResponse4
    Private m_A7(6) As ResponseA7
    Private m_B9(5) As ResponseB9
    Protected m_BuzzerSilence As Integer                'SI  2011.06.17 '2018.11.05
    Protected m_SPENo As BaseCommunication.StructureCommandResponse9
    Protected m_vibration As String                     'LB,VB        '2008.05.08
    Protected m_RadioRuleString(6) As BaseCommunication.StructureCommandResponse9  'LR

    Private m_S4(6) As ResponseS4
    Private m_SA(6) As ResponseSA
    Protected m_CalGroup(6) As Integer
    Private m_LY As ResponseLY
    Protected m_N2CalResult As String
    Protected m_HCmode As BaseCommunication.StructureCommandResponse4
    Protected m_Stealth As Integer
    Protected m_LifeTimeCheck As BaseCommunication.StructureCommandResponse4
    Protected m_LifeTimeFlag As BaseCommunication.StructureCommandResponse9
    Private m_OG As BaseCommunication.ResponseByte
    Protected m_WB As WBStructure
    Protected m_LeakDispType As Integer
    Private m_ErrorOccured As Boolean
    Protected m_ThirdAlarm As BaseCommunication.StructureCommandResponse2


    ''' <summary>
    ''' Returns the highest index of the seven-element per-sensor arrays, which equals
    ''' SensorCmd7Count - 1 (7 - 1 = 6).
    ''' </summary>
    Public ReadOnly Property MAXINDEX_7ELEM() As Integer
        Get
            Return 6 '2011.06.17 change 5
        End Get
    End Property

    Sub New()
        MyBase.New()
        ' Records when the device object was created.
        m_startTime = Now

        m_Model = "EAGLE3"
        ' Commands address seven sensor slots, while only six physical sensors and data columns
        ' exist. Arrays sized from SensorCmdCount therefore hold one more element than the sensor
        ' count.
        m_SensorCmdCount = 7
        m_SensorCmd7Count = 7
        m_SensorCount = 6
        m_SensorDataCount = 6 '2011-02-23
        m_TrendSuffix = ".Das"

        ' ReDim takes the upper bound, so Count - 1 gives exactly SensorCmdCount (7) or
        ' SensorCmd7Count (7) elements.
        ReDim m_Sensor(m_SensorCmdCount - 1)
        ReDim m_Point.Read.Point(SensorCmdCount - 1)
        '2008.02.14 Ｘ============================
        ReDim m_Point_LO.Read.Point(SensorCmdCount - 1)
        '========================================
        ReDim m_unit.Read.Data(SensorCmdCount - 1)

        '2007.07.04Ｆ========================================
        ReDim m_SensorType.Read.Type(SensorCmdCount - 1)
        ReDim m_name.Read.Data(SensorCmdCount - 1)
        ReDim m_FullScale.Read.Data(SensorCmdCount - 1)
        ReDim m_digit.Read.Data(SensorCmdCount - 1)
        ReDim m_digit.Read.Data(SensorCmdCount - 1)
        '===================================================

        '2008.02.14 Ｘ============================
        ReDim m_AllGasData.Read.GasName(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.GasName3(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.FullScale(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Digit(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Unit(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Type(SensorCmd7Count - 1)
        ReDim m_AllGasData.Read.Wrange(SensorCmd7Count - 1)
        '========================================
        ReDim m_AllGasData_LO.Read.GasName(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.GasName3(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.FullScale(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.Digit(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.Unit(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.Type(SensorCmd7Count - 1)
        ReDim m_AllGasData_LO.Read.Wrange(SensorCmd7Count - 1)

        '2008.02.14存ｾ============================
        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmd7Count - 1)
        '2007.04.09Ｆ========================================
        ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmd7Count - 1)
        '===================================================

        '2007.04.09Ｆ========================================
        ReDim m_BumpResult.Read.judge(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.result(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.test(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.execDate(SensorCmdCount - 1)
        '===================================================

        '2008.03.05Ｆ========================================
        ReDim m_StationID.Read.List(127)
        ReDim m_UserID.Read.List(127)
        '===================================================

        '2007.04.09Ｆ========================================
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
        '===================================================

        '2007.04.09Ｆ========================================
        ReDim m_ADValue.Read.Ch(22)
        ' These response buffers are sized to seven channels (0..6), the same as the
        ' SensorCmdCount arrays.
        ReDim m_UG.R.Ch(SensorCmdCount - 1)
        ReDim m_LY.R.Lower.Ch(6)
        ReDim m_LY.R.Upper.Ch(6)
        ReDim m_SW.R.Ch(6)
        ReDim m_BW.R.Ch(6)
        ReDim m_SO.R.Ch(6)
        ReDim m_BO.R.Ch(6)
        '===================================================

        '2007.04.09Ｆ========================================
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        '===================================================

        '2007.04.09Ｆ========================================
        ReDim m_LastCalibration.Read.Before(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.After(SensorCmdCount - 1)
        ReDim m_LastCalibration.Read.CalDate(SensorCmdCount - 1)
        ReDim m_LastBump.Read.Before(SensorCmdCount - 1)
        ReDim m_LastBump.Read.After(SensorCmdCount - 1)
        ReDim m_LastBump.Read.CalDate(SensorCmdCount - 1)
        '===================================================

        '2008.02.14存ｾ============================
        ReDim m_AllGasData.Read.GasName3(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
        ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)
        '========================================
        ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_ZeroSuppress.Data(SensorCmd7Count - 1)
        ReDim m_ZeroFollower.Read.Sensor(SensorCmd7Count - 1)
        ReDim m_ZeroFollower.keep.Sensor(SensorCmd7Count - 1)

        ReDim m_SDMMailBump(SensorCmd7Count - 1)
        ReDim m_SDMMailCal(SensorCmd7Count - 1)
        ReDim m_SDMCal(SensorCmd7Count - 1)

        ' Default values used before the first read from the device. A BumpInterval of -1 marks an
        ' interval that has not been read yet.
        m_BumpFunc.Read = 1
        m_BumpInterval.Read = -1
        m_battery.Read = 0
        m_BatteryErrorLi_ion = 3400

        ' Empty strings instead of Nothing, so code that joins or compares these IDs does not meet
        ' a null reference.
        With m_lastinterval
            .UserID = ""
            .StationID = ""
            .SerialNo = ""
        End With
        'EAGLE3
        For i As Integer = 0 To 5
            LIData(i, 0).Name3 = "***"
            LIData(i, 0).Name = "**********"
            LIData(i, 0).FullScale = -101
            LIData(i, 0).Digit = -101
            LIData(i, 0).Point = -101
            LIData(i, 0).Unit = -101
            LIData(i, 0).Warn = -10253
            LIData(i, 0).Alarm = -10253
            LIData(i, 0).AlarmH = -10253
            LIData(i, 0).Stel = -10253
            LIData(i, 0).Twa = -10253
            LIData(i, 0).AutoCal = -10253
            LIData(i, 0).AlarmLoLimit = -101
            LIData(i, 0).AlarmHiLimit = -101
            LIData(i, 0).StelLoLimit = -101
            LIData(i, 0).StelHiLimit = -101
            LIData(i, 0).TWALoLimit = -101
            LIData(i, 0).TWAHiLimit = -101
            LIData(i, 0).CalLoLimit = -101
            LIData(i, 0).CalHiLimit = -101
        Next

        ' The whole array is cleared first, so only the three indexes set below are marked.
        For i As Integer = 0 To LP_IsobutaneNO.Length - 1
            LP_IsobutaneNO(i) = 0
        Next
        ' Only these three indexes are flagged. Other code looks up LP_IsobutaneNO by the same
        ' index it uses for LIData columns 0..30.
        LP_IsobutaneNO(1) = 1
        LP_IsobutaneNO(7) = 1
        LP_IsobutaneNO(11) = 1

        'eagle3
        IntervalSectorSp = &HA0000   '655360
        IntervalSectorEp = &HBFF00   '786176
        IntervalSectorSz = &H100    '256

        '基本情報
        CalibrationSectorSp = &H80000   '524288
        CalibrationSectorSz = &H20000   '131072
        ' The alarm trend area holds (278528 - 131072) / 16384 = 9 blocks of 16 KB. Each trend
        ' record is 720 bytes, made of 45 samples of 16 bytes (LG_ALARM_DATA_SZ).
        AlarmTrendSectorSp = &H20000        '131072
        AlarmTrendSectorEp = &H44000        '278528
        AlarmTrendSectorSz = &H4000         '16384
        AlarmTrendSectorGap = &H980         '2432

        'Alarm Event
        AlarmHeadSectorSp = &H20000         '131072
        AlarmHeadSectorEp = &H44000         '278528
        AlarmHeadSectorSz = &H4000          '16384
        ' The alarm event area spans 0x60000..0x70000 and holds 65536 / 256 = 256 events. The
        ' trouble event area follows directly after it and ends at 0x80000, the start of
        ' calibration.
        EventAlarmSectorSp = &H60000        '393216
        EventAlarmSectorSz = &H10000        '65536

        'Trouble Event
        EventTroubleSectorSp = &H70000      '458752
        EventTroubleSectorSz = &H10000      '65536

        'Snap Record
        SnapSectorSp = &H4F000      '323584
        SnapSectorSz = &H11000      '69632

        'Setting Recoard
        SettingSectorSp = &H10000   '65536
        SettingSectorSz = &H10000   '65536

        'Power record
        PowerSectorSp = &H0         '0              'Power record sector start position
        PowerSectorSz = &H10000     '65536          'Power record sector size

        '各データの１サイズ
        LG_POWER_SZ = &H100         '256            'Power record size
        LG_CALIBRATION_SZ = &H200   '512            'Calibration record size
        LG_ALARM_EVENT_SZ = &H100   '256            'Alarm Event size
        LG_TROUBLE_EVENT_SZ = &H100 '256            'Trouble Event size
        LG_SNAP_REC_SZ = &H100      '256            'Snap data size
        LG_SETTING_REC_SZ = &H200   '512            'Setting data size
        LG_ALARM_HEAD_SZ = &H100    '256            'Alarm head size
        LG_ALARM_DATA_SZ = &H10     '16             'Alarm trend data size
        LG_ALARM_RECORD = &H2D0     '720            'Alarm trend record size

        ' The total flash is 1 MB (0x100000). Every region defined above lies below the end of the
        ' interval area at 0xBFF00.
        FLASH_SIZE = &H100000        '1MB            'Memory size
        IRDA_GETN = &H200             '512

    End Sub


    ''' <summary>
    ''' Sends one command and returns its error code, with the reply left in retStr. The frame is
    ''' STX, "00", chnl, cmd, ",", subcmd, ",", data, ETX, then a two-character sum and endStr. With
    ''' a two-letter cmd and a one-letter subcmd, the reply's status or data character is at index
    ''' 1+2+2+2+1+1+1 = 10, which is why chkPos defaults to &amp;HA.
    ''' </summary>
    Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, _
                                    ByVal subcmd As String, _
                                    ByVal data As String, _
                                    ByVal endStr As String, _
                                    ByRef retStr As String, _
                                    Optional ByVal chkPos As Int16 = &HA, _
                                    Optional ByVal chnl As String = "02") As Integer

        Dim cmdStr As String
        Dim ch As String = "00"
        Dim err As Integer
        Dim i As Integer
        Dim msg As String

        ' The checksum is calculated over everything from STX through ETX and then appended before
        ' the terminator. ChechSum checks the reply the same way.
        cmdStr = STX & ch & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & Me.CalculateSum(cmdStr) & endStr

        ' The loop runs MaxRetry + 1 times, but the last pass only logs the last error and exits,
        ' so the command is sent at most MaxRetry times. MaxRetry must be at least 1 for anything
        ' to be sent. With MaxRetry = 0, the first pass logs "COM error" and returns 0.
        For i = 1 To mdlCalibrationStation.g_Setting.MaxRetry + 1

            If i > mdlCalibrationStation.g_Setting.MaxRetry Then
                msg = "Command " & cmd & " "
                Select Case err
                    Case -1 : msg = msg & "Timeout error"
                    Case -2 : msg = msg & "Check sum error"
                    Case -3 : msg = msg & "Response error"
                    Case -4 : msg = msg & "Header error"
                    Case Else : msg = msg & "COM error"
                End Select
                mdlCalibrationStation.g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, msg)
                Exit For
            End If

            If i > 1 Then
                mdlCalibrationStation.g_MainForm.WriteLogList(2, _
                "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") ]")
            End If

            ' The reply is cleared before each attempt, so a failed attempt never leaves an
            ' earlier reply in retStr.
            retStr = ""
            mdlCalibrationStation.g_MainForm.SetPortSignal = True
            err = Cradle.SendCommand(cmdStr, retStr)
            mdlCalibrationStation.g_MainForm.SetPortSignal = False

            If err = -1 Then
                msg = "Command " & cmd & " Timeout error"
                mdlCalibrationStation.g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, msg)
            End If

            ' Header check (-4): the reply must have at least 10 characters, start with STX, and
            ' match the command's first 8 characters (STX, "00", channel, two-letter command,
            ' comma). A reply to a different command or channel is therefore rejected.
            If err = 0 Then
                If retStr.Length < 10 Then
                    err = -4
                ElseIf Not retStr.Substring(0, 1) = STX Then
                    err = -4
                ElseIf Not retStr.Substring(0, 8) = cmdStr.Substring(0, 8) Then
                    err = -4
                End If
            End If

            If err = 0 Then
                If Not (ChechSum(retStr)) Then
                    err = -2
                End If
            End If

            If err = 0 Then
                ' The status character at chkPos decides the result. NAK gives -3, except that a
                ' NAK to "LP" "G" gives -6. SUB_ gives -5 and FF gives -6. The later checks
                ' override the earlier ones.
                If retStr.Substring(chkPos, 1) = NAK Then
                    If cmd = "LP" And subcmd = "G" Then
                        err = -6
                    Else
                        err = -3
                    End If
                End If
                If retStr.Substring(chkPos, 1) = SUB_ Then
                    err = -5
                End If
                If retStr.Substring(chkPos, 1) = FF Then
                    err = -6
                End If
            End If

            If (i > 1) Or (err <> 0) Then
                mdlCalibrationStation.g_MainForm.WriteLogList(2, _
                "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & err & " ]")
            End If

            ' The loop stops at once on success (0) and on -5 or -6. Those replies are well
            ' formed, so repeating the command would give the same answer, and the caller gets
            ' these codes straight back.
            If (err = 0) Or _
               (err = -5) Or _
               (err = -6) Then
                Exit For
            End If

            ' After a checksum error (-2) or any other negative code except -1, -3 and -4, the
            ' next frame carries NAK in the data field to ask the device to resend its reply.
            ' After a timeout, a NAK status or a header error, the original data is sent again.
            If ((err < 0) AndAlso (err <> -1)) And _
               (err <> -3) And _
               (err <> -4) Then
                cmdStr = STX & ch & chnl & cmd & "," & subcmd & "," & NAK & ETX
                cmdStr = cmdStr & Me.CalculateSum(cmdStr) & endStr
            Else
                cmdStr = STX & ch & chnl & cmd & "," & subcmd & "," & data & ETX
                cmdStr = cmdStr & Me.CalculateSum(cmdStr) & endStr
            End If
        Next i

        ' If all attempts fail, this returns the code from the last attempt.
        Return err
    End Function


    ''' <summary>
    ''' Sends an ASCII command frame on channel "02" and collects exactly bytelen bytes of binary
    ''' reply into retBin. This path skips the header, checksum and status checks that
    ''' MakeCmdStrAndSendCmdStr applies, so success here only means the cradle delivered the data.
    ''' </summary>
    Public Function SendStrReceiveBin( _
                                    ByVal cmd As String, _
                                    ByVal subcmd As String, _
                                    ByVal data As String, _
                                    ByVal endStr As String, _
                                    ByRef retBin() As Byte, _
                                    ByVal bytelen As Integer) As Integer

        Dim cmdStr As String
        Dim ch As String = "00"
        Dim chnl As String = "02"
        Dim err As Integer
        Dim i As Integer
        Dim msg As String

        cmdStr = STX & ch & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & Me.CalculateSum(cmdStr) & endStr

        ' The retry limit works as in MakeCmdStrAndSendCmdStr: the final pass only logs and exits,
        ' so at most MaxRetry sends are made.
        For i = 1 To mdlCalibrationStation.g_Setting.MaxRetry + 1

            If i > mdlCalibrationStation.g_Setting.MaxRetry Then
                msg = "Command " & cmd & " "
                Select Case err
                    Case -1 : msg = msg & "Timeout error"
                    Case -2 : msg = msg & "Check sum error"
                    Case -3 : msg = msg & "Response error"
                    Case -4 : msg = msg & "Header error"
                    Case Else : msg = msg & "COM error"
                End Select
                mdlCalibrationStation.g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, msg)
                Exit For
            End If

            If i > 1 Then
                mdlCalibrationStation.g_MainForm.WriteLogList(2, _
                "#" & chnl & " [ " & cmd & " " & subcmd & " (" & i & ") ]")
            End If

            mdlCalibrationStation.g_MainForm.SetPortSignal = True
            err = Cradle.SendCommand(cmdStr, retBin, bytelen)
            mdlCalibrationStation.g_MainForm.SetPortSignal = False

            ' After a timeout, an "RC" "R" connection check is sent before the next try. If that
            ' check also fails, the loop stops and the timeout code -1 is returned rather than
            ' sending more binary requests.
            If err = -1 Then
                msg = "Command " & cmd & " Timeout error"
                mdlCalibrationStation.g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, msg)

                '190820
                Dim rtnstr As String = ""
                Dim rtn As Integer
                rtn = MakeCmdStrAndSendCmdStr("RC", "R", "", CHAR_EOT, rtnstr)
                If Not rtn = 0 Then
                    Exit For
                End If
            End If

            If (i > 1) Or (err <> 0) Then
                mdlCalibrationStation.g_MainForm.WriteLogList(2, _
                "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & err & " ]")
            End If

            ' Any nonzero code triggers a retry. The resend always carries the original data,
            ' never a NAK.
            If err = 0 Then
                Exit For
            End If

            cmdStr = STX & ch & chnl & cmd & "," & subcmd & "," & data & ETX
            cmdStr = cmdStr & Me.CalculateSum(cmdStr) & endStr

        Next i

        Return err
    End Function


    ''' <summary>
    ''' Takes the part of the reply up to and including ETX (InStr is 1-based, so its result is the
    ''' length needed) and compares its computed sum with the two characters before the final
    ''' terminator. For a reply ending in ETX, "3A" and EOT, the sum "3A" is read from positions
    ''' Length-3 and Length-2.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim str2 As String
        Dim sum As String

        str2 = cmdStr.Substring(0, InStr(cmdStr, ETX))
        sum = cmdStr.Substring(cmdStr.Length - 3, 2)

        If CalculateSum(str2) = sum Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks for a device by sending "RC" "R". Any reply that passes the header, checksum and
    ''' status checks counts as connected and sets m_Model. A failed send returns the send error,
    ''' and an exception while parsing returns -9.
    ''' </summary>
    Public Overrides Function DeviceConnectionConfirmRead() As Integer

        Dim err As Integer
        Dim retStr As String = ""
        Dim value As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            err = MakeCmdStrAndSendCmdStr("RC", "R", "", CHAR_EOT, retStr)

            If err <> 0 Then
                Return err
            End If
            '--2011.06.03 BPCommand Error
            value = retStr.Substring(10).Trim()

            m_Model = "EAGLE3"
            Return 0

        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine( _
            AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Sends "RO" "W" to switch the device off. m_PowerOff.Write is cleared first and set only when
    ''' the status character at index 10 is ACK. The return value is 0 for any valid reply, so
    ''' callers must read m_PowerOff.Write to know whether the device accepted the command.
    ''' </summary>
    Public Overrides Function PowerOffWrite() As Integer

        Dim err As Integer
        Dim retStr As String = ""
        Dim cmd As String
        Dim subcmd As String
        Dim data As String

        Try

            m_PowerOff.Write = False
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            cmd = "RO"
            subcmd = "W"
            data = ""

            err = MakeCmdStrAndSendCmdStr(cmd, subcmd, data, CHAR_EOT, retStr)
            If err <> 0 Then
                Return (err)
            End If

            If retStr.Substring(10, 1) = ACK Then
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If

            Return 0

        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine( _
            AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try

    End Function
    Public ReadOnly Property cmdHB() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_HB
        End Get
    End Property

    ''' <summary>
    ''' Reads the single-digit "HB" setting into m_HB.Read. The value is reset to 0 first, so a
    ''' failed send or a non-numeric character leaves 0 there. A reply character "1" gives m_HB.Read
    ''' = 1, while "A" makes CInt throw and the method returns -9.
    ''' </summary>
    Public Function HBRead() As Integer

        Dim err As Integer
        Dim retStr As String = ""
        Dim data As Integer

        Try

            '2007.07.04Ｆ========================================
            m_HB.Read = 0
            '===================================================

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            err = MakeCmdStrAndSendCmdStr("HB", "R", "", CHAR_EOT, retStr)
            If err <> 0 Then
                Return (err)
            End If

            '2007.07.31Ｆ========================================
            data = CInt(retStr.Substring(10, 1))
            m_HB.Read = data
            '===================================================

            Return 0

        Catch ex As Exception

            mdlCalibrationStation.g_AppLog.WriteLine( _
            AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try

    End Function

    '2008.02.14存ｾ============================
    Public ReadOnly Property BaseFlowSingle() As Single
        Get
            Return m_BaseFlowSingle
        End Get
    End Property

    ''' <summary>
    ''' Reads the "HA" analogue values into m_ADValue.Read.Ch(0..14).
    ''' </summary>
    Public Overrides Function ADValueRead() As Integer

        Dim err As Integer
        Dim retStr As String = ""
        Dim value As String
        Dim str() As String

        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            err = MakeCmdStrAndSendCmdStr("HA", "R", "", CHAR_EOT, retStr)
            If err <> 0 Then
                Return (err)
            End If

            '解析
            retStr = Mid(retStr, 1, Len(retStr) - 4)
            value = retStr.Substring(10)
            str = value.Split(",")

            ' Exactly 15 fields are copied. If the reply has fewer, the indexer throws and -9 is
            ' returned, but channels copied before that point already hold the new values.
            For i As Integer = 0 To 14
                m_ADValue.Read.Ch(i) = str(i)
            Next

            Return 0

        Catch ex As Exception
            mdlCalibrationStation.g_AppLog.WriteLine( _
            AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9

        End Try

    End Function

End Class
