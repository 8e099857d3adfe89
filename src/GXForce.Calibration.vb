' Reads and writes calibration settings and records stored on a connected device, one two-letter
' command per method, and caches the replies in protected arrays that indexed read-only properties
' expose. Every exchange sets m_CommTimeOut to g_Setting.TimeOutA and then calls
' MakeCmdStrAndSendCmdStr with a mode letter: R reads, W writes and C checks. Replies are
' fixed-width text whose data starts at offset 10. Write methods that verify the echoed data
' resend until it matches or g_Setting.MaxRetry is exceeded. Return codes are 0 for success, the
' transport's nonzero code passed through, -5 for an exhausted retry and -9 for any exception.
' Some calls depend on order: LastBumpRead can fall back on LastCalibrationRead's results, and
' GasCalibrationCheck reads flags that GasCalibrationWrite2 sets.
Option Strict Off
Option Explicit On
Partial Public Class GXForce
	Inherits BaseDevice
	
	
	'****************************************************************************
	'NW signal count number
	'****************************************************************************
	
	Protected m_CalGroup() As Integer
	''' <summary>
	''' Returns the cached value from the last successful CalGroupRead or CalGroupWrite. An index
	''' outside the allocated array throws. If m_CalGroup has not been allocated, any access throws.
	''' </summary>
	ReadOnly Property CalGroup(ByVal Index As Integer) As Integer
		Get
			CalGroup = m_CalGroup(Index)
		End Get
	End Property
	
	''' <summary>
	''' Sends LQ in read mode and stores one single-digit value per command-capable sensor in
	''' m_CalGroup.
	''' </summary>
	Function CalGroupRead() As Integer
		Dim WhtCmd As String
		Dim RcvMsg As String
		Dim RetVal As Integer
		Dim RcvCmd As String
		Dim WhtDat As String
		Dim RcvDat As String
		Dim i As Integer
		
		Try
			' Entries are zeroed before the exchange, so after a transport failure or an exception
			' the cache holds zeros rather than stale values.
			For i = 0 To SensorCmdCount - 1
				m_CalGroup(i) = 0
			Next 
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "LQ"
			RcvCmd = "R"
			WhtDat = ""
			RcvDat = ""
			' The reply comes back through RcvDat, which is passed by reference. The remaining
			' arguments are the fixed framing values that this file passes on every exchange.
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, WhtDat, EOT, RcvDat, 10, "02")
			
			' A nonzero transport code is returned to the caller unchanged, and m_CalGroup keeps
			' the zeros set above.
			If RetVal <> 0 Then
				CalGroupRead = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To SensorCmdCount - 1
				' Values are single characters separated by commas, so sensor i sits at 10 + 2i.
				' For example, i = 2 reads the character at index 14. A non-digit or a short reply
				' throws, and the method then returns -9.
				m_CalGroup(i) = CInt(RcvDat.Substring(10 + (i * 2), 1))
			Next i
			CalGroupRead = 0
			
			'Error Process
		Catch ex As Exception
			' Any exception, whether a parse failure or something raised by the transport, becomes
			' -9 without being logged.
			CalGroupRead = -9
		End Try
	End Function
	
	
	
	''' <summary>
	''' Writes dat(0) through dat(SensorCmdCount - 1) as comma-separated values with LQ in write
	''' mode. After the device echoes them back correctly, the echoed digits are cached in
	''' m_CalGroup.
	''' </summary>
	Function CalGroupWrite(ByVal dat() As Integer) As Integer
		Dim WhtCmd As String
		Dim RcvMsg As String
		Dim RcvCmd As String
		Dim SendStr As String
		Dim retval As Integer
		Dim RetVal2 As String
		Dim i As Integer
		Dim RetryCounter As Integer
		Dim SDel As String
		
		Try
			'Send Command
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "LQ"
			RcvCmd = "W"
			
			'Write Command
			SendStr = ""
			RetryCounter = 1
			RetVal2 = ""
			SDel = ""
			
			For i = 0 To SensorCmdCount - 1
				' Builds the payload with the delimiter placed before every value except the
				' first. For example, {1,0,2} becomes "1,0,2". Each value is expected to be a
				' single digit, because the echo is parsed back at a 2-character stride.
				RetVal2 = RetVal2 & SDel & CStr(dat(i))
				SDel = ","
			Next 
			
			Do
				' SendStr receives the device reply, not the outgoing data. The check below
				' compares that reply's payload, from offset 10, with what was sent.
				retval = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, SendStr, 10, "02")
				'Comunication Error
				If retval <> 0 Then
					CalGroupWrite = retval
					Exit Function
				End If
				'Check Send Data
				If RetVal2 = SendStr.Substring(10, RetVal2.Length) Then
					'Break from do-loop if the send data equals receive data.
					Exit Do
				Else
					' The counter starts at 1 and is checked only after a mismatch, so there are
					' MaxRetry + 1 attempts in total. For example, with MaxRetry = 3, the fourth
					' mismatching echo has counter 4, which is greater than 3, and the method
					' returns -5.
					If RetryCounter > g_Setting.MaxRetry Then
						' Exceed Retry Counter.
						CalGroupWrite = -5
						Exit Function
					End If
					RetryCounter = RetryCounter + 1
				End If
			Loop 
			
			'Receive Data
			For i = 0 To SensorCmdCount - 1
				' The cache is updated only from the verified echo, so m_CalGroup reflects what
				' the device confirmed.
				m_CalGroup(i) = CInt(SendStr.Substring(10 + (i * 2), 1))
			Next 
			
			CalGroupWrite = 0
			
			'Error Process
		Catch ex As Exception
			CalGroupWrite = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroSuppressRead()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This function reads zero suppression point.
	'-----------------------------------------------------------------------
	Overrides Function ZeroSuppressRead() As Integer
		Dim WhtCmd As String
		Dim RcvMsg As String
		Dim RcvCmd As String
		Dim WhtDat As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim i As Integer
		
		Try
			' US in read mode returns the zero-suppression points.
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "US"
			RcvCmd = "R"
			WhtDat = ""
			RetVal2 = ""
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, WhtDat, EOT, RetVal2, 10, "02")
			
			If RetVal <> 0 Then
				ZeroSuppressRead = RetVal
				Exit Function
			End If
			
			' The loop is inclusive, so SensorCmdCount + 1 values are parsed, one more than
			' CalGroupRead reads. The reply must be long enough for offset 10 + 2 *
			' SensorCmdCount.
			For i = 0 To SensorCmdCount
				m_ZeroSuppress.Data(i) = CInt(RetVal2.Substring(10 + (i * 2), 1))
			Next i
			ZeroSuppressRead = 0
			
			'Error Process
		Catch ex As Exception
			' Unlike the CalGroup methods, this method writes exceptions to the application log
			' before returning -9.
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
			ZeroSuppressRead = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroSuppressWrite()>>
	' Input	   : sensorPlusOne -> Suppress point of sensors. Array counts 
	'            is (SensorCmdCount + 1).
	' Output   : <Return Value as Integer> 
	' Comment  : This function writes Zero suppression point.
	'-----------------------------------------------------------------------
	Overrides Function ZeroSuppressWrite(ByVal sensorPlusOne() As Integer) As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim i As Integer
		Dim sendCount As Integer
		Dim RetVal As Integer
		Dim sendData As String
		Dim Msg As String
		Dim Dat As String
		Dim sDel As String
		
		Try
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "US"
			RcvCmd = "W"
			
			'Write Command
			sendData = ""
			Dat = ""
			sDel = ""
			' Sends SensorCmdCount + 1 values, so sensorPlusOne must have at least that many
			' elements or the method returns -9.
			For i = 0 To SensorCmdCount
				sendData = sendData & sDel & CStr(sensorPlusOne(i))
				sDel = ","
			Next i
			
			Msg = ""
			sendCount = 1
			Do
				' Uses the same echo-compare and retry scheme as CalGroupWrite, with sendCount as
				' the attempt counter and Msg as the reply.
				RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, sendData, EOT, Msg, 10, "02")
				'Comunication Error
				If RetVal <> 0 Then
					ZeroSuppressWrite = RetVal
					Exit Function
				End If
				'Check Send Data
				If sendData = Msg.Substring(10, sendData.Length) Then
					'Break from do-loop if the send data equals receive data.
					Exit Do
				Else
					If sendCount > g_Setting.MaxRetry Then
						' Exceed Retry Counter.
						ZeroSuppressWrite = -5
						Exit Function
					End If
					sendCount = sendCount + 1
				End If
			Loop 
			
			'Receive Data
			For i = 0 To SensorCmdCount
				' Only the verified echo updates m_ZeroSuppress.Data, using the same 2-character
				' stride as ZeroSuppressRead.
				m_ZeroSuppress.Data(i) = CInt(Msg.Substring(10 + (i * 2), 1))
			Next i
			
			ZeroSuppressWrite = 0
			
			'Error Process
		Catch ex As Exception
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
			ZeroSuppressWrite = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroFollowerRead()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This function reads zero fllower.
	'-----------------------------------------------------------------------
	Overrides Function ZeroFollowerRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Msg As String
		Dim i As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			' UZ in read mode returns the zero-follower flags.
			WhtCmd = "UZ"
			'Write Command
			RcvCmd = "R"
			RetVal2 = ""
			Msg = ""
			
			'Make sendstring
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Msg, 10, "02")
			If RetVal <> 0 Then
				ZeroFollowerRead = RetVal
				Exit Function
			End If
			
			' Reads exactly five entries, at offsets 10, 12, 14, 16 and 18, regardless of
			' SensorCmdCount.
			For i = 0 To 4
				m_ZeroFollower.Read.Sensor(i) = CInt(Msg.Substring(10 + (i * 2), 1))
			Next i
			ZeroFollowerRead = 0
			
			'Error Process
		Catch ex As Exception
			ZeroFollowerRead = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroFollowerWrite()>>
	' Input	   : sensorPlusOne -> Zero follower of sensors. 
	'            Follower Array counts is (SensorCount + 1).
	' Output   : <Return Value as Integer>
	' Comment  : This function writes Zero Follower.
	'-----------------------------------------------------------------------
	Overrides Function ZeroFollowerWrite(ByVal sensorPlusOne() As Integer) As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim SendData As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim i As Integer
		Dim Dat As String
		Dim sDel As String
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			'Write Command
			WhtCmd = "UZ"
			RcvCmd = "W"
			
			SendData = ""
			RetVal2 = ""
			Dat = ""
			sDel = ""
			' Sends SensorCmdCount + 1 values but parses back a fixed five, so the two counts
			' match only when SensorCmdCount is 4.
			For i = 0 To SensorCmdCount
				SendData = SendData & sDel & CStr(sensorPlusOne(i))
				sDel = ","
			Next i
			
			'Make sendstring
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, SendData, EOT, RetVal2, 10, "02")
			If RetVal <> 0 Then
				ZeroFollowerWrite = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To 4
				m_ZeroFollower.Read.Sensor(i) = CInt(RetVal2.Substring(10 + (i * 2), 1))
			Next i
			
			ZeroFollowerWrite = 0
			
			'Error Process
		Catch ex As Exception
			ZeroFollowerWrite = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<LastCalibrationRead()>>
	' Input	   : None.
	' Output   : <Return Value as Integer>
	' Comment  : This function reads Last Calibration.
	'-----------------------------------------------------------------------
	Overrides Function LastCalibrationRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim Retval As Integer
		Dim Retval2 As String
		Dim RcvMsg As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			' SO in read mode returns one fixed-width record per sensor.
			WhtCmd = "SO"
			RcvCmd = "R"
			Retval2 = ""
			RcvMsg = ""
			
			Retval = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, Retval2, EOT, RcvMsg, 10, "02")
			If Retval <> 0 Then
				LastCalibrationRead = Retval
				Exit Function
			End If
			
			For i = 1 To SensorCmdCount
				' Each record is 31 characters: a 12-character yyMMddHHmmss date, a separator, an
				' 8-character before value, a separator, an 8-character after value and a
				' separator. For sensor i = 2, the date is at 41 to 52, before is at 54 to 61 and
				' after is at 63 to 70.
				Dat = RcvMsg.Substring(10 + ((i - 1) * 31), 12)
				m_LastCalibration.Read.CalDate(i - 1) = yyMMddHHmmss2DateTime(Dat)
				
				Dat = RcvMsg.Substring(10 + ((i - 1) * 31) + 13, 8)
				' The before and after text is converted with the sensor's decimal-point setting
				' from m_Point.Read.Point, so that cache should be filled before this method runs.
				m_LastCalibration.Read.Before(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Dat, m_Point.Read.Point(i - 1))
				
				Dat = RcvMsg.Substring(10 + ((i - 1) * 31) + 13 + 9, 8)
				m_LastCalibration.Read.After(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Dat, m_Point.Read.Point(i - 1))
			Next 
			
			LastCalibrationRead = 0
			
			'Error Process
		Catch ex As Exception
			LastCalibrationRead = -9
		End Try
	End Function
	
	Protected m_SDMSno() As String
	''' <summary>
	''' Returns a 20-character identifier cached by SDMSnoRead. Entries are Nothing until a read
	''' succeeds.
	''' </summary>
	ReadOnly Property SDMSno(ByVal Index As Integer) As String
		Get
			SDMSno = m_SDMSno(Index)
		End Get
	End Property
	
	''' <summary>
	''' H1 in read mode returns four 20-character identifiers.
	''' </summary>
	Function SDMSnoRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim Retval As Integer
		Dim Retval2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			' Four entries are cleared to Nothing, so a failed read leaves no stale identifiers.
			For i = 0 To 3
				m_SDMSno(i) = Nothing
			Next 
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "H1"
			RcvCmd = "R"
			Retval2 = ""
			Dat = ""
			
			'Send Command
			Retval = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, Retval2, EOT, Dat, 10, "02")
			
			If Retval <> 0 Then
				SDMSnoRead = Retval
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To 3
				' Identifiers are 20 characters wide with one separator, giving a stride of 21.
				' Entry 3 starts at 10 + 63 = 73, so the reply needs at least 93 characters.
				m_SDMSno(i) = Dat.Substring(10 + (i * 21), 20)
			Next i
			SDMSnoRead = 0
			
			'Error Process
		Catch ex As Exception
			SDMSnoRead = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<LastBumpRead()>>
	' Input	   : None.
	' Output   : <Return Value as Integer>
	' Comment  : This function reads Last Bump.
	'-----------------------------------------------------------------------
	Overrides Function LastBumpRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim Retval As Integer
		Dim Retval2 As String
		Dim RcvMsg As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			WhtCmd = "BO"
			RcvCmd = "R"
			Retval2 = ""
			RcvMsg = ""
			
			Retval = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, Retval2, EOT, RcvMsg, 10, "02")
			' On any nonzero transport code, the bump record is copied from m_LastCalibration, so
			' LastCalibrationRead should run first. The method still returns 0 in that case.
			If Retval <> 0 Then
				'当時の応用プログラムではソフトウェアリビジョンや
				'電池の残量などでBO命令を受け付けない場合がある模様
				' LastCalibrationRead の結果を最終バンプとする
				For i = 1 To SensorCmdCount
					m_LastBump.Read.CalDate(i - 1) = m_LastCalibration.Read.CalDate(i - 1)
					m_LastBump.Read.Before(i - 1) = m_LastCalibration.Read.Before(i - 1)
					m_LastBump.Read.After(i - 1) = m_LastCalibration.Read.After(i - 1)
				Next 
				
			Else
				For i = 1 To SensorCmdCount
					' Uses the same 31-character record layout and point conversion as
					' LastCalibrationRead.
					Dat = RcvMsg.Substring(10 + ((i - 1) * 31), 12)
					m_LastBump.Read.CalDate(i - 1) = yyMMddHHmmss2DateTime(Dat)
					
					Dat = RcvMsg.Substring(10 + ((i - 1) * 31) + 13, 8)
					m_LastBump.Read.Before(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Dat, m_Point.Read.Point(i - 1))
					
					Dat = RcvMsg.Substring(10 + ((i - 1) * 31) + 13 + 9, 8)
					m_LastBump.Read.After(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Dat, m_Point.Read.Point(i - 1))
				Next 
			End If
			
			LastBumpRead = 0
			
			'Error Process
		Catch ex As Exception
			LastBumpRead = -9
		End Try
	End Function
	
	Protected m_SDMSnoBump() As String
	''' <summary>
	''' Returns an identifier cached by SDMSnoBumpRead. Entries are 20 spaces after a failed read
	''' instead of Nothing.
	''' </summary>
	ReadOnly Property SDMSnoBump(ByVal Index As Integer) As String
		Get
			SDMSnoBump = m_SDMSnoBump(Index)
		End Get
	End Property
	
	''' <summary>
	''' H3 in read mode returns four 20-character identifiers with the same stride-21 layout as H1.
	''' </summary>
	Function SDMSnoBumpRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim Retval As Integer
		Dim Retval2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			For i = 0 To 3
				' The entries are reset to 20 spaces rather than Nothing, so callers can use
				' string methods on them even after a failure.
				m_SDMSnoBump(i) = Space(20)
			Next 
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "H3"
			RcvCmd = "R"
			Retval2 = ""
			Dat = ""
			
			'Send Command
			Retval = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, Retval2, EOT, Dat, 10, "02")
			
			If Retval <> 0 Then
				SDMSnoBumpRead = Retval
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To 3
				m_SDMSnoBump(i) = Dat.Substring(10 + (i * 21), 20)
			Next i
			SDMSnoBumpRead = 0
			
			'Error Process
		Catch ex As Exception
			SDMSnoBumpRead = -9
		End Try
	End Function
	
	Protected m_MainteDate() As String
	''' <summary>
	''' Returns a 6-character date field cached by MainteDateRead or MainteDateWrite.
	''' </summary>
	ReadOnly Property MainteDate(ByVal Index As Integer) As String
		Get
			MainteDate = m_MainteDate(Index)
		End Get
	End Property
	
	Function MainteDateRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim RcvMsg As String
		Dim i As Integer
		Try
			
			' The read is sized by m_SensorCmdCount, while MainteDateWrite always handles four
			' entries.
			For i = 0 To m_SensorCmdCount - 1
				m_MainteDate(i) = Nothing
			Next 
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "PS"
			'Write Command
			RcvCmd = "R"
			RcvMsg = ""
			RetVal2 = ""
			
			'Make sendstring
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, RcvMsg, 10, "02")
			If RetVal <> 0 Then
				MainteDateRead = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To m_SensorCmdCount - 1
				' Dates are 6 characters with a separator, so entry i is at 10 + 7i. For example,
				' entry 3 starts at 31.
				m_MainteDate(i) = RcvMsg.Substring(10 + (i * 7), 6)
			Next i
			
			MainteDateRead = 0
			
			'Error Process
		Catch ex As Exception
			MainteDateRead = -9
		End Try
	End Function
	
	''' <summary>
	''' Sends dat(0) through dat(3) joined by commas with PS in write mode and retries until the
	''' echo matches. Each element is expected to be 6 characters to fit the 7-character parsing
	''' stride.
	''' </summary>
	Function MainteDateWrite(ByVal dat() As String) As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim SendData As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim i As Integer
		Dim RetryCounter As Integer
		Dim SDel As String
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "PS"
			'Write Command
			RcvCmd = "W"
			SendData = ""
			RetVal2 = ""
			RetryCounter = 1
			SDel = ""
			
			For i = 0 To 3
				SendData = SendData & SDel & dat(i)
				SDel = ","
			Next 
			
			' Uses the same echo-compare and retry scheme as CalGroupWrite, so there are at most
			' MaxRetry + 1 attempts before -5.
			Do
				RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, SendData, EOT, RetVal2, 10, "02")
				'Comunication Error
				If RetVal <> 0 Then
					MainteDateWrite = RetVal
					Exit Function
				End If
				'Check Send Data
				If SendData = RetVal2.Substring(10, SendData.Length) Then
					'Break from do-loop if the send data equals receive data.
					Exit Do
				Else
					If RetryCounter > g_Setting.MaxRetry Then
						' Exceed Retry Counter.
						MainteDateWrite = -5
						Exit Function
					End If
					RetryCounter = RetryCounter + 1
				End If
			Loop 
			
			'Receive Data
			For i = 0 To 3
				' Caches the four verified date fields from the echo.
				m_MainteDate(i) = RetVal2.Substring(10 + (i * 7), 6)
			Next i
			
			MainteDateWrite = 0
			
			'Error Process
		Catch ex As Exception
			MainteDateWrite = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroCalibrationRead()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This function executes read of zero calibrate.
	'-----------------------------------------------------------------------
	Overrides Function ZeroCalibrationRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			' SZ in read mode returns nine fixed-width zero-calibration values.
			WhtCmd = "SZ"
			RcvCmd = "R"
			RetVal2 = ""
			Dat = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Dat, 10, "02")
			
			If RetVal <> 0 Then
				ZeroCalibrationRead = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 1 To 9
				' Fields are 8 characters plus a separator, so value i starts at 10 + 9(i - 1).
				' For example, the ninth value starts at 82.
				RetVal2 = Dat.Substring(10 + ((i - 1) * 9), 8).Trim
				' The trimmed field is prefixed with &H, the VB hex notation, before it is
				' converted by CSngComma.
				m_ZeroCalibration.Read.SensorValue(i - 1) = CSngComma("&H" & RetVal2) '20041211
			Next i
			ZeroCalibrationRead = 0
			
			'Error Process
		Catch ex As Exception
			ZeroCalibrationRead = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroCalibrationWrite()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This function executes write of zero calibration.
	'-----------------------------------------------------------------------
	Overrides Function ZeroCalibrationWrite() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "SZ"
			' SZ in write mode sends no payload, and its reply is not parsed.
			RcvCmd = "W"
			RetVal2 = ""
			Dat = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Dat, 10, "02")
			
			If RetVal <> 0 Then
				ZeroCalibrationWrite = RetVal
				Exit Function
			End If
			
			' SDM Mail Cal
			For i = 0 To SensorCount - 1
				' After a successful write, the applied zero is reset to 0 for SensorCount
				' entries, which is a different count from SensorCmdCount.
				m_SDMCal(i).AppliedZero = 0
			Next 
			' Sensor index 1 then gets a fixed non-zero applied zero of 20.9 instead of 0.
			m_SDMCal(1).AppliedZero = 20.9F
			
			ZeroCalibrationWrite = 0
			
			'Error Process
		Catch ex As Exception
			ZeroCalibrationWrite = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<ZeroCalibrationCheck()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This Function executes zero calibrate Check.
	'-----------------------------------------------------------------------
	Overrides Function ZeroCalibrationCheck() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "SZ"
			' SZ in check mode returns one status character per sensor, packed without separators
			' from offset 10.
			RcvCmd = "C"
			RetVal2 = ""
			Dat = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Dat, 10, "02")
			
			If RetVal <> 0 Then
				ZeroCalibrationCheck = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 1 To SensorCmdCount
				' The mapping is inverted: "1" stores SensorIsOK = 0 and "0" stores 1. Any other
				' character leaves the previous entry unchanged.
				If Dat.Substring(10 + (i - 1), 1) = "1" Then
					m_ZeroCalibration.Write.SensorIsOK(i - 1) = 0
				ElseIf Dat.Substring(10 + (i - 1), 1) = "0" Then 
					m_ZeroCalibration.Write.SensorIsOK(i - 1) = 1
				End If
			Next i
			
			ZeroCalibrationCheck = 0
			
			'Error Process
		Catch ex As Exception
			ZeroCalibrationCheck = -9
		End Try
	End Function
	
	Overrides Function GasCalibrationWrite(ByVal [isExec]() As Boolean) As Integer
		Exit Function
	End Function
	
	'********************************************************
	' XXXXXXXX ‚ÉŒÅ—LID‚ð‘‚«‚ÄASMAIL—pMail‚ÌˆêŽí‚ÆŠ´“xŒvZAØ‚è—Ž‚Æ‚µ‚ÄŒö“®‚µA
	' SDM‚Ödisconnectedó‘Ô‚É‚·‚éB@2006‚©‚ç
	Overrides Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim SendData As String
		Dim i As Integer
		
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Dat As String
		Dim SDel As String
		Dim val As String
		Dim wId As String
		
		Try
			m_CommTimeOut = g_Setting.TimeOutA
			' S2 in write mode sends the cradle serial number followed by one 8-character value
			' per sensor. No reply data is parsed.
			WhtCmd = "S2"
			RcvCmd = "W"
			' The serial number is padded to 20 characters so the sensor fields start at a fixed
			' position after the comma.
			wId = Cradle.SerialNumber.Read.PadRight(20)
			
			'* 2006/9/6
			SendData = ""
			SDel = ""
			For i = 0 To SensorCmdCount - 1
				'Sensor‚ª–¢Žg—p‚Ìê‡‚Ìˆ—    ********
				If sensorValue(i) = -1 Then
					' A sensor value of -1 is sent as eight asterisks.
					SendData = SendData & SDel & "*".PadRight(8, "*"c)
				Else
					'Sensor‚ª—LŒø‚Ìê‡‚Ìˆ—
					val = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
					' Values are formatted to 8 characters using the sensor's decimal-point
					' setting from m_Point.Read.Point.
					SendData = SendData & SDel & val
					
					'val‚ª**  ‚Ìê‡‚ÍASMail—pGasData‚ÆˆÇ—‚·‚éBiõŒ³“X“™‚Å‘“¯¢‘‡‚Ìê‡‚Ìˆ—j
					If val = "*****" Then
					Else
						' Marks this sensor for the mail record and stores the value sent.
						' GasCalibrationCheck later sets a pass result only for sensors marked
						' here.
						m_SDMMailCal(i).Yes = True
						m_SDMCal(i).Applied = sensorValue(i)
					End If
				End If
				
				SDel = ","
			Next 
			' The payload is the serial number, then a comma, then the sensor fields. For two
			' sensors with the first unused, this gives 20 serial characters, a comma, eight
			' asterisks, a comma and the second formatted value.
			wId = wId & SDel & SendData
			
			RetVal2 = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, wId, EOT, RetVal2, 10, "02")
			
			If RetVal <> 0 Then
				GasCalibrationWrite2 = RetVal
				Exit Function
			End If
			
			'Receive Data
			' –³‚¢B
			
			GasCalibrationWrite2 = 0
			
			'Error Process
		Catch ex As Exception
			GasCalibrationWrite2 = -9
		End Try
	End Function
	
	'-----------------------------------------------------------------------
	' Function : <<GasCalibrationCheck()>>
	' Input	   : None
	' Output   : <Return Value as Integer>
	' Comment  : This Function executes Gas calibrate Check.
	'-----------------------------------------------------------------------
	Overrides Function GasCalibrationCheck() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim Dat As String
		Dim i As Integer
		
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "S2"
			' S2 in check mode returns one status character per sensor from offset 10.
			RcvCmd = "C"
			RetVal2 = ""
			Dat = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Dat, 10, "02")
			
			If RetVal <> 0 Then
				GasCalibrationCheck = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 1 To SensorCmdCount
				If Dat.Substring(10 + (i - 1), 1) = "1" Then
					' A "1" marks the sensor as not OK and always sets PassFail to 1, whether or
					' not the sensor was marked by GasCalibrationWrite2.
					m_GasCalibration.Write.SensorIsOK(i - 1) = 0
					m_SDMMailCal(i - 1).PassFail = 1 'NG
				ElseIf Dat.Substring(10 + (i - 1), 1) = "0" Then 
					m_GasCalibration.Write.SensorIsOK(i - 1) = 1
					' A "0" sets PassFail to 0 only for sensors that GasCalibrationWrite2 marked
					' in this session. Unmarked sensors keep their previous PassFail.
					If m_SDMMailCal(i - 1).Yes Then
						m_SDMMailCal(i - 1).PassFail = 0 'OK
					End If
				End If
			Next i
			
			GasCalibrationCheck = 0
			
			'Error Process
		Catch ex As Exception
			GasCalibrationCheck = -9
		End Try
	End Function
	
	Overrides Function GasCalibrationRead() As Integer
		
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2, Dat As String
		
		Try
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "S2"
			RcvCmd = "R"
			RetVal2 = ""
			Dat = ""
			
			'Send Command
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, Dat, 10, "02")
			
			If RetVal <> 0 Then
				GasCalibrationRead = RetVal
				Exit Function
			End If
			
			' Takes the first 20-character identifier before the header is cut off. This is the
			' same text as Dat.Substring(0, 20) after the cut below.
			m_GasCalibration.SDMsno(0) = Dat.Substring(10, 20).Trim
			
			' After the 10-character header is removed, the payload holds four groups, each a
			' 20-character identifier followed by 2, 1, 2 and 3 values of 8 characters. Every
			' field is followed by a one-character separator.
			Dat = Dat.Substring(10) '10‚Í‰½‚©
			' The offsets follow that layout. For example, the second identifier at 39 follows two
			' values at 21 and 30: 30 + 8 + 1 = 39.
			RetVal2 = Dat.Substring(21, 8).Trim
			m_GasCalibration.Read.SensorValue(0) = CSngComma("&H" & RetVal2) '20041211
			RetVal2 = Dat.Substring(30, 8).Trim
			m_GasCalibration.Read.SensorValue(1) = CSngComma("&H" & RetVal2) '20041211
			m_GasCalibration.SDMsno(1) = Dat.Substring(39, 20).Trim
			RetVal2 = Dat.Substring(60, 8).Trim
			m_GasCalibration.Read.SensorValue(2) = CSngComma("&H" & RetVal2) '20041211
			m_GasCalibration.SDMsno(2) = Dat.Substring(69, 20).Trim
			RetVal2 = Dat.Substring(90, 8).Trim
			m_GasCalibration.Read.SensorValue(3) = CSngComma("&H" & RetVal2) '20041211
			RetVal2 = Dat.Substring(99, 8).Trim
			m_GasCalibration.Read.SensorValue(4) = CSngComma("&H" & RetVal2) '20041211
			m_GasCalibration.SDMsno(3) = Dat.Substring(108, 20).Trim
			RetVal2 = Dat.Substring(129, 8).Trim
			m_GasCalibration.Read.SensorValue(5) = CSngComma("&H" & RetVal2) '20041211
			RetVal2 = Dat.Substring(138, 8).Trim
			m_GasCalibration.Read.SensorValue(6) = CSngComma("&H" & RetVal2) '20041211
			RetVal2 = Dat.Substring(147, 8).Trim
			' The last value ends at 154, so the reply must be at least 165 characters including
			' the header, or the method returns -9.
			m_GasCalibration.Read.SensorValue(7) = CSngComma("&H" & RetVal2) '20041211
			
			GasCalibrationRead = 0
			
		Catch ex As Exception
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
			GasCalibrationRead = -9
		End Try
	End Function
	
	Protected m_PartsDate() As String
	''' <summary>
	''' Returns a 6-character date field cached by PartsDateRead. An index above 5 throws.
	''' </summary>
	ReadOnly Property PartsDate(ByVal Index As Integer) As String
		Get
			PartsDate = m_PartsDate(Index)
		End Get
	End Property
	
	''' <summary>
	''' W9 in read mode returns six dates, parsed with the same 7-character stride as the PS dates.
	''' </summary>
	Function PartsDateRead() As Integer
		Dim WhtCmd As String
		Dim RcvCmd As String
		Dim RetVal As Integer
		Dim RetVal2 As String
		Dim RcvMsg As String
		Dim i As Integer
		
		Try
			' Six entries are cleared to Nothing before the exchange, so a failure leaves none of
			' the previous dates.
			For i = 0 To 5
				m_PartsDate(i) = Nothing
			Next 
			
			m_CommTimeOut = g_Setting.TimeOutA
			WhtCmd = "W9"
			'Write Command
			RcvCmd = "R"
			RcvMsg = ""
			RetVal2 = ""
			
			'Make sendstring
			RetVal = MakeCmdStrAndSendCmdStr(WhtCmd, RcvCmd, RetVal2, EOT, RcvMsg, 10, "02")
			If RetVal <> 0 Then
				PartsDateRead = RetVal
				Exit Function
			End If
			
			'Receive Data
			For i = 0 To 5
				' Entry i starts at 10 + 7i. For example, the sixth date, i = 5, occupies 45 to
				' 50.
				m_PartsDate(i) = RcvMsg.Substring(10 + (i * 7), 6)
			Next i
			
			PartsDateRead = 0
			
			'Error Process
		Catch ex As Exception
			PartsDateRead = -9
		End Try
	End Function
End Class
