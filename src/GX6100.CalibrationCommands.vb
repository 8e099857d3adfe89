' Sends calibration and configuration commands to the GX6100 and records the replies in member
' state that other code reads. The command methods set m_CommTimeOut from g_Setting.TimeOutA, call
' MakeCmdStrAndSendCmdStr with a two-letter command, a mode letter (W, R or C) and a data string,
' and return that call's nonzero code unchanged, 0 on success, or -9 when an exception is thrown.
' The write commands SZ and S2 each have a C check command whose reply holds one status character
' per sensor from index 10 onward. GasCalibrationWrite2 sets the m_SDMMailCal Yes flags that
' GasCalibrationCheck then needs. AllGasDataRead parses a GJ reply into several parallel
' per-sensor tables and into m_GJ.
Imports System.IO.Ports
Imports DockingE2.General
Imports DockingE2.SerialPortLib

Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' Reads IRDA_GETN bytes at address from the dump file at mBinDumpPath and scans them in chunks
    ''' of recsize bytes. A chunk counts as blank when all of its bytes are &amp;HFF. The result
    ''' holds bit flags: 1 means a blank chunk was found, 2 means a chunk holding data was found,
    ''' and 3 means both. For example, with recsize 16, if the first chunk holds data and the second
    ''' is all &amp;HFF, then rc2 becomes 1 and then rc becomes 1, and the method returns 3.
    ''' </summary>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        Dim f As Integer = FreeFile()

        Dim Data() As Byte, s, e As Integer
        Dim sameData As Boolean
        f = FreeFile()
        FileOpen(f, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        ' getFlashDump can return fewer bytes than IRDA_GETN, so the scan below clips each chunk
        ' to Data.Length.
        Data = getFlashDump(f, address, IRDA_GETN)
        FileClose(f)

        Dim rc As Integer = 0
        Dim rc2 As Integer = 0
        'check records as increasing
        For s = 0 To IRDA_GETN - 1 Step recsize
            'check for same data
            sameData = False
            ' When s is at or past the end of Data, Math.Min gives a negative bound and the loop
            ' runs no times. sameData then stays False, so that chunk is counted as blank.
            For e = 0 To Math.Min(recsize, Data.Length - s) - 1
                'If there is anything in here at all then
                If Data(s + e) <> &HFF Then sameData = True : Exit For
            Next
            If sameData = False Then
                rc = 1
                ' With break set, the scan stops at the first blank chunk, so the result is 1, or
                ' 3 if data was seen in an earlier chunk.
                If break = True Then Exit For
            Else
                rc2 = 1
            End If
            'If we found a blank and a record, we pass it
            If rc = 1 And rc2 = 1 Then Exit For
        Next

        Return rc2 * 2 + rc
    End Function

    Public Overrides Function PowerOffWrite() As Integer
        Try
            ' The flag is cleared first, so a failed send or an exception leaves it False.
            m_PowerOff.Write = False
            Dim retData As String = ""
            Dim tmpCmd As String
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            tmpCmd = "RO"
            ' The reply is kept in retData, and its character at index 10 is compared with CH_ACK.
            ' A reply shorter than 11 characters makes Substring throw, which returns -9.
            rc = MakeCmdStrAndSendCmdStr(tmpCmd, "W", "", CH_EOT, retData, 10, "02")
            If rc <> 0 Then
                PowerOffWrite = rc
                Exit Function
            End If
            'Check ACK
            If retData.Substring(10, 1) = CH_ACK Then
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If
            ' The method returns 0 even when no ACK came back, so callers must read
            ' m_PowerOff.Write to learn the outcome.
            PowerOffWrite = 0
        Catch ex As Exception
            PowerOffWrite = -9
        End Try
    End Function

    Public Overrides Function EEPROMWrite() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            ' Sends DW in W mode with no data. The reply argument is a literal, so nothing from
            ' the reply is kept.
            rc = MakeCmdStrAndSendCmdStr("DW", "W", "", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                EEPROMWrite = rc
                Exit Function
            End If

            EEPROMWrite = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function RecoveryFactorySettings() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            ' RecoveryFactorySettings sends FB in R mode, and SaveFactorySettings below sends the
            ' same command in W mode.
            rc = MakeCmdStrAndSendCmdStr("FB", "R", "", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                RecoveryFactorySettings = rc
                Exit Function
            End If

            RecoveryFactorySettings = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function SaveFactorySettings() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            rc = MakeCmdStrAndSendCmdStr("FB", "W", "", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                SaveFactorySettings = rc
                Exit Function
            End If

            SaveFactorySettings = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroCalibrationRead() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            rc = MakeCmdStrAndSendCmdStr("SZ", "R", "", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                ZeroCalibrationRead = rc
                Exit Function
            End If

            ZeroCalibrationRead = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function ZeroCalibrationWrite() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            ' The data field is seven "1" characters.
            rc = MakeCmdStrAndSendCmdStr("SZ", "W", "1111111", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                ZeroCalibrationWrite = rc
                Exit Function
            End If

            ' Clears AppliedZero for every sensor only after the device accepted the command.
            ' Index 1 is then set to 20.9, which overrides the 0 just written for it.
            For i = 0 To SensorCmd7Count - 1
                m_SDMCal(i).AppliedZero = 0
            Next
            m_SDMCal(1).AppliedZero = 20.9
            ZeroCalibrationWrite = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads one status character per sensor, starting at index 10 of the reply.
    ''' </summary>
    Public Overrides Function ZeroCalibrationCheck() As Integer
        Try
            Dim retData As String = ""
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            rc = MakeCmdStrAndSendCmdStr("SZ", "C", "", CH_EOT, retData, 10, "02")
            If rc <> 0 Then
                ZeroCalibrationCheck = rc
                Exit Function
            End If

            ' The codes map as "1" to 0, "0" to 1 and "2" to -1, and any other character leaves
            ' the previous SensorIsOK value in place. For example, reply characters "102" from
            ' index 10 give sensor 0 = 0, sensor 1 = 1 and sensor 2 = -1.
            For i = 1 To SensorCmd7Count
                If retData.Substring(10 + (i - 1), 1) = "1" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 0
                ElseIf retData.Substring(10 + (i - 1), 1) = "2" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = -1
                ElseIf retData.Substring(10 + (i - 1), 1) = "0" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 1
                End If
            Next

            ZeroCalibrationCheck = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Property N2CalResult() As String
        Get
            Return m_N2CalResult
        End Get
        Set(ByVal value As String)
            m_N2CalResult = value
        End Set
    End Property

    Public Function ExecN2Cal(ByVal dat As String) As Integer
        Try
            Dim rc As Integer

            m_CommTimeOut = g_Setting.TimeOutA

            ' The caller's dat string is sent unchanged as the SN data field.
            rc = MakeCmdStrAndSendCmdStr("SN", "W", dat, CH_EOT, "", 10, "02")
            If rc <> 0 Then
                ExecN2Cal = rc
                Exit Function
            End If

            ExecN2Cal = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function ExecN2CalCheck() As Integer
        Try
            Dim rc As Integer
            Dim retData As String = ""

            m_CommTimeOut = g_Setting.TimeOutA

            rc = MakeCmdStrAndSendCmdStr("SN", "C", "", CH_EOT, retData, 10, "02")
            If rc <> 0 Then
                ExecN2CalCheck = rc
                Exit Function
            End If

            ' Keeps the seven characters from index 10, which N2CalResult then exposes. A shorter
            ' reply throws, which leaves m_N2CalResult unchanged and returns -9.
            m_N2CalResult = retData.Substring(10, 7)

            ExecN2CalCheck = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
    End Function

    ''' <summary>
    ''' Numeric text is scaled down by Point decimal places, so "1234" with Point 2 gives 12.34. The
    ''' two event strings map to the sentinels -10253 and -10254, which Single2Str maps back. Any
    ''' other text reaches the end of the function and yields the default Single, 0.
    ''' </summary>
    Function Str2Single(ByVal data As String, ByVal Point As Integer) As Single
        If IsNumeric(data) Then
            Return CSng(data) * (0.1 ^ Point)
        ElseIf data = enumGasEventNODATAStr Then
            Return -10253
        ElseIf data = enumGasEventIMPOSSIBLEStr Then
            Return -10254
        End If
    End Function

    Function Single2Str(ByVal data As Single, ByVal Point As Integer) As String
        If data = -10253 Then
            Return enumGasEventNODATAStr
        ElseIf data = -10254 Then
            Return enumGasEventIMPOSSIBLEStr
        Else
            ' Reverses the scaling and rounds with CInt, then pads the result to eight characters.
            ' For example, 12.34 with Point 2 gives 1234, sent as "    1234".
            Return CStr(CInt(data / (0.1 ^ Point))).PadLeft(8)
        End If
    End Function

    ''' <summary>
    ''' The S2 data is the cradle serial number padded to 20 characters, a comma, and then one
    ''' comma-separated field per sensor. sensorValue needs at least SensorCmdCount entries, or the
    ''' index throws and the method returns -9.
    ''' </summary>
    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue As Single()) As Integer
        Try
            Dim count As Integer
            Dim rc As Integer
            Dim tmpCmd As String
            Dim tmpData As String
            Dim tmpStr As String
            Dim tmpValue As String
            Dim tmpSplit As String
            ''GY cccccccccc yyyymmdd cc AABBBBCCCCSSSSUUCNNNNNNzzzzzzzzVVVVVPPVV
            ''                            AA 1 Sensor(1 O2, 4 COS,5 HCs, 6 NOx)
            ''                              BBBB    FullScale
            ''                                  CCCC Digit
            ''                                      SS Unit
            ''                                        U1 U2
            ''                                          C Range
            ''                                           NNNNN Name
            ''                                                zzzzzzzz Cert
            ''                                                        VVVVV Value
            ''                                                             PP Point
            ''                                                               VV Unit
            m_CommTimeOut = g_Setting.TimeOutA

            tmpCmd = "S2"
            tmpData = Cradle.SerialNumber.Read.PadRight(20)
            tmpStr = ""
            tmpSplit = ""

            For count = 0 To SensorCmdCount - 1
                ' A value of -1 marks a sensor that is not calibrated. It is sent as eight
                ' asterisks and its flags are not touched.
                If sensorValue(count) = -1 Then
                    tmpStr = tmpStr & tmpSplit & "*".PadRight(8, "*"c)
                Else
                    tmpValue = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(count), m_Point.Read.Point(count), 8)
                    tmpStr = tmpStr & tmpSplit & tmpValue
                    ' A formatted value of exactly "*****" is still sent, but the sensor is not
                    ' marked Yes and its Applied value is not recorded.
                    If tmpValue = "*****" Then
                    Else
                        ' The Yes flag lets GasCalibrationCheck set PassFail to 0 only for sensors
                        ' that were actually sent a value.
                        m_SDMMailCal(count).Yes = True
                        m_SDMCal(count).Applied = sensorValue(count)
                    End If
                End If
                tmpSplit = ","
            Next
            tmpData = tmpData & tmpSplit & tmpStr
            rc = MakeCmdStrAndSendCmdStr(tmpCmd, "W", tmpData, CH_EOT, "", 10, "02")
            If rc <> 0 Then
                GasCalibrationWrite2 = rc
                Exit Function
            End If

            GasCalibrationWrite2 = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function GasCalibrationCheck() As Integer
        Try
            Dim retData As String = ""
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            rc = MakeCmdStrAndSendCmdStr("S2", "C", "", CH_EOT, retData, 10, "02")
            If rc <> 0 Then
                GasCalibrationCheck = rc
                Exit Function
            End If

            For i = 1 To SensorCmdCount
                ' A "1" marks the sensor as failed for both tables. A "0" sets PassFail to 0 only
                ' for sensors flagged Yes by GasCalibrationWrite2. Any other character leaves both
                ' values as they were.
                If retData.Substring(10 + (i - 1), 1) = "1" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 0
                    m_SDMMailCal(i - 1).PassFail = 1
                ElseIf retData.Substring(10 + (i - 1), 1) = "0" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 1
                    If m_SDMMailCal(i - 1).Yes = True Then m_SDMMailCal(i - 1).PassFail = 0
                End If
            Next

            GasCalibrationCheck = 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function GasCalibrationRead() As Integer
        Try
            Dim rc As Integer
            m_CommTimeOut = g_Setting.TimeOutA
            rc = MakeCmdStrAndSendCmdStr("S2", "R", "", CH_EOT, "", 10, "02")
            If rc <> 0 Then
                GasCalibrationRead = rc
                Exit Function
            End If

            GasCalibrationRead = 0
        Catch ex As Exception
            ' Unlike most commands here, this one logs the exception before returning -9.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            GasCalibrationRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Exposes the m_GJ structure that AllGasDataRead fills from the GJ reply.
    ''' </summary>
    Public Property cmdGJ() As ResponseGJ
        Get
            Return m_GJ
        End Get
        Set(ByVal value As ResponseGJ)
            m_GJ = value
        End Set
    End Property

    Public Overrides Function AllGasDataRead() As Integer
        Try
            Dim tmp, tmpStr As String
            Dim tmpArr As Array
            Dim count, loop_i As Integer

            m_CommTimeOut = g_Setting.TimeOutA

            tmpStr = ""

            ' count holds the send result here and is reused for nothing else.
            count = MakeCmdStrAndSendCmdStr("GJ", "R", "", CH_EOT, tmpStr, 10, "02")
            If count <> 0 Then
                AllGasDataRead = count
                Exit Function
            End If

            For i = 1 To SensorCmd7Count
                ' Each sensor record is 56 characters, and records start 57 characters apart,
                ' beginning at index 10. For example, sensor 2 is read with Substring(67, 56).
                tmp = tmpStr.Substring(10 + (i - 1) * 57, 56)
                ' A record made only of asterisks means an empty channel. Every table is reset to
                ' placeholder values, and the combination entry is set to 0.
                If tmp = "".PadRight(56, "*"c) Then
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = DEFAULT_DATA_FLOAT
                    m_AllGasData.Read.Digit(i - 1) = DEFAULT_DATA_FLOAT
                    m_AllGasData.Read.Type(i - 1) = DEFAULT_DATA
                    m_GasCombination.Read.Sensor(i - 1) = 0

                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = DEFAULT_DATA_FLOAT
                    m_digit.Read.Data(i - 1) = DEFAULT_DATA_FLOAT
                    m_unit.Read.Data(i - 1) = 0
                    m_SensorType.Read.Type(i - 1) = DEFAULT_DATA
                Else
                    ' Mid is 1-based, so positions 30 to 37 hold the (Hi) digit field. The point
                    ' position is taken from it before scaling the full scale and digit values.
                    m_Point.Read.Point(i - 1) = g_ClsOther.CheckPointPos(Mid(tmp, 30, 8))
                    m_AllGasData.Read.GasName3(i - 1) = Mid(tmp, 1, 3)
                    m_AllGasData.Read.GasName(i - 1) = Mid(tmp, 4, 10).Trim
                    m_AllGasData.Read.FullScale(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 14, 8), m_Point.Read.Point(i - 1))
                    m_AllGasData.Read.Digit(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 30, 8), m_Point.Read.Point(i - 1))
                    m_AllGasData.Read.Unit(i - 1) = Mid(tmp, 46, 4).Trim
                    ' Type is filled from the sensor type (hex) at 55 to 56, as SensorType below.
                    m_AllGasData.Read.Type(i - 1) = "&H" & Mid(tmp, 55, 2)
                    ' Holds the 1-based channel number for a populated channel and 0 for an empty
                    ' one.
                    m_GasCombination.Read.Sensor(i - 1) = i

                    m_name.Read.Data(i - 1) = Mid(tmp, 4, 10).Trim
                    m_FullScale.Read.Data(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 14, 8), m_Point.Read.Point(i - 1))
                    m_digit.Read.Data(i - 1) = g_ClsOther.CheckToGasValuePoint(True, Mid(tmp, 30, 8), m_Point.Read.Point(i - 1))
                    ' StrUnitCode turns the unit text into the numeric code that m_unit stores.
                    m_unit.Read.Data(i - 1) = g_ClsOther.StrUnitCode(Mid(tmp, 46, 4).Trim)
                    m_SensorType.Read.Type(i - 1) = 0

                End If
            Next

            ' The first two comma-separated pieces come before the channel records, so channel n
            ' is piece n + 2. The loop count comes from m_GJ.R.Ch, so a reply with fewer pieces
            ' throws after the tables above are already updated.
            tmpArr = Split(tmpStr, ",")
            For loop_i = 0 To m_GJ.R.Ch.Length - 1
                m_GJ.R.Ch(loop_i).GasName3 = Trim(Mid(tmpArr(2 + loop_i), 1, 3))
                m_GJ.R.Ch(loop_i).GasName = Trim(Mid(tmpArr(2 + loop_i), 4, 10))
                ' Each record holds the Hi and Lo values side by side: full scale at 14 and 22,
                ' digit at 30 and 38, unit at 46 and 50, then the range flag at 54 and the type at
                ' 55.
                m_GJ.R.Ch(loop_i).Hi.FullScale = CSngComma(Trim(Mid(tmpArr(2 + loop_i), 14, 8)))
                m_GJ.R.Ch(loop_i).Lo.FullScale = CSngComma(Trim(Mid(tmpArr(2 + loop_i), 22, 8)))
                ' The point position for each range comes from the same text as that range's digit
                ' value.
                m_GJ.R.Ch(loop_i).Hi.Point = CheckPointPos(Trim(Mid(tmpArr(2 + loop_i), 30, 8)))
                m_GJ.R.Ch(loop_i).Lo.Point = CheckPointPos(Trim(Mid(tmpArr(2 + loop_i), 38, 8)))
                m_GJ.R.Ch(loop_i).Hi.Digit = CSngComma(Trim(Mid(tmpArr(2 + loop_i), 30, 8)))
                m_GJ.R.Ch(loop_i).Lo.Digit = CSngComma(Trim(Mid(tmpArr(2 + loop_i), 38, 8)))
                m_GJ.R.Ch(loop_i).Hi.Unit = Trim(Mid(tmpArr(2 + loop_i), 46, 4))
                m_GJ.R.Ch(loop_i).Lo.Unit = Trim(Mid(tmpArr(2 + loop_i), 50, 4))
                m_GJ.R.Ch(loop_i).DoubleRange = Mid(tmpArr(2 + loop_i), 54, 1)
                m_GJ.R.Ch(loop_i).SensorType = "&H" & Mid(tmpArr(2 + loop_i), 55, 2)
            Next

            AllGasDataRead = 0
            Exit Function
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            AllGasDataRead = -9
        End Try
    End Function

    Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
    End Function
End Class
