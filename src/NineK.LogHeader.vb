' Parses one log header from the byte buffer vData, starting at offset st, into the shared
' tmpGasBase record and the tmpGasLists channel entries, then prepares a trend folder and a
' temperature channel. The sections must appear in a fixed order: fixed fields, a run of 28-byte
' channel blocks, an optional 12-byte range block, the date and folder bytes, an optional 20-byte
' serial, then a run of 6-byte IR blocks. Each run ends at the first byte that matches none of its
' cases. Results go into shared fields, and the function returns True whenever it completes.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class NineK
	Inherits BaseDevice
	
	''' <summary>
	''' st is the offset of the header's first byte. typ chooses the file name: 1 gives an "al"
	''' prefix and a Dcount of 720, and 0 gives "iv". Any other value skips naming and folder
	''' creation.
	''' </summary>
	Private Function GetHeader(ByVal vData() As Byte, ByVal st As Integer, ByVal typ As Integer) As Boolean
		Dim tmp As Integer
		Dim Idx As Integer
		Dim tmpVal As Integer
		Dim isSdmSampling As Boolean = False
		Dim TmpFolderID As String
		Dim TmpFolderParent As String
		Dim hasTemperature As Boolean = False
		
		
		
		' Two-byte values are big-endian: bytes &H01, &H2C give 1*256+44 = 300.
		tmpGasBase.LogNo = CInt(vData(st + 2)) * 256 + vData(st + 3) 'Series No.
		
		' A blank text field is replaced by dashes of the same width: 16 here and 20 for the
		' serial number.
		tmpGasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16)) 'Operator ID
		tmpGasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16)) 'Station ID
		tmpGasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
		tmpGasBase.Interval = CInt(vData(st + 58)) * 256 + vData(st + 59)
		' st now points at the type byte of the first channel block.
		st = st + 60
		
		Do 
			' Subtracting the range base gives Idx 0 to 5, so &H44 gives Idx 2 with Sampling 1.
			' Only the &H02 and &H32 ranges set hasTemperature. The &H42 range sets isSdmSampling,
			' which later makes the parser read a 20-byte SDM serial.
			Select Case vData(st)
				Case &H2 To &H7 'nomal Trend alarm
					Idx = vData(st) - 2
					tmpGasBase.Sampling = 0
					hasTemperature = True
				Case &H42 To &H47 'nomal Trend alarm
					Idx = vData(st) - &H42
					tmpGasBase.Sampling = 1
					isSdmSampling = True
				' This range sets only Idx and leaves Sampling and both flags unchanged.
				Case &H22 To &H27 'ppm/vol Trend data
					Idx = vData(st) - &H22

				Case &H32 To &H37 'Instant Trend alarm
					Idx = vData(st) - &H32
					hasTemperature = True
				Case Else
					Exit Do
			End Select
			
			tmpGasLists(Idx).Names = Trim(logStr(vData, st + 1, 10)) ' header
			tmp = vData(st + 15) ' header
			' The sum of the four masked low bits equals tmp And &HF, which is the number of
			' decimal places (0 to 15).
			tmpGasLists(Idx).Points = (tmp And &H1) + (tmp And &H2) + (tmp And &H4) + (tmp And &H8)
			
			' The high nibble selects the unit. With tmp = &H21, Points is 1 and the unit code is
			' 2, giving "ppm".
			tmp = IIf((tmp And &H10) = &H10, 1, 0) + IIf((tmp And &H20) = &H20, 2, 0) + IIf((tmp And &H40) = &H40, 4, 0) + IIf((tmp And &H80) = &H80, 8, 0)
			
			Select Case tmp
				Case 0
					tmpGasLists(Idx).Units = "vol%"
				Case 1
					tmpGasLists(Idx).Units = "%LEL"
				Case 2
					tmpGasLists(Idx).Units = "ppm"
				Case 3
					tmpGasLists(Idx).Units = "ppb"
				Case 4
					tmpGasLists(Idx).Units = "%"
				Case Else
					tmpGasLists(Idx).Units = " "
			End Select
			
			
			' FullScale passes through code2ppm before scaling by the decimal places. Digit on the
			' next line is scaled only, so with Points 1 a raw 5 becomes 0.5.
			tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 11)) * 256 + vData(st + 12))
			tmpGasLists(Idx).FullScale = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			tmpGasLists(Idx).Digit = CSng((CDbl(vData(st + 13)) * 256 + vData(st + 14)) / (10 ^ tmpGasLists(Idx).Points))
			
			
			
			
			' Each threshold uses the same sentinel pairs: &HDDDD means no data, &HFEFE means
			' impossible, and &HFFFF means ignore. Any other value is converted by code2ppm and
			' then scaled. Alarm, Stel, Twa and AlarmH repeat this pattern.
			If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
				tmpGasLists(Idx).Warning = enumGasEventNODATA
			ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
				tmpGasLists(Idx).Warning = enumGasEventIMPOSSIBLE 'sPosErr
			ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
				tmpGasLists(Idx).Warning = IGNORE_DATA 'sNoAvail
			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 16)) * 256 + vData(st + 17))
				tmpGasLists(Idx).Warning = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
				tmpGasLists(Idx).Alarm = enumGasEventNODATA
			ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
				tmpGasLists(Idx).Alarm = enumGasEventIMPOSSIBLE 'sPosErr
			ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
				tmpGasLists(Idx).Alarm = IGNORE_DATA 'sNoAvail
			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 18)) * 256 + vData(st + 19))
				tmpGasLists(Idx).Alarm = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			
			If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
				tmpGasLists(Idx).Stel = enumGasEventNODATA
			ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
				tmpGasLists(Idx).Stel = enumGasEventIMPOSSIBLE 'sPosErr
			ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
				tmpGasLists(Idx).Stel = IGNORE_DATA 'sNoAvail
			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 20)) * 256 + vData(st + 21))
				tmpGasLists(Idx).Stel = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
				tmpGasLists(Idx).Twa = enumGasEventNODATA
			ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
				tmpGasLists(Idx).Twa = enumGasEventIMPOSSIBLE 'sPosErr
			ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
				tmpGasLists(Idx).Twa = IGNORE_DATA 'sNoAvail
			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 22)) * 256 + vData(st + 23))
				tmpGasLists(Idx).Twa = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			
			' Ratio is kept only for %LEL channels, and only &HDDDD is treated as a sentinel here.
			If vData(st + 24) = &HDD And vData(st + 25) = &HDD OrElse tmpGasLists(Idx).Units <> "%LEL" Then
				tmpGasLists(Idx).Ratio = enumGasEventNODATA

			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 24)) * 256 + vData(st + 25))
				tmpGasLists(Idx).Ratio = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			
			
			If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
				tmpGasLists(Idx).AlarmH = enumGasEventNODATA
			ElseIf vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
				tmpGasLists(Idx).AlarmH = enumGasEventIMPOSSIBLE 'sPosErr
			ElseIf vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
				tmpGasLists(Idx).AlarmH = IGNORE_DATA 'sNoAvail
			Else
				tmpVal = g_ClsOther.code2ppm(CDbl(vData(st + 26)) * 256 + vData(st + 27))
				tmpGasLists(Idx).AlarmH = CSng(tmpVal / (10 ^ tmpGasLists(Idx).Points))
			End If
			' Only channels found in this header are enabled. Entries with no block keep whatever
			' state they had before.
			tmpGasLists(Idx).Enabled = True
			st = st + 28
		Loop
		
		' The optional range block holds six raw 16-bit values. They are not passed through
		' code2ppm and are not scaled.
		If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
			st = st + 1
			
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.LEL_lo = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.LEL_lo = enumGasEventNODATA
			End If
			st += 2
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.LEL_hi = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.LEL_hi = enumGasEventNODATA
			End If
			st += 2
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.ppm_lo = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.ppm_lo = enumGasEventNODATA
			End If
			st += 2
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.ppm_hi = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.ppm_hi = enumGasEventNODATA
			End If
			st += 2
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.vol_lo = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.vol_lo = enumGasEventNODATA
			End If
			st += 2
			If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
				tmpGasBase.vol_hi = CInt(vData(st)) * 256 + vData(st + 1)
			Else
				tmpGasBase.vol_hi = enumGasEventNODATA
			End If
			st += 2
		End If
		' One byte is skipped before the six date bytes.
		st += 1
		tmpGasBase.Dates = logDate(vData, st)
		' The first two date bytes become zero-padded folder names, so byte 5 becomes "05".
		' FolderID is later built as parent/ID.
		TmpFolderID = Right("0" & CStr(vData(st)), 2)
		TmpFolderParent = Right("0" & CStr(vData(st + 1)), 2)
		st += 6
		tmpGasBase.LunchBreak = vData(st)
		st += 1
		tmpGasBase.A1H = vData(st)
		st += 1
		' The SDM serial is present only if a block in the &H42 range was seen. Otherwise the IR
		' blocks follow directly.
		If isSdmSampling Then
			tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
			st += 20
		End If
		
		Do 
			Select Case vData(st)
				' An IR block holds the type byte, then full scale, then change, then a format
				' byte. The format byte has the same nibble layout as the channel format byte.
				' Type &HA to &HF maps to Idx 0 to 5.
				Case &HA To &HF 'IR
					Idx = vData(st) - 10
					With tmpGasLists(Idx)
						tmp = vData(st + 5)
						.IR_Hi_Point = (tmp And &H1) + (tmp And &H2) + (tmp And &H4) + (tmp And &H8)
						
						tmp = IIf((tmp And &H10) = &H10, 1, 0) + IIf((tmp And &H20) = &H20, 2, 0) + IIf((tmp And &H40) = &H40, 4, 0) + IIf((tmp And &H80) = &H80, 8, 0)
						
						Select Case tmp
							Case 0
								.IR_Hi_Unit = "vol%"
							Case 1
								.IR_Hi_Unit = "%LEL"
							Case 2
								.IR_Hi_Unit = "ppm"
							Case 3
								.IR_Hi_Unit = "ppb"
							Case 4
								.IR_Hi_Unit = "%"
							Case Else
								.IR_Hi_Unit = " "
						End Select
						.IR_Hi_FullScale = CSng((vData(st + 1) * 256 + vData(st + 2)) / (10 ^ .IR_Hi_Point))
						.IR_Hi_Chg = CSng((vData(st + 3) * 256 + vData(st + 4)) / (10 ^ .IR_Hi_Point))
					End With
					st += 6
				Case Else : Exit Do
			End Select
		Loop
		
		If typ = 1 Then
			tmpGasBase.Dcount = 720
			' The file name joins the date, formatted as ddHHmmss, with the cleaned serial number.
			tmpGasBase.Names = "al" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
		ElseIf typ = 0 Then
			tmpGasBase.Names = "iv" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo))
		End If
		If typ = 0 Or typ = 1 Then
			tmpGasBase.FolderID = TmpFolderParent & "/" & TmpFolderID
			' The folder sits under the data location's main name plus "_Trend", then the serial,
			' then FolderID as transformed by SwitchRL. It is created only if it is missing.
			Dim TargetDir As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo)) & "\" & _
			g_ClsOther.SwitchRL(tmpGasBase.FolderID)
			If Not IO.Directory.Exists(TargetDir) Then
				IO.Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & modTrendFile.ValideName(Trim(tmpGasBase.SerialNo)) & "\" & _
					   g_ClsOther.SwitchRL(tmpGasBase.FolderID))
			End If
		End If
		
		
		' The temperature channel is written to GasLists(4), not to tmpGasLists. It gets fixed
		' scale values, and its thresholds and statistics are set to no data.
		If hasTemperature Then
			GasLists(4).Names = "Temperature"
			GasLists(4).Points = 1
			GasLists(4).Units = "°C"
			GasLists(4).FullScale = CSng(70)
			GasLists(4).Digit = CSng(0.1)
			GasLists(4).Warning = enumGasEventNODATA
			GasLists(4).Alarm = enumGasEventNODATA
			GasLists(4).Stel = enumGasEventNODATA
			GasLists(4).Twa = enumGasEventNODATA
			GasLists(4).AlarmH = enumGasEventNODATA
			GasLists(4).Enabled = True
			GasLists(4).Avr = enumGasEventNODATA
			GasLists(4).Max = enumGasEventNODATA
			GasLists(4).Min = enumGasEventNODATA
		End If
		
		Return True
	End Function
End Class
