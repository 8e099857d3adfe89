' Exchanges commands with a GX6100 gas detector over the serial protocol that
' MakeCmdStrAndSendCmdStr handles: bump-test upload, LCD inversion, flip and contrast, IR motor,
' CO2 air calibration, port/channel output, leak display type, gas names, gas table and
' auto-calibration density. Every method follows the same pattern: it sets m_CommTimeOut to
' g_Setting.TimeOutA, sends a two-letter command with "R" or "W" and a payload, and passes any
' nonzero result straight back. On success it parses the reply from character offset 10 or from
' its comma-separated fields into a member field, which the matching property exposes. Any
' exception becomes -9.
Imports DockingE2.General


Partial Public Class GX6100
    Inherits BaseDevice

#Region " Commands "

#Region " vs the GasBumpTest "
    ''' <summary>
    ''' Uploads the latest bump result of each sensor and records it in m_SDMMailBump. The payload
    ''' is the 20-character padded serial number, then Before, After and a 0/1 judgement per sensor,
    ''' all separated by commas. With two sensors it reads "SERIAL,B0,A0,J0,B1,A1,J1". The device's
    ''' timestamp is returned through recDateTime. Returns 0 on success, the send result on a
    ''' protocol failure, or -9 on an exception.
    ''' </summary>
    Public Function FastBumpRecord(ByRef recDateTime As Date) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "D3"
            Dim dat As String = "W"
            ' 序號
            Dim sns As String = Cradle.SerialNumber.Read.PadRight(20)
            ' Gas Test - Gas Result - Gas OK ?

            Dim dat1 As String = ""
            ' datGas is the field separator. It starts empty so the first sensor's Before value
            ' has no leading comma, and every later field gets one.
            Dim datGas As String
            Dim rs As String

            datGas = "" : rs = ""
            For n = 0 To SensorCmdCount - 1
                ' -101 marks a reading that does not exist. It is sent as eight asterisks and
                ' leaves m_SDMMailBump unchanged for that value.
                If GasDataHist(n, 0).Before = -101 Then
                    dat1 &= datGas & "*".PadRight(8, "*"c)
                Else
                    ' A Before value is what flags the sensor as tested. Only this branch sets
                    ' Yes, so PassFail and ResultTime are filled only for sensors that have a
                    ' Before reading.
                    dat1 &= datGas & g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(n, 0).Before, m_Point.Read.Point(n), 8)
                    m_SDMMailBump(n).Yes = True
                    m_SDMMailBump(n).Before_TestGas = GasDataHist(n, 0).Before
                End If
                datGas = ","
                If GasDataHist(n, 0).After = -101 Then
                    dat1 &= datGas & "*".PadRight(8, "*"c)
                Else
                    ' After_TestResult is stored whenever an After reading exists, even if Before
                    ' was -101.
                    dat1 &= datGas & g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(n, 0).After, m_Point.Read.Point(n), 8)
                    m_SDMMailBump(n).After_TestResult = GasDataHist(n, 0).After
                End If
                ' Only BumpJudge = 1 is sent as "1". Any other value, including 0 or a negative
                ' one, is sent as "0".
                dat1 &= datGas & IIf(GasDataHist(n, 0).BumpJudge <> 1, 0, 1)
                If m_SDMMailBump(n).Yes Then
                    If GasDataHist(n, 0).BumpJudge <> 1 Then
                        m_SDMMailBump(n).PassFail = 0
                    Else
                        m_SDMMailBump(n).PassFail = 1
                    End If
                End If
            Next

            ' At this point datGas is "," if the loop ran at least once. With SensorCmdCount = 0
            ' both datGas and dat1 are empty, so only the serial number is sent.
            sns &= datGas & dat1
            ret = MakeCmdStrAndSendCmdStr(cmd, dat, sns, EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            ' The reply carries a 12-character yyMMddHHmmss timestamp at offset 10. It must be
            ' parsed before the loop below copies it to each tested sensor.
            recDateTime = yyMMddHHmmss2DateTime(rs.Substring(10, 12))
            For n = 0 To SensorCmdCount - 1
                If m_SDMMailBump(n).Yes Then
                    m_SDMMailBump(n).ResultTime = recDateTime
                End If
            Next
            ' The upload time is also kept as the first entry of mDates, and the
            ' GasBase.LunchBreak flag is set to 1. Neither happens when the send fails or throws.
            mDates(0) = recDateTime
            GasBase.LunchBreak = 1
            Return 0
        Catch ex As Exception
            ' This is the only handler in the file that logs the exception, with its message and
            ' stack trace, before returning -9.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
#End Region

#Region " U5: LCD Inverse indication "
    Property cmdU5() As ResponseByte
        Get
            Return m_U5
        End Get
        Set(ByVal Value As ResponseByte)
            m_U5 = Value
        End Set
    End Property
    ''' <summary>
    ''' Clears m_U5.R first, so a failed read leaves 0 rather than a stale value. The reply's single
    ''' character at offset 10 is parsed as one hex digit.
    ''' </summary>
    Public Function LCDInverseRead() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""

            m_U5.R = 0
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("U5", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_U5.R = CInt("&H" & rs.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The value is sent as uppercase hex without padding, so 10 becomes "A". m_U5.R is then taken
    ''' from the device's echo, not from dat.
    ''' </summary>
    Public Function LCDInverseWrite(ByVal dat As Integer) As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("U5", "W", Hex(dat), EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_U5.R = CInt("&H" & rs.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " KL: LCD Top and Bottom Reverse indication "
    ReadOnly Property LCDUpsideDown() As StructureCommandResponse4
        Get
            Return m_LCDUpsideDown
        End Get
    End Property
    ''' <summary>
    ''' Stores the single reply character at offset 10 in m_LCDUpsideDown.Read. Unlike the U5 read,
    ''' it does not clear the old value first.
    ''' </summary>
    Public Function LCDUpsideDownRead() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("KL", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_LCDUpsideDown.Read = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function LCDUpsideDownWrite(ByVal dat As Integer) As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ' dat is converted implicitly to its decimal text, so 1 is sent as "1".
            ret = MakeCmdStrAndSendCmdStr("KL", "W", dat, EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_LCDUpsideDown.Read = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " UL: LCD Contrast adjustment "
    ' UL,XX: LCD Contrast adjustment
    ' Feed "UL" command, starts LCD contrast adjustment.
    ' XX: Set value for contrast
    '         01-07: value 0 - 6
    '                A: value 7
    Public Property contrast() As Integer
        Get
            Return m_contrast
        End Get
        Set(ByVal Value As Integer)
            m_contrast = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads two characters at offset 10 and converts them implicitly to Integer as decimal text,
    ''' so "05" gives 5.
    ''' </summary>
    Friend Function contrastRead() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("UL", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_contrast = rs.Substring(10, 2)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Friend Function contrastWrite(ByVal dat As Integer) As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ' The contrast value is zero-padded to two decimal digits, so 5 is sent as "05", and
            ' the echo is stored back into m_contrast.
            ret = MakeCmdStrAndSendCmdStr("UL", "W", CStr(dat).PadLeft(2, "0"c), EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_contrast = rs.Substring(10, 2)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " S7: IR Motor "
    ReadOnly Property IRAir() As Integer
        Get
            Return m_IRAir
        End Get
    End Property
    ''' <summary>
    ''' Resets m_IRAir to 0, then takes the single reply character at offset 10 as a decimal digit.
    ''' </summary>
    Function IRAirRead() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_IRAir = 0
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("S7", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_IRAir = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function IRAirWrite(ByVal dat As Integer) As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ' The write is sent as unpadded decimal text, and m_IRAir is set from the echo.
            ret = MakeCmdStrAndSendCmdStr("S7", "W", CStr(dat), EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_IRAir = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " P7: Calibration value at AIR "
    Property cmdP7() As UInt32
        Get
            Return m_P7
        End Get
        Set(ByVal Value As UInt32)
            m_P7 = Value
        End Set
    End Property
    ''' <summary>
    ''' After the send, the last four reply characters are dropped. The rest from offset 10 is read
    ''' as hex into a UInt32, so a body of "000000FF" gives 255.
    ''' </summary>
    Function CO2AirConcentrationRead() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_P7 = 0
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("P7", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            ' Removes the four trailing characters before parsing, so the hex field ends where the
            ' value ends.
            rs = Mid(rs, 1, Len(rs) - 4)
            m_P7 = Convert.ToUInt32(rs.Substring(10), 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    Function CO2AirConcentrationWrite(ByVal dat As UInt32) As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_CommTimeOut = g_Setting.TimeOutA
            ' The value is sent as eight zero-padded hex digits, so 255 becomes "000000FF".
            ret = MakeCmdStrAndSendCmdStr("P7", "W", Hex(dat).PadLeft(8, "0"c), EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            m_P7 = Convert.ToUInt32(rs.Substring(10), 16)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " UG: Port and Channel Output "
    Property cmdUG() As ResponseByteChCmd
        Get
            Return m_UG
        End Get
        Set(ByVal Value As ResponseByteChCmd)
            m_UG = Value
        End Set
    End Property
    ''' <summary>
    ''' Splits the trimmed reply on commas and fills the existing m_UG.R.Ch array from field 2
    ''' onward. The array's length sets how many fields are read, so a reply with fewer than
    ''' Ch.Length + 2 fields throws and returns -9.
    ''' </summary>
    Function PortChannelRead() As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim dat As String
            Dim rs As String
            Dim sp As String()

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG" : dat = "R" : rs = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, dat, "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            sp = Split(rs, ",")
            For n As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(n) = sp(n + 2)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the joined channel list and refreshes m_UG.R.Ch from the echo in the same way as
    ''' PortChannelRead. An empty lst sends an empty payload.
    ''' </summary>
    Function PortChannelWrite(ByVal lst As Integer()) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim dat As String
            Dim rs As String
            Dim sp As String()
            Dim b As String

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG" : dat = "" : b = ""
            ' The payload is the lst values joined by commas. Channels 1, 0 and 2
            ' give "1,0,2".
            For n As Integer = 0 To lst.Length - 1
                dat &= b
                b = ","
                dat &= lst(n)
            Next
            rs = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, "W", dat, EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            sp = Split(rs, ",")
            For n As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(n) = sp(n + 2)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " UO: LEAK Display Type "
    ' UO,X: LEAK Display Type: Not Supported
    ' Feed "UO" command, you can set the type of leak check result display (displaying
    ' the value of acutal IR detector output in mV,or the percentage of full span) in
    ' the phase as shown in the following table.
    ' X: Set value for LEAK display type
    '    0 displays IR sensor output in mV
    '    1 displays IR sensor output as a percentage of concentration
    ReadOnly Property LeakDispType() As Integer
        Get
            Return m_LeakDispType
        End Get
    End Property
    ''' <summary>
    ''' Resets m_LeakDispType to 0, then reads the single character at offset 10 as a decimal digit.
    ''' </summary>
    Function ReadLeakDispType() As Integer
        Try
            Dim ret As Integer
            Dim rs As String = ""
            m_LeakDispType = 0
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("UO", "R", "", EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            m_LeakDispType = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Resends the value until the echo at offset 10 matches what was sent. With MaxRetry = 2 it
    ''' sends at most three times: c rises 1, 2, 3, and -5 is returned once c exceeds 2. A send
    ''' failure returns immediately.
    ''' </summary>
    Function WriteLeakDispType(ByVal dtype As Integer) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim rs As String
            Dim dat As String
            Dim wdat As String
            Dim c As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UO" : dat = "W" : wdat = CStr(dtype) : rs = "" : c = 1
            While True
                ret = MakeCmdStrAndSendCmdStr(cmd, dat, wdat, EndCodeEOT, rs, 10, "02")
                If ret <> 0 Then Return ret
                If wdat = rs.Substring(10, wdat.Length) Then Exit While
                If c > g_Setting.MaxRetry Then Return -5
                c += 1
            End While
            ' Stored only after a matching echo, so m_LeakDispType never holds a value the device
            ' did not accept.
            m_LeakDispType = rs.Substring(10, 1)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " IG: Gas Name Read "
    ''' <summary>
    ''' Two-dimensional view of m_IG: the first index is the gas type, the second the name slot, 0
    ''' to 6.
    ''' </summary>
    Property cmdIG(ByVal typ As Integer, ByVal idx As Integer) As String
        Get
            Return m_IG(typ, idx)
        End Get
        Set(ByVal Value As String)
            m_IG(typ, idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' Asks for the names of type typ, then stores replies in fields 3 to 9 into slots 0 to 6,
    ''' seven names in all. The row is chosen by the type number the reply carries in field 2, not
    ''' by the typ argument.
    ''' </summary>
    Public Overloads Function GasNameRead(ByVal typ As Integer) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim dat As String
            Dim rs As String
            Dim sp As String()
            Dim n As Integer

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "IG" : dat = "R" : rs = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, dat, CStr(typ), EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            sp = Split(rs, ",")
            n = 0
            Do
                m_IG(CByte(sp(2)), n) = sp(n + 3)
                n = n + 1
            Loop While n <= 6
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " L9: Reading the Gas Table "
    ''' <summary>
    ''' Maps indexes 0 to 6 to the seven per-gas table fields. Any other index makes the getter
    ''' return the type's default value, and the setter does nothing.
    ''' </summary>
    Property cmdL9(ByVal Idx As Integer) As ResponseL9
        Get
            Select Case Idx
                Case 0 : Return m_L9F1
                Case 1 : Return m_L9F2
                Case 2 : Return m_L9F3
                Case 3 : Return m_L9F4
                Case 4 : Return m_L9F5
                Case 5 : Return m_L9F6
                Case 6 : Return m_L9F7
            End Select
        End Get
        Set(ByVal Value As ResponseL9)
            Select Case Idx
                Case 0 : m_L9F1 = Value
                Case 1 : m_L9F2 = Value
                Case 2 : m_L9F3 = Value
                Case 3 : m_L9F4 = Value
                Case 4 : m_L9F5 = Value
                Case 5 : m_L9F6 = Value
                Case 6 : m_L9F7 = Value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Requests record no of gas table Gas. The payload is the gas as two decimal digits and the
    ''' record as two hex digits, so Gas 3, no 12 gives "03,0C". The reply's own gas number and
    ''' record number choose where the record is stored.
    ''' </summary>
    Function GasTableRead(ByVal Gas As Integer, ByVal no As Integer) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim rs As String
            Dim dat As String
            Dim sdat As String
            Dim sp As String()
            Dim gasN As Integer
            Dim rNo As UInt16

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "L9" : dat = "R" : sdat = CStr(Gas).PadLeft(2, "0"c) & "," & Hex(no).PadLeft(2, "0"c) : rs = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, dat, sdat, EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            sp = Split(rs, ",")
            ' The gas number in field 2 is decimal, while the record number in field 3 is hex.
            gasN = sp(2) : rNo = "&H" & sp(3)
            Select Case gasN
                ' ReDim Preserve sets the list's upper bound to exactly rNo. Entries 0 to rNo keep
                ' their contents and any above rNo are dropped, so records are normally read in
                ' ascending order.
                Case 0 : ReDim Preserve m_L9F1.R.List(rNo)
                Case 1 : ReDim Preserve m_L9F2.R.List(rNo)
                Case 2 : ReDim Preserve m_L9F3.R.List(rNo)
                Case 3 : ReDim Preserve m_L9F4.R.List(rNo)
                Case 4 : ReDim Preserve m_L9F5.R.List(rNo)
                Case 5 : ReDim Preserve m_L9F6.R.List(rNo)
                Case 6 : ReDim Preserve m_L9F7.R.List(rNo)
            End Select
            With cmdL9(gasN).R
                ' Fields 4 and 5 are kept as text. Fields 6 to 16 are all hex: the "&H" prefix
                ' lets the implicit conversion or CULng parse them.
                .List(rNo).GasName3 = sp(4)
                .List(rNo).GasName = sp(5)
                .List(rNo).FullScale = "&H" & sp(6)  ' mi
                .List(rNo).UnitCode = "&H" & sp(7)   ' unint
                .List(rNo).Digit = "&H" & sp(8)      ' Digit
                .List(rNo).Point = "&H" & sp(9)      ' Point
                .List(rNo).Warning = "&H" & sp(10)   ' Warning
                .List(rNo).Alarm = "&H" & sp(11)     ' Alarm
                .List(rNo).AlarmH = "&H" & sp(12)    ' Alarm High
                .List(rNo).ratioISO = CULng("&H" & sp(13))
                .List(rNo).ratioIEC = CULng("&H" & sp(14))
                .List(rNo).ratioSTN = CULng("&H" & sp(15))
                .List(rNo).BaseGasFlag = "&H" & sp(16)
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " SA: "
    Property cmdSA(ByVal Idx As Integer) As ResponseSA
        Get
            Return m_SA(Idx)
        End Get
        Set(ByVal Value As ResponseSA)
            m_SA(Idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' This parameterless override sends nothing and returns Nothing, which is 0 for an Integer
    ''' result. The per-gas overload below does the actual read.
    ''' </summary>
    Public Overrides Function AutoCALDensityRead() As Integer

        Return Nothing

    End Function
    ''' <summary>
    ''' Reads the auto-calibration density of gas, sent as two decimal digits. The reply's field 2,
    ''' read as hex, selects the m_SA slot. Field 3 splits into a one-character range code and the
    ''' data text, which CheckToGasValuePoint converts using the requested gas's decimal-point
    ''' setting.
    ''' </summary>
    Public Overloads Function AutoCALDensityRead(ByVal gas As Integer) As Integer
        Try
            Dim ret As Integer
            Dim cmd As String
            Dim dat As String
            Dim sdat As String
            Dim rs As String
            Dim sp As String()

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SA" : dat = "R" : sdat = CStr(gas).PadLeft(2, "0"c) : rs = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, dat, sdat, EndCodeEOT, rs, 10, "02")
            If ret <> 0 Then Return ret
            rs = Mid(rs, 1, Len(rs) - 4)
            sp = Split(rs, ",")
            With m_SA(CByte("&H" & sp(2)))
                .R.RangeStr = Mid(sp(3), 1, 1)
                .R.Data = Mid(sp(3), 2)
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends nothing and returns 0, so callers get success without writing any value to the device.
    ''' </summary>
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer

        Return Nothing

    End Function
#End Region

#End Region

End Class
