' Sends calibration, parameter-save and gas-table commands to the device and parses the replies
' into the class's shared state. Every command method sets m_CommTimeOut from g_Setting.TimeOutA,
' calls MakeCmdStrAndSendCmdStr with a two-letter command and a mode letter (R, W or C), returns
' any nonzero send result unchanged, and turns an exception into -9. Check commands read one
' status character per sensor, starting at offset 10 of the reply. GasCalibrationWrite2 sets
' m_SDMMailCal(i).Yes, which GasCalibrationCheck reads later, so the write must come before the
' check for a pass to be recorded.
Option Strict Off
Option Explicit On

Imports DockingE2.Common
Imports DockingE2.General
Imports DockingE2.Equipments


Partial Public Class NineK
    Inherits BaseDevice

#Region "Fields"
#End Region

#Region "機材用通信コマンド"

#Region "フラッシュ メモリ上のパラメータのダンプ"
    ''' <summary>
    ''' Reads IRDA_GETN bytes at address from the dump file at mBinDumpPath and scans them in
    ''' recsize-byte records; a record counts as empty when every byte is &amp;HFF. The result is
    ''' 2*i+ended: 2 means a record with data was seen, 1 means an empty one was seen, and 3 means
    ''' both. For example, data in record 0 and all &amp;HFF in record 1 gives 3. With break True,
    ''' an empty first record stops the scan and returns 1.
    ''' </summary>
    Private Function inRecord(ByVal address As Long, ByVal recsize As Integer, Optional ByVal break As Boolean = False) As Integer
        Dim j, l As Integer
        Dim data() As Byte
        Dim exists As Boolean
        Dim ended As Integer
        Dim i, f As Integer

        f = FreeFile()
        f = FreeFile()
        ' The file is opened read-only in binary mode and closed straight after the read, so no
        ' handle stays open during the scan.
        FileOpen(f, mBinDumpPath, OpenMode.Binary, OpenAccess.Read)
        data = getFlashDump(f, address, IRDA_GETN)
        FileClose(f)

        ended = 0
        i = 0
        For j = 0 To IRDA_GETN - 1 Step recsize
            exists = False
            For l = 0 To recsize - 1
                If data(j + l) <> &HFF Then
                    exists = True
                    Exit For
                End If
            Next l
            If exists = False Then
                ended = 1
                If break = True Then Exit For
            Else
                i = 1
            End If
            ' Scanning stops once both kinds of record have been seen, because further records
            ' cannot change the result.
            If ended = 1 And i = 1 Then
                Exit For
            End If
        Next
        inRecord = 2 * i + ended
    End Function
#End Region

#Region "32 Power OFF"
    Public Overrides Function PowerOffWrite() As Integer

        Try
            ' The flag is cleared first, so a send failure or an exception leaves it False.
            m_PowerOff.Write = False

            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String
            resCommand = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("RO", "W", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If
            ' The character at offset 10 of the reply must be ACK (ChrW(6)) for the power-off to
            ' count as accepted.
            If resCommand.Substring(10, 1) = ChrW(6) Then
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function
#End Region

#Region "33 パラメータの保存"
    Public Overrides Function EEPROMWrite() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            ' Only the send result is checked; the reply content is not inspected.
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("DW", "W", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    '機内設定復帰
    Public Function RecoveryFactorySettings() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            ' Same FB command as SaveFactorySettings, but with mode R instead of W.
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("FB", "R", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    '機内設定保存
    Public Function SaveFactorySettings() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("FB", "W", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region

#Region "40 ゼロ点補正"
    Public Overrides Function ZeroCalibrationRead() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("SZ", "R", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    Public Overrides Function ZeroCalibrationWrite() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            ' The payload has seven '1' characters, one per sensor flag.
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("SZ", "W", "1111111", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If
            ' Each applied zero is reset after a successful send; sensor index 1 is then given
            ' 20.9 instead of 0, overriding the loop.
            For i As Integer = 0 To SensorCmd7Count - 1
                m_SDMCal(i).AppliedZero = 0
            Next
            m_SDMCal(1).AppliedZero = 20.9F

            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function

    Public Overrides Function ZeroCalibrationCheck() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("SZ", "C", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If
            ' Reply character 10+(i-1) maps to sensor i-1: '1' gives 0, '2' gives -1 and '0' gives
            ' 1. Any other character leaves the previous SensorIsOK value in place.
            For i As Integer = 1 To SensorCmd7Count '修正2014/01/28() '8ガス対応
                If resCommand.Substring(10 + (i - 1), 1) = "1" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 0
                ElseIf resCommand.Substring(10 + (i - 1), 1) = "2" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = -1
                ElseIf resCommand.Substring(10 + (i - 1), 1) = "0" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 1
                End If
            Next
            Return 0

        Catch ex As Exception
            Return -9

        End Try

    End Function
#End Region

#Region "41 N2 ゼロスパン補正"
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
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            ' dat is passed unchanged as the command payload; no length or format check is made
            ' here.
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("SN", "W", dat, EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function

    Public Function ExecN2CalCheck() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("SN", "C", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If
            ' Stores the seven status characters that follow the 10-character reply prefix; a
            ' shorter reply throws and returns -9.
            m_N2CalResult = resCommand.Substring(10, 7)

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function
#End Region

#Region "42 ガスキャリブレーション"
    Public Overrides Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
    End Function

    Public Function Str2Single(ByVal data As String, ByVal Point As Integer) As Single

        If IsNumeric(data) Then
            ' Numeric text is scaled down by Point decimal places, so "1234" with Point 2 gives
            ' 12.34. Text that is neither numeric nor one of the two marker strings leaves the
            ' function's default result of 0.
            Str2Single = CSng(CSng(data) * (0.1 ^ Point))
        ElseIf data = enumGasEventNODATAStr Then
            Str2Single = enumGasEventNODATA
        ElseIf data = enumGasEventIMPOSSIBLEStr Then
            Str2Single = enumGasEventIMPOSSIBLE
        End If

    End Function

    Public Function Single2Str(ByVal data As Single, ByVal Point As Integer) As String

        If data = enumGasEventNODATA Then
            Single2Str = enumGasEventNODATAStr
        ElseIf data = enumGasEventIMPOSSIBLE Then
            Single2Str = enumGasEventIMPOSSIBLEStr
        Else
            ' This is the inverse of Str2Single: 12.34 with Point 2 becomes 1234, right-aligned in
            ' 8 characters. CInt rounds any leftover fraction.
            Single2Str = CStr(CInt(data / (0.1 ^ Point))).PadLeft(8)
        End If

    End Function

    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String      '受信コマンド

            Dim sendData As String = "S2"
            Dim strAndStr As String

            ' The payload starts with the cradle serial number padded to 20 characters, and the
            ' sensor fields follow after a comma.
            Dim tmp As String = Cradle.SerialNumber.Read.PadRight(20)   '将来はいらなくなりそう

            Dim sAns As Integer
            Dim strData As String = ""
            Dim strDataPart As String = ""

            For i As Integer = 0 To SensorCmdCount - 1
                ' A value of -1 is sent as eight asterisks and does not mark the sensor as
                ' calibrated.
                If sensorValue(i) = -1 Then
                    strData &= strDataPart & "*".PadRight(8, "*"c)
                Else
                    strAndStr = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                    strData &= strDataPart & strAndStr
                    ' Only a formatted value other than "*****" marks the sensor for mail
                    ' reporting and records the applied span value.
                    If strAndStr = "*****" Then  'スパン濃度が無効か？
                    Else
                        m_SDMMailCal(i).Yes = True '2011.4.13 
                        m_SDMCal(i).Applied = sensorValue(i)
                    End If
                End If
                strDataPart = ","
            Next

            tmp &= strDataPart & strData

            resCommand = ""
            sAns = MakeCmdStrAndSendCmdStr(sendData, "W", tmp, EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function

    Public Overrides Function GasCalibrationCheck() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("S2", "C", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If
            For i As Integer = 1 To SensorCmdCount '2014/04/22() '8ガス対応
                ' '1' marks the sensor as failed. '0' marks it OK, and PassFail becomes 0 only for
                ' sensors that GasCalibrationWrite2 marked with Yes; other characters change
                ' nothing.
                If resCommand.Substring(10 + (i - 1), 1) = "1" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 0
                    m_SDMMailCal(i - 1).PassFail = 1
                ElseIf resCommand.Substring(10 + (i - 1), 1) = "0" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 1
                    If m_SDMMailCal(i - 1).Yes = True Then
                        m_SDMMailCal(i - 1).PassFail = 0
                    End If
                End If
            Next

            Return 0

        Catch ex As Exception
            Return -9

        End Try
    End Function

    Public Overrides Function GasCalibrationRead() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA    'タイムアウト時間

            Dim resCommand As String = ""      '受信コマンド

            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("S2", "R", "", EOT, resCommand, 10, "02")
            If sAns <> 0 Then
                Return sAns
            End If

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9

        End Try
    End Function
#End Region

#Region "45,46"
    ''' <summary>
    ''' Exposes the per-channel table that AllGasDataRead fills in its second pass.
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
            m_CommTimeOut = g_Setting.TimeOutA
            Dim resCommand As String = ""
            Dim sAns As Integer = MakeCmdStrAndSendCmdStr("GJ", "R", "", EOT, resCommand, 10, "02")

            If sAns <> 0 Then Return sAns

            Dim sKari As String


            ' Each sensor has a 56-character block at offset 10+(i-1)*57; the extra character per
            ' step is the separator between blocks.
            For i As Integer = 1 To SensorCmd7Count
                sKari = resCommand.Substring(10 + (i - 1) * 57, 56)

                ' An all-asterisk block means the channel is absent. It gets placeholder names,
                ' -101 for full scale and digit, and -100 for the type, and its combination entry
                ' is set to 0.
                If sKari = "".PadRight(56, "*"c) Then
                    m_Point.Read.Point(i - 1) = 0
                    m_AllGasData.Read.GasName3(i - 1) = "---"
                    m_AllGasData.Read.GasName(i - 1) = "---"
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = -101
                    m_AllGasData.Read.Digit(i - 1) = -101
                    m_AllGasData.Read.Type(i - 1) = -100
                    m_GasCombination.Read.Sensor(i - 1) = 0
                    m_name.Read.Data(i - 1) = "---"
                    m_FullScale.Read.Data(i - 1) = -101
                    m_digit.Read.Data(i - 1) = -101
                    m_unit.Read.Data(i - 1) = 0
                    m_SensorType.Read.Type(i - 1) = -100
                Else
                    ' Columns 30-37 hold the resolution text; the same text sets both the
                    ' decimal-point position and the Digit value.
                    m_Point.Read.Point(i - 1) = g_ClsOther.CheckPointPos((Mid(sKari, 30, 8)))

                    m_AllGasData.Read.GasName3(i - 1) = (Mid(sKari, 1, 3))

                    m_AllGasData.Read.GasName(i - 1) = (Mid(sKari, 4, 10).Trim)

                    m_AllGasData.Read.FullScale(i - 1) = g_ClsOther.CheckToGasValuePoint(True, (Mid(sKari, 14, 8)), m_Point.Read.Point(i - 1))

                    m_AllGasData.Read.Digit(i - 1) = g_ClsOther.CheckToGasValuePoint(True, (Mid(sKari, 30, 8)), m_Point.Read.Point(i - 1))


                    m_AllGasData.Read.Unit(i - 1) = (Mid(sKari, 46, 4).Trim)    '(1)
                    ' Columns 55-56 hold the sensor type in hex; the "&H" prefix lets the implicit
                    ' conversion parse it under Option Strict Off.
                    m_AllGasData.Read.Type(i - 1) = "&H" & Mid(sKari, 55, 2)    '(2)
                    ' A present sensor's combination entry holds its own 1-based index.
                    m_GasCombination.Read.Sensor(i - 1) = i
                    m_name.Read.Data(i - 1) = (Mid(sKari, 4, 10).Trim)
                    m_FullScale.Read.Data(i - 1) = g_ClsOther.CheckToGasValuePoint(True, (Mid(sKari, 14, 8)), m_Point.Read.Point(i - 1))
                    m_digit.Read.Data(i - 1) = g_ClsOther.CheckToGasValuePoint(True, (Mid(sKari, 30, 8)), m_Point.Read.Point(i - 1))
                    m_unit.Read.Data(i - 1) = g_ClsOther.StrUnitCode(Mid(sKari, 46, 4).Trim)
                    m_SensorType.Read.Type(i - 1) = 0
                End If

            Next

            ' In the second pass the reply is split on commas, and field 2+i is channel i. The
            ' loop runs m_GJ.R.Ch.Length times, not SensorCmd7Count, and reads hi/lo pairs: 14/22
            ' for full scale, 30/38 for point and digit, 46/50 for unit, 54 for the double-range
            ' flag and 55-56 for the hex type.
            Dim sArr As Array = Split(resCommand, ",")

            For i As Integer = 0 To m_GJ.R.Ch.Length - 1

                m_GJ.R.Ch(i).GasName3 = Trim(Mid(sArr(2 + i), 1, 3))

                m_GJ.R.Ch(i).GasName = Trim(Mid(sArr(2 + i), 4, 10))

                m_GJ.R.Ch(i).Hi.FullScale = CSngComma(Trim(Mid(sArr(2 + i), 14, 8)))

                m_GJ.R.Ch(i).Lo.FullScale = CSngComma(Trim(Mid(sArr(2 + i), 22, 8)))

                m_GJ.R.Ch(i).Hi.Point = CheckPointPos(Trim(Mid(sArr(2 + i), 30, 8)))

                m_GJ.R.Ch(i).Lo.Point = CheckPointPos(Trim(Mid(sArr(2 + i), 38, 8)))

                m_GJ.R.Ch(i).Hi.Digit = CSngComma(Trim(Mid(sArr(2 + i), 30, 8)))

                m_GJ.R.Ch(i).Lo.Digit = CSngComma(Trim(Mid(sArr(2 + i), 38, 8)))

                m_GJ.R.Ch(i).Hi.Unit = Trim(Mid(sArr(2 + i), 46, 4))

                m_GJ.R.Ch(i).Lo.Unit = Trim(Mid(sArr(2 + i), 50, 4))

                ' CByte throws on a non-digit at column 54, for example an asterisk in an absent
                ' channel, and the method then returns -9 after logging.
                m_GJ.R.Ch(i).DoubleRange = CByte(Mid(sArr(2 + i), 54, 1))

                m_GJ.R.Ch(i).SensorType = CByte("&H" + Mid(sArr(2 + i), 55, 2))

            Next


            Return 0


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9

        End Try

    End Function
#End Region

#Region "45,46,125"
    Public Overrides Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
    End Function
#End Region

#End Region

End Class
