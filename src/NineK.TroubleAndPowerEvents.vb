' Reads trouble-event and power on/off records from a binary flash dump file and stores them in
' the log database inside a transaction. The trouble reader scans fixed-size records marked by two
' 0xEE bytes. It fills the shared header and event buffers through SetHeader and SetEventData,
' then flushes each record through InsertTroubleEvent, which finds or creates a Log_Head row and
' adds unseen Trouble_Event rows under it. The power reader sets the header identity once, appends
' each non-erased record with SetPowerData, and writes the whole batch after the scan. Both
' readers share GasDatas and mDataCount, and each resets mDataCount to 0 after an insert.
Option Strict Off
Option Explicit On

Partial Public Class NineK
	Inherits BaseDevice

	''' <summary>
	''' Returns 0 on success. On any exception it logs the message and stack trace, rolls back and
	''' returns -9. The file handle is closed in Finally on both paths.
	''' </summary>
	Private Function TroubleEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
		Dim filterNo As Integer
		Dim i As Long
		'フローティング変数
		Dim NowDate As Long
		Dim vTemp() As Byte 'データ転送用
		Dim Sp As Long
		Dim Pos As Integer
		Try
			'トランザクションライブラリを作成
			logOleDB.Begin()

			filterNo = FreeFile()
			FileOpen(filterNo, fpath, OpenMode.Binary, OpenAccess.Read)

			vTemp = getFlashDump(filterNo, EventTroubleSectorEp, 2)
			If vTemp(0) = 255 And vTemp(1) = 255 Then
				Sp = EventTroubleSectorSp
			Else
				Sp = EventTroubleSectorEp
			End If
			' Steps through the whole trouble sector range one LG_TROUBLE_EVENT_SZ record at a
			' time, reading each record from the dump by its absolute offset i.
			For i = EventTroubleSectorSp To EventTroubleSectorEp + EventTroubleSectorSz - 1 Step LG_TROUBLE_EVENT_SZ
				vTemp = getFlashDump(filterNo, i, LG_TROUBLE_EVENT_SZ)
				' Only records starting with the two marker bytes 0xEE 0xEE are parsed. Any other
				' slot is skipped.
				If vTemp(0) = &HEE And vTemp(1) = &HEE Then
					NowDate = vTemp(2) * 256 + vTemp(3)
					' The buffers are cleared per record, so each record produces its own header
					' and event set.
					ClearHeaderBuffer()
					ClearEventBuffer()
					Pos = 0
					SetHeader(vTemp, Pos, logOleDB, 2)
					' SetEventData is handed offset 2, just past the two marker bytes at offsets 0
					' and 1.
					Pos = Pos + 2
					SetEventData(vTemp, Pos, logOleDB)
					' Records are written one at a time. Resetting mDataCount lets the next record
					' fill GasDatas from index 0.
					If mDataCount > 0 Then
						InsertTroubleEvent(logOleDB)
						mDataCount = 0
					End If
				End If
			Next

			' Writes anything still buffered after the scan. With the per-record flush above, this
			' normally finds mDataCount already 0.
			If mDataCount > 0 Then
				InsertTroubleEvent(logOleDB)
				mDataCount = 0
			End If
			logOleDB.CommitSubTrans() 'トランザクションをコミット

			TroubleEventFileRead = 0
		Catch ex As Exception
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
			logOleDB.RollbackSubTrans()
			TroubleEventFileRead = -9
		Finally
			FileClose(filterNo)
		End Try
	End Function

	Private Sub InsertTroubleEvent(ByVal logOleDB As General.OleDbCon)
		Dim i As Integer
		Dim j As Long
		Dim Seq As Long
		Dim Sqlstr As String
		' A negative result from CheckDuplicate means no matching trouble header exists yet, so a
		' new Log_Head row is created. Otherwise the existing SeqNo is reused as relNo.
		Dim relNo As Long = CheckDuplicate(logOleDB, mdlCalibrationStation.HeaderTypeEnums.enumHeadTrouble)

		If relNo < 0 Then
			Dim scalar As Object

			' The next key is MAX+1. For example, a table whose highest SEQNO is 41 gives 42. On
			' an empty table MAX returns NULL, which arrives as DBNull and becomes 1.
			Sqlstr = "SELECT MAX(SEQNO)+1"
			Sqlstr = Sqlstr & " FROM Log_Head"
			scalar = logOleDB.SelectSqlScalar(Sqlstr)
			If scalar Is System.DBNull.Value Then
				relNo = 1
			Else
				relNo = CLng(scalar)
			End If

			' The value list must follow this column order exactly. The loop below has to emit one
			' group per gas column block named here, and there are six (SensorCount).
			Sqlstr = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
			Sqlstr = Sqlstr & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
			Sqlstr = Sqlstr & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
			'20101126
			Sqlstr = Sqlstr & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
			Sqlstr = Sqlstr & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
			Sqlstr = Sqlstr & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
			'20101126
			Sqlstr = Sqlstr & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
			Sqlstr = Sqlstr & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
			Sqlstr = Sqlstr & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
			'20101126
			Sqlstr = Sqlstr & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
			Sqlstr = Sqlstr & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
			Sqlstr = Sqlstr & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
			'20101126
			Sqlstr = Sqlstr & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
			Sqlstr = Sqlstr & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
			Sqlstr = Sqlstr & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
			Sqlstr = Sqlstr & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
			Sqlstr = Sqlstr & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
			Sqlstr = Sqlstr & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
			Sqlstr = Sqlstr & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit"
			Sqlstr = Sqlstr & ") Values ("
			Sqlstr = Sqlstr & relNo & ","
			' The name, the Types value 6 and the FolderID '-----' are fixed for trouble headers.
			' The other fields come from GasBase.
			Sqlstr = Sqlstr & "'" & "Trouble Events" & "',"
			' Dates are wrapped in # delimiters, the Access-style date literal syntax used over
			' OleDb, and are formatted with LocaleDateFormat.
			Sqlstr = Sqlstr & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
			Sqlstr = Sqlstr & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
			Sqlstr = Sqlstr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
			Sqlstr = Sqlstr & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
			Sqlstr = Sqlstr & "'" & Replace(g_ClsOther.ChkNulls(GasBase.SerialNo, 20), "'", "''") & "',"
			Sqlstr = Sqlstr & 6 & ","
			Sqlstr = Sqlstr & "'" & Replace(Model, "'", "''") & "',"
			Sqlstr = Sqlstr & "'" & Replace(RomNumber.Read, "'", "''") & "',"
			Sqlstr = Sqlstr & GasBase.Interval & ","
			Sqlstr = Sqlstr & GasBase.Sampling & ","
			Sqlstr = Sqlstr & "'" & "-----" & "',"
			Sqlstr = Sqlstr & GasBase.Dcount & ","
			Sqlstr = Sqlstr & GasBase.LunchBreak & ","
			Sqlstr = Sqlstr & GasBase.LEL_lo & ","
			Sqlstr = Sqlstr & GasBase.LEL_hi & ","
			Sqlstr = Sqlstr & GasBase.ppm_lo & ","
			Sqlstr = Sqlstr & GasBase.ppm_hi & ","
			Sqlstr = Sqlstr & GasBase.vol_lo & ","
			Sqlstr = Sqlstr & GasBase.vol_hi & ","
			Sqlstr = Sqlstr & GasBase.A1H & ","

			' Each pass appends 21 values in the same order as one GasN column block: 4 + 5 + 8 +
			' 4 across the four statements. Text values have single quotes doubled so they stay
			' inside their SQL literals.
			For i = 0 To SensorCount - 1
				' An empty name or unit is stored as a single space rather than an empty string.
				Sqlstr = Sqlstr _
					& "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','" _
					& Replace(GasLists(i).FullScale, "'", "''") & "','" _
					& Replace(GasLists(i).Digit, "'", "''") & "'," _
					& IIf(GasLists(i).Enabled, "True", "False") & ","
				Sqlstr = Sqlstr _
					& GasLists(i).Points & ",'" _
					& IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','" _
					& Replace(GasLists(i).Max, "'", "''") & "','" _
					& Replace(GasLists(i).Avr, "'", "''") & "','" _
					& Replace(GasLists(i).Min, "'", "''") & "'," ' 5
				Sqlstr = Sqlstr _
					& "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,#" _
					& Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'" _
					& Replace(GasLists(i).Warning, "'", "''") & "','" _
					& Replace(GasLists(i).Alarm, "'", "''") & "','" _
					& Replace(GasLists(i).Stel, "'", "''") & "','" _
					& Replace(GasLists(i).Twa, "'", "''") & "'," _
					& GasLists(i).Ratio & ",'" _
					& Replace(GasLists(i).AlarmH, "'", "''") & "',"
				'20101027 
				Sqlstr = Sqlstr _
					& GasLists(i).IR_Hi_FullScale & "," _
					& GasLists(i).IR_Hi_Chg & "," _
					& GasLists(i).IR_Hi_Point & ",'" _
					& Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'" ' 4
				' Only the last sensor closes the value list with ");". Every earlier block ends
				' with a comma.
				Sqlstr = Sqlstr & IIf(i = (SensorCount - 1), ");", ",")
			Next i
			logOleDB.ExecuteSql(Sqlstr)

		End If

		' Before inserting, each buffered event is checked against Trouble_Event for the same
		' header, gas number, timestamp and alarm type. A re-read of the same dump therefore adds
		' no duplicate rows.
		For j = 0 To mDataCount - 1
			Sqlstr = "SELECT count(*)"
			Sqlstr = Sqlstr & " FROM Trouble_Event"
			Sqlstr = Sqlstr & " Where RelNo=" & relNo
			Sqlstr = Sqlstr & " And GasNo=" & GasDatas(j).GasNo
			Sqlstr = Sqlstr & " And Dates=#" & Format(GasDatas(j).Dates, LocaleDateFormat) & "#"
			Sqlstr = Sqlstr & " And Alarm_Type = " & GasDatas(j).Events & ";"
			Dim scalar As Object = logOleDB.SelectSqlScalar(Sqlstr)
			' The count comes back as Object. With Option Strict Off, this comparison with 0 is
			' resolved late-bound at run time.
			If scalar = 0 Then
				Sqlstr = "SELECT MAX(SEQNO)+1"
				Sqlstr = Sqlstr & " FROM Trouble_Event"
				scalar = logOleDB.SelectSqlScalar(Sqlstr)
				If scalar Is System.DBNull.Value Then
					Seq = 1
				Else
					Seq = CLng(scalar)
				End If
				Sqlstr = "Insert Into Trouble_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values ("
				Sqlstr = Sqlstr & Seq & "," & relNo & ","
				Sqlstr = Sqlstr & GasDatas(j).GasNo & ","
				' Gas number 15 is stored under the fixed name "Body". Any other GasNo is used
				' directly as an index into GasLists, so it must fall within that array.
				If GasDatas(j).GasNo = 15 Then
					Sqlstr = Sqlstr & "'" & "Body" & "',"
				Else
					Sqlstr = Sqlstr & "'" & Replace(g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(j).GasNo).Names, GasLists(GasDatas(j).GasNo).Units, GasLists(GasDatas(j).GasNo).FullScale, GasLists(GasDatas(j).GasNo).Points), "'", "''") & "',"
				End If
				Sqlstr = Sqlstr & GasDatas(j).Events & ","
				Sqlstr = Sqlstr & "#" & Format(GasDatas(j).Dates, LocaleDateFormat) & "#" & ")"
				logOleDB.ExecuteSql(Sqlstr)
			End If
		Next
	End Sub

	''' <summary>
	''' Same transaction, error and file handling as TroubleEventFileRead: it returns 0 on success,
	''' or -9 after logging and rolling back.
	''' </summary>
	Private Function PowerOnOffEventFileRead(ByVal id As Integer, logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
		Dim filterNo As Integer
		Dim i As Long
		Dim NowDate As Long
		Dim vTemp() As Byte 'データ転送用
		Dim Sp As Long

		Try
			'トランザクションライブラリを作成
			logOleDB.Begin()

			filterNo = FreeFile()
			FileOpen(filterNo, fpath, OpenMode.Binary, OpenAccess.Read)

			vTemp = getFlashDump(filterNo, PowerSectorEp, 2)
			If vTemp(0) = 255 And vTemp(1) = 255 Then
				Sp = PowerSectorSp
			Else
				Sp = PowerSectorEp
			End If

			ClearHeaderBuffer()
			ClearEventBuffer()

			' The header identity comes from m_lastinterval. Only when all three fields are blank
			' after trimming does it fall back to the device's User, Station and SerialNumber
			' values.
			GasBase.UserID = m_lastinterval.UserID
			GasBase.StationID = m_lastinterval.StationID
			GasBase.SerialNo = m_lastinterval.SerialNo

			If Trim(GasBase.UserID) = "" And Trim(GasBase.StationID) = "" And Trim(GasBase.SerialNo) = "" Then
				GasBase.UserID = User
				GasBase.StationID = Station
				GasBase.SerialNo = SerialNumber.Read
			End If
			' Every slot whose first two bytes are not both 0xFF is treated as a record, since
			' 0xFF 0xFF marks an erased slot. Unlike the trouble reader, all records are buffered
			' first and written by a single InsertPowerEvent call after the loop.
			For i = PowerSectorSp To PowerSectorEp + PowerSectorSz - 1 Step LG_POWER_SZ
				vTemp = getFlashDump(filterNo, i, LG_POWER_SZ)
				If Not (vTemp(0) = 255 And vTemp(1) = 255) Then
					NowDate = vTemp(0) * 256 + vTemp(1)
					SetPowerData(vTemp)
				End If
			Next

			If mDataCount > 0 Then
				InsertPowerEvent(logOleDB)
				mDataCount = 0
			End If

			logOleDB.CommitSubTrans() 'トランザクションをコミット

			PowerOnOffEventFileRead = 0
		Catch ex As Exception
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
			logOleDB.RollbackSubTrans()
			PowerOnOffEventFileRead = -9
		Finally
			FileClose(filterNo)
		End Try
	End Function

	''' <summary>
	''' Appends one power record at index mDataCount and advances the count. GasDatas must already
	''' have a slot at that index. Always returns True.
	''' </summary>
	Public Function SetPowerData(ByVal vData() As Byte) As Boolean
		With GasDatas(mDataCount)
			' GasNo is read big-endian from bytes 0 and 1. For example, 0x00 0x0F gives 0*256+15 =
			' 15.
			.GasNo = vData(0) * 256 + vData(1)
			.Dates = logDate(vData, 2)
			' Events is True only when byte 8 equals 1. Any other byte value gives False.
			.Events = IIf(vData(8) = 1, True, False)
		End With
		mDataCount = mDataCount + 1
		Return True
	End Function

End Class
