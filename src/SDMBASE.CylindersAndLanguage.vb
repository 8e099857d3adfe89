' Reads and writes device settings over a text command protocol: network time, per-cylinder
' records, per-cylinder gas entries, display language, the Chinese and time-adjust switches,
' temperature and humidity, photo sensor count and contrast. Each exchange method first sets
' m_CommTimeOut from g_Setting.TimeOutA. It then builds a two-letter command, an instruction
' letter and a data string, and passes them to MakeCmdStrAndSendCmdStr, which fills the reply into
' strTmp. A nonzero result from that call is returned unchanged, any exception becomes -9, and 0
' means the reply was parsed into the class's m_ fields. The public properties only expose or
' replace those cached fields and never talk to the device, so a Read call has to come first for
' them to hold device values.
Option Strict Off
Option Explicit On

Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Sends the enable flag, server address, time zone and two-digit hour and minute. It then
    ''' refreshes m_NetTimeSetting from the device's reply rather than from Setting. For example,
    ''' Enabled true, hour 7 and min 5 send "1,&lt;ip&gt;,&lt;zone&gt;,07,05".
    ''' </summary>
    Friend Function NetTimeSettingWrite(ByVal Setting As BaseCommunication.StructureCommandResponse50) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary As Array
        Dim lngPos As Integer
        Try
            Dim IPstr As String
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "WN"
            strCmdI = "W"
            IPstr = Ip2Cmd(Setting.ServerIP)
            strDat = IIf(Setting.Enabled, "1", "0") & "," & IPstr & "," & Setting.TimeZone & "," & CStr(Setting.hour).PadLeft(2, "0"c) & "," & CStr(Setting.min).PadLeft(2, "0"c)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            ' MakeCmdStrAndSendCmdStr gives 0 on success; any other code counts as true here and
            ' goes straight back to the caller, leaving the cache untouched.
            If lngPos Then NetTimeSettingWrite = lngPos : Exit Function
            With m_NetTimeSetting
                ' The reply is read at fixed offsets: the character at index 10 is the enable flag
                ' and the comma list starts at index 12. A reply shorter than that throws and
                ' yields -9.
                .Enabled = IIf(strTmp.Substring(10, 1) = "0", False, True)
                datary = Split(strTmp.Substring(12), ",")
                ' Val drops leading zeros in each octet, so fields 192,168,001,010 rebuild as
                ' 192.168.1.10.
                .ServerIP = Val(datary(0)) & "." & Val(datary(1)) & "." & Val(datary(2)) & "." & Val(datary(3))
                .TimeZone = Mid(datary(4).ToString, 1, 5)
                .hour = datary(5)
                ' Only the first two characters of the last field are kept, so anything after the
                ' minutes in that field is dropped.
                .min = datary(6).substring(0, 2)
            End With
            NetTimeSettingWrite = 0
        Catch ex As Exception
            NetTimeSettingWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Default indexed property over the cached cylinder array; it indexes m_Cylinder directly,
    ''' without the minus one that CylinderRead and CylinderWrite apply to idx.
    ''' </summary>
    Default Public Property Cylinder(ByVal idx As Integer) As StructureCylinder
        Get
            Cylinder = m_Cylinder(idx)
        End Get
        Set(ByVal Value As StructureCylinder)
            m_Cylinder(idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads cylinder record idx, sent as a two-digit number (3 becomes "03"), and stores the
    ''' reply's fields in m_Cylinder(idx - 1), so idx is one-based here.
    ''' </summary>
    Friend Function CylinderRead(ByVal idx As Integer) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CY"
            strCmdI = "R"
            strDat = CStr(idx).PadLeft(2, "0"c)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderRead = lngPos : Exit Function
            ' The last four characters of the reply are cut before splitting, and fields 0 to 2 of
            ' the result are skipped. The record needs at least 18 fields, or the indexing throws
            ' and the method returns -9.
            strTmp = Mid(strTmp, 1, Len(strTmp) - 4)
            datary = Split(strTmp, ",")
            With m_Cylinder(idx - 1)
                .CylinderName = datary(3)
                .PNo = datary(4)
                .SNo = datary(5)
                ' The date field holds seven digits after an implied leading 2: "0240315" becomes
                ' "2024/03/15".
                .YYYMMDD = "2" & Mid(datary(6), 1, 3) & "/" & Mid(datary(6), 4, 2) & "/" & Mid(datary(6), 6, 2)
                ' Flags are True only for "1"; any other text, including an empty field, gives
                ' False.
                .valid = IIf(datary(7) = "1", True, False)
                .RealGas = IIf(datary(8) = "1", True, False)
                .AirFlush = datary(9)
                .AirPurge = datary(10)
                .BumpGasSuction = datary(11)
                .CalGasSuction = datary(12)
                .GasRetentionSuction = datary(13)
                .GasResidenceTime = datary(14)
                .SH = IIf(datary(15) = "1", True, False)
                .SHupperlimit = datary(16)
                .SHunderlimit = datary(17)
            End With
            CylinderRead = 0
        Catch ex As Exception
            CylinderRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the same CY data string as CylinderWrite, but with instruction Y. It returns 0
    ''' whenever the exchange succeeds and does not update m_Cylinder.
    ''' </summary>
    Friend Function CylinderWriteY(ByVal idx As Integer, ByVal cylinder As String) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CY"
            strCmdI = "Y"
            ' cylinder is the record's comma list, appended after the two-digit index.
            strDat = CStr(idx).PadLeft(2, "0"c) & "," & cylinder
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderWriteY = lngPos : Exit Function
            If ChrW(6) = strTmp.Substring(13, 1) Then
                datary = Split(strCmd & "," & strCmdI & "," & strDat, ",")
            End If
            CylinderWriteY = 0
        Catch ex As Exception
            CylinderWriteY = -9
        End Try
    End Function

    ''' <summary>
    ''' Writes cylinder record idx. When the device acknowledges, the sent values are copied into
    ''' m_Cylinder(idx - 1), so the cache matches without a read-back.
    ''' </summary>
    Friend Function CylinderWrite(ByVal idx As Integer, ByVal cylinder As String) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CY"
            strCmdI = "W"
            strDat = CStr(idx).PadLeft(2, "0"c) & "," & cylinder
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderWrite = lngPos : Exit Function
            ' ChrW(6) is the ASCII ACK character, expected at index 13 of the reply. Without it
            ' the method still returns 0 but leaves the cache unchanged.
            If ChrW(6) = strTmp.Substring(13, 1) Then
                ' Splitting the sent command gives "CY", "W", the index and then the cylinder
                ' fields, so positions 3 to 17 line up with those CylinderRead parses from a
                ' reply. If cylinder has fewer than 15 fields, the indexing throws and -9 is
                ' returned after the device has already accepted the write.
                datary = Split(strCmd & "," & strCmdI & "," & strDat, ",")
                With m_Cylinder(idx - 1)
                    .CylinderName = datary(3)
                    .PNo = datary(4)
                    .SNo = datary(5)
                    .YYYMMDD = "2" & Mid(datary(6), 1, 3) & "/" & Mid(datary(6), 4, 2) & "/" & Mid(datary(6), 6, 2)
                    .valid = IIf(datary(7) = "1", True, False)
                    .RealGas = IIf(datary(8) = "1", True, False)
                    .AirFlush = datary(9)
                    .AirPurge = datary(10)
                    .BumpGasSuction = datary(11)
                    .CalGasSuction = datary(12)
                    .GasRetentionSuction = datary(13)
                    .GasResidenceTime = datary(14)
                    .SH = IIf(datary(15) = "1", True, False)
                    .SHupperlimit = datary(16)
                    .SHunderlimit = datary(17)
                End With
            End If
            CylinderWrite = 0
        Catch ex As Exception
            CylinderWrite = -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the CY command with dat as the instruction and no data. It returns 9 when the reply's
    ''' character at index 10 is not ACK, and 0 when it is.
    ''' </summary>
    Friend Function CylinderCtrl(ByVal dat As String) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CY"
            strCmdI = dat
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderCtrl = lngPos : Exit Function
            CylinderCtrl = If(strTmp.Substring(10, 1) <> ChrW(6), 9, 0)
        Catch ex As Exception
            CylinderCtrl = -9
        End Try
    End Function

    ''' <summary>
    ''' Two-dimensional cache of gas entries, indexed by cylinder then gas, and read or replaced
    ''' with no index offset.
    ''' </summary>
    Public Property CylinderGas(ByVal cidx As Integer, ByVal gidx As Integer) As strCylinderGas
        Get
            CylinderGas = m_CylinderGas(cidx, gidx)
        End Get
        Set(ByVal Value As strCylinderGas)
            m_CylinderGas(cidx, gidx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Requests gas gidx of cylinder cidx, each sent as two digits. The cache slot comes from the
    ''' numbers echoed in reply fields 2 and 3, minus one, not from the arguments: an echo of
    ''' "03,02" fills m_CylinderGas(2, 1).
    ''' </summary>
    Friend Function CylinderGasRead(ByVal cidx As Integer, ByVal gidx As Integer) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CG"
            strCmdI = "R"
            strDat = CStr(cidx).PadLeft(2, "0"c) & "," & CStr(gidx).PadLeft(2, "0"c)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderGasRead = lngPos : Exit Function
            strTmp = Mid(strTmp, 1, Len(strTmp) - 4)
            datary = Split(strTmp, ",")
            With m_CylinderGas(CInt(datary(2)) - 1, CInt(datary(3)) - 1)
                .GasName = datary(4)
                .concentration = CSngComma(datary(5))
                .unit = UnitCase(datary(6))
                .allowance = datary(7)
            End With
            CylinderGasRead = 0
        Catch ex As Exception
            CylinderGasRead = -9
        End Try
    End Function
    ''' <summary>
    ''' Writes one gas entry. GasStr must supply name, concentration, unit and allowance, which
    ''' become fields 4 to 7 of the rebuilt list.
    ''' </summary>
    Friend Function CylinderGasWrite(ByVal cidx As Integer, ByVal gidx As Integer, ByVal GasStr As String) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CG"
            strCmdI = "W"
            strDat = CStr(cidx).PadLeft(2, "0"c) & "," & CStr(gidx).PadLeft(2, "0"c) & "," & GasStr
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then CylinderGasWrite = lngPos : Exit Function
            ' The acknowledgement is checked at index 16 rather than 13. On ACK the cache is
            ' filled from the sent string using the same slot rule as CylinderGasRead, so cidx 3
            ' and gidx 2 land in m_CylinderGas(2, 1).
            If ChrW(6) = strTmp.Substring(16, 1) Then
                strTmp = strCmd & "," & strCmdI & "," & strDat
                datary = Split(strTmp, ",")
                With m_CylinderGas(CInt(datary(2)) - 1, CInt(datary(3)) - 1)
                    .GasName = datary(4)
                    .concentration = CSngComma(datary(5))
                    .unit = UnitCase(datary(6))
                    .allowance = datary(7)
                End With
            End If
            CylinderGasWrite = 0
        Catch ex As Exception
            CylinderGasWrite = -9
        End Try
    End Function

    Public Property Language() As Integer
        Get
            Language = m_Language
        End Get
        Set(ByVal Value As Integer)
            m_Language = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the two-character language code at reply index 10. With Option Strict Off it converts
    ''' to Integer on assignment, so "03" becomes 3, and non-digits throw, giving -9.
    ''' </summary>
    Friend Function LanguageRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "EJ"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then LanguageRead = lngPos : Exit Function
            m_Language = strTmp.Substring(10, 2)
            LanguageRead = 0
        Catch ex As Exception
            LanguageRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Lang is padded to two digits (3 becomes "03"), and m_Language is then taken from the
    ''' device's reply, not from Lang.
    ''' </summary>
    Friend Function LanguageWrite(ByVal Lang As Integer) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "EJ"
            strCmdI = "W"
            strDat = CStr(Lang).PadLeft(2, "0"c)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then LanguageWrite = lngPos : Exit Function
            m_Language = strTmp.Substring(10, 2)
            LanguageWrite = 0
        Catch ex As Exception
            LanguageWrite = -9
        End Try
    End Function

    Public Property EnableChinese() As Boolean
        Get
            EnableChinese = m_EnableChinese
        End Get
        Set(ByVal Value As Boolean)
            m_EnableChinese = Value
        End Set
    End Property
    ''' <summary>
    ''' The character at index 10 is compared to the number 1, which under Option Strict Off
    ''' converts it numerically. "1" gives True, "0" gives False, and a non-numeric character
    ''' throws, returning -9.
    ''' </summary>
    Friend Function EnableChineseRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CE"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then EnableChineseRead = lngPos : Exit Function
            m_EnableChinese = IIf(strTmp.Substring(10, 1) = 1, True, False)
            EnableChineseRead = 0
        Catch ex As Exception
            EnableChineseRead = -9
        End Try
    End Function
    Friend Function EnableChineseWrite(ByVal enable As Boolean) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CE"
            strCmdI = "W"
            ' IIf returns an Object that converts to "1" or "0" as the one-character data field.
            strDat = IIf(enable, 1, 0)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then EnableChineseWrite = lngPos : Exit Function
            m_EnableChinese = IIf(strTmp.Substring(10, 1) = 1, True, False)
            EnableChineseWrite = 0
        Catch ex As Exception
            EnableChineseWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' A new response object replaces m_TemperHumid before sending, so a failed read leaves it
    ''' empty rather than holding the previous values.
    ''' </summary>
    Friend Overrides Function TemperHumidRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim datary() As String
        Dim lngPos As Integer
        Try
            m_TemperHumid = New StructureCommandResponse53
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "TH"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then TemperHumidRead = lngPos : Exit Function
            ' Mid is one-based, so position 11 drops the same ten leading characters the other
            ' methods skip with Substring(10). The last four characters are then cut, and the
            ' first two comma fields are kept.
            strTmp = Mid(strTmp, 11)
            strTmp = Mid(strTmp, 1, Len(strTmp) - 4)
            datary = Split(strTmp, ",")
            m_TemperHumid.Data1 = datary(0)
            m_TemperHumid.Data2 = datary(1)
            TemperHumidRead = 0
        Catch ex As Exception
            TemperHumidRead = -9
        End Try
    End Function

    Public Property TimeAdjustFunc() As Boolean
        Get
            TimeAdjustFunc = m_TimeAdjustFunc
        End Get
        Set(ByVal Value As Boolean)
            m_TimeAdjustFunc = Value
        End Set
    End Property
    ''' <summary>
    ''' Parsed like EnableChineseRead: a single flag character at index 10 is compared numerically
    ''' with 1.
    ''' </summary>
    Friend Function TimeAdjustFuncRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CA"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then TimeAdjustFuncRead = lngPos : Exit Function
            m_TimeAdjustFunc = IIf(strTmp.Substring(10, 1) = 1, True, False)
            TimeAdjustFuncRead = 0
        Catch ex As Exception
            TimeAdjustFuncRead = -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "1" or "0" and caches the flag the device echoes back, not the enable argument.
    ''' </summary>
    Friend Function TimeAdjustFuncWrite(ByVal enable As Boolean) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "CA"
            strCmdI = "W"
            strDat = IIf(enable, 1, 0)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then TimeAdjustFuncWrite = lngPos : Exit Function
            m_TimeAdjustFunc = IIf(strTmp.Substring(10, 1) = 1, True, False)
            TimeAdjustFuncWrite = 0
        Catch ex As Exception
            TimeAdjustFuncWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' The count is only replaced when the single character at index 10 passes IsNumericComma.
    ''' Otherwise the method still returns 0, with the count left at the 0 set here.
    ''' </summary>
    Public Overrides Function PhotoSensorCountRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_PhotoSensorCount = 0 'Partial not support
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "II"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then PhotoSensorCountRead = lngPos : Exit Function
            If IsNumericComma(strTmp.Substring(10, 1)) Then
                m_PhotoSensorCount = strTmp.Substring(10, 1)
            End If
            PhotoSensorCountRead = 0
        Catch ex As Exception
            PhotoSensorCountRead = -9
        End Try
    End Function

    Public Property contrast() As Integer
        Get
            contrast = m_contrast
        End Get
        Set(ByVal Value As Integer)
            m_contrast = Value
        End Set
    End Property
    ''' <summary>
    ''' Contrast is read as two characters at index 10 and converted to Integer on assignment, so
    ''' "07" becomes 7.
    ''' </summary>
    Friend Function contrastRead() As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "UL"
            strCmdI = "R"
            strDat = ""
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then contrastRead = lngPos : Exit Function
            m_contrast = strTmp.Substring(10, 2)
            contrastRead = 0
        Catch ex As Exception
            contrastRead = -9
        End Try
    End Function

    ''' <summary>
    ''' dat is padded to two digits (7 becomes "07"). The cached value comes from the reply rather
    ''' than from dat.
    ''' </summary>
    Friend Function contrastWrite(ByVal dat As Integer) As Integer
        Dim strCmd, strCmdI, strDat, strTmp As String
        Dim lngPos As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            strCmd = "UL"
            strCmdI = "W"
            strDat = CStr(dat).PadLeft(2, "0"c)
            strTmp = ""
            lngPos = MakeCmdStrAndSendCmdStr(strCmd, strCmdI, strDat, ChrW(4), strTmp, "01")
            If lngPos Then contrastWrite = lngPos : Exit Function
            m_contrast = strTmp.Substring(10, 2)
            contrastWrite = 0
        Catch ex As Exception
            contrastWrite = -9
        End Try
    End Function
    ''' <summary>
    ''' Cache only: indexes m_Inlet directly, with no device exchange and no index offset.
    ''' </summary>
    Public Property Inlet(ByVal idx As Integer) As Integer
        Get
            Inlet = m_Inlet(idx)
        End Get
        Set(ByVal Value As Integer)
            m_Inlet(idx) = Value
        End Set
    End Property

End Class
