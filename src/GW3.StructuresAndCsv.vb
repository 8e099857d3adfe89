' Declares the record structures the GW3 device class uses for gas tables, alarm and interval
' logs, ID lists and settings, and turns its station, user, gas and isobutane tables into
' separator-delimited text. Each export writes one CRLF-ended line per entry: a one-based row
' number, the separator, then the values. The station and user import subs read lines of that
' shape back into StationID.Read.List and UserID.Read.List by position. Text from StationList2Csv
' or UserList2Csv can therefore be passed straight back to the matching import sub.
Option Strict Off
Option Explicit On

Imports System.Management

Partial Public Class GW3
	Inherits BaseDevice
	
	'Structure for Gas interval list
	Friend Structure GasIntervalListDataType
		Dim Names As String
		Dim FullScale As Single
		Dim Digit As Single 'not used when above version 75
		Dim Points As Integer
		Dim Units As String
		Dim Avr As Single 'not used
		Dim Max As Single
		Dim Min As Single
		Dim MaxDate As Date 'not used
		Dim MinDate As Date 'not used
		Dim Enabled As Boolean 'not used
		Dim Warning As Single 'not used
		Dim Alarm As Single 'not used
		Dim AlarmH As Single 'not used
		Dim Stel As Single 'not used
		Dim Twa As Single 'not used
		Dim Ratio As Single 'not used
		Dim IR_Hi_Chg As Single 'not used
		Dim IR_Hi_Point As Integer 'not used
		Dim IR_Hi_FullScale As Single 'not used
		Dim IR_Hi_Unit As String 'not used
		Dim CanInsert As Boolean
		Dim Upper_Limit As Single 'not used
	End Structure
	
	'Structure for GW3 AlarmValues table
	Private Structure GasAlarmValuesType
		Dim SeqNo As Long
		Dim GasNo As Integer
		Dim Dates As Date
		Dim Events As Integer
	End Structure
	
	'Structure for GW3 GasIntervalBaseInfo table
	Private Structure GasIntervalBaseInfoType
		Dim Names As String 'not used
		Dim LogNo As Long
		Dim Dates As Date
		Dim Last As Date
		Dim UserID As String
		Dim StationID As String
		Dim SerialNo As String
		Dim FolderID As String
		Dim Interval As Long
		Dim Sampling As Integer
		Dim BarHole As Boolean 'not used
		Dim Dcount As Long 'not used
		Dim LunchBreak As Integer 'not used
		Dim A1H As Integer 'not used
		Dim SDMSerialNo As String 'not used
		Dim MinusBit As Integer 'not used
		Dim LEL_lo As Long 'not used
		Dim LEL_hi As Long 'not used
		Dim ppm_lo As Long 'not used
		Dim ppm_hi As Long 'not used
		Dim vol_lo As Long 'not used
		Dim vol_hi As Long 'not used
	End Structure
	
    'Structure for GW3 GasIntervalEvent table
	Private Structure GasIntervalEventType
		Dim SeqNo As Long
		Dim Dates As Date
		Dim Gas1Event As Integer
		Dim Gas2Event As Integer 'not used
		Dim BaseDate As Date 'not used
		Dim CommonData As String 'not used
	End Structure
	
	'Structure for LastID table
	Private Structure LastIDType
		Dim UserID As String
		Dim StationID As String
		Dim SerialNo As String
	End Structure
	
	'Structure for ChangeSettingInfo table
	Private Structure ChangeSettingType
		Dim SeqNo As Long
		Dim ChangeDate As Date
		Dim Pno As String
		Dim SettingData As String
	End Structure
	
	'GL Pump on time
	Friend Structure GLType
		Dim idx As String
		Dim concentration As Integer
		Dim output As Integer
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
	End Structure
	
	''' <summary>
	''' Holds the gas fields of LIType plus Over, MinusOver, the AFE, direction, suppress and
	''' follower values, and places AutoCal after the limit fields instead of after Twa.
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
	
	'IsobutaneNo
	
	'カンマ区切りで得る
	Friend Function StationList2Csv(ByVal sep As String) As String
		
		Dim i As Integer
		Dim sTmp As String
		
		sTmp = ""
		
		' Always writes 128 lines for indexes 0 to 127, so List must hold at least 128 items. The
		' sum i + 1 is done before the string join, so with sep "," and List(0) = "ABC" the first
		' line is "1,ABC".
		For i = 0 To 127
			sTmp = sTmp & i + 1 & sep & StationID.Read.List(i) & vbCrLf
		Next 
		
		StationList2Csv = sTmp
		
	End Function
	
	'カンマ区切りでセットする
	Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
		
		Dim Bstr As String
		Dim astr() As String
		Dim i As Integer
		Dim r As Integer
		
		i = 0
		Do 
			' InStr is one-based and r points at the CR of the next CRLF. It is 0 when none is
			' left, so a last line without a trailing CRLF is never read.
			r = InStr(Sstr, vbCrLf)
			If r = 0 Then Exit Do
			Bstr = Mid(Sstr, 1, r - 1)
			' Only astr(1) is kept, so lines fill the list in the order they arrive and their row
			' numbers are ignored. A line with no separator gives a one-element array, and astr(1)
			' then throws.
			astr = Bstr.Split(sep)
			StationID.Read.List(i) = astr(1)
			i = i + 1
			' Stops once every slot is filled, so extra lines are dropped and the loop cannot
			' index past the array.
			If i = StationID.Read.List.Length Then Exit Do
			' Keeps the text from the LF of the CRLF onward, so every later line starts with LF.
			' That LF stays in astr(0), which is discarded. For "1,A" CRLF "2,B" CRLF, r is 4 and
			' the remainder is LF "2,B" CRLF. The next line is LF "2,B", which stores "B".
			Sstr = Mid(Sstr, r + 1)
		Loop 
	End Sub
	
	'カンマ区切りで得る
	Friend Function UserList2Csv(ByVal sep As String) As String
		
		Dim i As Integer
		Dim sTmp As String
		
		sTmp = ""
		
		For i = 0 To 127
			sTmp = sTmp & i + 1 & sep & UserID.Read.List(i) & vbCrLf
		Next 
		
		UserList2Csv = sTmp
		
	End Function
	
	'カンマ区切りでセットする
	Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
		
		Dim Bstr As String
		Dim astr() As String
		Dim i As Integer
		Dim r As Integer
		
		i = 0
		Do 
			' Works the same way as Csv2StationList, including the skipped row numbers, the lost
			' unterminated last line and the stop at UserID.Read.List.Length.
			r = InStr(Ustr, vbCrLf)
			If r = 0 Then Exit Do
			Bstr = Mid(Ustr, 1, r - 1)
			astr = Bstr.Split(sep)
			UserID.Read.List(i) = astr(1)
			i = i + 1
			If i = UserID.Read.List.Length Then Exit Do
			Ustr = Mid(Ustr, r + 1)
		Loop 
		
	End Sub
	
	'カンマ区切りで得る
	Private Function GasTable2Csv(ByVal sep As String) As String
		
		Dim i As Integer
		Dim G As Integer
		Dim sTmp As String
		
		sTmp = ""
		
		' Writes 2 groups of 29 rows, 58 lines in all, leaving out index 0 of the second
		' dimension. Row numbers restart at 1 for the second group, so a line's group can only be
		' told from its position.
		For G = 0 To 1
			For i = 1 To 29
				' Fields follow LIType declaration order, so a line has 21 values counting the row
				' number.
				sTmp = sTmp & i
				sTmp = sTmp & sep & LIData(G, i).Name3
				sTmp = sTmp & sep & LIData(G, i).Name
				sTmp = sTmp & sep & LIData(G, i).FullScale
				sTmp = sTmp & sep & LIData(G, i).Digit
				sTmp = sTmp & sep & LIData(G, i).Point
				sTmp = sTmp & sep & LIData(G, i).Unit
				sTmp = sTmp & sep & LIData(G, i).Warn
				sTmp = sTmp & sep & LIData(G, i).Alarm
				sTmp = sTmp & sep & LIData(G, i).AlarmH
				sTmp = sTmp & sep & LIData(G, i).Stel
				sTmp = sTmp & sep & LIData(G, i).Twa
				sTmp = sTmp & sep & LIData(G, i).AutoCal
				sTmp = sTmp & sep & LIData(G, i).AlarmLoLimit
				sTmp = sTmp & sep & LIData(G, i).AlarmHiLimit
				sTmp = sTmp & sep & LIData(G, i).StelLoLimit
				sTmp = sTmp & sep & LIData(G, i).StelHiLimit
				sTmp = sTmp & sep & LIData(G, i).TWALoLimit
				sTmp = sTmp & sep & LIData(G, i).TWAHiLimit
				sTmp = sTmp & sep & LIData(G, i).CalLoLimit
				sTmp = sTmp & sep & LIData(G, i).CalHiLimit
				sTmp = sTmp & vbCrLf
			Next 
		Next 
		
		GasTable2Csv = sTmp
		
	End Function
	
	'カンマ区切りで得る
	Private Function Isobutane2Csv(ByVal sep As String) As String
		
		Dim i As Integer
		Dim sTmp As String
		
		sTmp = ""
		
		' Writes 29 lines of row number and LP_IsobutaneNO value for indexes 1 to 29, never index
		' 0.
		For i = 1 To 29
			sTmp = sTmp & i
			sTmp = sTmp & sep & LP_IsobutaneNO(i)
            sTmp = sTmp & vbCrLf
		Next 
		
		Isobutane2Csv = sTmp
		
	End Function
End Class
