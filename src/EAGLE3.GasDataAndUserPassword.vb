' Reads and writes a device's gas-channel setup, alternative-calibration data and user password
' through its two-letter command protocol. Each method assigns m_CommTimeOut, sends one command
' through MakeCmdStrAndSendCmdStr and returns that call's nonzero code unchanged. On success it
' parses the reply, by fixed character offsets or by comma fields, into the Read members of shared
' m_ fields. The indexed and read-only properties only expose those fields, so they hold device
' values only after the matching read or write has succeeded. Any exception during parsing is
' logged and reported as -9.
Imports DockingE2.General.AppLog

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "変数宣言"
    
    '----<<屋外用追加>>----

#End Region

    ''' <summary>
    ''' Sends GJ/R and fills the main and LO gas tables plus the per-channel name, full-scale,
    ''' digit, unit, point and sensor-type arrays; returns 0 on success.
    ''' </summary>
    Public Overrides Function AllGasDataRead() As Integer
        Try

            '----<<屋外用追加>>----データ形式が異なる(ガス名称の位置)
            Dim dat As String
            Dim ret As Integer
            Dim data As String = ""
            Dim idx As Integer

            ' Every command here assigns m_CommTimeOut from TimeOutA right before sending, so
            ' whatever value another command left there is replaced.
            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("GJ", "R", "", CHAR_EOT, data, 10, "02")
            ' A nonzero code from the send is passed straight back and nothing is parsed.
            If ret <> 0 Then Return ret

            ' Channel records are 56 characters plus one separator, starting at offset 10: the
            ' third record (idx = 3) starts at 10 + 2 * 57 = 124.
            For idx = 1 To SensorCmd7Count
                dat = data.Substring(10 + (idx - 1) * 57, 56)

                ' A record of 56 asterisks marks an unused channel; it gets "---" names, an empty
                ' or 0 unit, -101 for full scale and digit, and -100 for type.
                If dat = "".PadRight(56, "*"c) Then
                    m_Point.Read.Point(idx - 1) = 0
                    m_AllGasData.Read.GasName3(idx - 1) = "---"
                    m_AllGasData.Read.GasName(idx - 1) = "---"
                    m_AllGasData.Read.Unit(idx - 1) = ""
                    m_AllGasData.Read.FullScale(idx - 1) = -101
                    m_AllGasData.Read.Digit(idx - 1) = -101
                    m_AllGasData.Read.Type(idx - 1) = -100

                    m_GasCombination.Read.Sensor(idx - 1) = 0
                    m_name.Read.Data(idx - 1) = "---"
                    m_FullScale.Read.Data(idx - 1) = -101
                    m_digit.Read.Data(idx - 1) = -101
                    m_unit.Read.Data(idx - 1) = 0

                    m_SensorType.Read.Type(idx - 1) = -100

                Else
                End If
            Next

            '----<<屋外用追加>>----屋外用データ取得処理
            Dim d As Array
            Dim o As Integer
            Dim f As Integer
            Dim l As Integer
            Dim n As Integer

            ' In the comma fields, d(2) is an index offset n and the channel records begin at
            ' d(3).
            d = Split(data, ",")
            o = 0
            f = MAXINDEX_7ELEM
            l = 3
            n = CInt(d(2))

            ' With n = 0 the loop covers slots 0 to MAXINDEX_7ELEM; any other n leaves only i =
            ' MAXINDEX_7ELEM, written to slot MAXINDEX_7ELEM + n.
            If d(2) <> 0 Then
                o = MAXINDEX_7ELEM
                f = MAXINDEX_7ELEM
            End If

            For i As Integer = o To f
                ' idx is the 1-based slot, so idx - 1 and i + n name the same array entry.
                idx = i + n + 1 : dat = CStr(d(l + i))
                ' Record layout by 1-based column: 1-3 short name, 4-13 name, 14-21 full scale,
                ' 22-29 LO full scale, 30-37 digit, 38-45 LO digit, 46-49 unit, 50-53 LO unit, 54
                ' range flag, 55-56 type.
                m_AllGasData.Read.GasName3(i + n) = Trim(Mid(CStr(d(l + i)), 1, 3))
                m_AllGasData.Read.GasName(i + n) = Trim(Mid(CStr(d(l + i)), 4, 10))
                m_AllGasData.Read.FullScale(i + n) = CSngComma(Trim(Mid(CStr(d(l + i)), 14, 8)))
                m_AllGasData.Read.Digit(i + n) = CSngComma(Trim(Mid(CStr(d(l + i)), 30, 8)))
                m_AllGasData.Read.Unit(i + n) = Trim(Mid(CStr(d(l + i)), 46, 4))
                m_AllGasData.Read.Wrange(i + n) = Mid(CStr(d(l + i)), 54, 1)
                m_AllGasData.Read.Type(i + n) = CByte(Mid(CStr(d(l + i)), 55, 2))
                ' The point position comes from the digit text, not from the full-scale text.
                m_Point.Read.Point(idx - 1) = CheckPointPos(Trim(Mid(CStr(d(l + i)), 30, 8)))

                '----<<追加_発注・修正 ppmの時5桁表示:ST050A>>----------
                m_AllGasData_LO.Read.GasName3(i + n) = Trim(Mid(CStr(d(l + i)), 1, 3))
                m_AllGasData_LO.Read.GasName(i + n) = Trim(Mid(CStr(d(l + i)), 4, 10))
                m_AllGasData_LO.Read.FullScale(i + n) = CSngComma(Trim(Mid(CStr(d(l + i)), 22, 8)))
                m_AllGasData_LO.Read.Digit(i + n) = CSngComma(Trim(Mid(CStr(d(l + i)), 38, 8)))
                m_AllGasData_LO.Read.Unit(i + n) = Trim(Mid(CStr(d(l + i)), 50, 4))
                m_AllGasData_LO.Read.Wrange(i + n) = Mid(CStr(d(l + i)), 54, 1)
                m_AllGasData_LO.Read.Type(i + n) = CByte(Mid(CStr(d(l + i)), 55, 2))
                m_Point_LO.Read.Point(idx - 1) = CheckPointPos(Trim(Mid(CStr(d(l + i)), 38, 8)))

                ' When the range flag is false, the LO entry copies the main full scale, digit,
                ' unit and point, so both tables match for single-range channels.
                If Not m_AllGasData.Read.Wrange(i + n) Then
                    m_AllGasData_LO.Read.FullScale(i + n) = m_AllGasData.Read.FullScale(i + n)
                    m_AllGasData_LO.Read.Digit(i + n) = m_AllGasData.Read.Digit(i + n)
                    m_AllGasData_LO.Read.Unit(i + n) = m_AllGasData.Read.Unit(i + n)
                    m_Point_LO.Read.Point(idx - 1) = m_Point.Read.Point(idx - 1)
                End If

                '-----------------------------------------------------
                m_GasCombination.Read.Sensor(idx - 1) = idx
                m_name.Read.Data(idx - 1) = Mid(dat, 4, 10).Trim
                ' Full scale and digit go through CheckToGasValuePoint with the point found above,
                ' so it must be computed first.
                m_FullScale.Read.Data(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(dat, 14, 8), m_Point.Read.Point(idx - 1))
                m_digit.Read.Data(idx - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(dat, 30, 8), m_Point.Read.Point(idx - 1))
                m_unit.Read.Data(idx - 1) = g_ClsOther.StrUnitCode(Mid(dat, 46, 4).Trim)
                m_SensorType.Read.Type(idx - 1) = 0

            Next
            '---------------------------------------------------------------

            Return 0
        Catch ex As Exception
            ' Any parse or conversion error, such as a short reply or non-numeric text, ends up
            ' here and returns -9.
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
    End Function


    ''' <summary>
    ''' Sends GJ/W with the given payload, then rebuilds each channel from the LIData entry selected
    ''' by the table number the device echoes back.
    ''' </summary>
    Public Function AllGasIndexWrite(ByVal dat As String) As Integer
        Try

            Dim ret As Integer
            Dim data As String = ""

            Dim dat2 As String
            Dim intTableNo As Integer

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("GJ", "W", dat, CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret

            ' ReDim clears these four arrays to SensorCmdCount entries before refilling. GasName3
            ' is not resized, so it must already have at least that many slots.
            ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Digit(SensorCmdCount - 1)

            For idx As Integer = 1 To SensorCmdCount
                ' The table numbers are two hex digits every three characters from offset 10, so
                ' the second one is at 13-14.
                dat2 = data.Substring(10 + (idx - 1) * 3, 2)

                ' For example, "0A" gives table 10 and "00" gives table 0.
                intTableNo = CInt("&H" & dat2)
                m_TableNo(idx - 1) = intTableNo


                m_AllGasData.Read.GasName3(idx - 1) = LIData(idx - 1, intTableNo).Name3
                m_AllGasData.Read.GasName(idx - 1) = LIData(idx - 1, intTableNo).Name
                m_AllGasData.Read.FullScale(idx - 1) = LIData(idx - 1, intTableNo).FullScale
                m_AllGasData.Read.Digit(idx - 1) = LIData(idx - 1, intTableNo).Digit
                m_Point.Read.Point(idx - 1) = LIData(idx - 1, intTableNo).Point
                m_AllGasData.Read.Unit(idx - 1) = LIData(idx - 1, intTableNo).Unit

                ' Table 0, or a ten-asterisk name read back through AllGasData, turns the channel
                ' into an unused one with the same sentinel values that AllGasDataRead uses.
                If intTableNo = 0 Or AllGasData.Read.GasName(idx - 1) = "**********" Then
                    m_Point.Read.Point(idx - 1) = 0
                    m_AllGasData.Read.GasName(idx - 1) = "---"
                    m_AllGasData.Read.GasName3(idx - 1) = "---"
                    m_AllGasData.Read.Unit(idx - 1) = ""
                    m_AllGasData.Read.FullScale(idx - 1) = -101
                    m_AllGasData.Read.Digit(idx - 1) = -101

                    m_GasCombination.Read.Sensor(idx - 1) = 0
                    m_name.Read.Data(idx - 1) = "---"
                    m_FullScale.Read.Data(idx - 1) = -101
                    m_digit.Read.Data(idx - 1) = -101
                    m_unit.Read.Data(idx - 1) = 0

                    m_SensorType.Read.Type(idx - 1) = -100

                Else
                    m_GasCombination.Read.Sensor(idx - 1) = idx
                    m_name.Read.Data(idx - 1) = LIData(idx - 1, intTableNo).Name
                    m_FullScale.Read.Data(idx - 1) = LIData(idx - 1, intTableNo).FullScale
                    m_digit.Read.Data(idx - 1) = LIData(idx - 1, intTableNo).Digit
                    m_unit.Read.Data(idx - 1) = g_ClsOther.StrUnitCode(LIData(idx - 1, intTableNo).Unit.Trim)

                    ' The sensor type depends only on position: the first channel gets 0, the
                    ' second 1, and all others 6.
                    Select Case idx - 1
                        Case 0
                            m_SensorType.Read.Type(idx - 1) = 0
                        Case 1
                            m_SensorType.Read.Type(idx - 1) = 1
                        Case Else
                            m_SensorType.Read.Type(idx - 1) = 6
                    End Select

                End If

            Next

            '-------------------------------------------------------------------------------
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ' オプションガス(IG)
    Public Property cmdIG(ByVal typ As Integer, ByVal idx As Integer) As String
        Get
            ' Gives access to the option-gas names that GasNameRead fills, by type and by position
            ' 0-6.
            Return m_IG(typ, idx)
        End Get
        Set(ByVal Value As String)
            m_IG(typ, idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends IG/R for one type and stores seven names from the reply into m_IG.
    ''' </summary>
    Public Overloads Function GasNameRead(ByVal typ As Integer) As Integer
        Try
            Dim d() As String
            Dim ret As Integer
            Dim data As String = ""

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("IG", "R", typ, CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret
            ' The last four characters of the reply are dropped before splitting, so they never
            ' reach the last field.
            data = Mid(data, 1, Len(data) - 4)
            d = Split(data, ",")

            For i As Integer = 0 To 6
                ' The first index comes from reply field 2, not from the typ argument, so the row
                ' written is the one the device reports.
                m_IG(CByte(d(2)), i) = d(3 + i)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ' I2C 見込みスパン候補ガス
    Public Property cmdI2C(ByVal idx As Integer) As Byte
        Get
            ' Each flag is set by AlternativeGasCheck.
            Return m_I2C(idx)
        End Get
        Set(ByVal Value As Byte)
            m_I2C(idx) = Value
        End Set
    End Property

    ' I2 代替校正
    Public Property cmdI2(ByVal idx As Integer) As Byte
        Get
            ' Each flag is set by AlternativeGasRead or AlternativeGasWrite.
            Return m_I2(idx)
        End Get
        Set(ByVal Value As Byte)
            m_I2(idx) = Value
        End Set
    End Property

    Public Property cmdI2D(ByVal idx As Integer) As Single
        Get
            ' Each factor is set by AlternativeGasFactorRead.
            Return m_I2D(idx)
        End Get
        Set(ByVal Value As Single)
            m_I2D(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends I2/R; reply field 2 carries seven single-character flags, one per channel.
    ''' </summary>
    Public Function AlternativeGasRead() As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            Dim d As Array

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("I2", "R", "", CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret

            data = Mid(data, 1, Len(data) - 4)
            d = Split(data, ",")
            For idx As Integer = 0 To 6
                ' Each character is converted to a Byte, so a "1" at position 3 stores 1 in
                ' m_I2(2). A non-digit throws and returns -9.
                m_I2(idx) = Mid$(CStr(d(2)), idx + 1, 1)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends I2/W with the given payload and refreshes m_I2 from the echoed reply, parsed the same
    ''' way as in AlternativeGasRead.
    ''' </summary>
    Public Function AlternativeGasWrite(ByVal dat As String) As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            Dim d As Array

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("I2", "W", dat, CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret

            data = Mid(data, 1, Len(data) - 4)
            d = Split(data, ",")

            For idx As Integer = 0 To 6
                m_I2(idx) = Mid$(CStr(d(2)), idx + 1, 1)
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends I2/C and stores the seven flags from field 2 into m_I2C rather than m_I2.
    ''' </summary>
    Public Function AlternativeGasCheck() As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            Dim d As Array

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("I2", "C", "", CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret

            data = Mid(data, 1, Len(data) - 4)
            d = Split(data, ",")

            For idx As Integer = 0 To 6
                m_I2C(idx) = Mid$(CStr(d(2)), idx + 1, 1)
            Next
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends I2/D; fields 2 to 8 each hold one hex-encoded factor for channels 0 to 6.
    ''' </summary>
    Public Function AlternativeGasFactorRead() As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            Dim d As Array

            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("I2", "D", "", CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret

            data = Mid(data, 1, Len(data) - 4)
            d = Split(data, ",")

            For idx As Integer = 0 To 6
                ' Hex2Single turns each field into a Single, so field 2 becomes m_I2D(0).
                m_I2D(idx) = Hex2Single(CStr(d(idx + 2)))
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Returns the structure whose Read member UserPasswordSetRead and UserPasswordSetWrite fill.
    ''' </summary>
    Public ReadOnly Property UserPasswordOnOff() As StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    Public ReadOnly Property UserPassword() As StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property
    ''' <summary>
    ''' Sends MO/R; the reply has the on/off flag at offset 10 and a four-character password at
    ''' offsets 12-15.
    ''' </summary>
    Public Function UserPasswordSetRead() As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("MO", "R", "", CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret
            m_UserPasswordOnOff.Read = data.Substring(10, 1)
            m_UserPassword.Read = data.Substring(12, 4)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends "isOn,password" with MO/W and reparses the echoed reply with the same offsets, so the
    ''' Read members show what the device returned.
    ''' </summary>
    Public Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        Try
            Dim ret As Integer
            Dim data As String = ""
            m_CommTimeOut = g_Setting.TimeOutA 'MUST -----------<<20160921_再転送機能対応>>
            ret = Me.MakeCmdStrAndSendCmdStr("MO", "W", CStr(isOn) & "," & dat, CHAR_EOT, data, 10, "02")
            If ret <> 0 Then Return ret
            m_UserPasswordOnOff.Read = data.Substring(10, 1)
            m_UserPassword.Read = data.Substring(12, 4)
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Returns m_MaintePasswordOnOff as it stands; no method in this file assigns it.
    ''' </summary>
    Public ReadOnly Property MaintePasswordOnOff() As StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    Public ReadOnly Property MaintePassword() As StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property
End Class
