' Reads and writes device settings through two-letter commands sent with MakeCmdStrAndSendCmdStr,
' and keeps each parsed reply in a member field that a read-only property exposes. Each Read
' method first clears its cache, then sends action "R" and parses the reply from index 10 of
' readVal. Each Write method sends action "W" with the new value and caches what the device echoes
' back. Except for BumpCondWrite, a Write resends until the echo matches or the retry limit is
' passed. Every method returns 0 on success, the send result when it is nonzero, -5 when the echo
' never matched, and -9 on any exception. Callers should check that result before trusting the
' property.
Option Strict Off
Option Explicit On

Partial Public Class GW3
	Inherits BaseDevice

	''' <summary>
	''' Returns the structure last filled by BumpReminderRead or BumpReminderWrite; reading the
	''' property does not query the device.
	''' </summary>
	Public ReadOnly Property BumpReminder() As BaseCommunication.StructureCommandResponse4
		Get
			BumpReminder = m_BumpReminder
		End Get
	End Property
	
	''' <summary>
	''' Queries BJ and stores its single digit in m_BumpReminder.Read; a reply too short for index
	''' 10, or one that is not a digit, throws and ends in -9.
	''' </summary>
	Public Function BumpReminderRead() As Integer
		Try
			
			' Cleared before sending so that any failure leaves 0 in the cache rather than the
			' previous value.
			m_BumpReminder.Read = 0
			
			
			' Every exchange in this class sets the shared timeout field to TimeOutA just before
			' sending, so each command uses that setting whatever ran earlier.
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BJ"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			' The reply comes back in readVal; a nonzero ret goes straight to the caller and
			' nothing is parsed.
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				BumpReminderRead = ret
				Exit Function
			End If
			
			
			' When the character at index 10 is ACK instead of a digit, the reply is treated as
			' carrying no value and Read stays at the 0 set above.
			If readVal.Substring(10, 1) <> ACK Then
				m_BumpReminder.Read = CInt(readVal.Substring(10, 1))
			End If
			
			BumpReminderRead = 0
			
		Catch ex As Exception
			
			BumpReminderRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' Writes isOn as a decimal string, for example 1 is sent as "1", and repeats until the reply
	''' echoes it.
	''' </summary>
	Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BJ"
			Dim action As String = "W"
			Dim value As String = CStr(isOn)
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			' Retry starts at 1 and is tested only after a mismatch, so the command is sent at
			' most MaxRetry + 1 times: with MaxRetry = 3, sends one to four can mismatch and the
			' fourth mismatch returns -5.
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					BumpReminderWrite = ret
					Exit Function
				End If
				' Compares the value with the slice of the reply of the same length from index 10;
				' for "1" that is the single character at 10, and a reply shorter than 10 +
				' value.Length throws and ends in -9.
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					BumpReminderWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			
			' Caches what the device echoed rather than the argument, and only its first character
			' is parsed.
			m_BumpReminder.Read = CInt(readVal.Substring(10, 1))
			
			BumpReminderWrite = 0
			
		Catch ex As Exception
			
			BumpReminderWrite = -9
			
		End Try
		
	End Function
	
	
	''' <summary>
	''' Last BL value, refreshed only by BumpPeriodCheckMethodRead or BumpPeriodCheckMethodWrite.
	''' </summary>
	Public ReadOnly Property BumpPeriodCheckMethod() As BaseCommunication.StructureCommandResponse4
		Get
			BumpPeriodCheckMethod = m_BumpPeriodCheckMethod
		End Get
	End Property
	
	''' <summary>
	''' Same exchange as BumpReminderRead but with command BL, including the ACK check; the digit is
	''' trimmed before conversion.
	''' </summary>
	Public Function BumpPeriodCheckMethodRead() As Integer
		Try
			
			m_BumpPeriodCheckMethod.Read = 0
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BL"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				BumpPeriodCheckMethodRead = ret
				Exit Function
			End If
			
			
			If readVal.Substring(10, 1) <> ACK Then
				m_BumpPeriodCheckMethod.Read = CInt(readVal.Substring(10, 1).Trim)
			End If
			
			BumpPeriodCheckMethodRead = 0
			
		Catch ex As Exception
			
			BumpPeriodCheckMethodRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' Same echo-and-retry write as BumpReminderWrite, using command BL; checkMethod is sent in
	''' decimal.
	''' </summary>
	Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BL"
			Dim action As String = "W"
			Dim value As String = CStr(checkMethod)
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					BumpPeriodCheckMethodWrite = ret
					Exit Function
				End If
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					BumpPeriodCheckMethodWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			
			' Cache holds the first echoed character, trimmed, not the checkMethod argument.
			m_BumpPeriodCheckMethod.Read = CInt(readVal.Substring(10, 1).Trim)
			
			BumpPeriodCheckMethodWrite = 0
			
		Catch ex As Exception
			
			BumpPeriodCheckMethodWrite = -9
			
		End Try
		
	End Function
	
	
	
	
	''' <summary>
	''' Index selects an element of m_Notice: 0 is the hex-coded first field and 1 and 2 are the
	''' single-digit fields; an index outside the array throws.
	''' </summary>
	Public ReadOnly Property Notice(ByVal Index As Integer) As Integer
		Get
			Notice = m_Notice(Index)
		End Get
	End Property
	
	''' <summary>
	''' Reads the three comma-separated MR fields into m_Notice(0) to m_Notice(2).
	''' </summary>
	Public Function NoticeRead() As Integer
		Try
			
			Dim i As Integer
			' Every element of m_Notice is zeroed, not only the three parsed below, so a failed
			' read leaves all of them at 0.
			For i = 0 To m_Notice.Length - 1
				m_Notice(i) = 0
			Next 
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "MR"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				NoticeRead = ret
				Exit Function
			End If
			
			' First field is four hex digits at indices 10 to 13, for example "012C" becomes 300.
			m_Notice(0) = CInt("&H" & readVal.Substring(10, 4))
			' Second field is one decimal digit at offset LOGA_POINTER_SIZE; third is one decimal
			' digit at index 17.
			m_Notice(1) = CInt(readVal.Substring(LOGA_POINTER_SIZE, 1))
			m_Notice(2) = CInt(readVal.Substring(17, 1))
			
			
			NoticeRead = 0
			
		Catch ex As Exception
			
			NoticeRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' dat must hold at least three elements: dat(0) is sent as hex padded to four digits and the
	''' other two in decimal, so {300, 1, 0} becomes "012C,1,0".
	''' </summary>
	Public Function NoticeWrite(ByVal dat() As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "MR"
			Dim action As String = "W"
			Dim value As String = ""
			value = Hex(dat(0)).PadLeft(4, "0"c) & "," & CStr(dat(1)) & "," & CStr(dat(2))
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					NoticeWrite = ret
					Exit Function
				End If
				' The whole formatted string, commas included, must come back unchanged from index
				' 10, so for "012C,1,0" eight characters are compared.
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					NoticeWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			' Cache is refilled from the echoed reply with the same offsets NoticeRead uses.
			m_Notice(0) = CInt("&H" & readVal.Substring(10, 4))
			m_Notice(1) = CInt(readVal.Substring(LOGA_POINTER_SIZE, 1))
			m_Notice(2) = CInt(readVal.Substring(17, 1))
			
			NoticeWrite = 0
			
		Catch ex As Exception
			
			NoticeWrite = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' Reads the four BU fields into m_BumpCond; unlike most methods here, an exception is also
	''' written to g_AppLog with its stack trace before -9 is returned.
	''' </summary>
	Public Function BumpCondRead() As Integer
		Try
			
			' Reset before sending, as in the other Read methods, so a failure does not leave the
			' previous conditions.
			m_BumpCond = Nothing
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BU"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				BumpCondRead = ret
				Exit Function
			End If
			
			With m_BumpCond
				' Reply layout from index 10 is two hex digits at 10, 13 and 16 with separators at
				' 12, 15 and 18, then a decimal digit at 19; "1E,05,0A,1" gives 30, 5, 10 and 1.
				.BumpTime = CInt("&H" & readVal.Substring(10, 2).Trim)
				.threshold = CInt("&H" & readVal.Substring(13, 2).Trim)
				.BumpFailCalTime = CInt("&H" & readVal.Substring(16, 2).Trim)
				.BumpFailCal = CInt(readVal.Substring(19, 1).Trim)
			End With
			
			
			BumpCondRead = 0
			
		Catch ex As Exception
			
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			
			BumpCondRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' Sends the four conditions once and caches the reply; there is no echo comparison or retry
	''' loop, so whatever the device returns is parsed as the new state.
	''' </summary>
	Public Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
		Try
			
			m_BumpCond = Nothing
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "BU"
			Dim action As String = "W"
			Dim value As String = ""
			' Each of the first three values becomes at least two hex digits, so BumpTime 30,
			' threshold 5, BumpFailCalTime 10 and BumpFailCal 1 give "1E,05,0A,1"; this fits the
			' parse offsets below only while each value is at most 255.
			value = Hex(BumpTime).PadLeft(2, "0"c) & "," & Hex(threshold).PadLeft(2, "0"c) & "," & Hex(BumpFailCalTime).PadLeft(2, "0"c) & "," & CStr(BumpFailCal)
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				BumpCondWrite = ret
				Exit Function
			End If
			
			With m_BumpCond
				.BumpTime = CInt("&H" & readVal.Substring(10, 2).Trim)
				.threshold = CInt("&H" & readVal.Substring(13, 2).Trim)
				.BumpFailCalTime = CInt("&H" & readVal.Substring(16, 2).Trim)
				.BumpFailCal = CInt(readVal.Substring(19, 1).Trim)
			End With
			
			
			BumpCondWrite = 0
			
		Catch ex As Exception
			
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			
			BumpCondWrite = -9
			
		End Try
		
	End Function
	
    ''' <summary>
    ''' Last U7 value, held as a Short and set by AnyTimeIrDARead or AnyTimeIrDAWrite.
    ''' </summary>
    Public ReadOnly Property AnyTimeIrDA() As Short
        Get
            AnyTimeIrDA = m_AnyTimeIrDA
        End Get
    End Property

    ''' <summary>
    ''' Parses one decimal digit at index 10 with no ACK check, so a non-digit reply ends in -9 with
    ''' the cache at 0.
    ''' </summary>
    Public Function AnyTimeIrDARead() As Integer
        Try

            m_AnyTimeIrDA = 0


            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "U7"
            Dim action As String = "R"
            Dim value As String = ""
            Dim readVal As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
            If ret <> 0 Then
                AnyTimeIrDARead = ret
                Exit Function
            End If

            m_AnyTimeIrDA = CShort(readVal.Substring(10, 1))

            AnyTimeIrDARead = 0

        Catch ex As Exception

            AnyTimeIrDARead = -9

        End Try

    End Function

    ''' <summary>
    ''' Same echo-and-retry write as the others, using command U7; the echoed digit is converted
    ''' with CInt and stored in the Short field.
    ''' </summary>
    Public Function AnyTimeIrDAWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "U7"
            Dim action As String = "W"
            Dim value As String = CStr(isOn)
            Dim readVal As String = ""
            Dim Retry As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
                If ret <> 0 Then
                    AnyTimeIrDAWrite = ret
                    Exit Function
                End If
                If value = readVal.Substring(10, value.Length) Then
                    Exit Do
                End If
                If Retry > g_Setting.MaxRetry Then
                    AnyTimeIrDAWrite = -5
                    Exit Function
                End If
                Retry = Retry + 1
            Loop


            m_AnyTimeIrDA = CInt(readVal.Substring(10, 1))

            AnyTimeIrDAWrite = 0

        Catch ex As Exception

            AnyTimeIrDAWrite = -9

        End Try

    End Function


    ''' <summary>
    ''' Overrides the BaseDevice member; reads the XI digit into m_IDVisibleOnOff.Read, with no ACK
    ''' check.
    ''' </summary>
    Public Overrides Function IDVisibleOnOffRead() As Integer
        Try

            m_IDVisibleOnOff.Read = 0


            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "XI"
            Dim action As String = "R"
            Dim value As String = ""
            Dim readVal As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
            If ret <> 0 Then
                IDVisibleOnOffRead = ret
                Exit Function
            End If

            m_IDVisibleOnOff.Read = CInt(readVal.Substring(10, 1))

            IDVisibleOnOffRead = 0

        Catch ex As Exception

            IDVisibleOnOffRead = -9

        End Try

    End Function

    ''' <summary>
    ''' Overrides the BaseDevice member with the XI echo-and-retry write; the cache takes the echoed
    ''' first digit.
    ''' </summary>
    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "XI"
            Dim action As String = "W"
            Dim value As String = CStr(isOn)
            Dim readVal As String = ""
            Dim Retry As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
                If ret <> 0 Then
                    IDVisibleOnOffWrite = ret
                    Exit Function
                End If
                If value = readVal.Substring(10, value.Length) Then
                    Exit Do
                End If
                If Retry > g_Setting.MaxRetry Then
                    IDVisibleOnOffWrite = -5
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            m_IDVisibleOnOff.Read = CInt(readVal.Substring(10, 1))

            IDVisibleOnOffWrite = 0

        Catch ex As Exception

            IDVisibleOnOffWrite = -9

        End Try

    End Function

    ''' <summary>
    ''' Overrides the BaseDevice member; reads the XL digit, and a non-digit reply ends in -9 with
    ''' Read at 0.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        Try

            m_LaunchBreakOnOff.Read = 0


            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "XL"
            Dim action As String = "R"
            Dim value As String = ""
            Dim readVal As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
            If ret <> 0 Then
                LaunchBreakOnOffRead = ret
                Exit Function
            End If

            m_LaunchBreakOnOff.Read = CInt(readVal.Substring(10, 1))


            LaunchBreakOnOffRead = 0

        Catch ex As Exception

            LaunchBreakOnOffRead = -9

        End Try

    End Function

    ''' <summary>
    ''' Overrides the BaseDevice member with the XL echo-and-retry write; the cache reflects the
    ''' echo, not isOn.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "XL"
            Dim action As String = "W"
            Dim value As String = CStr(isOn)
            Dim readVal As String = ""
            Dim Retry As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
                If ret <> 0 Then
                    LaunchBreakOnOffWrite = ret
                    Exit Function
                End If
                If value = readVal.Substring(10, value.Length) Then
                    Exit Do
                End If
                If Retry > g_Setting.MaxRetry Then
                    LaunchBreakOnOffWrite = -5
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            m_LaunchBreakOnOff.Read = CInt(readVal.Substring(10, 1))

            LaunchBreakOnOffWrite = 0

        Catch ex As Exception

            LaunchBreakOnOffWrite = -9

        End Try

    End Function

	''' <summary>
	''' Last JZ value, refreshed only by KeySoundRead or KeySoundWrite.
	''' </summary>
	Public ReadOnly Property KeySound() As BaseCommunication.StructureCommandResponse4
		Get
			KeySound = m_KeySound
		End Get
	End Property
	
	
	''' <summary>
	''' Single-digit JZ read with no ACK check.
	''' </summary>
	Public Function KeySoundRead() As Integer
		Try
			
			m_KeySound.Read = 0
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "JZ"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				KeySoundRead = ret
				Exit Function
			End If
			
			m_KeySound.Read = CInt(readVal.Substring(10, 1))
			
			KeySoundRead = 0
			
		Catch ex As Exception
			
			KeySoundRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' JZ echo-and-retry write; OnOff is sent in decimal and the echoed first digit is cached.
	''' </summary>
	Public Function KeySoundWrite(ByVal OnOff As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "JZ"
			Dim action As String = "W"
			Dim value As String = CStr(OnOff)
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					KeySoundWrite = ret
					Exit Function
				End If
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					KeySoundWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			m_KeySound.Read = CInt(readVal.Substring(10, 1))
			
			KeySoundWrite = 0
			
		Catch ex As Exception
			
			KeySoundWrite = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' Last U8 value, refreshed only by DispSettingRead or DispSettingWrite.
	''' </summary>
	Public ReadOnly Property DispSetting() As BaseCommunication.StructureCommandResponse4
		Get
			DispSetting = m_DispSetting
		End Get
	End Property
	
	
	''' <summary>
	''' Single-digit U8 read with no ACK check; Read stays 0 on any failure.
	''' </summary>
	Public Function DispSettingRead() As Integer
		Try
			
			m_DispSetting.Read = 0
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "U8"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				DispSettingRead = ret
				Exit Function
			End If
			
			m_DispSetting.Read = CInt(readVal.Substring(10, 1))
			
			DispSettingRead = 0
			
		Catch ex As Exception
			
			DispSettingRead = -9
			
		End Try
		
	End Function
	
	''' <summary>
	''' U8 echo-and-retry write; returns -5 if the echo never matches within MaxRetry + 1 sends.
	''' </summary>
	Public Function DispSettingWrite(ByVal OnOff As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "U8"
			Dim action As String = "W"
			Dim value As String = CStr(OnOff)
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					DispSettingWrite = ret
					Exit Function
				End If
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					DispSettingWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			m_DispSetting.Read = CInt(readVal.Substring(10, 1))
			
			DispSettingWrite = 0
			
		Catch ex As Exception
			
			DispSettingWrite = -9
			
		End Try
		
	End Function
	
	
	
    ''' <summary>
    ''' Overrides the BaseDevice member; reads the SJ digit.
    ''' </summary>
    Public Overrides Function AutoZeroRead() As Integer
        Try


            m_AutoZero.Read = 0


            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "SJ"
            Dim action As String = "R"
            Dim value As String = ""
            Dim readVal As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
            If ret <> 0 Then
                AutoZeroRead = ret
                Exit Function
            End If

            ' The digit is converted only when IsNumericComma accepts it; otherwise Read keeps the
            ' 0 set above and the method still returns 0.
            If IsNumericComma(readVal.Substring(10, 1)) Then
                m_AutoZero.Read = CInt(readVal.Substring(10, 1))
            End If

            AutoZeroRead = 0

        Catch ex As Exception

            AutoZeroRead = -9

        End Try

    End Function

    ''' <summary>
    ''' Overrides the BaseDevice member with the SJ echo-and-retry write; the write does not apply
    ''' the IsNumericComma check.
    ''' </summary>
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdID As String = "SJ"
            Dim action As String = "W"
            Dim value As String = CStr(AutoZero)
            Dim readVal As String = ""
            Dim Retry As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
                If ret <> 0 Then
                    AutoZeroWrite = ret
                    Exit Function
                End If
                If value = readVal.Substring(10, value.Length) Then
                    Exit Do
                End If
                If Retry > g_Setting.MaxRetry Then
                    AutoZeroWrite = -5
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            m_AutoZero.Read = CInt(readVal.Substring(10, 1))

            AutoZeroWrite = 0

        Catch ex As Exception

            AutoZeroWrite = -9

        End Try

    End Function
	
	
	
	''' <summary>
	''' Overrides the BaseDevice member; the SG value is one hex digit at index 10, so "A" gives 10.
	''' </summary>
	Public Overrides Function DemandZeroRead() As Integer
		Try
			
			m_DemandZero = 0
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "SG"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				DemandZeroRead = ret
				Exit Function
			End If
			
			m_DemandZero = CInt("&H" & readVal.Substring(10, 1))
			
			DemandZeroRead = 0
			
		Catch ex As Exception
			
			DemandZeroRead = -9
			
		End Try
		
	End Function
	
	
	''' <summary>
	''' The value is sent in hex without padding, so 10 becomes "A"; the echo is compared over the
	''' full hex length, but only its first digit is cached.
	''' </summary>
	Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
		Try
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "SG"
			Dim action As String = "W"
			Dim value As String = CStr(Hex(DemandZero))
			Dim readVal As String = ""
			Dim Retry As Integer = 1
			Do 
				Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
				If ret <> 0 Then
					DemandZeroWrite = ret
					Exit Function
				End If
				If value = readVal.Substring(10, value.Length) Then
					Exit Do
				End If
				If Retry > g_Setting.MaxRetry Then
					DemandZeroWrite = -5
					Exit Function
				End If
				Retry = Retry + 1
			Loop 
			
			m_DemandZero = CInt("&H" & readVal.Substring(10, 1))
			
			DemandZeroWrite = 0
			
		Catch ex As Exception
			
			DemandZeroWrite = -9
			
		End Try
		
	End Function
	
	
	
	
	''' <summary>
	''' typ 0 or 1 selects one of the two OI values; -1 means the last read did not complete.
	''' </summary>
	Public ReadOnly Property InitialGo(ByVal typ As Integer) As Short
		Get
			InitialGo = m_OI(typ)
		End Get
	End Property
	
	Public Function InitialGoRead() As Integer
		Try
			
			' Here -1, not 0, marks a failed or unfinished read, so a caller can tell it from a
			' stored 0.
			m_OI(0) = -1
			m_OI(1) = -1
			
			
			m_CommTimeOut = g_Setting.TimeOutA
			
			Dim cmdID As String = "OI"
			Dim action As String = "R"
			Dim value As String = ""
			Dim readVal As String = ""
			Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdID, action, value, EOT, readVal, 10, "02")
			If ret <> 0 Then
				InitialGoRead = ret
				Exit Function
			End If
			
			' Two single decimal digits at indices 10 and 12, so a reply holding "1,0" from index
			' 10 gives 1 and 0.
			m_OI(0) = CShort(readVal.Substring(10, 1))
			m_OI(1) = CShort(readVal.Substring(12, 1))
			
			InitialGoRead = 0
			
		Catch ex As Exception
			
			InitialGoRead = -9
			
		End Try
		
	End Function
	
End Class
