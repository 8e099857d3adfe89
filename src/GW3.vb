' Talks to a gas instrument over the cradle's serial link, using framed text commands. A frame is
' STX, address, channel, "command,subcommand,data", ETX, a two-character checksum and a
' terminator. The constructor sizes the per-channel arrays for two sensors, fills placeholder
' gas-table entries, and sets the flash memory map (sector offsets and record sizes) that log
' readers use. Text exchanges go through MakeCmdStrAndSendCmdStr and binary ones through
' SendStrReceiveBin; both retry up to g_Setting.MaxRetry and return a negative code on failure.
' AllGasDataRead sends GJ R through the text path and parses one fixed-width block per sensor into
' the gas arrays.
Imports DockingE2.General
Partial Public Class GW3
    Inherits BaseDevice
    Private mError As Boolean

    ''' <summary>
    ''' Width of each numeric field in a GJ sensor block: full scale runs from column 14 and the
    ''' digit field from column 22, 8 characters each.
    ''' </summary>
    Const DEC_LEN As Integer = 8

    Dim LastComment As String = ""
    Dim LastOperator As String = ""
    Friend mBinDumpPath As String


    Private GasBase As GasIntervalBaseInfoType
    Private tmpGasBase As GasIntervalBaseInfoType
    ''' <summary>
    ''' Array bounds in this class are upper bounds, so "3 - 1" gives three elements, indexed 0 to
    ''' 2.
    ''' </summary>
    Friend GasLists(3 - 1) As GasIntervalListDataType
    Private tmpGasLists(3 - 1) As GasIntervalListDataType
    ''' <summary>
    ''' Holds 2049 event slots, indexed 0 to 2048.
    ''' </summary>
    Private GasEvents(2049 - 1) As GasIntervalEventType
    Private TimeCount(6 - 1) As Long
    Private cntEvent As Integer
    Private curDate As Date

    Const LOGA_POINTER As Long = 126800

    Private fData() As Byte
    Private mUnitEventCount As Long
    Private mEventCount As Long
    ''' <summary>
    ''' The bound 1024 is an upper bound, so this array has 1025 elements.
    ''' </summary>
    Private GasDatas(1024) As GasAlarmValuesType 'GASデータ
    Private mDataCount As Long
    '********************************************************************************
    '* パラメータ設定 ログ用                                                        *
    '********************************************************************************
    Private SettingDatas(0 To 512) As ChangeSettingType
    Private mSettingCnt As Long

    ''' <summary>
    ''' Two rows, one per channel, with 31 positions each; the constructor seeds only position 0 of
    ''' each row.
    ''' </summary>
    Friend LIData(0 To 1, 0 To 30) As LIType

    ' read-only 1. LT (ガス登録状況)
    Protected m_TableNo(2 - 1) As Integer       ' 登録されているガス表組

    ' read-only 2. LS (ガス機能登録状況)
    Friend LSData As LSType

    ' change 2. 変わる設定

    ' change 2.A ガスが自由登録、自由変更可能 = 実際にはイソブタンは常に使用中
    Friend LP_IsobutaneNO(0 To 30) As Integer
    'この設定（イソブタン組成番号の設定読み込み）を行ったあとに LI が必要
    'ならば LI を続けなければならない。必要に応じて実行。
    ' write 3. B4 (用途登録)
    Friend B4data As B4Type

    ''' <summary>
    ''' Eleven entries, indexed 0 to 10.
    ''' </summary>
    Friend GLdata(0 To 10) As GLType

    Private m_lastinterval As LastIDType

    ' 第３の警報1 (read-only)
    Protected m_ThirdAlarm As StructureCommandResponse2
    ' read-only 4,8,9.            Limit 警報リミット表
    Protected m_LimitAlarm As StructureCommandResponse5
    Protected m_LimitSTEL As StructureCommandResponse5
    Protected m_LimitTWA As StructureCommandResponse5
    Protected m_LimitCalCons As StructureCommandResponse5

    Protected m_CalGroup(2 - 1) As Integer
    Protected m_SDMSno(2 - 1) As String
    Protected m_SDMSnoBump(2 - 1) As String
    Protected m_MainteDate(2 - 1) As String
    Protected m_PartsDate(3 - 1) As String

    Protected m_SPENo As StructureCommandResponse9

    Protected m_Type As Integer
    ' FULLEAD3用
    Protected m_SpanDisp As StructureCommandResponse4

    Protected m_TWA_A1H As StructureCommandResponse4                ' TWAの警報
    ' FULLEAD3用
    Protected m_AlarmFunction As StructureCommandResponse4         ' 警報機構

    ' 2. Stealth
    Protected m_Stealth(2 - 1) As Integer
    ' read-only    3. Buzzer
    Protected m_buzzer As Integer
    ' read-only    4. 確認音
    Protected m_SetConfirmationBeep(2 - 1) As Integer
    ' read-only   5. Bump 催促
    Protected m_BumpReminder As StructureCommandResponse4
    ' read-only   6. パンプ警報
    Protected m_BumpPeriodCheckMethod As StructureCommandResponse4
    ' read-only    7. Notice
    Protected m_Notice(3 - 1) As Integer
    ' read-only   7. AnyTime IrDA
    Private m_AnyTimeIrDA As Short
    ' read-only   8. キー音
    Protected m_KeySound As StructureCommandResponse4

    ' FULLEAD3用 36,37,38 ON/OFF表示設定
    Protected m_DispSetting As StructureCommandResponse4

    ' 0 計測中 1 校正中
    Private m_OI(1) As Short

    ' Passwords
    Protected m_AutoWakeupOnOff As Boolean
    Protected m_CalGroupOnOff As Boolean
    Protected m_UserPasswordOnOff As StructureCommandResponse4
    Protected m_UserPassword As StructureCommandResponse9
    Protected m_MaintePasswordOnOff As StructureCommandResponse4
    Protected m_MaintePassword As StructureCommandResponse9
    Protected m_PasswordProtectOnOff As StructureCommandResponse4
    Protected m_WakeUpDate As String

    Protected m_Onetouch As Integer         ' ワンタッチな位置 
    Private m_ErrorOccured As Boolean



    ' offLineとonlineでメソッドの共通部


    Public Sub New(Optional ByVal model As String = "")

        ' Records when this device object was created.
        m_startTime = Now()

        m_Model = model

        ' m_SensorCmdCount must be set before the ReDims below, because every per-channel array is
        ' sized from SensorCmdCount; with 2, "SensorCmdCount - 1" gives two elements.
        m_SensorCount = 2
        m_SensorCmdCount = 2
        m_SensorDataCount = 2
        m_TrendSuffix = ".Dat"

        ReDim m_Sensor(m_SensorCmdCount - 1)
        ReDim m_Point.Read.Point(SensorCmdCount - 1)
        ReDim m_unit.Read.Data(SensorCmdCount - 1)
        ReDim m_SensorType.Read.Type(SensorCmdCount - 1)


        ReDim m_name.Read.Data(SensorCmdCount - 1)
        ReDim m_FullScale.Read.Data(SensorCmdCount - 1)
        ReDim m_digit.Read.Data(SensorCmdCount - 1)

        ' Zero calibration keeps three values per channel, so two channels give six elements (0 to
        ' 5).
        ReDim m_ZeroCalibration.Read.SensorValue(SensorCmdCount * 3 - 1)
        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)

        ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
        ' Fixed at nine elements (0 to 8), independent of the sensor count.
        ReDim m_GasCalibration.Read.SensorValue(8)
        ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
        ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)



        ReDim m_BumpResult.Read.judge(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.result(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.test(SensorCmdCount - 1)
        ReDim m_BumpResult.Read.execDate(SensorCmdCount - 1)

        ' Station and user ID lists each hold 128 entries.
        ReDim m_StationID.Read.List(128 - 1)
        ReDim m_UserID.Read.List(128 - 1)

        ReDim m_GasCombination.Read.Sensor(SensorCmdCount - 1)
        ReDim m_GasCombination.keep.Sensor(SensorCmdCount - 1)

        ReDim m_FirstAlarm.Read.SensorValue(SensorCmdCount - 1)        ' 第1警報値 [0]=CH1
        ReDim m_FirstAlarm.Write.SensorValue(SensorCmdCount - 1)        ' 第1警報値 [0]=CH1

        ReDim m_SecondAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_SecondAlarm.Write.SensorValue(SensorCmdCount - 1)
        ReDim m_ThirdAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_ThirdAlarm.Write.SensorValue(SensorCmdCount - 1)

        ReDim m_STELAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_STELAlarm.Write.SensorValue(SensorCmdCount - 1)        ' STEL警報値

        ReDim m_TWAAlarm.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_TWAAlarm.Write.SensorValue(SensorCmdCount - 1)        ' TWA警報値

        ReDim m_AutoCALDensity.Read.SensorValue(SensorCmdCount - 1)
        ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)        ' 校正濃度[0]=CH1


        ReDim m_NowDensityValue.Read.SensorValue(SensorCmdCount - 1)

        ReDim m_LimitAlarm.Under.SensorValue(SensorCmdCount - 1)         ' Alarmリミットの下限値
        ReDim m_LimitAlarm.Upper.SensorValue(SensorCmdCount - 1)         ' Alarmリミットの上限値
        ReDim m_LimitSTEL.Under.SensorValue(SensorCmdCount - 1)         ' STELリミットの下限値
        ReDim m_LimitSTEL.Upper.SensorValue(SensorCmdCount - 1)         ' STELリミットの上限値
        ReDim m_LimitTWA.Under.SensorValue(SensorCmdCount - 1)         ' TWAリミットの下限値
        ReDim m_LimitTWA.Upper.SensorValue(SensorCmdCount - 1)         ' TWAリミットの上限値
        ReDim m_LimitCalCons.Under.SensorValue(SensorCmdCount - 1)         ' Calibration cons.リミットの下限値
        ReDim m_LimitCalCons.Upper.SensorValue(SensorCmdCount - 1)         ' Calibration cons.リミットの上限値

        ReDim m_ADValue.Read.Ch(8 - 1)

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

        ' These use SensorCmdCount itself as the upper bound, so they have three elements (0 to
        ' 2), not two.
        ReDim m_ZeroSuppress.Data(SensorCmdCount)       ' 使えるチャネル

        ReDim m_ZeroFollower.Read.Sensor(SensorCmdCount)
        ReDim m_ZeroFollower.keep.Sensor(SensorCmdCount)

        ' A bound of 1 gives two elements, one per channel.
        ReDim m_SDMMailBump(1) ' SDMへのメール
        ReDim m_SDMMailCal(1) ' SDMへのメール
        ReDim m_SDMCal(1)

        m_BumpFunc.Read = 1
        ' A bump interval of -1 marks "not yet read" until the device reports a value.
        m_BumpInterval.Read = -1
        m_battery.Read = 1
        m_BatteryErrorAlkali = 2202

        m_lastinterval.UserID = ""
        m_lastinterval.StationID = ""

        m_lastinterval.SerialNo = ""

        ' Fills position 0 of both channel rows with asterisk names and negative sentinels (-101
        ' for scale and limit fields, -121 for alarm values), so unread entries can be told apart
        ' from real data.
        Dim idx As Integer
        Dim pos As Integer
        pos = 0
        For idx = 0 To 1
            LIData(idx, pos).Name3 = "***"
            LIData(idx, pos).Name = "**********"
            LIData(idx, pos).FullScale = -101
            LIData(idx, pos).Digit = -101
            LIData(idx, pos).Point = -101
            LIData(idx, pos).Unit = -101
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
        ' Clears every isobutane composition flag and then sets positions 1, 7 and 11 to 1.
        For pos = 0 To LP_IsobutaneNO.Length - 1
            LP_IsobutaneNO(pos) = 0
        Next
        LP_IsobutaneNO(1) = 1
        LP_IsobutaneNO(7) = 1
        LP_IsobutaneNO(11) = 1

        ' Power records fill bytes 0 to &H640 (1600 bytes), which is 100 records of LG_POWER_SZ
        ' (16 bytes).
        PowerSectorSp = &H0                    ' 電源記録 (1024*1)
        PowerSectorSz = &H640                  ' 1600 (_バイト)

        ' The interval area runs from 28,736 to 72,144 and is handled in 256-byte units.
        IntervalSectorSp = &H7040                ' 基本情報 + ポインタセクタ セクタ   28,736 
        IntervalSectorEp = &H119D0               ' 基本情報 + ポインタ終了セクタ     72,144    
        IntervalSectorSz = &H100                 ' 256 (_バイト)

        ' The alarm trend area from &H640 to &H6300 spans 23,744 bytes, exactly seven 3,392-byte
        ' sectors.
        AlarmTrendSectorSp = &H640                   ' アラームトレンドセクタの開始   
        AlarmTrendSectorEp = &H6300                  ' アラームトレンドセクタの開始   
        AlarmTrendSectorSz = &HD40                   ' アラームトレンドセクタの大きさ 3392 （_バイト）
        AlarmTrendSectorGap = &H90               ' 144ベースセクタまでのギャップ 

        AlarmHeadSectorSp = &H640                   ' アラームヘッダセクタの開始   
        AlarmHeadSectorEp = &H6300                  ' アラームヘッダセクタの開始  
        AlarmHeadSectorSz = &HD40                   ' アラームトレンドセクタの大きさ 3392 （_バイト）


        ' The event alarm, event trouble, calibration and setting areas are laid out back to back:
        ' &H11AD0 + &H3E80 = &H15950, + &H3E80 = &H197D0, + &H3E80 = &H1D650.
        EventAlarmSectorSp = &H11AD0                   ' イベントアラームセクタの開始         
        ' Each 16,000-byte event or calibration area holds 100 records of 160 bytes (&HA0).
        EventAlarmSectorSz = &H3E80                  ' イベントアラームセクタの大きさ   16000 （_バイト）

        EventTroubleSectorSp = &H15950                   ' イベントトラブルセクタの開始        
        EventTroubleSectorSz = &H3E80                  ' イベントトラブルセクタの大きさ  16000 （_バイト）

        CalibrationSectorSp = &H197D0                   ' 校正記録セクタの開始
        CalibrationSectorSz = &H3E80                   ' 校正記録セクタの大きさ （_バイト）

        SettingSectorSp = &H1D650                   ' 設定セクタの開始  
        ' 6,400 bytes is 40 setting records of 160 bytes, ending at &H1EF50, inside the 128 KB
        ' FLASH_SIZE.
        SettingSectorSz = &H1900                   ' 設定セクタの大きさ  

        LG_POWER_SZ = &H10               ' 電源記録 （_バイト）
        LG_CALIBRATION_SZ = &HA0               ' 校正記録レコード （_バイト）
        LG_ALARM_EVENT_SZ = &HA0               ' アラームイベントレコード（_バイト）
        LG_TROUBLE_EVENT_SZ = &HA0               ' トラブルイベントレコード （_バイト）
        LG_SETTING_REC_SZ = &HA0               ' パラメータ設定レコードの大きさ　（_バイト）
        LG_ALARM_HEAD_SZ = &H90                ' アラームトレンドヘッダ $90 （_バイト）
        LG_ALARM_DATA_SZ = 9
        ' 360 bytes per alarm trend record, written as 45 times 8.
        LG_ALARM_RECORD = &H168                ' (45 * 8)

        FLASH_SIZE = &H20000                   ' フラッシュ 128k

        ' Number of bytes requested per infrared read.
        IRDA_GETN = 256   '赤外線で取得するバイト数

    End Sub


    ''' <summary>
    ''' Returns 0 on success, -1 on timeout, -2 on a checksum mismatch, -3 on NAK, -4 on a bad
    ''' header, -5 when the status character is ChrW(26), and -6 when it is ChrW(12) or when LI R
    ''' gets NAK. The status character is read at chkPos.
    ''' </summary>
    Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retStr As String, Optional ByVal chkPos As Short = 10, Optional ByVal chnl As String = "02") As Integer

        Dim addr As String
        Dim cmdStr As String
        Dim cntr As Integer
        Dim str As String

        Dim returnValue As Integer
        addr = "00"
        ' Example: cmd "GJ", subcmd "R", empty data gives STX "0002GJ,R," ETX, then the checksum
        ' of everything up to and including ETX, then endStr.
        cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr   '各コマンドEOTとCRの組み合わせは違う

        cntr = 1
        Do
            ' After the last allowed attempt, logs a readable message for the final code and
            ' returns that code to the caller.
            If cntr > g_Setting.MaxRetry Then   ' リトライを超える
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


            Else
                ' Only repeat attempts are shown in the main form's log list, together with their
                ' attempt number.
                If cntr > 1 Then
                    g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") ]")
                End If
                ' Cleared before each send, so a reply left over from a failed attempt is never
                ' validated or parsed.
                retStr = ""
                g_MainForm.SetPortSignal = True
                returnValue = Cradle.SendCommand(cmdStr, retStr)
                g_MainForm.SetPortSignal = False
                If returnValue = -1 Then
                    str = "Command " & cmd & " Timeout error"
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)

                End If
                ' Header checks run first, because the later Substring calls need at least 10
                ' characters and a matching echo.
                If returnValue = 0 Then
                    If retStr.Length < 10 Then              ' check header
                        returnValue = -4
                    ElseIf retStr.Substring(0, 1) <> STX Then
                        returnValue = -4                            ' ヘッダがないことを最優先？
                    ElseIf retStr.Substring(0, 8) <> cmdStr.Substring(0, 8) Then              ' HEADすら違う場合は致命的デバイス異常
                        returnValue = -4
                    End If

                End If
                If returnValue = 0 Then
                    If Not ChechSum(retStr) Then
                        returnValue = -2
                    End If
                End If
                ' With the default chkPos of 10 and a two-letter command with a one-letter
                ' subcommand, position 10 is the first character after "GJ,R,", where the device
                ' puts its status character.
                If returnValue = 0 Then
                    If retStr.Substring(chkPos, 1) = NAK Then
                        If cmd = "LI" And subcmd = "R" Then
                            returnValue = -6
                        Else
                            returnValue = -3
                        End If
                    End If
                    If retStr.Substring(chkPos, 1) = ChrW(26) Then
                        returnValue = -5
                    End If
                    If retStr.Substring(chkPos, 1) = ChrW(12) Then
                        returnValue = -6
                    End If
                End If
                If cntr > 1 Or returnValue <> 0 Then
                    g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") -> " & returnValue & " ]")
                End If
                ' Success, -5 and -6 end the exchange at once without retrying; every other code
                ' falls through to another attempt.
                If returnValue = 0 Or returnValue = -5 Or returnValue = -6 Then
                    Return returnValue
                End If

                ' For any negative code other than -1, -3 and -4 (for example a checksum failure,
                ' -2), the next attempt sends NAK in place of the data, asking the device to
                ' repeat its reply. For the other codes the original frame is sent again.
                If Not (returnValue >= 0 OrElse returnValue = -1) And returnValue <> -3 And returnValue <> -4 Then
                    cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & NAK & ETX
                    cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
                Else
                    cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
                    cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
                End If

            End If

            cntr += 1
        Loop
    End Function


    ''' <summary>
    ''' Works like the text exchange, but fills retBin with bytelen bytes. It checks no header,
    ''' checksum or status character itself and relies entirely on the code returned by
    ''' Cradle.SendCommand.
    ''' </summary>
    Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer

        Dim addr As String
        Dim chnl As String
        Dim cmdStr As String
        Dim cntr As Integer
        Dim str As String
        Dim returnValue As Integer
        Dim str1 As String
        Dim retValue As Integer

        addr = "00"
        chnl = "02"

        cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

        cntr = 1
        Do
            ' The retry limit and the final error message follow the same rules as the text
            ' exchange.
            If cntr > g_Setting.MaxRetry Then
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
            Else
                If cntr > 1 Then
                    g_MainForm.WriteLogList(2, "#" & chnl & " [ " & cmd & " " & subcmd & " (" & cntr & ") ]")
                End If
            End If


            g_MainForm.SetPortSignal = True
            returnValue = Cradle.SendCommand(cmdStr, retBin, bytelen)
            g_MainForm.SetPortSignal = False
            ' After a timeout, sends a text RC R exchange, whose reply is discarded. If that
            ' exchange fails, -1 is returned immediately; if it succeeds, the loop goes on and
            ' retries the binary request.
            If returnValue = -1 Then
                str = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, str)
                str1 = ""
                retValue = MakeCmdStrAndSendCmdStr("RC", "R", "", EOT, str1)
                If Not retValue = 0 Then
                    Return returnValue
                End If
            End If
            If cntr > 1 Or returnValue <> 0 Then
                g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & cntr & ") -> " & returnValue & " ]")
            End If
            ' On any non-zero code the same frame is rebuilt and sent again; unlike the text path,
            ' there is no NAK variant here.
            If returnValue = 0 Then
                Return returnValue
            Else
                cmdStr = STX & addr & chnl & cmd & "," & subcmd & "," & data & ETX
                cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            End If

            cntr += 1
        Loop

    End Function

    ''' <summary>
    ''' The checksum covers the reply from its start through ETX. InStr is 1-based, so its result is
    ''' the length up to and including ETX; for example, ETX at index 12 gives InStr 13, covering
    ''' characters 0 to 12.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim chkstr As String
        Dim buff As String

        chkstr = cmdStr.Substring(0, InStr(cmdStr, ETX))
        ' Reads the two checksum characters just before the final character, so this assumes a
        ' one-character terminator after the sum.
        buff = cmdStr.Substring(cmdStr.Length - 3, 2)
        If CalculateSum(chkstr) = buff Then Return True Else Return False


    End Function
    ''' <summary>
    ''' すべてのガス情報を読み込みます
    ''' </summary>
    ''' <returns>
    '''   0     : 正常終了
    '''   &lt; 0   : エラー
    ''' </returns>
    ''' <remarks></remarks>
    Public Overrides Function AllGasDataRead() As Integer
        Try

            ' Uses the TimeOutA timeout setting for this exchange.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String
            Dim data As String
            Dim chnl As String
            Dim retstr As String
            Dim idx As Integer
            Dim gakiStart As Integer
            Dim gakiLen As Integer
            Dim Buff As String
            Dim rtnValue As Integer

            command = "GJ"
            data = "R"
            chnl = ""
            retstr = ""
            ' Sends command GJ with subcommand "R" and empty data (the local names are shifted
            ' relative to the parameters). Any non-zero result is returned unchanged and leaves
            ' the gas arrays untouched.
            rtnValue = MakeCmdStrAndSendCmdStr(command, data, chnl, EOT, retstr, chkPos:=10)
            If rtnValue <> 0 Then Return rtnValue
            ' Each sensor block is 33 characters, starting at index 10, and blocks are 34
            ' characters apart; sensor 2 therefore starts at index 44.
            gakiStart = 10
            gakiLen = 33
            For idx = 1 To SensorCmdCount
                Buff = retstr.Substring(gakiStart + (idx - 1) * 34, gakiLen)

                ' A block of 33 asterisks means no sensor in that slot. Its fields get "---", -101
                ' scale values, sensor type -100 and combination 0.
                If Buff = "".PadRight(33, "*"c) Then
                    m_Point.Read.Point(idx - 1) = 0
                    m_AllGasData.Read.GasName(idx - 1) = "---"
                    m_AllGasData.Read.GasName3(idx - 1) = "---"
                    m_AllGasData.Read.Unit(idx - 1) = ""
                    m_AllGasData.Read.FullScale(idx - 1) = -101
                    m_AllGasData.Read.Digit(idx - 1) = -101
                    m_GasCombination.Read.Sensor(idx - 1) = 0

                    m_name.Read.Data(idx - 1) = "---"
                    m_FullScale.Read.Data(idx - 1) = -101
                    m_digit.Read.Data(idx - 1) = -101
                    m_unit.Read.Data(idx - 1) = 0
                    m_SensorType.Read.Type(idx - 1) = -100
                Else
                    ' Mid is 1-based within the block: columns 1-3 hold the short name, 4-13 the
                    ' name, 14-21 full scale, 22-29 the digit field and 30-33 the unit. The
                    ' decimal point position comes from the digit field and is then used to
                    ' convert both numbers.
                    m_Point.Read.Point(idx - 1) = g_ClsOther.CheckPointPos(Mid(Buff, 22, DEC_LEN))
                    m_AllGasData.Read.GasName(idx - 1) = Mid(Buff, 4, 10).Trim
                    m_AllGasData.Read.GasName3(idx - 1) = Mid(Buff, 1, 3)
                    m_AllGasData.Read.FullScale(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(Buff, 14, DEC_LEN), m_Point.Read.Point(idx - 1))
                    m_AllGasData.Read.Digit(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(Buff, 22, DEC_LEN), m_Point.Read.Point(idx - 1))
                    m_AllGasData.Read.Unit(idx - 1) = Mid(Buff, 30, 4).Trim

                    ' Present sensors store their 1-based channel number, so channel 1 gives 1;
                    ' empty slots store 0.
                    m_GasCombination.Read.Sensor(idx - 1) = idx

                    '旧関数用値
                    m_name.Read.Data(idx - 1) = Mid(Buff, 4, 10).Trim
                    ' The legacy fields repeat the same values, except that the unit is turned
                    ' into a numeric code by StrUnitCode while the new Unit field keeps the text.
                    m_FullScale.Read.Data(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(Buff, 14, DEC_LEN), m_Point.Read.Point(idx - 1))
                    m_digit.Read.Data(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(Buff, 22, DEC_LEN), m_Point.Read.Point(idx - 1))
                    m_unit.Read.Data(idx - 1) = g_ClsOther.StrUnitCode(Mid(Buff, 30, 4).Trim)

                End If

            Next
            Return 0

        Catch ex As System.Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
    End Function
End Class
