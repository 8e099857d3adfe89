' Reads and writes a connected unit's calibration timing, network addressing, mail notification
' and network time settings over the shared command channel, and caches each result in the class's
' m_ fields. Every Read or Write sets m_CommTimeOut from g_Setting.TimeOutA, then passes a
' two-letter command with type "R" or "W" to MakeCmdStrAndSendCmdStr, with Chr(4) as the end
' character and "01" as the last argument. The reply's data starts at character offset 10. The
' public properties only get or set the cached fields and send nothing, so a Read must succeed
' before they reflect the device. The methods return 0 on success, the sender's nonzero code
' passed through, -8 for a mismatched mail selector, or -9 for any exception, including a reply
' too short or too malformed to parse.
Option Strict Off
Option Explicit On

Partial Public Class SDMBASE
    Inherits BaseCradle


    ''' <summary>
    ''' Fills the eight cached calibration values from one "SK" read and returns 0, or an error code
    ''' without parsing.
    ''' </summary>
    Friend Function CalSettingRead() As Integer
        Try
            ' Zeroing first means a failed send leaves all eight values at 0. An exception partway
            ' through parsing leaves the fields already parsed set and the rest at 0.
            m_CalibrationAirTime1 = 0
            m_CalibrationGasTime = 0
            m_CalibrationAirTime2 = 0
            m_CheckAlarmAfterCalibration = 0
            m_AutoCalPastDue = 0
            m_AutoCalibration = 0
            m_ManualCal = 0
            m_CO2ZeroType = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "SK"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                CalSettingRead = ReturnCode
                Exit Function
            End If

            ' The reply has three 3-digit fields at offsets 10, 14 and 18 and five
            ' single-character flags at 22, 24, 26, 28 and 30, each one character apart. This
            ' matches the "ddd,ddd,ddd,d,d,d,d,d" parameter that CalSettingWrite builds. A
            ' non-numeric character makes CInt throw, which returns -9.
            m_CalibrationAirTime1 = CInt(ResponseDataStr.Substring(10, 3))
            m_CalibrationGasTime = CInt(ResponseDataStr.Substring(14, 3))
            m_CalibrationAirTime2 = CInt(ResponseDataStr.Substring(18, 3))
            m_CheckAlarmAfterCalibration = CInt(ResponseDataStr.Substring(22, 1))
            m_AutoCalPastDue = CInt(ResponseDataStr.Substring(24, 1))
            m_AutoCalibration = CInt(ResponseDataStr.Substring(26, 1))
            m_ManualCal = CInt(ResponseDataStr.Substring(28, 1))
            m_CO2ZeroType = CInt(ResponseDataStr.Substring(30, 1))
            CalSettingRead = 0

        Catch oExcept As Exception
            CalSettingRead = -9
        End Try
    End Function

    ''' <summary>
    ''' dat1 to dat8 map in order onto the same eight fields that CalSettingRead fills.
    ''' </summary>
    Friend Function CalSettingWrite(ByVal dat1 As Integer, ByVal dat2 As Integer, ByVal dat3 As Integer, ByVal dat4 As Integer, ByVal dat5 As Integer, ByVal dat6 As Integer, ByVal dat7 As Integer, ByVal dat8 As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "SK"
            Dim communicationType As String = "W"
            Dim commandParameter As String
            Const EndChar As String = Chr(4)
            ' Only the first three values are zero-padded to three digits. For example, 30, 120,
            ' 5, 1, 0, 1, 0, 2 becomes "030,120,005,1,0,1,0,2", and the read side takes each of
            ' the last five as one character.
            commandParameter = CStr(dat1).PadLeft(3, "0")
            commandParameter = commandParameter + "," + CStr(dat2).PadLeft(3, "0")
            commandParameter = commandParameter + "," + CStr(dat3).PadLeft(3, "0")
            commandParameter = commandParameter + "," + CStr(dat4)
            commandParameter = commandParameter + "," + CStr(dat5)
            commandParameter = commandParameter + "," + CStr(dat6)
            commandParameter = commandParameter + "," + CStr(dat7)
            commandParameter = commandParameter + "," + CStr(dat8)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                CalSettingWrite = ReturnCode
                Exit Function
            End If

            ' The cache takes the written values only when the character at offset 10 is Chr(6).
            ' Any other reply still returns 0 but leaves the cached values as they were.
            If ResponseDataStr.Substring(10, 1) = Chr(6) Then
                m_CalibrationAirTime1 = dat1
                m_CalibrationGasTime = dat2
                m_CalibrationAirTime2 = dat3
                m_CheckAlarmAfterCalibration = dat4
                m_AutoCalPastDue = dat5
                m_AutoCalibration = dat6
                m_ManualCal = dat7
                m_CO2ZeroType = dat8
            End If
            CalSettingWrite = 0

        Catch oExcept As Exception
            CalSettingWrite = -9
        End Try
    End Function


    ''' <summary>
    ''' Cached value only; IPaddressRead and IPaddressWrite set it, and setting it here sends
    ''' nothing to the device.
    ''' </summary>
    Public Property IPaddress() As String
        Get
            IPaddress = m_IPaddress
        End Get
        Set(ByVal Value As String)
            m_IPaddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the address with "IP" and stores the Cmd2Ip conversion of the reply's data portion.
    ''' </summary>
    Friend Function IPaddressRead() As Integer
        Try
            ' Cleared first, so any failure leaves the property returning Nothing rather than an
            ' older address.
            m_IPaddress = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "IP"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                IPaddressRead = ReturnCode
                Exit Function
            End If
            ' Mid is 1-based, so position 11 is the same offset 10 that the Substring calls use.
            ' The second Mid then drops the last four characters before the text goes to Cmd2Ip.
            ' If fewer than four characters remain, the length is negative, Mid throws and the
            ' method returns -9.
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_IPaddress = Cmd2Ip(ResponseDataStr)
            IPaddressRead = 0

        Catch oExcept As Exception
            IPaddressRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the address after Ip2Cmd conversion, then re-caches from the device's reply, so
    ''' m_IPaddress holds what the reply carries, not the data argument.
    ''' </summary>
    Friend Function IPaddressWrite(ByVal data As String) As Integer
        Try
            ' Cleared before sending, so a failed write leaves Nothing, neither the old address
            ' nor the requested one.
            m_IPaddress = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "IP"
            Dim communicationType As String = "W"
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, Ip2Cmd(data), EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                IPaddressWrite = ReturnCode
                Exit Function
            End If
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_IPaddress = Cmd2Ip(ResponseDataStr)
            IPaddressWrite = 0

        Catch oExcept As Exception
            IPaddressWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Cached subnet value only; SubnetmuskRead and SubnetmuskWrite set it without other device
    ''' traffic.
    ''' </summary>
    Public Property Subnetmusk() As String
        Get
            Subnetmusk = m_Subnetmusk
        End Get
        Set(ByVal Value As String)
            m_Subnetmusk = Value
        End Set
    End Property
    ''' <summary>
    ''' Same sequence as IPaddressRead, using the "SN" command and the m_Subnetmusk field.
    ''' </summary>
    Friend Function SubnetmuskRead() As Integer
        Try
            m_Subnetmusk = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "SN"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                SubnetmuskRead = ReturnCode
                Exit Function
            End If
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_Subnetmusk = Cmd2Ip(ResponseDataStr)
            SubnetmuskRead = 0

        Catch oExcept As Exception
            SubnetmuskRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as IPaddressWrite with "SN": the value is converted by Ip2Cmd, and the field
    ''' is cleared first and then re-cached from the reply.
    ''' </summary>
    Friend Function SubnetmuskWrite(ByVal data As String) As Integer
        Try
            m_Subnetmusk = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "SN"
            Dim communicationType As String = "W"
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, Ip2Cmd(data), EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                SubnetmuskWrite = ReturnCode
                Exit Function
            End If
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_Subnetmusk = Cmd2Ip(ResponseDataStr)
            SubnetmuskWrite = 0

        Catch oExcept As Exception
            SubnetmuskWrite = -9
        End Try
    End Function


    ''' <summary>
    ''' Cached gateway value only; the GW Read and Write methods fill it.
    ''' </summary>
    Public Property DefaultGateway() As String
        Get
            DefaultGateway = m_DefaultGateway
        End Get
        Set(ByVal Value As String)
            m_DefaultGateway = Value
        End Set
    End Property
    ''' <summary>
    ''' Same sequence as IPaddressRead, using the "GW" command and the m_DefaultGateway field.
    ''' </summary>
    Friend Function DefaultGatewayRead() As Integer
        Try
            m_DefaultGateway = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "GW"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                DefaultGatewayRead = ReturnCode
                Exit Function
            End If
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_DefaultGateway = Cmd2Ip(ResponseDataStr)
            DefaultGatewayRead = 0

        Catch oExcept As Exception
            DefaultGatewayRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as IPaddressWrite with "GW"; on any failure m_DefaultGateway is left as
    ''' Nothing.
    ''' </summary>
    Friend Function DefaultGatewayWrite(ByVal data As String) As Integer
        Try
            m_DefaultGateway = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "GW"
            Dim communicationType As String = "W"
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, Ip2Cmd(data), EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                DefaultGatewayWrite = ReturnCode
                Exit Function
            End If
            ResponseDataStr = Mid(ResponseDataStr, 11)
            ResponseDataStr = Mid(ResponseDataStr, 1, Len(ResponseDataStr) - 4)
            m_DefaultGateway = Cmd2Ip(ResponseDataStr)
            DefaultGatewayWrite = 0

        Catch oExcept As Exception
            DefaultGatewayWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Cached DHCP flag; 0 after a failed DHCPRead or DHCPWrite, because both reset it before
    ''' sending.
    ''' </summary>
    Public Property DHCP() As Integer
        Get
            DHCP = m_DHCP
        End Get
        Set(ByVal Value As Integer)
            m_DHCP = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the "DH" flag as the single character at offset 10; a non-digit there throws and gives
    ''' -9.
    ''' </summary>
    Friend Function DHCPRead() As Integer
        Try
            m_DHCP = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "DH"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                DHCPRead = ReturnCode
                Exit Function
            End If
            m_DHCP = CInt(ResponseDataStr.Substring(10, 1))
            DHCPRead = 0

        Catch oExcept As Exception
            DHCPRead = -9
        End Try
    End Function

    Friend Function DHCPWrite(ByVal data As Integer) As Integer
        Try
            m_DHCP = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "DH"
            Dim communicationType As String = "W"
            ' Sent as plain CStr text with no padding, so 1 goes out as "1". The reply is read
            ' back as one character only.
            Dim commandParameter As String = CStr(data)
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                DHCPWrite = ReturnCode
                Exit Function
            End If
            ' The cache comes from the reply, not from the data argument.
            m_DHCP = CInt(ResponseDataStr.Substring(10, 1))
            DHCPWrite = 0

        Catch oExcept As Exception
            DHCPWrite = -9
        End Try
    End Function

    Public Property MACaddress() As String
        Get
            MACaddress = m_MACaddress
        End Get
        Set(ByVal Value As String)
            m_MACaddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes exactly 17 characters from offset 10. A shorter reply makes Substring throw, giving -9
    ''' with m_MACaddress left as Nothing.
    ''' </summary>
    Friend Function MACaddressRead() As Integer
        Try
            m_MACaddress = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "MA"
            Dim communicationType As String = "R"
            Dim commandParameter As String = ""
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, commandParameter, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                MACaddressRead = ReturnCode
                Exit Function
            End If
            m_MACaddress = ResponseDataStr.Substring(10, 17)
            MACaddressRead = 0

        Catch oExcept As Exception
            MACaddressRead = -9
        End Try
    End Function

    Friend Function MACaddressWrite(ByVal data As String) As Integer
        Try
            m_MACaddress = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim command As String = "MA"
            Dim communicationType As String = "W"
            Const EndChar As String = Chr(4)
            Dim ResponseDataStr As String = ""
            Dim ReturnCode As Integer
            ' Unlike the IP, subnet and gateway writes, the text is sent as given, with no Ip2Cmd
            ' conversion.
            ReturnCode = MakeCmdStrAndSendCmdStr(command, communicationType, data, EndChar, ResponseDataStr, "01")
            If ReturnCode <> 0 Then
                MACaddressWrite = ReturnCode
                Exit Function
            End If
            m_MACaddress = ResponseDataStr.Substring(10, 17)
            MACaddressWrite = 0

        Catch oExcept As Exception
            MACaddressWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Cached sender and recipient addresses; each Read or Write call updates only one of the two
    ''' fields.
    ''' </summary>
    Public Property MailFromTo() As BaseCommunication.StructureCommandResponse52
        Get
            MailFromTo = m_MailFromTo
        End Get
        Set(ByVal Value As BaseCommunication.StructureCommandResponse52)
            m_MailFromTo = Value
        End Set
    End Property
    ''' <summary>
    ''' isTo selects the parameter "01" for SendTo or "00" for SendFrom. To fill both fields, call
    ''' this twice.
    ''' </summary>
    Friend Function MailFromToRead(ByVal isTo As Boolean) As Integer
        Try
            Dim Commandtype As String
            Dim communicationType As String
            Dim CommandParameter As String
            m_CommTimeOut = g_Setting.TimeOutA
            Commandtype = "X1"
            communicationType = "R"
            'UPGRADE_WARNING: Couldn't resolve default property of object IIf(). クリックしてヘルプを表示してください。
            CommandParameter = IIf(isTo, "01", "00")
            Dim RecvStr As String = ""
            Dim ErrorCode As Integer
            ErrorCode = MakeCmdStrAndSendCmdStr(Commandtype, communicationType, CommandParameter, Chr(4), RecvStr, "01")
            If ErrorCode <> 0 Then
                MailFromToRead = ErrorCode
                Exit Function
            End If
            ' The device must echo the same selector at offsets 10 to 11. If it does not, -8 is
            ' returned and neither cached field changes.
            If CommandParameter <> RecvStr.Substring(10, 2) Then
                MailFromToRead = -8
                Exit Function
            End If

            If RecvStr.Substring(10, 2) = "00" Then
                ' The address field is 128 characters starting at offset 13, after the selector
                ' and one separator. Trim removes the padding.
                m_MailFromTo.SendFrom = Trim(RecvStr.Substring(13, 128))
            Else
                m_MailFromTo.SendTo = Trim(RecvStr.Substring(13, 128))
            End If

            MailFromToRead = 0
        Catch oExcept As Exception
            MailFromToRead = -9
        End Try
    End Function

    Friend Function MailFromToWrite(ByVal isTo As Boolean, ByVal address As String) As Integer
        Try
            Dim Commandtype As String
            Dim communicationType As String
            Dim CommandParameter As String
            m_CommTimeOut = g_Setting.TimeOutA
            Commandtype = "X1"
            ' The parameter is the selector, a comma, and the address padded with spaces to 128
            ' characters. For example, isTo False and "abc" gives "00," then "abc" and 125 spaces.
            ' PadRight does not shorten a longer address.
            communicationType = "W"
            'UPGRADE_WARNING: Couldn't resolve default property of object IIf(). クリックしてヘルプを表示してください。
            CommandParameter = IIf(isTo, "01", "00") & "," & address.PadRight(128)
            Dim RecvStr As String = ""
            Dim ErrorCode As Integer
            ErrorCode = MakeCmdStrAndSendCmdStr(Commandtype, communicationType, CommandParameter, Chr(4), RecvStr, "01")
            If ErrorCode <> 0 Then
                MailFromToWrite = ErrorCode
                Exit Function
            End If

            ' There is no selector echo check here, and no Trim, so the cached value keeps its
            ' padding, unlike after MailFromToRead.
            If RecvStr.Substring(10, 2) = "00" Then
                m_MailFromTo.SendFrom = RecvStr.Substring(13, 128)
            Else
                m_MailFromTo.SendTo = RecvStr.Substring(13, 128)
            End If

            MailFromToWrite = 0
        Catch oExcept As Exception
            MailFromToWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Cached mail notification settings, filled by MailSettingRead or MailSettingWrite.
    ''' </summary>
    Public Property MailSetting() As BaseCommunication.StructureCommandResponse51
        Get
            MailSetting = m_MailSetting
        End Get
        Set(ByVal Value As BaseCommunication.StructureCommandResponse51)
            m_MailSetting = Value
        End Set
    End Property
    ''' <summary>
    ''' Parses a four-digit flag word, then a comma list holding the server octets and the time
    ''' zone.
    ''' </summary>
    Friend Function MailSettingRead() As Integer
        Try
            Dim Commandtype As String
            Dim communicationType As String
            Dim CommandParameter As String
            m_CommTimeOut = g_Setting.TimeOutA
            Commandtype = "XR"
            communicationType = "R"
            CommandParameter = ""
            Dim RecvStr As String = ""
            Dim ErrorCode As Integer
            ErrorCode = MakeCmdStrAndSendCmdStr(Commandtype, communicationType, CommandParameter, Chr(4), RecvStr, "01")
            If ErrorCode <> 0 Then
                MailSettingRead = ErrorCode
                Exit Function
            End If

            ' Bit value 1 sets SendMail and bit value 2 sets OnlyFail. For example, "0003" makes
            ' both True, and "0002" gives SendMail False with OnlyFail True.
            Dim iret As Integer = CInt(RecvStr.Substring(10, 4))
            m_MailSetting.SendMail = IIf((iret And 1) = 1, True, False)
            m_MailSetting.OnlyFail = IIf((iret And 2) = 2, True, False)
            ' Fields start at offset 15, after the flag word and a comma: four octets, then the
            ' time zone. Val drops leading zeros, so "010" becomes 10 in the rebuilt dotted text.
            Dim sw As Array = Split(RecvStr.Substring(15), ",")
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(0). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(1). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(2). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(3). クリックしてヘルプを表示してください。
            m_MailSetting.ServerIP = Val(sw(0)) & "." & Val(sw(1)) & "." & Val(sw(2)) & "." & Val(sw(3))
            ' Only the first five characters of the fifth field are kept. A reply with fewer than
            ' five fields throws and returns -9.
            m_MailSetting.TimeZone = Mid(sw(4).ToString(), 1, 5)
            MailSettingRead = 0
        Catch oExcept As Exception
            MailSettingRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Encodes the flags and server address, sends "XR" "W", and then re-caches all four fields
    ''' from the reply rather than from the argument.
    ''' </summary>
    Friend Function MailSettingWrite(ByVal MailSetting As BaseCommunication.StructureCommandResponse51) As Integer
        Try
            Dim Commandtype As String
            Dim communicationType As String
            Dim CommandParameter As String
            m_CommTimeOut = g_Setting.TimeOutA
            Commandtype = "XR"
            communicationType = "W"
            Dim RecvStr As String = ""
            Dim ErrorCode As Integer

            Dim ipaddr As String = Ip2Cmd(MailSetting.ServerIP)
            Dim iret As Integer = 0
            ' OnlyFail is encoded only when SendMail is True, so iret is 0, 1 or 3. A setting with
            ' SendMail False and OnlyFail True goes out as "0000".
            If MailSetting.SendMail = True Then
                iret = 1
                If MailSetting.OnlyFail Then
                    iret += 2
                End If
            Else
                iret = 0
            End If
            ' For example, SendMail True and OnlyFail False gives "0001," followed by the Ip2Cmd
            ' text, a comma and the TimeZone. TimeZone is sent as is, neither padded nor cut.
            CommandParameter = CStr(iret).PadLeft(4, "0") + "," + ipaddr + "," + MailSetting.TimeZone
            ErrorCode = MakeCmdStrAndSendCmdStr(Commandtype, communicationType, CommandParameter, Chr(4), RecvStr, "01")
            If ErrorCode <> 0 Then
                MailSettingWrite = ErrorCode
                Exit Function
            End If

            ' The reply is parsed with the same layout as in MailSettingRead, so after success the
            ' cache shows what the device reports.
            iret = CInt(RecvStr.Substring(10, 4))
            m_MailSetting.SendMail = IIf((iret And 1) = 1, True, False)
            m_MailSetting.OnlyFail = IIf((iret And 2) = 2, True, False)
            Dim sw As Array = Split(RecvStr.Substring(15), ",")
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(0). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(1). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(2). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(3). クリックしてヘルプを表示してください。
            m_MailSetting.ServerIP = Val(sw(0)) & "." & Val(sw(1)) & "." & Val(sw(2)) & "." & Val(sw(3))
            m_MailSetting.TimeZone = Mid(sw(4).ToString(), 1, 5)
            MailSettingWrite = 0
        Catch oExcept As Exception
            MailSettingWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Cached network time settings, filled by NetTimeSettingRead.
    ''' </summary>
    Public Property NetTimeSetting() As BaseCommunication.StructureCommandResponse50
        Get
            NetTimeSetting = m_NetTimeSetting
        End Get
        Set(ByVal Value As BaseCommunication.StructureCommandResponse50)
            m_NetTimeSetting = Value
        End Set
    End Property
    ''' <summary>
    ''' Parses an enable flag followed by a comma list of server octets, time zone, hour and minute.
    ''' </summary>
    Friend Function NetTimeSettingRead() As Integer
        Try
            Dim Commandtype As String
            Dim communicationType As String
            Dim CommandParameter As String
            m_CommTimeOut = g_Setting.TimeOutA
            Commandtype = "WN"
            communicationType = "R"
            CommandParameter = ""
            Dim RecvStr As String = ""
            Dim ErrorCode As Integer
            ErrorCode = MakeCmdStrAndSendCmdStr(Commandtype, communicationType, CommandParameter, Chr(4), RecvStr, "01")
            If ErrorCode <> 0 Then
                NetTimeSettingRead = ErrorCode
                Exit Function
            End If
            'UPGRADE_WARNING: Couldn't resolve default property of object IIf(). クリックしてヘルプを表示してください。
            m_NetTimeSetting.Enabled = IIf(RecvStr.Substring(10, 1) = "0", False, True)
            ' Enabled is False only when the character at offset 10 is "0"; any other character
            ' gives True. The list starts at offset 12: four octets joined via Val, then the time
            ' zone cut to five characters.
            Dim sw As Array = Split(RecvStr.Substring(12), ",")
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(0). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(1). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(2). クリックしてヘルプを表示してください。
            'UPGRADE_WARNING: Couldn't resolve default property of object sw(3). クリックしてヘルプを表示してください。
            m_NetTimeSetting.ServerIP = Val(sw(0)) & "." & Val(sw(1)) & "." & Val(sw(2)) & "." & Val(sw(3))
            m_NetTimeSetting.TimeZone = Mid(sw(4).ToString(), 1, 5)
            ' Hour converts the whole sixth field, while minute keeps only the first two
            ' characters of the seventh. Any later text is ignored. A missing field or non-numeric
            ' hour throws and gives -9, and fields assigned earlier in this call keep their new
            ' values.
            m_NetTimeSetting.hour = CInt(sw(5))
            m_NetTimeSetting.min = CInt(Mid(sw(6).ToString(), 1, 2))
            NetTimeSettingRead = 0
        Catch oExcept As Exception
            NetTimeSettingRead = -9
        End Try
    End Function

End Class
