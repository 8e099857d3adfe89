' Runs the EAGLE3 calibration and configuration commands over the device link and caches what the
' replies report. Each command method sets the shared m_CommTimeOut from g_Setting.TimeOutA and
' sends a two-letter command with a mode letter (R, W, S, E or C) through MakeCmdStrAndSendCmdStr.
' It then reads fixed character offsets or comma-separated fields of the reply into instance
' buffers (m_S4, m_SA, m_LY, m_CalGroup, m_SDMCal and others), which the indexed properties
' expose. Return codes are uniform: 0 on success, a nonzero sender code passed through unchanged,
' -5 when a write's echo never matches after retries, and -9 for any exception, which is logged
' with its stack trace. Value conversions index m_Point.Read.Point by gas or sensor, so those
' decimal-point settings must already be loaded.
Option Strict Off
Option Explicit On

Imports DockingE2.BaseCommunication
Imports DockingE2.BaseDeclarations
Imports DOCKINGE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "  CONSTANTS "


#End Region


#Region "  PUBLIC VarIABLES "



#End Region

#Region "  Communication"

    '20090420 ADD BEGIN
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Dim cmdX As String
        Dim dataX As String
        Dim ret As Integer
        Dim rcvData As String

        Try
            ' The timeout is instance state shared by every command, so each method sets it again
            ' before sending rather than relying on an earlier call.
            m_CommTimeOut = g_Setting.TimeOutA
            cmdX = "XS"
            ' PadRight only widens, so a name shorter than 16 characters is space-filled to 16,
            ' while a longer one is sent whole.
            dataX = "**," & Station.PadRight(16, " "c)
            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr(cmdX, "W", dataX, CHAR_EOT, rcvData, 10, "02")

            If ret <> 0 Then
                Return ret
            End If
            ' The device's copy of the station ID is taken from the reply as 16 characters
            ' starting at offset 13. A reply shorter than 29 characters throws here and the method
            ' returns -9.
            m_Station = rcvData.Substring(13, 16)


            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public ReadOnly Property vibration() As String
        Get
            ' Filled only by AlarmCheckRead; it stays at its previous value until a read succeeds.
            Return m_vibration
        End Get
    End Property

    Public Overrides Function AlarmCheckStart(ByVal dat As String) As Integer
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' The caller's data is sent with ",00000000" appended, so dat supplies only the
            ' leading field.
            ret = MakeCmdStrAndSendCmdStr("RM", "S", dat & ",00000000", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' The three flags are single characters at offsets 10, 12 and 14, which skips a
            ' separator between each. A non-digit at any of those positions makes CInt throw, and
            ' the method then returns -9.
            m_AlarmCheck.Data1 = CInt(rcvData.Substring(10, 1))
            m_AlarmCheck.Data2 = CInt(rcvData.Substring(12, 1))
            m_AlarmCheck.Data3 = CInt(rcvData.Substring(14, 1))

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function AlarmCheckEnd() As Integer
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Pairs with AlarmCheckStart. The reply is checked only through the sender's return
            ' code and its contents are not parsed.
            ret = MakeCmdStrAndSendCmdStr("RM", "E", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function AlarmCheckRead() As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim strAry As Array

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr("RM", "R", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' Split with a comma separator yields a zero-based array. Index 6 is the seventh
            ' field, so a reply with fewer than seven fields throws and leaves m_vibration
            ' unchanged.
            strAry = Split(rcvData, ",")
            m_vibration = strAry(6)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function RecoveryFactorySettings() As Integer
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Uses the same FB command as SaveFactorySettings, with mode R instead of W. The reply
            ' body is ignored.
            ret = MakeCmdStrAndSendCmdStr("FB", "R", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function SaveFactorySettings() As Integer    '현재 설정을 공장 출하 설정으로 저장
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr("FB", "W", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    ReadOnly Property RadioRuleString(ByVal Index As Integer) As StructureCommandResponse9  'Since 20080515
        Get
            ' Returns the cached structure for Index; RadioRuleStringRead or RadioRuleStringWrite
            ' must run first for Read to hold text.
            Return m_RadioRuleString(Index)
        End Get
    End Property

    Public Function RadioRuleStringRead(ByVal Index As Integer) As Integer    'Since 20080515
        Dim ret As Integer
        Dim rcvData As String

        Try
            ' The cached text is cleared before sending, so after any failure Read is Nothing and
            ' never shows a stale value.
            m_RadioRuleString(Index).Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Index is an Integer passed where command data is expected; Option Strict Off lets it
            ' convert implicitly, so index 3 is sent as "3" without padding.
            ret = MakeCmdStrAndSendCmdStr("V0", "R", Index, CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' The rule text is a 30-character field at offset 12, trimmed of the space padding the
            ' write side adds.
            m_RadioRuleString(Index).Read = rcvData.Substring(12, 30).Trim '2009_0315
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function RadioRuleStringWrite(ByVal Index As Integer, ByVal dat As String) As Integer    'Since 20080515
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_RadioRuleString(Index).Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Padding to 30 characters matches the fixed field width that both this method and
            ' RadioRuleStringRead read back at offset 12.
            ret = MakeCmdStrAndSendCmdStr("V0", "W", Index & "," & dat.PadRight(30, " "c), CHAR_EOT, rcvData, 10, "02") '2009_0315
            If ret <> 0 Then
                Return ret
            End If

            ' The cache is refilled from the device's reply, not from dat, so it shows what the
            ' device actually stored.
            m_RadioRuleString(Index).Read = rcvData.Substring(12, 30).Trim '2009_0315

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
#End Region


#Region "  Step 3"
    Property cmdS4(ByVal Idx As Integer) As ResponseS4
        Get
            Return m_S4(Idx)
        End Get
        Set(ByVal Value As ResponseS4)
            m_S4(Idx) = Value
        End Set
    End Property

    Public Function LimitCalConsRead(ByVal gas As Integer) As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim varData() As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' The gas index goes out as two decimal digits, so gas 3 becomes "03".
            ret = MakeCmdStrAndSendCmdStr("S4", "R", CStr(gas).PadLeft(2, "0"), CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' The last four characters of the reply are dropped before splitting, so they never
            ' reach the last field.
            rcvData = Mid(rcvData, 1, Len(rcvData) - 4)
            varData = Split(rcvData, ",")

            ' The record is selected by field 2 read as hexadecimal, not by the gas argument. For
            ' gas 3 the reply field "03" selects m_S4(3). For each limit, the first character of
            ' its field is the range code and the rest is the raw number, which is scaled by the
            ' gas's decimal-point count.
            With m_S4(CByte("&H" & varData(2)))
                .R.LimitLower.RangeStr = Mid(varData(3), 1, 1)
                .R.LimitLower.Data = Mid(varData(3), 2)
                .R.LimitLower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitLower.Data, m_Point.Read.Point(gas))

                .R.LimitUpper.RangeStr = Mid(varData(4), 1, 1)
                .R.LimitUpper.Data = Mid(varData(4), 2)
                .R.LimitUpper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitUpper.Data, m_Point.Read.Point(gas))
            End With

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

#End Region

#Region "  Step 2"
    Property cmdSA(ByVal Idx As Integer) As ResponseSA
        Get
            Return m_SA(Idx)
        End Get
        Set(ByVal Value As ResponseSA)
            m_SA(Idx) = Value
        End Set
    End Property


    Public Overrides Function AutoCALDensityRead() As Integer
    End Function

    Public Overloads Function AutoCALDensityRead(ByVal gas As Integer) As Integer 'Since 20080525
        Dim ret As Integer
        Dim rcvData As String
        Dim varData() As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Same request shape as LimitCalConsRead: the gas index goes out as two decimal digits
            ' and the reply is parsed the same way.
            ret = MakeCmdStrAndSendCmdStr("SA", "R", CStr(gas).PadLeft(2, "0"), CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            rcvData = Mid(rcvData, 1, Len(rcvData) - 4)
            varData = Split(rcvData, ",")

            ' As in LimitCalConsRead, field 2 is read as hexadecimal to choose the m_SA entry, and
            ' field 3 splits into a one-character range code and the data.
            With m_SA(CByte("&H" & varData(2)))
                .R.RangeStr = Mid(varData(3), 1, 1)
                .R.Data = Mid(varData(3), 2)
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))   'Since 20080512
            End With

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overloads Function AutoCALDensityWrite(ByVal gas As Integer, ByVal dat As ResponseSA) As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim varData() As String
        Dim dataX As String
        Dim retryCount As Integer
        Dim sndData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            ' Unlike the reads, the write formats the gas index as two hexadecimal digits. Gas 12
            ' is sent as "0C", while the read methods would send "12".
            dataX = gas.ToString("X2") & ","

            dataX = dataX & dat.R.RangeStr
            ' The data is right-aligned to 8 characters. The payload is then gas, comma, range
            ' character and data, for example "03,A" followed by the padded number.
            dataX = dataX & (dat.R.Data).PadLeft(8)


            sndData = ""
            rcvData = ""
            retryCount = 1

            Do
                ret = MakeCmdStrAndSendCmdStr("SA", "W", dataX, CHAR_EOT, rcvData, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                ' The device echoes the payload starting at offset 10, and the write is accepted
                ' only when the echo matches exactly. retryCount starts at 1 and gives up once it
                ' exceeds MaxRetry. With MaxRetry 2, the counter reaches 1, 2 and 3, so there are
                ' three sends before -5 is returned.
                If dataX = rcvData.Substring(10, dataX.Length) Then Exit Do

                If retryCount > g_Setting.MaxRetry Then
                    Return -5     'Since 20080729
                End If
                retryCount = retryCount + 1
            Loop

            ' After a matching echo, the reply is parsed exactly as in the read overload, so m_SA
            ' reflects the device's stored value.
            rcvData = Mid(rcvData, 1, Len(rcvData) - 4)
            varData = Split(rcvData, ",")

            With m_SA(CByte("&H" & varData(2)))
                .R.RangeStr = Mid(varData(3), 1, 1)
                .R.Data = Mid(varData(3), 2)
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))   'Since 20080512
            End With

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    ReadOnly Property CalGroup(ByVal Index As Integer) As Integer         'Since 20080516
        Get
            ' Holds one group digit per sensor for SensorCmd7Count sensors, as filled by
            ' CalGroupRead or CalGroupWrite.
            Return m_CalGroup(Index)
        End Get
    End Property

    Public Function CalGroupRead() As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim i As Integer

        Try
            ' All groups are zeroed first, so a failed or aborted read leaves zeros instead of
            ' earlier values.
            For i = 0 To SensorCmd7Count - 1
                m_CalGroup(i) = 0
            Next

            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr("LQ", "R", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            For i = 0 To SensorCmd7Count - 1
                ' This read expects the group digits packed with no separators from offset 10, one
                ' character per sensor.
                m_CalGroup(i) = CInt(rcvData.Substring(10 + i, 1))
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Function CalGroupWrite(ByVal dat() As Integer) As Integer    'Since 20080516
        Dim ret As Integer
        Dim rcvData As String
        Dim i As Integer
        Dim retryCount As Integer
        Dim sndData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            sndData = ""
            rcvData = ""
            retryCount = 1

            sndData = ""
            Dim Tmp As String = ""
            ' dat must hold at least SensorCmd7Count entries; they are joined with commas, so
            ' {1,0,2} becomes "1,0,2".
            For i = 0 To SensorCmd7Count - 1
                sndData = sndData & Tmp & dat(i)
                Tmp = ","
            Next

            Do
                ret = MakeCmdStrAndSendCmdStr("LQ", "W", sndData, CHAR_EOT, rcvData, 10, "02")
                If ret <> 0 Then
                    Return ret
                End If

                ' The write is retried until the echo at offset 10 matches the sent list, with the
                ' same MaxRetry counting as AutoCALDensityWrite.
                If sndData = rcvData.Substring(10, sndData.Length) Then Exit Do

                If retryCount > g_Setting.MaxRetry Then
                    Return -5     'Since 20080729
                End If
                retryCount = retryCount + 1
            Loop


            For i = 0 To SensorCmd7Count - 1
                ' The echoed list contains commas, so the digits are read at every second position
                ' (offsets 10, 12, 14 and so on). Each group is assumed to be a single digit.
                m_CalGroup(i) = CInt(rcvData.Substring(10 + i * 2, 1))
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

#End Region



#Region " Step 0 "
    Public Property cmdLY() As ResponseLY
        Get
            ' The whole structure is returned and assigned as a unit; LimitCylinderGRead fills its
            ' Lower and Upper channel arrays.
            Return m_LY
        End Get
        Set(ByVal value As ResponseLY)
            m_LY = value
        End Set
    End Property

    Public Function LimitCylinderGRead(ByVal gas As Integer) As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim varData() As String
        Dim i As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr("LY", "R", CStr(gas).PadLeft(2, "0"), CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            rcvData = Mid(rcvData, 1, Len(rcvData) - 4)
            varData = Split(rcvData, ",")

            ' Each character of field 2 becomes one byte of Lower.Ch, and the array length sets
            ' how many are read. If the field is shorter than the array, Mid returns an empty
            ' string, CByte throws, and the method returns -9.
            For i = 0 To m_LY.R.Lower.Ch.Length - 1
                m_LY.R.Lower.Ch(i) = CByte(Mid(varData(2), i + 1, 1))
            Next

            For i = 0 To m_LY.R.Upper.Ch.Length - 1
                m_LY.R.Upper.Ch(i) = CByte(Mid(varData(3), i + 1, 1))
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroCalibrationRead() As Integer
        Dim ret As Integer
        Dim rcvData As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' Only the sender's return code is checked; the reply content is discarded.
            ret = MakeCmdStrAndSendCmdStr("SZ", "R", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroCalibrationWrite() As Integer
        Dim ret As Integer
        Dim dataX() As String
        Dim rcvData As String
        Dim i As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ' The same fixed data string is always sent, regardless of which sensors are present.
            ret = MakeCmdStrAndSendCmdStr("SZ", "W", "1111111", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If


            ' Once the device accepts the command, every sensor's applied zero is reset to 0, then
            ' entry 1 is overwritten with 20.9. The array must therefore have at least two
            ' entries.
            For i = 0 To SensorCmd7Count - 1
                m_SDMCal(i).AppliedZero = 0
            Next

            m_SDMCal(1).AppliedZero = 20.9F

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroCalibrationCheck() As Integer
        Dim ret As Integer
        Dim rcvData As String
        Dim i As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr("SZ", "C", "", CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' Each sensor's status is one character from offset 10 onward: "1" maps to OK, "2" to
            ' OUTZEROSENSOR and "0" to NONE. Any other character leaves that sensor's previous
            ' status untouched.
            For i = 1 To SensorCmd7Count
                If rcvData.Substring(10 + (i - 1), 1) = "1" Then     '정상
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = EnumZeroFail.OK
                ElseIf rcvData.Substring(10 + (i - 1), 1) = "2" Then '과도한 표류
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = EnumZeroFail.OUTZEROSENSOR
                ElseIf rcvData.Substring(10 + (i - 1), 1) = "0" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = EnumZeroFail.NONE
                End If

            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function

#End Region



#Region " Annex "
    Public Overrides Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
    End Function

    Function Str2Single(ByVal data As String, ByVal Point As Integer) As Single
        ' The string is scaled down by Point decimal places. For example, "1234" with Point 2
        ' gives 1234 × 0.01 = 12.34. The two marker strings map to the negative codes that
        ' Single2Str turns back into text, and any other non-numeric input returns the function's
        ' default of 0.
        If IsNumeric(data) Then
            Str2Single = CSng(data) * System.Math.Pow(0.1, Point)
        Else
            If data = enumGasEventNODATAStr Then
                Str2Single = -10253
            ElseIf data = enumGasEventIMPOSSIBLEStr Then
                Str2Single = -10254
            End If
        End If
    End Function
    Public Function Single2Str(ByVal data As Single, ByVal Point As Integer) As String
        If data = -10253 Then
            Single2Str = enumGasEventNODATAStr
        ElseIf data = -10254 Then
            Single2Str = enumGasEventIMPOSSIBLEStr
        Else
            ' This is the inverse scaling. For 12.34 with Point 2, 12.34 / 0.01 = 1234, which CInt
            ' rounds and which is right-aligned to "    1234".
            Single2Str = CStr(CInt(data / System.Math.Pow(0.1, Point))).PadLeft(8)
        End If
    End Function
    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
        Dim ret As Integer
        Dim cmdX As String
        Dim dataX As String
        Dim tmpData As String
        Dim rcvData As String
        Dim i As Integer
        Dim dat As String
        Dim Tmp As String
        ' Tracks which sensors really received a value, so the cached calibration is only updated
        ' for those after the device accepts the write.
        Dim applied(SensorCmdCount - 1) As Boolean

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdX = "S2"
            ' The payload starts with the cradle serial number space-padded to 20 characters, so
            ' that serial number must already have been read.
            dataX = Me.Cradle.SerialNumber.Read.PadRight(20)

            dat = ""
            Tmp = ""
            For i = 0 To SensorCmdCount - 1

                ' A sensorValue of -1 means no value for that sensor and is sent as eight
                ' asterisks, leaving applied False.
                If sensorValue(i) = -1 Then
                    dat = dat & Tmp & "*".PadRight(8, "*"c)
                Else
                    tmpData = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                    dat = dat & Tmp & tmpData
                    ' When the formatter returns "*****", the field is sent but the sensor is not
                    ' counted as applied.
                    If tmpData = "*****" Then '2009.5.13 : For Cal : "*" for No Save Data
                    Else
                        applied(i) = True
                    End If
                End If

                Tmp = ","
            Next

            ' After the loop Tmp is ",", which separates the serial number from the per-sensor
            ' fields.
            dataX = dataX & Tmp & dat

            rcvData = ""
            ret = MakeCmdStrAndSendCmdStr(cmdX, "W", dataX, CHAR_EOT, rcvData, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' Cached results change only after a successful send. Each applied sensor is flagged
            ' in m_SDMMailCal and its value is recorded as the applied calibration.
            For i = 0 To SensorCmdCount - 1
                If applied(i) Then
                    m_SDMMailCal(i).Yes = True
                    m_SDMCal(i).Applied = sensorValue(i)
                End If
            Next


            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


#End Region


End Class
