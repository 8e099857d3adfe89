' Drives the instrument over the cradle's serial link. The constructor fixes the channel counts
' and sizes the per-channel arrays from them, then sets the byte layout of the instrument's flash
' areas. MakeCmdStrAndSendCmdStr builds an ASCII command frame, resends it up to
' g_Setting.MaxRetry times, checks the reply's header, checksum and status character, and turns
' the outcome into a negative code. SendStrReceiveBin does the same for replies read as a fixed
' number of raw bytes. The date/time, date-format and ROM-number methods set m_CommTimeOut, call
' MakeCmdStrAndSendCmdStr, and parse the reply's data field from character 10 into their m_
' fields. They return 0 on success, the link code unchanged on failure, and -9 if parsing throws.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class GX6100
	Inherits DockingE2.BaseDevice

	Private mError As Boolean
	Private Const DEC_LEN As Integer = 8

	Private LastComment As String = ""
	Private LastOperator As String = ""

	Friend mBinDumpPath As String

	''' <summary>
	''' Integer codes kept in gas fields in place of a reading, each paired with a fixed-width
	''' placeholder string. The constructor stores the NODATA code in the threshold fields of LIData
	''' until real values are read.
	''' </summary>
	Private Const enumGasEventIMPOSSIBLE As Integer = -10254
	Private Const enumGasEventIMPOSSIBLEStr As String = "--------" '&H8031'日時設定エラーの時 以降
	Private Const enumGasEventNODATA As Integer = -10253
	Private Const enumGasEventNODATAStr As String = "********" '&H8032'日時設定エラーの時 以降

	'イベントデータ(LI)(D) 2010/05/28 追加  Start
	'GX2009
	Private GasBase As GasIntervalBaseInfoType						 'ガスインターバル基本情報
	Private tmpGasBase As GasIntervalBaseInfoType            'ガスインターバル基本情報
	''' <summary>
	''' VB array bounds are upper bounds, so these arrays have 6 entries, indices 0 to 5.
	''' </summary>
	Friend GasLists(5) As GasIntervalListDataType   'ガスインターバルリストデータ
	Private tmpGasLists(5) As GasIntervalListDataType   'ガスインターバルリストデータ
	''' <summary>
	''' Fixed capacity of 2049 events, indices 0 to 2048; any code that fills it must stay within
	''' that bound.
	''' </summary>
	Private GasEvents(2048) As GasIntervalEventType					   'ガスインターバルイベント
	Private TimeCount(5) As Long          'タイムカウント
	Private cntEvent As Integer           'イベントカウント数
	Private curDate As Date               'DB時間用
	Private mUnitEventCount As Long       '■イベントカウント数
	Private mEventCount As Long       '(AN)

	''' <summary>
	''' 1025 entries, indices 0 to 1024.
	''' </summary>
	Private GasDatas(1024) As GasAlarmValuesType
	Private mDataCount As Long       'ガス濃度値(Z7)

	''' <summary>
	''' 513 entries, indices 0 to 512.
	''' </summary>
	Private SettingDatas(512) As ChangeSettingType 'ガス濃度値(Z9)
	Private mSettingCnt As Long       '設定変更データ

	''' <summary>
	''' 5 rows by 31 columns.
	''' </summary>
	Friend LIData(4, 30) As LIType   'ガスインターバル濃度データ
	Protected m_TableNo(4) As Integer 'テーブルNo

	''' <summary>
	''' 31 entries. The constructor zeroes all of them and then sets entries 1, 7 and 11 to 1.
	''' </summary>
	Friend LP_IsobutaneNO(30) As Integer 'LPガス(CH2)の第何版か
	Private m_lastinterval As LastIDType

	Private GasDatasSnap(6) As SnapValuesType 'スナップ濃度値(AG)

	Protected m_DateFormat As StructureCommandResponse4
	Protected m_SUBSUMValue As StructureCommandResponse9 '' 追加 2013/06/17 ****************
	Protected m_SPENo As StructureCommandResponse9 '' 追加 2013/07/02 ****************
	Protected m_EN As StructureCommandResponse4
	Protected m_buzzer As Integer
	Protected m_vibration As String

	Protected m_BalvePompHI As StructureCommandResponse4
	Protected m_BaseFlowSingle As Single

	Protected m_N2CalResult As String
	Private m_GJ As ResponseGJ

	Protected m_HCmode As StructureCommandResponse4
	Protected m_HcTableStr As String
	Protected m_HcTableNo As Integer

	Protected m_LELType As StructureCommandResponse4

	Protected m_LifeTimeCheck As StructureCommandResponse4
	Protected m_LifeTimeFlag As StructureCommandResponse9

	Protected m_AlarmFunction As StructureCommandResponse4

	' 2014/08/27 Add Start
	Private m_A7(6) As ResponseA7
	Private m_A3 As ResponseA7
	' 2014/08/27 Add End
	Private m_B9(5) As ResponseB9

	' 2014/08/27 Add Start
	Private m_A4 As ResponseA4
	' 2014/08/27 Add End

	Private m_VQ As ResponsePSV
	''' <summary>
	''' These three arrays have 7 entries each, indices 0 to 6.
	''' </summary>
	Private m_I2C(6) As Byte
	Private m_I2(6) As Byte
	Private m_I2D(6) As Single

	Protected m_CalGroup(6) As Integer

	Private m_LY As ResponseLY

	Protected m_SetConfirmationBeep(1) As Integer


	Protected m_ClearNCI As String
	Protected m_NCItype As Integer
	Protected m_NCIstatus As String

	Private m_U5 As ResponseByte
	Protected m_LCDUpsideDown As StructureCommandResponse4

	' 2014/08/21 Add Start
	Friend m_contrast As Integer
	Protected m_IRAir As Integer
	' 2014/08/21 Add End

	Private m_P7 As UInt32
	Private m_UG As ResponseByteChCmd
	Protected m_LeakDispType As Integer
	''' <summary>
	''' 3 by 7 entries.
	''' </summary>
	Private m_IG(2, 6) As String
	Private m_L9F1 As ResponseL9
	Private m_L9F2 As ResponseL9
	Private m_L9F3 As ResponseL9
	Private m_L9F4 As ResponseL9
	Private m_L9F5 As ResponseL9
	Private m_L9F6 As ResponseL9
	Private m_L9F7 As ResponseL9
	Private m_SA(6) As ResponseSA
	Private m_S4(6) As ResponseS4

	Protected m_UserPasswordOnOff As StructureCommandResponse4
	Protected m_UserPassword As StructureCommandResponse9
	Protected m_MaintePasswordOnOff As StructureCommandResponse4
	Protected m_MaintePassword As StructureCommandResponse9
	Protected m_PasswordProtectOnOff As StructureCommandResponse4

	Friend m_Language As Integer
	Friend m_EnableChinese As Boolean

	Protected m_DispSetting As StructureCommandResponse4

	Private m_OI(1) As Short
	Protected m_WB As WBStructure
	Private m_SW As ResponseByteChCmd
	Private m_SO As ResponseSBO
	Protected m_BumpReminder As StructureCommandResponse4

	Protected m_BumpPeriodCheckMethod As StructureCommandResponse4

	Private m_BW As ResponseByteChCmd
	Private m_BO As ResponseSBO

	Private m_MR As ResponseMR
	Protected m_MainteDate(6) As String
	Protected m_BLERomNumber As StructureCommandResponse9
	Private m_BLE As Short
	Protected m_BLEsuspendON As Integer
	Private m_OG As ResponseByte
	Protected m_BLEadvertise As Integer
	Private m_AN As RespAN
	Private m_EB As ResponseByte

	Protected m_BuzzerSilence As Integer

	Private m_OH As ResponseByte
	Protected m_Stealth(1) As Integer

	Protected m_KeySound As StructureCommandResponse4

	Private m_AnyTimeIrDA As Short
	Protected m_RadioRuleString(6) As StructureCommandResponse9

	Private m_V1(2) As Byte
	Private m_M9 As ResponseM9
	Private m_FF As ResponseByte

	Protected m_HB As StructureCommandResponse4

	Private m_DN As ResponseDN

	Protected m_FlowValueThreshold As StructureCommandResponse21

	Private m_ErrorOccured As Boolean
	Protected m_ThirdAlarm As StructureCommandResponse2
	''' <summary>
	''' The counts are assigned first because every ReDim below sizes its array from them. There are
	''' 7 command channels, indices 0 to 6, and 6 sensors.
	''' </summary>
	Public Sub New()
		MyBase.New()
		m_StartTime = Now()
		m_Model = "GX-6100"
		m_SensorCmdCount = 7
		m_SensorCmd7Count = 7
		m_SensorCount = 6
		m_SensorDataCount = 6
		m_TrendSuffix = ".Das"
		' ReDim takes an upper bound, so SensorCmdCount - 1 gives exactly 7 elements, 0 to 6.
		ReDim m_Sensor(m_SensorCmdCount - 1)
		ReDim m_Point.Read.Point(SensorCmdCount - 1)
		ReDim m_unit.Read.Data(SensorCmdCount - 1)
		ReDim m_SensorType.Read.Type(SensorCmdCount - 1)
		ReDim m_name.Read.Data(SensorCmdCount - 1)
		ReDim m_FullScale.Read.Data(SensorCmdCount - 1)
		ReDim m_digit.Read.Data(SensorCmdCount - 1)
		ReDim m_digit.Read.Data(SensorCmdCount - 1)

		' SensorCmd7Count and SensorCmdCount are both 7 here, so arrays sized from either count
		' get the same 7 entries.
		ReDim m_AllGasData.Read.GasName(SensorCmd7Count - 1)
		ReDim m_AllGasData.Read.GasName3(SensorCmd7Count - 1)
		ReDim m_AllGasData.Read.FullScale(SensorCmd7Count - 1)
		ReDim m_AllGasData.Read.Digit(SensorCmd7Count - 1)
		ReDim m_AllGasData.Read.Unit(SensorCmd7Count - 1)
		ReDim m_AllGasData.Read.Type(SensorCmd7Count - 1)
		' Sized with a literal 6 rather than a count, so it stays at 7 entries even if the counts
		' above change.
		ReDim m_GJ.R.Ch(6)

		ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmd7Count - 1)
		ReDim m_GasCalibration.SDMsno(SensorCmdCount - 1)
		ReDim m_GasCalibration.Write.SensorIsOK(SensorCmd7Count - 1)

		ReDim m_BumpResult.Read.judge(SensorCmdCount - 1)
		ReDim m_BumpResult.Read.result(SensorCmdCount - 1)
		ReDim m_BumpResult.Read.test(SensorCmdCount - 1)
		ReDim m_BumpResult.Read.execDate(SensorCmdCount - 1)
		' 128 entries each, indices 0 to 127, independent of the channel count.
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
		' 23 entries, indices 0 to 22, independent of the channel count.
		ReDim m_ADValue.Read.Ch(22)
		ReDim m_UG.R.Ch(SensorCmdCount - 1)
		ReDim m_LY.R.Lower.Ch(6)
		ReDim m_LY.R.Upper.Ch(6)
		ReDim m_SW.R.Ch(6)
		ReDim m_BW.R.Ch(6)
		ReDim m_SO.R.Ch(6)
		ReDim m_BO.R.Ch(6)
		ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)
		ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)

		ReDim m_LastCalibration.Read.Before(SensorCmdCount - 1)
		ReDim m_LastCalibration.Read.After(SensorCmdCount - 1)
		ReDim m_LastCalibration.Read.CalDate(SensorCmdCount - 1)
		ReDim m_LastBump.Read.Before(SensorCmdCount - 1)
		ReDim m_LastBump.Read.After(SensorCmdCount - 1)
		ReDim m_LastBump.Read.CalDate(SensorCmdCount - 1)
		' These arrays were already given the same size above. ReDim without Preserve replaces the
		' array, but nothing has been stored yet in the constructor, so no data is lost.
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

		m_BumpFunc.Read = 1
		m_BumpInterval.Read = -1

		m_battery.Read = 0 'RealDevice
		m_BatteryErrorLi_ion = 3400

		m_lastinterval.UserID = ""
		m_lastinterval.StationID = ""
		m_lastinterval.SerialNo = ""

		Dim intI As Integer
		Dim intC As Integer
		' intC has not been assigned yet, so it is 0 and this loop fills only column 0 of each of
		' the 5 LIData rows. The other 30 columns keep their default values. Every text field gets
		' asterisks, each numeric field -101, and each alarm, STEL, TWA and auto-calibration value
		' the NODATA code.
		For intI = 0 To 4
			LIData(intI, intC).Name3 = "***"
			LIData(intI, intC).Name = "**********"
			LIData(intI, intC).FullScale = -101
			LIData(intI, intC).Digit = -101
			LIData(intI, intC).Point = -101
			LIData(intI, intC).Unit = -101
			LIData(intI, intC).Warn = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).Alarm = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).AlarmH = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).Stel = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).Twa = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).AutoCal = enumGasEventNODATA 'Set Minimum Value(Communication Error) 00180328 変更 +++++
			LIData(intI, intC).AlarmLoLimit = -101
			LIData(intI, intC).AlarmHiLimit = -101
			LIData(intI, intC).StelLoLimit = -101
			LIData(intI, intC).StelHiLimit = -101
			LIData(intI, intC).TWALoLimit = -101
			LIData(intI, intC).TWAHiLimit = -101
			LIData(intI, intC).CalLoLimit = -101
			LIData(intI, intC).CalHiLimit = -101
		Next
		' Clears all 31 entries before the three fixed ones are set to 1.
		For intC = 0 To LP_IsobutaneNO.Length - 1
			LP_IsobutaneNO(intC) = 0
		Next
		LP_IsobutaneNO(1) = 1
		LP_IsobutaneNO(7) = 1
		LP_IsobutaneNO(11) = 1

		' GX2009
		IntervalSectorSp = &HA0000                  ' Interval Sector Start Point:655360  &HA0000
		IntervalSectorEp = &HBFF00                  ' Interval Sector End   Point:786176  &HBFF00
		IntervalSectorSz = &H100                    ' Interval Sector SIZE       :256     &H100
		CalibrationSectorSp = &H80000               ' Calibration Sector Start Point:524288  &H80000
		CalibrationSectorSz = &H20000               ' Calibration Sector SIZE      :131072  &H20000
		CalibrationSectorEp = &H80000               ' Calibration Sector End   Point:524288  &H80000 (one area)
		' The alarm trend and alarm head areas share the same start and end. &H44000 minus &H20000
		' is 147456 bytes, which is 9 sectors of 16384 bytes.
		AlarmTrendSectorSp = &H20000                ' Alarm Trend Sector Start Point:131072  &H20000
		AlarmTrendSectorEp = &H44000                ' Trend Sector End   Point:278528  &H44000
		AlarmTrendSectorSz = &H4000                 ' Alarm Trend Sector SIZE      :16384   &H4000
		AlarmTrendSectorGap = &H980                 ' Trend Gap                  :2432    &H980
		AlarmHeadSectorSp = &H20000                 ' Alarm Head Sector Start Point:131072  &H20000
		AlarmHeadSectorEp = &H44000                 ' Head Sector End   Point:278528  &H44000
		AlarmHeadSectorSz = &H4000                  ' Alarm Head Sector SIZE      :16384   &H4000
		EventAlarmSectorSp = &H60000                ' Event Alarm Sector Start Point  :393216  &H60000
		EventAlarmSectorSz = &H10000                ' Event Alarm Head Sector SIZE      :65536 &H10000
		EventAlarmSectorEp = &H60000                ' Event Alarm Sector End   Point  :393216  &H60000 (one area)
		EventTroubleSectorSp = &H70000              ' Event Trouble Sector Start Point  :458752  &H70000
		EventTroubleSectorSz = &H10000              ' Event Trouble Head Sector SIZE      :65536 &H10000
		EventTroubleSectorEp = &H70000              ' Event Trouble Sector End   Point  :458752  &H70000 (one area)
		SnapSectorSp = &H4F000                      ' Event Snap Sector Start Point    :323584  &H4F000
		SnapSectorSz = &H11000                      ' Event Snap Sector Head SIZE      :69632  &H11000
		SettingSectorSp = &H10000                   ' Setting Sector Start Point       :65536  &H10000
		SettingSectorSz = &H10000                   ' Setting Sector SIZE              :65536  &H10000
		PowerSectorSp = &H0                         ' Power Sector Start Point       :0  &H0
		PowerSectorSz = &H10000                     ' Power Sector SIZE              :65536 &H10000

		LG_POWER_SZ = &H100                         'Power                          :256  &H100
		LG_CALIBRATION_SZ = &H200                   'Calibration Record SIZE        :512  &H200
		LG_ALARM_EVENT_SZ = &H100                   'Alarm Event Record SIZE        :256  &H100
		LG_TROUBLE_EVENT_SZ = &H100                 'Trouble Event Record SIZE      :256  &H100
		LG_SNAP_REC_SZ = &H100                      'Snap rec Record SIZE           :256  &H100
		LG_SETTING_REC_SZ = &H200                   'Setting rec Record SIZE        :512  &H200
		LG_ALARM_HEAD_SZ = &H100                    'Alarm Head Record SIZE         :256  &H100
		LG_ALARM_DATA_SZ = &H10                     'Alarm Data Record SIZE         :16   &H10

		' With 720 records of 16 bytes, the alarm trend block is 11520 bytes, which fits inside
		' one 16384-byte alarm trend sector.
		LG_ALARM_RECORD = 720
		LG_ALARM_TREND_SZ = LG_ALARM_RECORD * LG_ALARM_DATA_SZ
		' 1 MiB, or 1048576 bytes. Every start and end point set above lies below this size.
		FLASH_SIZE = &H100000
		IRDA_GETN = &H200

	End Sub
	''' <summary>
	''' Returns 0 on success. Other codes: -1 timeout, -2 checksum mismatch, -3 NAK in the status
	''' position, -4 reply too short or header mismatch, -5 character &amp;H1A, -6 character &amp;HC
	''' (or NAK to LP,G). The reply is left in retStr. With a 2-character cmd and 1-character
	''' subcmd, the reply's data starts at index 10, so the default chkPos reads the first data
	''' character.
	''' </summary>
	Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retStr As String, Optional ByVal chkPos As Short = 10, Optional ByVal chnl As String = "02") As Integer
		Dim ch As String = "00"

		' Frame layout: STX, station "00", channel (default "02"), cmd, comma, subcmd, comma,
		' data, ETX. For cmd "HC" this prefix is STX + "00" + "02" + "HC" + ",", which is 8
		' characters, and the reply header check below compares exactly that prefix.
		Dim sendStr As String = ChrW(&H2S) & ch & chnl & cmd & "," & subcmd & "," & data & ChrW(&H3S)
		' The two-character checksum covers everything from STX through ETX. endStr follows it,
		' and callers here pass EOT (&H4).
		sendStr = sendStr & CalculateSum(sendStr) & endStr
		Dim i As Integer
		Dim ret As Integer
		For i = 1 To g_Setting.MaxRetry
			If i > 1 Then
				g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") ]")

			End If
			' Cleared on each attempt so a failed try cannot leave an earlier reply behind.
			retStr = ""
			g_MainForm.SetPortSignal = True
			ret = Cradle.SendCommand(sendStr, retStr)
			g_MainForm.SetPortSignal = False
			If ret = -1 Then
				Dim messageStr As String = "Command " & cmd & " Timeout error"
				g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, messageStr)
			End If
			If ret = 0 Then
				' Replies shorter than 10 characters become -4 before any Substring reads into
				' them. The header must start with STX and repeat the sent station, channel,
				' command and first comma.
				If retStr.Length < 10 Then ret = -4
				If ret = 0 AndAlso retStr.Substring(0, 1) <> ChrW(&H2S) Then ret = -4
				If ret = 0 AndAlso retStr.Substring(0, 8) <> sendStr.Substring(0, 8) Then ret = -4
			End If
			If ret = 0 Then
				If ChechSum(retStr) = False Then ret = -2
			End If
			If ret = 0 Then
				' The character at chkPos is the status. NAK (&H15) gives -3, except for command
				' LP with subcommand G, where NAK gives -6.
				If retStr.Substring(chkPos, 1) = ChrW(&H15S) Then
					If cmd = "LP" And subcmd = "G" Then
						ret = -6
					Else
						ret = -3
					End If
				End If
				If retStr.Substring(chkPos, 1) = ChrW(&H1AS) Then ret = -5
				If retStr.Substring(chkPos, 1) = ChrW(&HCS) Then ret = -6
			End If

			' Logs each retry and each non-zero result, so a first-try success produces no log
			' line.
			If i > 1 Or ret <> 0 Then
				g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & ret & " ]")
			End If

			' 0, -5 and -6 end the loop at once. Callers get -5 and -6 as final results without
			' any further attempt.
			If (ret = 0 Or ret = -5 Or ret = -6) Then
				MakeCmdStrAndSendCmdStr = ret
				Exit Function
			End If
			' After a checksum error (-2) or any other negative code except -1, -3 and -4, the
			' next frame carries a single NAK character as its data instead of the original data.
			' After -1, -3, -4 or a positive code, the original frame is rebuilt and sent again.
			If ret < 0 And ret <> -1 And ret <> -3 And ret <> -4 Then
				sendStr = ChrW(&H2S) & ch & chnl & cmd & "," & subcmd & "," & ChrW(&H15S) & ChrW(&H3S)
				sendStr = sendStr & CalculateSum(sendStr) & endStr
			Else
				sendStr = ChrW(&H2S) & ch & chnl & cmd & "," & subcmd & "," & data & ChrW(&H3S)
				sendStr = sendStr & CalculateSum(sendStr) & endStr
			End If
		Next

		' Reached only after every attempt fails. The last code is logged with its description and
		' returned. Codes without a named case, such as -2's neighbours from the link layer, are
		' logged as "COM error".
		Dim errorStr As String = "Command " & cmd & " "
		Select Case ret
			Case -1
				errorStr &= "Timeout error"
			Case -2
				errorStr &= "Check sum error"
			Case -3
				errorStr &= "Response error"
			Case -4
				errorStr &= "Header error"
			Case Else
				errorStr &= "COM error"
		End Select
		g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errorStr)

		MakeCmdStrAndSendCmdStr = ret

	End Function

	''' <summary>
	''' Sends the same frame layout on channel "02" and lets Cradle.SendCommand read bytelen raw
	''' bytes into retBin. No header, checksum or status check is made here, so retBin is trusted as
	''' soon as the link reports 0. Only 0 ends the loop early.
	''' </summary>
	Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer
		Dim ch As String = "00"
		Dim chanel2 As String = "02"

		Dim sendStr As String = ChrW(&H2S) & ch & chanel2 & cmd & "," & subcmd & "," & data & ChrW(&H3S)
		sendStr = sendStr & CalculateSum(sendStr) & endStr
		Dim i As Integer
		Dim retStatus As Integer
		For i = 1 To g_Setting.MaxRetry
			If i > 1 Then
				g_MainForm.WriteLogList(2, "#" & chanel2 & " [ " & cmd & " " & subcmd & " (" & i & ") ]")
			End If
			g_MainForm.SetPortSignal = True
			retStatus = Cradle.SendCommand(sendStr, retBin, bytelen)
			g_MainForm.SetPortSignal = False
			If retStatus = -1 Then
				Dim messageStr As String = "Command " & cmd & " Timeout error"
				g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, messageStr)

				' 2014/09/17 Add Start
				Dim responseStr As String = ""
				Dim txt As Integer
				' After a timeout, an RC,R command is sent through MakeCmdStrAndSendCmdStr, which
				' does its own retries. If that fails, -1 is returned at once. If it succeeds, the
				' loop goes on to the next attempt of the binary command.
				txt = MakeCmdStrAndSendCmdStr("RC", "R", "", ChrW(&H4S), responseStr)
				If txt <> 0 Then
					SendStrReceiveBin = retStatus
					Exit Function
				End If
				' 2014/09/17 Add End
			End If
			If (i > 1 Or retStatus <> 0) Then
				g_MainForm.WriteLogList(2, "#" & Cradle.CommPort & " [ " & cmd & " " & subcmd & " (" & i & ") -> " & retStatus & " ]")
			End If

			If retStatus = 0 Then
				SendStrReceiveBin = retStatus
				Exit Function
			End If
			' The retry resends the identical frame; no NAK frame is used in binary mode.
			sendStr = ChrW(&H2S) & ch & chanel2 & cmd & "," & subcmd & "," & data & ChrW(&H3S)
			sendStr = sendStr & CalculateSum(sendStr) & endStr

		Next

		Dim errorStr As String = "Command " & cmd & " "
		Select Case retStatus
			Case -1
				errorStr &= "Timeout error"
			Case -2
				errorStr &= "Check sum error"
			Case -3
				errorStr &= "Response error"
			Case -4
				errorStr &= "Header error"
			Case Else
				errorStr &= "COM error"
		End Select
		g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, errorStr)

		SendStrReceiveBin = retStatus

	End Function

	''' <summary>
	''' The checksum is recomputed over everything up to and including the first ETX (InStr is
	''' 1-based, so its result is the length including ETX). It is compared with the two characters
	''' just before the final character. This assumes the reply ends with exactly one terminator
	''' character after the checksum.
	''' </summary>
	Private Function ChechSum(ByVal cmdStr As String) As Boolean
		Dim str As String = cmdStr.Substring(0, InStr(cmdStr, ChrW(&H3S)))
		Dim chkSum1 As String = cmdStr.Substring(cmdStr.Length - 3, 2)
		If CalculateSum(str) = chkSum1 Then
			ChechSum = True
		Else
			ChechSum = False
		End If
	End Function

	''' <summary>
	''' HC,R returns the device clock as 12 digits, two each for year, month, day, hour, minute and
	''' second, starting at index 10. m_DateTime.Read is first set to a fixed placeholder date, so
	''' any failure leaves that value rather than a stale reading.
	''' </summary>
	Public Overrides Function DateTimeRead() As Integer
		Try
			m_DateTime.Read = #4/1/2000#
			m_CommTimeOut = g_Setting.TimeOutA

			Dim GXcmd As String = "HC"
			Dim GXsubcmd As String = "R"
			Dim retStr As String
			Dim data As String = ""
			retStr = ""
			Dim MakeCmdStrAndSendCmdStrParam As Integer = MakeCmdStrAndSendCmdStr(GXcmd, GXsubcmd, data, ChrW(&H4S), retStr)
			' A non-zero link code is passed back unchanged. A reply too short for the 12-digit
			' read throws and becomes -9.
			If MakeCmdStrAndSendCmdStrParam <> 0 Then DateTimeRead = MakeCmdStrAndSendCmdStrParam : Exit Function
			Dim data12 As String = retStr.Substring(10, 12)
			m_DateTime.Read = yyMMddHHmmss2DateTime(data12)
			DateTimeRead = 0
		Catch ex As Exception
			DateTimeRead = -9
		End Try
	End Function

	''' <summary>
	''' Sends the date in the same 12-digit yyMMddHHmmss form with HC,W. The device's echoed time is
	''' stored in m_DateTime.Read, so after a successful write Read shows what the device now holds.
	''' m_DateTime.Write is only reset.
	''' </summary>
	Public Overrides Function DateTimeWrite(ByVal dateTimeData As Date) As Integer
		Try
			m_DateTime.Write = Nothing
			m_CommTimeOut = g_Setting.TimeOutA

			Dim GXcmd As String = "HC"
			Dim GXsubcmd As String = "W"
			Dim retStr As String
			Dim data As String = VB.Format(dateTimeData, "yyMMddHHmmss")
			retStr = ""
			Dim MakeCmdStrAndSendCmdStrParam As Integer = MakeCmdStrAndSendCmdStr(GXcmd, GXsubcmd, data, ChrW(&H4S), retStr)
			If MakeCmdStrAndSendCmdStrParam <> 0 Then DateTimeWrite = MakeCmdStrAndSendCmdStrParam : Exit Function
			Dim data12 As String = retStr.Substring(10, 12)
			m_DateTime.Read = yyMMddHHmmss2DateTime(data12)
			DateTimeWrite = 0
		Catch ex As Exception
			DateTimeWrite = -9
		End Try
	End Function

	Public ReadOnly Property DateFormat() As StructureCommandResponse4
		Get
			DateFormat = m_DateFormat
		End Get
	End Property

	''' <summary>
	''' UW,R returns a single digit at index 10. Read is reset to 0 first, and a non-digit there
	''' makes CInt throw, which gives -9.
	''' </summary>
	Public Function DateFormatRead() As Integer
		Try
			m_DateFormat.Read = 0
			m_CommTimeOut = g_Setting.TimeOutA

			Dim GXcmd As String = "UW"
			Dim GXsubcmd As String = "R"
			Dim retStr As String
			Dim data As String = ""
			retStr = ""
			Dim MakeCmdStrAndSendCmdStrParam As Integer = MakeCmdStrAndSendCmdStr(GXcmd, GXsubcmd, data, ChrW(&H4S), retStr)
			If MakeCmdStrAndSendCmdStrParam <> 0 Then DateFormatRead = MakeCmdStrAndSendCmdStrParam : Exit Function
			m_DateFormat.Read = CInt(retStr.Substring(10, 1))
			DateFormatRead = 0
		Catch ex As Exception
			DateFormatRead = -9
		End Try
	End Function

	''' <summary>
	''' dat is sent as its decimal text. Only the first character of the reply's data is parsed back
	''' into m_DateFormat.Read, so a multi-digit value would read back as its first digit.
	''' </summary>
	Public Function DateFormatWrite(ByVal dat As Integer) As Integer
		Try
			m_CommTimeOut = g_Setting.TimeOutA

			Dim GXcmd As String = "UW"
			Dim GXsubcmd As String = "W"
			Dim retStr As String
			Dim data As String = CStr(dat)
			retStr = ""
			Dim MakeCmdStrAndSendCmdStrParam As Integer = MakeCmdStrAndSendCmdStr(GXcmd, GXsubcmd, data, ChrW(&H4S), retStr)
			If MakeCmdStrAndSendCmdStrParam <> 0 Then DateFormatWrite = MakeCmdStrAndSendCmdStrParam : Exit Function
			m_DateFormat.Read = CInt(retStr.Substring(10, 1))
			DateFormatWrite = 0
		Catch ex As Exception
			DateFormatWrite = -9
		End Try
	End Function
	' 2014/05/19 Add Start
	Public Overrides Function RomNumberRead() As Integer
		' VP,R returns the ROM number as 5 characters from index 10. Surrounding spaces are
		' trimmed, and a shorter reply throws and gives -9.
		Try
			m_RomNumber.Read = Nothing
			m_CommTimeOut = g_Setting.TimeOutA

			Dim GXcmd As String = "VP"
			Dim GXsubcmd As String = "R"
			Dim retStr As String
			Dim data As String = ""
			retStr = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(GXcmd, GXsubcmd, data, ChrW(&H4S), retStr)
			If ret <> 0 Then RomNumberRead = ret : Exit Function
			m_RomNumber.Read = retStr.Substring(10, 5).Trim
			RomNumberRead = 0
		Catch ex As Exception
			RomNumberRead = -9
		End Try
	End Function
	' 2014/05/19 Add End

End Class
