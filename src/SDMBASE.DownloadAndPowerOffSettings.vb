' Reads and writes instrument settings over a serial command exchange and keeps each value in a
' cached member field. The settings are the download cycle, automatic and manual download, the two
' power-off times, the password, the bump-test parameters and a 30-entry adsorbed-gas correction
' table. Most Read/Write functions send a two-letter command with an R or W flag through
' MakeCmdStrAndSendCmdStr, then parse fixed-width fields starting at offset 10 of the reply, so
' the cache holds what the device echoes back rather than what was requested. A failure code from
' the send call is returned unchanged, and any exception, such as a reply too short for Substring,
' becomes -9. getRangeFc and isInAdsorbedGas search the cached gas table to choose a correction
' factor for a concentration, and the properties only get or set cached fields.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports DockingE2.DbAdapter
Imports System.Math

Partial Public Class SDMBASE
    Inherits BaseCradle



    ''' <summary>
    ''' Sends the nine bump-test parameters as one comma-separated value and, only on
    ''' acknowledgement, copies the arguments themselves into the cache instead of parsing them from
    ''' the reply.
    ''' </summary>
    Friend Function BumpSettingWrite(ByVal dat1 As Integer, ByVal dat2 As Integer, ByVal dat3 As Integer, ByVal dat4 As Integer, ByVal dat5 As Integer, ByVal dat6 As Integer, ByVal dat7 As Integer, ByVal dat8 As Integer, ByVal dat9 As Integer) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer

            m_CommTimeOut = g_Setting.TimeOutA

            'Command(2Byte) + type(1Byte) + Space(1Byte) + Value
            CmdString = "BU" : Dim flag As String = "W"
            ' ''           dat1           dat2              dat3             dat4             dat5             dat6           dat7                dat8              dat9
            ' ''          "3 digit", "3 digit", "3 digit", "2 digit",  "1 digit", "1 digit", "1 digit", "1 digit", "1 digit",
            Dim value As String : value = CType(dat1, String).PadLeft(3, "0")
            ' Padding widths are 3, 3, 3 and 2, and the last five values are sent unpadded. For
            ' example, 5, 60, 120, 50, 1, 0, 1, 0, 1 produces "005,060,120,50,1,0,1,0,1". PadLeft
            ' never truncates, so 1000 as dat1 is sent as "1000".
            value += "," + CType(dat2, String).PadLeft(3, "0")
            value += "," + CType(dat3, String).PadLeft(3, "0")
            value += "," + CType(dat4, String).PadLeft(2, "0")
            value += "," + CType(dat5, String)
            value += "," + CType(dat6, String)
            value += "," + CType(dat7, String)
            value += "," + CType(dat8, String)
            value += "," + CType(dat9, String)

            Dim recvString As String = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, value, EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If

            ' In this reply the character at offset 10 is compared with ACK instead of being read
            ' as data. If it is anything else, the cached fields keep their old values, but the
            ' function still returns RC_SUCCESS below, so the return value does not show whether
            ' the write was acknowledged.
            If recvString.Substring(10, 1) = ACK Then
                m_BumpTestAirTime1 = dat1
                m_BumpTestGasTime = dat2
                m_BumpTestAirTime2 = dat3
                m_BumpTestThreshold = dat4
                m_BumpTestFail2Cal = dat5
                m_FastBump = dat6
                m_CheckAlarmAfterBumpTest = dat7
                m_AutoBumpPastDue = dat8
                m_AutoBump = dat9
            End If

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function

    '---------------------------------------------------------------------
    ' DownloadCycle [SDM전용]
    ' 주기적으로 data를 전송한다.
    '---------------------------------------------------------------------
    Property DownloadCycle() As Integer
        Get
            Return m_DownloadCycle
        End Get
        Set(ByVal Value As Integer)
            m_DownloadCycle = Value
        End Set
    End Property
    ''' <summary>
    ''' Caches the two-character download cycle from the reply. The cache is zeroed first, so it
    ''' reads 0 after any failed exchange.
    ''' </summary>
    Friend Function DownloadCycleRead() As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_DownloadCycle = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "DC" : Dim flag As String = "R"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            ' Reads exactly two characters, for example "05" gives 5. A reply shorter than 12
            ' characters throws and ends in -9.
            m_DownloadCycle = CInt(recvString.Substring(10, 2))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends the cycle padded to two digits, for example 5 as "05", and caches the value the device
    ''' echoes rather than the argument.
    ''' </summary>
    Friend Function DownloadCycleWrite(ByVal data As Integer) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_DownloadCycle = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "DC" : Dim flag As String = "W"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(data, String).PadLeft(2, "0"), EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            ' A value of 100 or more is sent in full, but only the two reply characters at offset
            ' 10 are read back here.
            m_DownloadCycle = CInt(recvString.Substring(10, 2))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    '---------------------------------------------------------------------
    ' AutoDownload
    '---------------------------------------------------------------------
    Property AutoDownload() As Integer
        Get
            Return m_AutoDownload
        End Get
        Set(ByVal Value As Integer)
            m_AutoDownload = Value
        End Set
    End Property
    ''' <summary>
    ''' Caches the one-character "DF" value from the reply, or leaves 0 after a failure.
    ''' </summary>
    Friend Function AutoDownloadRead() As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_AutoDownload = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "DF" : Dim flag As String = "R"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_AutoDownload = CInt(recvString.Substring(10, 1))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends the value unpadded and caches the single echoed character. A multi-digit argument is
    ''' sent whole, but only its first echoed digit can reach the cache.
    ''' </summary>
    Friend Function AutoDownloadWrite(ByVal data As Integer) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_AutoDownload = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "DF" : Dim flag As String = "W"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(data, String), EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_AutoDownload = CInt(recvString.Substring(10, 1))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Property AdsorbedGas(ByVal Index As Integer) As CorrectType
        Get
            ' Index is not checked, so it must be within the bounds of m_AdsorbedGas.
            Return m_AdsorbedGas(Index)
        End Get
        Set(ByVal Value As CorrectType)
            m_AdsorbedGas(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Requests the 30 table entries one at a time, with indexes "00" to "29". Each reply fills the
    ''' cached slot named by its own first field. A failure on one index returns at once and leaves
    ''' earlier slots already updated.
    ''' </summary>
    Friend Function AdsorbedGasRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdString As String = "GL" : Dim flag As String = "R"
            Dim recvString As String
            Dim retVar As Integer
            Dim Item As Array
            Dim ItemIndex As Integer
            For i As Integer = 0 To 29

                recvString = ""
                retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(i, String).PadLeft(2, "0"), EOT, recvString, "01")
                If retVar <> g_Rs232.RC_SUCCESS Then
                    Return retVar
                End If

                ' A reply record is 38 characters, the same fixed layout that AdsorbedGasWrite
                ' builds: index, flag, name (10), unit (4), low factor (3), boundary (8) and high
                ' factor (3), separated by commas.
                recvString = recvString.Substring(10, 38)
                '0,0,NO         ,None,0.00 ,0.00    ,0.00 ,EOT
                Item = Split(recvString, ",")

                ' The slot is taken from the index the device echoes, not from the loop counter.
                ' An echoed index outside the array throws and ends in -9.
                ItemIndex = Item(0)


                m_AdsorbedGas(ItemIndex).SDMflag = CInt(Item(1))
                ' The text fields are stored with their padding. Comparisons in AdsorbedGasWrite
                ' and getRangeFc therefore trim both sides.
                m_AdsorbedGas(ItemIndex).GasName = CStr(Item(2))
                m_AdsorbedGas(ItemIndex).GasUnit = CStr(Item(3))
                m_AdsorbedGas(ItemIndex).LowFc = CStr(Item(4))
                m_AdsorbedGas(ItemIndex).Boundary = CStr(Item(5))
                m_AdsorbedGas(ItemIndex).HighFc = CStr(Item(6))

                If i = 29 Then Exit For
            Next

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Writes only the entries of sendData that differ from the cache after trimming. The cache
    ''' should therefore reflect the device, for example after AdsorbedGasRead, or unchanged-looking
    ''' entries are skipped. sendData needs at least 30 elements, or the loop throws and returns -9.
    ''' </summary>
    Friend Function AdsorbedGasWrite(ByVal sendData() As CorrectType) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdString As String = "GL" : Dim flag As String = "W"
            Dim recvString As String
            Dim retVar As Integer

            Dim Item As Array
            Dim ItemIndex As Integer
            For i As Integer = 0 To 29
                If (m_AdsorbedGas(i).SDMflag <> sendData(i).SDMflag) OrElse (Trim(m_AdsorbedGas(i).GasName) <> Trim(sendData(i).GasName)) OrElse _
                    (Trim(m_AdsorbedGas(i).GasUnit) <> Trim(sendData(i).GasUnit)) OrElse _
                    (Trim(m_AdsorbedGas(i).LowFc) <> Trim(sendData(i).LowFc)) OrElse _
                    (Trim(m_AdsorbedGas(i).Boundary) <> Trim(sendData(i).Boundary)) OrElse _
                    (Trim(m_AdsorbedGas(i).HighFc) <> Trim(sendData(i).HighFc)) Then


                    ' Builds the same 38-character layout the device returns. For example, slot 3
                    ' with flag 2, "CO", "ppm", "80", "100", "120" becomes "03,02,CO        ,ppm ,
                    ' 80,     100,120". Mid cuts longer values to the field width, so
                    ' "CARBONMONOXIDE" is sent as "CARBONMONO".
                    recvString = CType(i, String).PadLeft(2, "0") + "," + _
                                    CType(sendData(i).SDMflag, String).PadLeft(2, "0") + "," + _
                                    Mid(sendData(i).GasName.PadRight(10), 1, 10) + "," + _
                                    Mid(sendData(i).GasUnit.PadRight(4), 1, 4) + "," + _
                                    Mid(sendData(i).LowFc.PadLeft(3), 1, 3) + "," + _
                                    Mid(sendData(i).Boundary.PadLeft(8), 1, 8) + "," + _
                                    Mid(sendData(i).HighFc.PadLeft(3), 1, 3)

                    ' CmdString is reused here as the reply buffer. The outgoing record is held in
                    ' recvString.
                    CmdString = "" : retVar = MakeCmdStrAndSendCmdStr("GL", flag, recvString, EOT, CmdString, "01") : If retVar <> g_Rs232.RC_SUCCESS Then Return retVar

                    CmdString = CmdString.Substring(10, 38)
                    '0,0,NO         ,None,0.00 ,0.00    ,0.00 ,EOT
                    Item = Split(CmdString, ",")

                    ' The echoed record, not sendData, updates the cache, so a value the device
                    ' altered or truncated is what gets stored.
                    ItemIndex = Item(0)


                    m_AdsorbedGas(ItemIndex).SDMflag = CInt(Item(1))
                    m_AdsorbedGas(ItemIndex).GasName = CStr(Item(2))
                    m_AdsorbedGas(ItemIndex).GasUnit = CStr(Item(3))
                    m_AdsorbedGas(ItemIndex).LowFc = CStr(Item(4))
                    m_AdsorbedGas(ItemIndex).Boundary = CStr(Item(5))
                    m_AdsorbedGas(ItemIndex).HighFc = CStr(Item(6))

                End If
                If i = 29 Then Exit For
            Next

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Reports whether any of the six gas slots of a common cylinder would get a correction factor
    ''' other than 1. Slots with an empty name, zero concentration or empty unit are skipped.
    ''' </summary>
    Friend Function isInAdsorbedGas(ByVal cylinderIndex As Integer) As Boolean
        Dim retVar As Boolean = False
        If cylinderIndex < 0 Then Return False

        For i As Integer = 0 To 5
            Dim GasName As strCylinderGas = g_Setting.CommonCylinderGas(cylinderIndex, i)
            If (GasName.GasName <> "") And (GasName.concentration <> 0) And (GasName.unit <> "") Then
                ' "COMMON" falls to the Case Else branch of getRangeFc and becomes ModelFlag 99.
                ' That means only table entries whose SDMflag is 99 can match here.
                Dim Fc As Single = getRangeFc(GasName.GasName, GasName.unit, GasName.concentration, "COMMON")
                If (Fc <> 1) Then
                    retVar = True
                    Exit For
                End If
            End If
        Next
        Return retVar
    End Function

    ''' <summary>
    ''' Returns LowFc/100 or HighFc/100 from the first cached entry whose trimmed, case-insensitive
    ''' name and unit match and whose SDMflag equals the model's flag or 99. If no entry qualifies,
    ''' the factor is 1.
    ''' </summary>
    Friend Function getRangeFc(ByVal Gasname As String, ByVal GasUnit As String, ByVal concentration As Single, ByVal SdmModel As String) As Single
        Dim retVar As Single = 1
        Dim ModelFlag As Integer = 0
        Try
            Select Case SdmModel
                Case "SDM-Force"
                    ModelFlag = 1
                Case "SDM-9000"
                    ModelFlag = 2
                Case "SDM-6100"
                    ModelFlag = 3
                Case "SDM-04"
                    ModelFlag = 4
                Case "SDM-GW3"
                    ModelFlag = 5
                Case "EAGLE3"
                    ' EAGLE3 and every unrecognised model string share flag 99, so they match only
                    ' entries flagged 99.
                    ModelFlag = 99
                Case Else
                    ModelFlag = 99
            End Select

            Dim i As Integer
            For i = 0 To Me.m_AdsorbedGas.Length - 1
                If (Trim(Gasname.ToUpper) = Trim(Me.m_AdsorbedGas(i).GasName.ToUpper)) AndAlso _
                    (Trim(GasUnit.ToUpper) = Trim(Me.m_AdsorbedGas(i).GasUnit.ToUpper)) Then
                    If (ModelFlag = m_AdsorbedGas(i).SDMflag) OrElse (99 = m_AdsorbedGas(i).SDMflag) Then
                        Exit For
                    End If
                End If
            Next

            ' When the loop runs to the end without Exit For, i equals Length. This test therefore
            ' separates "no matching entry" from a match in the last slot.
            If i < Me.m_AdsorbedGas.Length Then
                ' The boundary is inclusive on the low side. With Boundary "100", LowFc "80" and
                ' HighFc "120", a concentration of 50 or 100 gives 0.8 and a concentration of 150
                ' gives 1.2.
                If (CSngComma(Me.m_AdsorbedGas(i).Boundary) >= concentration) Then
                    retVar = CInt(Me.m_AdsorbedGas(i).LowFc) / 100
                Else
                    retVar = CInt(Me.m_AdsorbedGas(i).HighFc) / 100
                End If
            End If

            Return retVar
        Catch ex As Exception
            ' After a logged exception, the function returns the neutral factor 1.
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, ex.StackTrace)
            Return 1
        End Try


    End Function
    '------------------------------------------------------------------------
    ' PowerOff Time [AN8000]
    '------------------------------------------------------------------------
    Property AutoPowerOffTime() As Integer
        Get
            Return m_AutoPowerOffTime
        End Get
        Set(ByVal Value As Integer)
            m_AutoPowerOffTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Caches the five-character "LC" reply value, or leaves 0 after a failure.
    ''' </summary>
    Friend Function AutoPowerOffTimeRead() As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_AutoPowerOffTime = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "LC" : Dim flag As String = "R"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_AutoPowerOffTime = CInt(recvString.Substring(10, 5))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends the time padded to five digits, for example 300 as "00300", then caches the echoed
    ''' five characters.
    ''' </summary>
    Friend Function AutoPowerOffTimeWrite(ByVal data As Integer) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_AutoPowerOffTime = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "LC" : Dim flag As String = "W"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(data, String).PadLeft(5, "0"), EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_AutoPowerOffTime = CInt(recvString.Substring(10, 5))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    Property PassPowerOffTime() As Integer
        Get
            Return m_PassPowerOffTime
        End Get
        Set(ByVal Value As Integer)
            m_PassPowerOffTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as AutoPowerOffTimeRead, but for the "PO" command.
    ''' </summary>
    Friend Function PassPowerOffTimeRead() As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_PassPowerOffTime = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "PO" : Dim flag As String = "R"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_PassPowerOffTime = CInt(recvString.Substring(10, 5))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends the value padded to five digits and caches the device's echo, so the cache holds
    ''' whatever the device accepted.
    ''' </summary>
    Friend Function PassPowerOffTimeWrite(ByVal data As Integer) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_PassPowerOffTime = 0
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "PO" : Dim flag As String = "W"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(data, String).PadLeft(5, "0"), EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_PassPowerOffTime = CInt(recvString.Substring(10, 5))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    '---------------------------------------------------------------------
    ' Manual Downloading Mode [AN8000]
    ' True :  Unit에서 저장/변경된 내역을 Download.
    ' False: 전송하지 않는다.
    '---------------------------------------------------------------------
    Property ManualDownload() As Boolean
        Get
            Return m_ManualDownload
        End Get
        Set(ByVal Value As Boolean)
            m_ManualDownload = Value
        End Set
    End Property
    Friend Function ManualDownloadRead() As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_ManualDownload = False
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "MD" : Dim flag As String = "R"
            recvString = ""

            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            ' Only a reply digit of 1 means True. Any other digit gives False, and a non-digit
            ' throws and ends in -9.
            m_ManualDownload = CBool(IIf(CInt(recvString.Substring(10, 1)) = 1, True, False))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    Friend Function ManualDownloadWrite(ByVal data As Boolean) As Integer
        Try

            Dim CmdString As String
            Dim retVar As Integer
            Dim recvString As String
            m_ManualDownload = False
            m_CommTimeOut = g_Setting.TimeOutA

            CmdString = "MD" : Dim flag As String = "W"
            recvString = ""

            ' The flag is sent as the single character "1" or "0".
            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, CType(IIf(data = True, 1, 0), String), EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            m_ManualDownload = CBool(IIf(CInt(recvString.Substring(10, 1)) = 1, True, False))

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    '---------------------------------------------------------------------
    ' Password
    '---------------------------------------------------------------------
    Property PasswordOnOff() As Integer
        Get
            Return m_PasswordOnOff
        End Get
        Set(ByVal Value As Integer)
            m_PasswordOnOff = Value
        End Set
    End Property
    Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property
    ''' <summary>
    ''' The reply holds the on/off digit at offset 10, a separator at 11 and exactly four password
    ''' characters from offset 12.
    ''' </summary>
    Friend Function PasswordSetRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdString As String = "MP" : Dim flag As String = "R"
            Dim recvString As String
            Dim retVar As Integer

            recvString = ""
            retVar = MakeCmdStrAndSendCmdStr(CmdString, flag, "", EOT, recvString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            '("0,123a" + chr(4))
            m_PasswordOnOff = CInt(recvString.Substring(10, 1))
            m_Password = recvString.Substring(12, 4)

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends isOn and dat joined by a comma, with no padding or length check. Only the echoed digit
    ''' and four characters are cached, so a longer password is sent whole but cached truncated.
    ''' </summary>
    Friend Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim CmdString As String = "MP" : Dim flag As String = "W"
            Dim recvString As String
            Dim retVar As Integer

            ' recvString carries the outgoing value here, and CmdString receives the reply.
            recvString = CType(isOn, String) + "," + dat
            CmdString = ""
            retVar = MakeCmdStrAndSendCmdStr("MP", flag, recvString, EOT, CmdString, "01")
            If retVar <> g_Rs232.RC_SUCCESS Then
                Return retVar
            End If
            '("0,123a" + chr(4))
            m_PasswordOnOff = CInt(CmdString.Substring(10, 1))
            m_Password = CmdString.Substring(12, 4)

            Return RC_SUCCESS
        Catch ex As Exception
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Like the other properties in this class, setting this value changes only the cached field;
    ''' the setter itself sends nothing to the device.
    ''' </summary>
    Property CalibrationAirTime1() As Integer
        Get
            Return m_CalibrationAirTime1
        End Get
        Set(ByVal Value As Integer)
            m_CalibrationAirTime1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain accessor for the cached value, with no range checks on assignment.
    ''' </summary>
    Property AutoCalibration() As Integer
        Get
            Return m_AutoCalibration
        End Get
        Set(ByVal Value As Integer)
            m_AutoCalibration = Value
        End Set
    End Property
    '교정 Gas 노출
    Property CalibrationGasTime() As Integer
        Get
            Return m_CalibrationGasTime
        End Get
        Set(ByVal Value As Integer)
            m_CalibrationGasTime = Value
        End Set
    End Property
    '교정 Gas 제거
    Property CalibrationAirTime2() As Integer
        Get
            Return m_CalibrationAirTime2
        End Get
        Set(ByVal Value As Integer)
            m_CalibrationAirTime2 = Value
        End Set
    End Property
    '교정 불통과 ESC
    Property CheckAlarmAfterCalibration() As Integer
        Get
            Return m_CheckAlarmAfterCalibration
        End Get
        Set(ByVal Value As Integer)
            m_CheckAlarmAfterCalibration = Value
        End Set
    End Property
    '수동 교정 경보
    Property ManualCal() As Integer
        Get
            Return m_ManualCal
        End Get
        Set(ByVal Value As Integer)
            m_ManualCal = Value
        End Set
    End Property

    '자동교정 기한 (표시)
    Property AutoCalPastDue() As Integer
        Get
            Return m_AutoCalPastDue
        End Get
        Set(ByVal Value As Integer)
            m_AutoCalPastDue = Value
        End Set
    End Property



    '부록A-1. Zero Calibration Setting.
    Property CO2ZeroType() As Integer
        Get
            ' Plain accessor for the cached value. The setter performs no device exchange.
            Return m_CO2ZeroType
        End Get
        Set(ByVal Value As Integer)
            m_CO2ZeroType = Value
        End Set
    End Property


End Class
