' Sends short two-letter commands to the instrument for display, sensor, channel and gas-table
' settings, and keeps what each reply holds in member fields that matching properties expose. Each
' command method sets m_CommTimeOut, builds an "R" (read) or "W" (write) request, sends it through
' MakeCmdStrAndSendCmdStr and parses the reply from character 10 onward. A write and a read of the
' same command parse the reply the same way into the same field, so a successful write also
' refreshes the cached value. Methods return 0 on success, pass through any nonzero send result,
' and return -9 when parsing or sending throws. Callers should read a property only after its
' method returned 0, because a failed call may leave the field cleared to 0 or unchanged.
' FastBumpRecord turns the latest GasDataHist row of each sensor into one bump record, fills
' m_SDMMailBump and stores the timestamp the device returns.
Partial Public Class NineK
    Inherits BaseDevice
#Region "Public Variables (Response)"

    Public Function FastBumpRecord(ByRef recDateTime As Date) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "D3"
            Dim sSubCmd As String = "W"
            ' PadRight adds trailing spaces up to 20 characters but never truncates, so a longer
            ' serial number is sent whole.
            Dim sData As String = Cradle.SerialNumber.Read.PadRight(20)
            Dim sDataSendAll As String = ""
            Dim sDataSend As String = ""
            Dim sResp As String = ""
            Dim strPv As String

            ' Builds before,after,judge for each sensor; with two sensors the payload is the
            ' serial, a comma, then "b0,a0,j0,b1,a1,j1".
            For i As Integer = 0 To SensorCmdCount - 1

                ' An IGNORE_DATA value is sent as the eight-character placeholder "********". Only
                ' a usable Before value sets Yes, which later gates PassFail and ResultTime.
                If GasDataHist(i, 0).Before = IGNORE_DATA Then
                    sDataSendAll &= sDataSend & "*".PadRight(8, "*")
                Else
                    ' Formats the value to width 8 using this sensor's decimal-point setting from
                    ' m_Point.
                    strPv = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).Before, m_Point.Read.Point(i), 8)
                    m_SDMMailBump(i).Yes = True
                    m_SDMMailBump(i).Before_TestGas = GasDataHist(i, 0).Before
                    sDataSendAll &= sDataSend & strPv
                End If
                ' sDataSend is empty only for the very first field, so every later field,
                ' including the next sensor's Before, gets a leading comma.
                sDataSend = ","

                If GasDataHist(i, 0).After = IGNORE_DATA Then
                    sDataSendAll &= sDataSend & "*".PadRight(8, "*")
                Else
                    strPv = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(i, 0).After, m_Point.Read.Point(i), 8)
                    ' After_TestResult is stored whenever After is usable, even for a sensor whose
                    ' Yes flag stayed unset.
                    m_SDMMailBump(i).After_TestResult = GasDataHist(i, 0).After
                    sDataSendAll &= sDataSend & strPv
                End If

                ' Sends 1 only when BumpJudge is exactly 1; any other value, such as 2 or -1, is
                ' sent as 0.
                sDataSendAll &= sDataSend & IIf(GasDataHist(i, 0).BumpJudge <> 1, 0, 1)

                If m_SDMMailBump(i).Yes = True Then
                    If GasDataHist(i, 0).BumpJudge <> 1 Then
                        m_SDMMailBump(i).PassFail = 0
                    Else
                        m_SDMMailBump(i).PassFail = 1
                    End If
                End If
            Next

            ' Joins the serial to the sensor fields with a comma; if SensorCmdCount is 0,
            ' sDataSend is still empty and only the padded serial is sent.
            sData &= sDataSend & sDataSendAll

            Dim nRet As Integer = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet

            ' Reads 12 characters from offset 10 as yyMMddHHmmss. A shorter reply throws and the
            ' method returns -9, even though the device already received the record and
            ' m_SDMMailBump was already changed.
            recDateTime = yyMMddHHmmss2DateTime(sResp.Substring(10, 12))

            ' Gives every sensor included in this record the same device timestamp.
            For i As Integer = 0 To SensorCmdCount - 1
                If m_SDMMailBump(i).Yes = True Then
                    m_SDMMailBump(i).ResultTime = recDateTime
                End If
            Next

            ' mDates(0) and GasBase.LunchBreak change only after a reply was received and its
            ' timestamp parsed.
            mDates(0) = recDateTime
            GasBase.LunchBreak = 1

            FastBumpRecord = 0

        Catch ex As Exception
            ' Only this method logs the exception; the other command methods here return -9
            ' without logging.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            FastBumpRecord = -9
        End Try

    End Function

#End Region

    Public Property cmdU5() As ResponseByte
        Get
            Return m_U5
        End Get
        Set(ByVal Value As ResponseByte)
            m_U5 = Value
        End Set
    End Property


    Public ReadOnly Property LCDUpsideDown() As StructureCommandResponse4
        Get
            Return m_LCDUpsideDown
        End Get
    End Property

    ''' <summary>
    ''' Clears m_U5.R before sending, so any failure leaves 0. The reply character at offset 10 is
    ''' one hex digit, for example "A" gives 10.
    ''' </summary>
    Public Function LCDInverseRead() As Integer
        Try
            m_U5.R = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "U5"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_U5.R = CInt("&H" & sResp.Substring(10, 1))
            LCDInverseRead = 0

        Catch ex As Exception
            LCDInverseRead = -9
        End Try
    End Function

    Public Function LCDInverseWrite(ByVal dat As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "U5"
            Dim sSubCmd As String = "W"
            ' Hex gives no padding, so 10 is sent as "A" and 26 as "1A", while the echo is parsed
            ' back from a single character.
            Dim sData As String = Hex(dat)
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_U5.R = CInt("&H" & sResp.Substring(10, 1))
            LCDInverseWrite = 0

        Catch ex As Exception
            LCDInverseWrite = -9
        End Try
    End Function
    ''' <summary>
    ''' The single reply character at offset 10 is read as a decimal digit; a non-digit throws and
    ''' yields -9.
    ''' </summary>
    Public Function LCDUpsideDownRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "KL"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_LCDUpsideDown.Read = CInt(sResp.Substring(10, 1))
            LCDUpsideDownRead = 0

        Catch ex As Exception
            LCDUpsideDownRead = -9
        End Try
    End Function
    Public Function LCDUpsideDownWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "KL"
            Dim sSubCmd As String = "W"
            ' The Integer converts implicitly to its decimal text, so 1 is sent as "1".
            Dim sData As String = dat
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_LCDUpsideDown.Read = CInt(sResp.Substring(10, 1))
            LCDUpsideDownWrite = 0

        Catch ex As Exception
            LCDUpsideDownWrite = -9
        End Try
    End Function


    ''' <summary>
    ''' Holds the value parsed by contrastRead and contrastWrite; assigning it sends nothing to the
    ''' device.
    ''' </summary>
    Public Property contrast() As Integer
        Get
            Return m_contrast
        End Get
        Set(ByVal Value As Integer)
            m_contrast = Value
        End Set
    End Property

    Friend Function contrastRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UL"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            ' Reads two decimal digits at offset 10, for example "07" gives 7.
            m_contrast = CInt(sResp.Substring(10, 2))

            contrastRead = 0


        Catch ex As Exception
            contrastRead = -9
        End Try
    End Function

    Friend Function contrastWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UL"
            Dim sSubCmd As String = "W"
            ' Pads to two digits, so 5 is sent as "05"; values of 100 or more go out as three
            ' digits.
            Dim sData As String = CStr(dat).PadLeft(2, "0")
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_contrast = CInt(sResp.Substring(10, 2))

            contrastWrite = 0


        Catch ex As Exception
            contrastWrite = -9
        End Try
    End Function

    Public ReadOnly Property IRAir() As Integer
        Get
            Return m_IRAir
        End Get
    End Property

    ''' <summary>
    ''' m_IRAir is set to 0 before sending, so a failed read leaves 0 instead of the previous value.
    ''' </summary>
    Public Function IRAirRead() As Integer
        Try
            m_IRAir = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "S7"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_IRAir = CInt(sResp.Substring(10, 1))
            IRAirRead = 0

        Catch ex As Exception
            IRAirRead = -9
        End Try
    End Function

    Public Function IRAirWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "S7"
            Dim sSubCmd As String = "W"
            Dim sData As String = dat
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_IRAir = CInt(sResp.Substring(10, 1))
            IRAirWrite = 0

        Catch ex As Exception
            IRAirWrite = -9
        End Try
    End Function

    Public Property cmdP7() As UInt32
        Get
            Return m_P7
        End Get
        Set(ByVal Value As UInt32)
            m_P7 = Value
        End Set
    End Property

    Public Function CO2AirConcentrationRead() As Integer
        Try
            m_P7 = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "P7"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            ' Removes the last four characters of the reply, then everything from offset 10 up to
            ' that point is the value, for example "000003E8" gives 1000.
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            ' The payload is converted from hex text.
            m_P7 = Convert.ToUInt32(sResp.Substring(10), 16)
            CO2AirConcentrationRead = 0

        Catch ex As Exception
            CO2AirConcentrationRead = -9
        End Try
    End Function

    Public Function CO2AirConcentrationWrite(ByVal dat As UInt32) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "P7"
            Dim sSubCmd As String = "W"
            ' Sends eight zero-padded hex digits, for example 1000 becomes "000003E8"; every
            ' UInt32 fits in eight digits.
            Dim sData As String = Hex(dat).PadLeft(8, "0")
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            m_P7 = Convert.ToUInt32(sResp.Substring(10), 16)
            CO2AirConcentrationWrite = 0

        Catch ex As Exception
            CO2AirConcentrationWrite = -9
        End Try
    End Function

    Public Property cmdUG() As ResponseByteChCmd
        Get
            Return m_UG
        End Get
        Set(ByVal Value As ResponseByteChCmd)
            m_UG = Value
        End Set
    End Property

    Public Function PortChannelRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UG"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            ' Strips the last four reply characters before splitting, so the final field is not
            ' carried into the channel values.
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            Dim inf() As String
            ' Fields 0 and 1 are skipped; fields from index 2 fill Ch in order, and Ch's current
            ' length decides how many are read. Fewer fields, or a value above 255, throws and
            ' returns -9 with earlier entries already overwritten.
            inf = Split(sResp, ",")
            For i As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(i) = CByte(inf(i + 2))
            Next
            PortChannelRead = 0

        Catch ex As Exception
            PortChannelRead = -9
        End Try
    End Function

    ''' <summary>
    ''' An empty lst sends an empty data field, and the reply is still parsed into m_UG.R.Ch.
    ''' </summary>
    Public Function PortChannelWrite(ByVal lst() As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UG"
            Dim sSubCmd As String = "W"
            Dim sData As String = ""
            Dim s As String = ""
            ' Sends the lst values joined by commas, for example {1,0,2} becomes
            ' "1,0,2". The reply then overwrites m_UG.R.Ch.
            For i As Integer = 0 To lst.Length - 1
                sData &= s
                s = ","
                sData &= lst(i)
            Next

            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            Dim inf() As String
            inf = Split(sResp, ",")
            For i As Integer = 0 To m_UG.R.Ch.Length - 1
                m_UG.R.Ch(i) = CByte(inf(i + 2))
            Next
            PortChannelWrite = 0

        Catch ex As Exception
            PortChannelWrite = -9
        End Try
    End Function

    Public ReadOnly Property LeakDispType() As Integer
        Get
            Return m_LeakDispType
        End Get
    End Property

    ''' <summary>
    ''' Clears m_LeakDispType first, so a failed read leaves 0.
    ''' </summary>
    Public Function ReadLeakDispType() As Integer
        Try
            m_LeakDispType = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UO"
            Dim sSubCmd As String = "R"
            Dim sData As String = ""
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            m_LeakDispType = CInt(sResp.Substring(10, 1))
            ReadLeakDispType = 0

        Catch ex As Exception
            ReadLeakDispType = -9
        End Try
    End Function
    Public Function WriteLeakDispType(ByVal dtype As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "UO"
            Dim sSubCmd As String = "W"
            Dim sData As String = CStr(dtype)
            Dim nRet As Integer
            Dim sResp As String = ""

            ' Resends until the reply at offset 10 repeats sData. i starts at 1, so with MaxRetry
            ' 2 there are three attempts before -5 is returned, and m_LeakDispType stays unchanged
            ' then.
            Dim i As Integer = 1
            Do
                nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
                If nRet <> 0 Then Return nRet
                If sData = sResp.Substring(10, sData.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop
            ' Stores only the first reply character, even if dtype had more digits.
            m_LeakDispType = CInt(sResp.Substring(10, 1))
            WriteLeakDispType = 0

        Catch ex As Exception
            WriteLeakDispType = -9
        End Try
    End Function

    ''' <summary>
    ''' m_IG is indexed by type row and name column; GasNameRead fills columns 0 to 6.
    ''' </summary>
    Public Property cmdIG(ByVal typ As Integer, ByVal idx As Integer) As String
        Get
            Return m_IG(typ, idx)
        End Get
        Set(ByVal Value As String)
            m_IG(typ, idx) = Value
        End Set
    End Property

    Public Overloads Function GasNameRead(ByVal typ As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "IG"
            Dim sSubCmd As String = "R"
            Dim sData As String = typ
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            Dim inf() As String
            inf = Split(sResp, ",")
            ' The row is taken from reply field 2 as a decimal number, not from typ, so the reply
            ' decides which row is filled. Fields 3 to 9 are stored as text, and a reply with
            ' fewer fields throws and returns -9.
            For i As Integer = 0 To 6
                m_IG(CByte(inf(2)), i) = inf(i + 3)
            Next
            GasNameRead = 0

        Catch ex As Exception
            GasNameRead = -9
        End Try
    End Function


    ''' <summary>
    ''' Maps indexes 0 to 6 onto seven separate fields. Any other index makes Get return the type's
    ''' default value and makes Set do nothing.
    ''' </summary>
    Public Property cmdL9(ByVal Idx As Integer) As ResponseL9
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
    Public Function GasTableRead(ByVal Gas As Integer, ByVal no As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "L9"
            Dim sSubCmd As String = "R"
            ' Gas is sent as two decimal digits and no as two hex digits, for example Gas 3 and no
            ' 20 give "03,14".
            Dim sData As String = CStr(Gas).PadLeft(2, "0") & "," & Hex(no).PadLeft(2, "0")
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            Dim inf() As String
            inf = Split(sResp, ",")

            ' The reply picks the table by decimal field 2 and the row by hex field 3.
            Dim L9No As Integer = CInt(inf(2))
            Dim Idx As UShort = "&H" & inf(3)
            ' ReDim Preserve sets the list's upper bound to Idx, making its length Idx+1. Reading
            ' rows in ascending order builds the list, while reading a lower row after a higher
            ' one drops the higher entries.
            Select Case L9No
                Case 0 : ReDim Preserve m_L9F1.R.List(Idx)
                Case 1 : ReDim Preserve m_L9F2.R.List(Idx)
                Case 2 : ReDim Preserve m_L9F3.R.List(Idx)
                Case 3 : ReDim Preserve m_L9F4.R.List(Idx)
                Case 4 : ReDim Preserve m_L9F5.R.List(Idx)
                Case 5 : ReDim Preserve m_L9F6.R.List(Idx)
                Case 6 : ReDim Preserve m_L9F7.R.List(Idx)
            End Select
            ' Fields 4 and 5 stay text; fields 6 to 16 go through "&H" conversion, so "0064"
            ' becomes 100. A missing field throws and returns -9.
            With cmdL9(L9No).R
                .List(Idx).GasName3 = inf(4)
                .List(Idx).GasName = inf(5)
                .List(Idx).FullScale = "&H" & inf(6)
                .List(Idx).UnitCode = "&H" & inf(7)
                .List(Idx).Digit = "&H" & inf(8)
                .List(Idx).Point = "&H" & inf(9)
                .List(Idx).Warning = "&H" & inf(10)
                .List(Idx).Alarm = "&H" & inf(11)
                .List(Idx).AlarmH = "&H" & inf(12)
                .List(Idx).ratioISO = "&H" & inf(13)
                .List(Idx).ratioIEC = "&H" & inf(14)
                .List(Idx).ratioSTN = "&H" & inf(15)
                .List(Idx).BaseGasFlag = "&H" & inf(16)
            End With

            GasTableRead = 0

        Catch ex As Exception
            GasTableRead = -9
        End Try
    End Function

    ''' <summary>
    ''' m_SA is indexed by the slot number that AutoCALDensityRead takes from the reply, not by the
    ''' requested gas.
    ''' </summary>
    Public Property cmdSA(ByVal Idx As Integer) As ResponseSA
        Get
            Return m_SA(Idx)
        End Get
        Set(ByVal Value As ResponseSA)
            m_SA(Idx) = Value
        End Set
    End Property
    ''' <summary>
    ''' The parameterless override has an empty body, so it returns 0 without contacting the device;
    ''' the gas-number overload does the work.
    ''' </summary>
    Public Overrides Function AutoCALDensityRead() As Integer
    End Function
    Public Overloads Function AutoCALDensityRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sCmd As String = "SA"
            Dim sSubCmd As String = "R"
            Dim sData As String = CStr(gas).PadLeft(2, "0")
            Dim nRet As Integer
            Dim sResp As String = ""

            nRet = MakeCmdStrAndSendCmdStr(sCmd, sSubCmd, sData, EOT, sResp, 10, "02")
            If nRet <> 0 Then Return nRet
            sResp = Mid(sResp, 1, Len(sResp) - 4)

            Dim inf() As String
            inf = Split(sResp, ",")
            ' The slot comes from hex field 2 of the reply. Field 3 is split into its first
            ' character and the rest, so "A0123" gives RangeStr "A" and Data "0123". Value uses
            ' the decimal point of the requested gas, not of the reply's slot.
            With m_SA(CByte("&H" & inf(2)))
                .R.RangeStr = Mid(inf(3), 1, 1)
                .R.Data = Mid(inf(3), 2)
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))
            End With
            AutoCALDensityRead = 0

        Catch ex As Exception
            AutoCALDensityRead = -9
        End Try
    End Function
    ''' <summary>
    ''' The body is empty, so the method returns 0 and sends nothing.
    ''' </summary>
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
    End Function
End Class
