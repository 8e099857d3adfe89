' Supplies Welretro's members on top of DockingE2.BaseDevice: a run of read and write overrides
' that do nothing and return 0, text conversions for the station list, user list, gas table and
' isobutane numbers, and record structures that other members fill. The list exporters write one
' row per slot: a 1-based row number, a separator, the value, then CrLf. The importers read rows
' back in order and keep only the second field, so an export followed by an import restores the
' lists by position, not by row number. Option Strict Off lets the builders join numbers and
' strings with &.
Option Strict Off
Option Explicit On

Partial Public Class Welretro
	Inherits DockingE2.BaseDevice

	''' <summary>
	''' Each function in this run has an empty body, so Visual Basic returns the Integer default of
	''' 0, every argument is ignored, and no device data is read or written.
	''' </summary>
	Public Overrides Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer
	End Function

	Public Overrides Function LogaRemainDispRead() As Integer
	End Function
	Public Overrides Function LogaRemainDispWrite(ByVal dat As Integer) As Integer
	End Function

	Public Overrides Function LoggerPointerRead() As Integer
	End Function

	Public Overrides Function SubBoardWrite() As Integer
	End Function

	Public Overrides Function ConvInfoRead(ByVal No As Integer) As Integer
	End Function
	Public Overrides Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, ByVal Alarm As Single, ByVal Ratio As Single, ByVal type As Integer) As Integer
	End Function

	Public Overrides Function OtherEVRead() As Integer
	End Function

	Public Overrides Function OtherEVWrite(ByVal dat As Integer) As Integer
	End Function


	Public Overrides Function LogoDispRead() As Integer
	End Function
	Public Overrides Function LogoDispWrite(ByVal dat As Integer) As Integer
	End Function

	Public Overrides Function GasNameDispRead() As Integer
	End Function
	Public Overrides Function GasNameDispWrite(ByVal dat As Integer) As Integer
	End Function

	Public Overrides Function DateTimeDispRead() As Integer
	End Function
	Public Overrides Function DateTimeDispWrite(ByVal dat As Integer) As Integer
	End Function

	Public Overrides Function UserLogoRead() As Integer
	End Function
	Public Overrides Function UserLogoWrite(ByVal dat As String) As Integer
	End Function

	Public Overrides Function OxyAlarmTypeRead() As Integer
	End Function
	Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
	End Function

	Public Overrides Function BumpFuncRead() As Integer
	End Function
	Function BumpFuncWrite(ByVal dat As Integer) As Integer
	End Function

	Public Overrides Function catOnOffRead() As Integer
	End Function
	Public Overrides Function catOnOffWrite(ByVal data1 As Integer) As Integer
	End Function

	''' <summary>
	''' Row n+1 holds StationID.Read.List(n) for slots 0 to 127, so the list needs at least 128
	''' entries. Because + binds tighter than &amp;, slot 0 yields "1", the separator, the value and
	''' CrLf.
	''' </summary>
	Friend Function StationList2Csv(Optional ByVal sep As String = vbTab) As String
		Dim strLine As String
		StationList2Csv = ""
		For n = 0 To 127
			strLine = n + 1 & sep & StationID.Read.List(n) & vbCrLf
			StationList2Csv = StationList2Csv & strLine
		Next
	End Function

	''' <summary>
	''' Reads up to each CrLf and stores field 1 of row k into slot k. The leading number is
	''' ignored, and text after the last CrLf is dropped. A row with no separator yields a
	''' one-element item, so item(1) fails.
	''' </summary>
	Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
		Dim item() As String
		Dim no As Integer
		Dim n As Integer
		Dim Lines As String
		no = 0
		Do
			n = InStr(Sstr, vbCrLf)
			If n = 0 Then Exit Do
			Lines = Mid(Sstr, 1, n - 1)
			item = Lines.Split(sep)
			StationID.Read.List(no) = item(1)
			no = no + 1
			' Cutting at n+1 skips only the CR, so the LF stays at the start of the next row and
			' lands in its first field. That field is discarded, so field 1 is unaffected.
			Sstr = Mid(Sstr, n + 1)
		Loop
	End Sub

	''' <summary>
	''' Same row layout as StationList2Csv: 128 rows numbered 1 to 128, taken from UserID.Read.List.
	''' </summary>
	Friend Function UserList2Csv(Optional ByVal sep As String = vbTab) As String
		Dim strLine As String
		UserList2Csv = ""
		For n = 0 To 127
			strLine = n + 1 & sep & UserID.Read.List(n) & vbCrLf
			UserList2Csv = UserList2Csv & strLine
		Next
	End Function

	Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
		Dim item() As String
		Dim no As Integer
		Dim n As Integer
		Dim Lines As String
		no = 0
		Do
			n = InStr(Ustr, vbCrLf)
			If n = 0 Then Exit Do
			Lines = Mid(Ustr, 1, n - 1)
			item = Lines.Split(sep)
			UserID.Read.List(no) = item(1)
			no = no + 1
			' Stops once every slot of UserID.Read.List is filled, so extra rows are ignored
			' rather than indexing past the end.
			If no = UserID.Read.List.Length Then Exit Do
			Ustr = Mid(Ustr, n + 1)
		Loop
	End Sub

	Private Structure LastIDType
		Dim UserID As String
		Dim StationID As String
		Dim SerialNo As String
	End Structure

	''' <summary>
	''' Emits two banks of 29 entries, LIData(0,1..29) then LIData(1,1..29), for 58 rows. Index 0 of
	''' the second dimension is never written. Each row has the entry number plus the 20 LIType
	''' fields in declaration order, 21 columns with no trailing separator. The number restarts for
	''' the second bank, so rows 1 and 30 both begin with 1.
	''' </summary>
	Private Function GasTable2Csv(ByVal sep As String) As String
		Dim strLine As String
		GasTable2Csv = ""
		For n = 0 To 1
			For m = 1 To 29
				strLine = m & sep
				strLine = strLine & LIData(n, m).Name3 & sep
				strLine = strLine & LIData(n, m).Name & sep
				strLine = strLine & LIData(n, m).FullScale & sep
				strLine = strLine & LIData(n, m).Digit & sep
				strLine = strLine & LIData(n, m).Point & sep
				strLine = strLine & LIData(n, m).Unit & sep
				strLine = strLine & LIData(n, m).Warn & sep
				strLine = strLine & LIData(n, m).Alarm & sep
				strLine = strLine & LIData(n, m).AlarmH & sep
				strLine = strLine & LIData(n, m).Stel & sep
				strLine = strLine & LIData(n, m).Twa & sep
				strLine = strLine & LIData(n, m).AutoCal & sep
				strLine = strLine & LIData(n, m).AlarmLoLimit & sep
				strLine = strLine & LIData(n, m).AlarmHiLimit & sep
				strLine = strLine & LIData(n, m).StelLoLimit & sep
				strLine = strLine & LIData(n, m).StelHiLimit & sep
				strLine = strLine & LIData(n, m).TWALoLimit & sep
				strLine = strLine & LIData(n, m).TWAHiLimit & sep
				strLine = strLine & LIData(n, m).CalLoLimit & sep
				strLine = strLine & LIData(n, m).CalHiLimit
				strLine = strLine & vbCrLf
				GasTable2Csv = GasTable2Csv & strLine
			Next
		Next
	End Function

	''' <summary>
	''' The fields are declared in the same order as the columns GasTable2Csv writes, so a field
	''' added or moved here should be mirrored there.
	''' </summary>
	Friend Structure LIType
		Dim Name3 As String
		Dim Name As String
		Dim FullScale As Single
		Dim Digit As Single
		Dim Point As Integer
		Dim Unit As String
		Dim Warn As Single
		Dim Alarm As Single
		Dim AlarmH As Single
		Dim Stel As Single
		Dim Twa As Single
		Dim AutoCal As Single
		Dim AlarmLoLimit As Single
		Dim AlarmHiLimit As Single
		Dim StelLoLimit As Single
		Dim StelHiLimit As Single
		Dim TWALoLimit As Single
		Dim TWAHiLimit As Single
		Dim CalLoLimit As Single
		Dim CalHiLimit As Single
	End Structure


	''' <summary>
	''' Carries the LIType fields plus Over, MinusOver, the AFE values and the suppression settings.
	''' AutoCal sits after the TWA limits rather than after Twa, so a GasTable2Csv row cannot fill
	''' it by position.
	''' </summary>
	Friend Structure LSType
		Dim Name3 As String
		Dim Name As String
		Dim FullScale As Single
		Dim Digit As Single
		Dim Point As Integer
		Dim Unit As String
		Dim Warn As Single
		Dim Alarm As Single
		Dim AlarmH As Single
		Dim Over As Single
		Dim MinusOver As Single
		Dim Stel As Single
		Dim Twa As Single
		Dim AlarmLoLimit As Single
		Dim AlarmHiLimit As Single
		Dim StelLoLimit As Single
		Dim StelHiLimit As Single
		Dim TWALoLimit As Single
		Dim TWAHiLimit As Single
		Dim AutoCal As Single
		Dim CalLoLimit As Single
		Dim CalHiLimit As Single
		Dim AFEADC As Integer
		Dim AFEOPB As Integer
		Dim direction As Integer
		Dim suppressMin As Single
		Dim suppressMax As Single
		Dim follower As Integer
		Dim ExportConrol As Single
	End Structure

	''' <summary>
	''' Pairs entry numbers 1 to 29 with LP_IsobutaneNO at the same index, one row each, so index 0
	''' is never written.
	''' </summary>
	Private Function Isobutane2Csv(ByVal sep As String) As String
		Dim strLine As String
		Isobutane2Csv = ""
		For no = 1 To 29
			strLine = no & sep & LP_IsobutaneNO(no) & vbCrLf
			Isobutane2Csv = Isobutane2Csv & strLine
		Next
	End Function

	Private Structure GasAlarmValuesType
		Dim SeqNo As Long
		Dim GasNo As Integer
		Dim Dates As Date
		Dim Events As Integer
	End Structure

	Private Structure GasIntervalBaseInfoType
		Dim Names As String
		Dim LogNo As Long
		Dim Dates As Date
		Dim Last As Date
		Dim UserID As String
		Dim StationID As String
		Dim SerialNo As String
		Dim FolderID As String
		Dim Interval As Long
		Dim Sampling As Integer
		Dim BarHole As Boolean
		Dim Dcount As Long
		Dim LunchBreak As Integer
		Dim A1H As Integer
		Dim SDMSerialNo As String
		Dim LEL_lo As Long
		Dim LEL_hi As Long
		Dim ppm_lo As Long
		Dim ppm_hi As Long
		Dim vol_lo As Long
		Dim vol_hi As Long
	End Structure

	Private Structure GasIntervalEventType
		Dim SeqNo As Long
		Dim Dates As Date
		Dim Gas1Event As Integer
		Dim Gas2Event As Integer
		Dim BaseDate As Date
		Dim CommonData As String
	End Structure

	''' <summary>
	''' The IR_Hi fields form a second range with its own concentration, decimal places, full scale
	''' and unit, alongside FullScale, Points and Units.
	''' </summary>
	Friend Structure GasIntervalListDataType
		Dim Names As String
		Dim FullScale As Single
		Dim Digit As Single
		Dim Points As Integer
		Dim Units As String
		Dim Avr As Single
		Dim Max As Single
		Dim Min As Single
		Dim MaxDate As Date
		Dim MinDate As Date
		Dim Enabled As Boolean
		Dim Warning As Single
		Dim Alarm As Single
		Dim AlarmH As Single
		Dim Stel As Single
		Dim Twa As Single
		Dim Ratio As Single
		Dim IR_Hi_Chg As Single		' 上限濃度(222)
		Dim IR_Hi_Point As Integer	' 小数点桁数(222)
		Dim IR_Hi_FullScale As Single ' フルスケール(222)
		Dim IR_Hi_Unit As String	' 単位(222)
		Dim CanInsert As Boolean	' 貼付可能
		Dim Upper_Limit As Single
	End Structure

	Friend Structure B4Type
		Dim ZeroTemparature As Single
		Dim ZeroFactor1 As Single
		Dim ZeroFactor2 As Single
		Dim SpanTemparature As Single
		Dim SpanFactor1 As Single
		Dim SpanFactor2 As Single
		Dim ZeroLower1 As Single
		Dim ZeroLower2 As Single
		Dim ZeroUpper1 As Single
		Dim ZeroUpper2 As Single
		Dim SpanLower1 As Single
		Dim SpanLower2 As Single
		Dim SpanUpper1 As Single
		Dim SpanUpper2 As Single
		Dim SpanFix As Single
	End Structure

	Friend Structure GLType
		Dim idx As String
		Dim concentration As Integer
		Dim output As Integer
	End Structure

	Private Structure ChangeSettingType
		Dim SeqNo As Long
		Dim ChangeDate As Date
		Dim Pno As String
		Dim SettingData As String
	End Structure

End Class
