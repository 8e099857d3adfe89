Option Strict Off
Option Explicit On

Imports System.IO
Imports DockingE2.General

Partial Public Class NineK
    Inherits BaseDevice


#Region "Interval"

    '格式設定
    Public Function SetHeader(ByRef vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal typ As Integer) As Boolean

        ' The header layout matches GetHeader, but here the values go straight into GasBase and
        ' GasLists. Because st is ByRef, the caller's offset ends up just past the header, where
        ' SetData and SetTrailer continue reading.
        Dim x As Integer
        Dim y As Integer
        Dim yy As String
        Dim mm As String
        ' The flag names are kept as they are. IR_Hi_Flg is set by the &H42 to &H47 tags and only
        ' decides whether the 20-byte SDM serial is read. FlgIRHi is set by the &H02 to &H07 and
        ' &H32 to &H37 tags and controls both the upper-limit block and the temperature slot 4.
        Dim IR_Hi_Flg As Boolean
        Dim FlgIRHi As Boolean

        ' The big-endian pair at st+2 and st+3 gives the log number; st+4 is never read.
        GasBase.LogNo = (vData(st + 2) * 256 + vData(st + 3))

        GasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))

        GasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        GasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        GasBase.Interval = vData(st + 58) * 256 + vData(st + 59)
        st = st + 60

        '実測または補正
        While 1

            ' Each recognised tag starts a 28-byte gas block, with x from 0 to 5. The first tag
            ' outside these lists ends the loop with st still pointing at it, so the ranges check
            ' below sees that byte.
            Select Case vData(st)
                Case &H2, &H3, &H4, &H5, &H6, &H7
                    x = vData(st) - &H2
                    GasBase.Sampling = 0
                    FlgIRHi = True
                Case &H42, &H43, &H44, &H45, &H46, &H47
                    x = vData(st) - &H42
                    GasBase.Sampling = 1
                    IR_Hi_Flg = True
                Case &H22, &H23, &H24, &H25, &H26, &H27
                    x = vData(st) - &H22
                Case &H32, &H33, &H34, &H35, &H36, &H37
                    x = vData(st) - &H32
                    FlgIRHi = True
                Case Else
                    Exit While
            End Select

            GasLists(x).Names = Trim(logStr(vData, st + 1, 10))
            y = vData(st + 15)
            GasLists(x).Points = (y And &H1) + (y And &H2) + (y And &H4) + (y And &H8)
            y = IIf((y And &H10) = &H10, 1, 0) + IIf((y And &H20) = &H20, 2, 0) + IIf((y And &H40) = &H40, 4, 0) + IIf((y And &H80) = &H80, 8, 0)
            Select Case y
                Case 0 : GasLists(x).Units = "vol%"
                Case 1 : GasLists(x).Units = "%LEL"
                Case 2 : GasLists(x).Units = "ppm"
                Case 3 : GasLists(x).Units = "ppb"
                Case 4 : GasLists(x).Units = "%"
                Case Else : GasLists(x).Units = " "
            End Select
            y = g_ClsOther.code2ppm((vData(st + 11) * 256 + vData(st + 12)))
            GasLists(x).FullScale = y / (10 ^ GasLists(x).Points)

            GasLists(x).Digit = (vData(st + 13) * 256 + vData(st + 14)) / 10 ^ GasLists(x).Points
            Select Case True
                Case vData(st + 16) = &HDD And vData(st + 17) = &HDD : GasLists(x).Warning = enumGasEventNODATA
                Case vData(st + 16) = &HFE And vData(st + 17) = &HFE : GasLists(x).Warning = enumGasEventIMPOSSIBLE
                Case vData(st + 16) = &HFF And vData(st + 17) = &HFF : GasLists(x).Warning = IGNORE_DATA
                Case Else
                    y = g_ClsOther.code2ppm((vData(st + 16) * 256 + vData(st + 17)))
                    GasLists(x).Warning = (y / (10 ^ GasLists(x).Points))
            End Select

            Select Case True
                Case vData(st + 18) = &HDD And vData(st + 19) = &HDD : GasLists(x).Alarm = enumGasEventNODATA
                Case vData(st + 18) = &HFE And vData(st + 19) = &HFE : GasLists(x).Alarm = enumGasEventIMPOSSIBLE
                Case vData(st + 18) = &HFF And vData(st + 19) = &HFF : GasLists(x).Alarm = IGNORE_DATA
                Case Else
                    y = g_ClsOther.code2ppm((vData(st + 18) * 256 + vData(st + 19)))
                    GasLists(x).Alarm = (y / (10 ^ GasLists(x).Points))
            End Select

            Select Case True
                Case vData(st + 20) = &HDD And vData(st + 21) = &HDD : GasLists(x).Stel = enumGasEventNODATA
                Case vData(st + 20) = &HFE And vData(st + 21) = &HFE : GasLists(x).Stel = enumGasEventIMPOSSIBLE
                Case vData(st + 20) = &HFF And vData(st + 21) = &HFF : GasLists(x).Stel = IGNORE_DATA
                Case Else
                    y = g_ClsOther.code2ppm((vData(st + 20) * 256 + vData(st + 21)))
                    GasLists(x).Stel = (y / (10 ^ GasLists(x).Points))
            End Select

            Select Case True
                Case vData(st + 22) = &HDD And vData(st + 23) = &HDD : GasLists(x).Twa = enumGasEventNODATA
                Case vData(st + 22) = &HFE And vData(st + 23) = &HFE : GasLists(x).Twa = enumGasEventIMPOSSIBLE
                Case vData(st + 22) = &HFF And vData(st + 23) = &HFF : GasLists(x).Twa = IGNORE_DATA
                Case Else
                    y = g_ClsOther.code2ppm((vData(st + 22) * 256 + vData(st + 23)))
                    GasLists(x).Twa = (y / (10 ^ GasLists(x).Points))
            End Select

            ' The test is written the other way round from GetHeader, but the outcome is the same.
            ' A ratio is decoded only for %LEL gases whose pair is not DD DD; every other case
            ' gets enumGasEventNODATA.
            If (Not (vData(st + 24) = &HDD And vData(st + 25) = &HDD)) AndAlso GasLists(x).Units = "%LEL" Then

                y = g_ClsOther.code2ppm((vData(st + 24) * 256 + vData(st + 25)))
                GasLists(x).Ratio = (y / (10 ^ GasLists(x).Points))
            Else
                GasLists(x).Ratio = enumGasEventNODATA
            End If

            Select Case True
                Case vData(st + 26) = &HDD And vData(st + 27) = &HDD : GasLists(x).AlarmH = enumGasEventNODATA
                Case vData(st + 26) = &HFE And vData(st + 27) = &HFE : GasLists(x).AlarmH = enumGasEventIMPOSSIBLE
                Case vData(st + 26) = &HFF And vData(st + 27) = &HFF : GasLists(x).AlarmH = IGNORE_DATA
                Case Else
                    y = g_ClsOther.code2ppm((vData(st + 26) * 256 + vData(st + 27)))
                    GasLists(x).AlarmH = (y / (10 ^ GasLists(x).Points))
            End Select
            GasLists(x).Enabled = True

            st = st + 28

        End While


        ' These calibration limits are raw 16-bit values, with no code2ppm and no point scaling.
        ' DD DD becomes enumGasEventNODATA.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_lo = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.LEL_lo = enumGasEventNODATA
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_hi = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.LEL_hi = enumGasEventNODATA
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_lo = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.ppm_lo = enumGasEventNODATA
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_hi = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.ppm_hi = enumGasEventNODATA
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_lo = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.vol_lo = enumGasEventNODATA
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_hi = (vData(st) * 256 + vData(st + 1))
            Else
                GasBase.vol_hi = enumGasEventNODATA
            End If

            st = st + 2
        End If

        ' One byte is skipped before the date. If the ranges block was absent, that byte is the
        ' tag that ended the gas loop.
        st = st + 1
        GasBase.Dates = logDate(vData, st)
        ' yy and mm hold the first and second date bytes, padded to two digits. Bytes 24 and 3
        ' give yy "24", mm "03" and a FolderID of "03/24".
        yy = Right("0" & CStr(vData(st)), 2)
        mm = Right("0" & CStr(vData(st + 1)), 2)

        st = st + 6
        GasBase.LunchBreak = vData(st)
        st = st + 1
        GasBase.A1H = vData(st)
        st = st + 1

        If FlgIRHi Then

            ' When the first pair is EE EE or FF FF, the block is treated as absent and st does
            ' not move. Otherwise one big-endian pair is read for each enabled gas from 0 to 3, in
            ' order. Disabled gases take no bytes, so with gases 0 and 2 enabled, four bytes are
            ' read.
            If (Not (vData(st) = &HEE And vData(st + 1) = &HEE)) And Not (vData(st) = &HFF And vData(st + 1) = &HFF) Then

                For x = 0 To 3
                    If GasLists(x).Enabled Then
                        y = g_ClsOther.code2ppm(vData(st) * 256 + vData(st + 1))
                        GasLists(x).Upper_Limit = y / (10 ^ GasLists(x).Points)

                        st = st + 2
                    End If
                Next

            End If
        End If

        ' The SDM serial follows the upper limits; blanks are shown as dashes, as with the other
        ' IDs.
        If IR_Hi_Flg Then
            GasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If


        ' Each IR tag from &H0A to &H0F maps to gas 0 to 5 and takes six bytes: the full scale,
        ' the change value, then a point/unit byte decoded like the main gas byte. The values are
        ' scaled by the IR point count only.
        While vData(st) = &HA Or vData(st) = &HB Or vData(st) = &HC Or vData(st) = &HD Or vData(st) = &HE Or vData(st) = &HF
            x = vData(st) - &HA
            With GasLists(x)
                y = vData(st + 5)
                .IR_Hi_Point = (y And &H1) + (y And &H2) + (y And &H4) + (y And &H8)
                y = IIf((y And &H10) = &H10, 1, 0) + IIf((y And &H20) = &H20, 2, 0) + IIf((y And &H40) = &H40, 4, 0) + IIf((y And &H80) = &H80, 8, 0)
                Select Case y
                    Case 0 : .IR_Hi_Unit = "vol%"
                    Case 1 : .IR_Hi_Unit = "%LEL"
                    Case 2 : .IR_Hi_Unit = "ppm"
                    Case 3 : .IR_Hi_Unit = "ppb"
                    Case 4 : .IR_Hi_Unit = "%"
                    Case Else : .IR_Hi_Unit = " "
                End Select
                .IR_Hi_FullScale = (vData(st + 1) * 256 + vData(st + 2)) / (10 ^ .IR_Hi_Point)

                .IR_Hi_Chg = (vData(st + 3) * 256 + vData(st + 4)) / (10 ^ .IR_Hi_Point)

                st = st + 6
            End With
        End While

        ' typ 1 gives "al" names and a fixed Dcount of 720. typ 0 gives "iv". typ 3 gives "ss"
        ' when LunchBreak is below 2 and "lk" otherwise, and sets FolderID without creating a
        ' folder. Any other typ leaves Names as it was, and SetTrailer writes to the database only
        ' when Names is not empty.
        If typ = 1 Then
            GasBase.Dcount = 12 * 60
            GasBase.Names = "al" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 0 Then
            GasBase.Names = "iv" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 3 Then 'FlashRom
            If GasBase.LunchBreak < 2 Then
                GasBase.Names = "ss" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            Else
                GasBase.Names = "lk" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            End If
            GasBase.FolderID = mm & "/" & yy
        End If

        ' Only typ 0 and 1 create the folder tree: the data location's main name plus "_Trend",
        ' then the cleaned serial, then FolderID passed through SwitchRL.
        If typ = 0 Or typ = 1 Then

            GasBase.FolderID = mm & "/" & yy
            If Not (System.IO.Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))) Then
                System.IO.Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))
            End If
        End If

        'temperature
        If FlgIRHi Then

            ' Slot 4 is overwritten with a fixed temperature channel, replacing any gas block that
            ' used index 4.
            With GasLists(4)
                .Names = "Temperature"
                .Points = 1
                .Units = "°C"
                .FullScale = 70.0
                .Digit = 0.1
                .Warning = enumGasEventNODATA
                .Alarm = enumGasEventNODATA
                .Stel = enumGasEventNODATA
                .Twa = enumGasEventNODATA
                .AlarmH = enumGasEventNODATA
                .Enabled = True
                .Avr = enumGasEventNODATA
                .Max = enumGasEventNODATA
                .Min = enumGasEventNODATA
            End With


        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads one record at st and plots it or merges it as an event. It returns True only when it
    ''' reaches the end normally. Every path, including errors, advances st by 4. Event records of
    ''' kind -182 that complete also advance it by 16 more.
    ''' </summary>
    Public Function SetData(ByRef vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim cnt As Integer
        Dim x As Single
        Dim y As Integer
        Dim z As Integer
        Dim sid As Integer
        Dim wVal As Integer

        SetData = False
        ' The low nibble of byte st+2 picks the sensor. Nibble 5 is folded into slot 4, and nibble
        ' 15 means every sensor in the event branch.
        y = (vData(st + 2) And &H1) + (vData(st + 2) And &H2) + (vData(st + 2) And &H4) + (vData(st + 2) And &H8)
        If y = 5 Then y = 4

        ' Any runtime error below jumps to L1, so the function returns False and st still advances
        ' by 4.
        On Error GoTo L1
        ' With bit 7 set, the record is a concentration run. Byte st+3 repeats the same value that
        ' many times, and each repeat advances TimeCount for the sensor. With Interval 60 and
        ' TimeCount going from 2 to 3, the sample time is Dates plus 180 seconds.
        If (vData(st + 2) And &H80) = &H80 Then
            For sid = 1 To vData(st + 3)
                TimeCount(y) = TimeCount(y) + 1
                Dim pubRecTime As Date = DateAdd("s", TimeCount(y) * GasBase.Interval, GasBase.Dates)

                ' A nonzero result from isConcentration is stored as the value itself; only a zero
                ' result leads to decoding the pair.
                z = isConcentration(vData(st), vData(st + 1))
                If z = 0 Then
                    wVal = g_ClsOther.code2ppm(vData(st) * 256 + vData(st + 1))
                    x = wVal / (10 ^ GasLists(y).Points)

                    ' The value is negated only when the whole flag byte equals &H95: bit 7, bit 4
                    ' and sensor nibble 5, which is already folded to slot 4.
                    If vData(st + 2) = &H95 Then
                        x = -1 * x
                    End If
                Else
                    x = z
                End If

                PutData(TimeCount(y), Tfno, y + 1, x, pubRecTime)
            Next
        Else
            ' Without bit 7 the record is an event. Byte st+3 is converted through its decimal
            ' text by CheckToEventValue.
            z = g_ClsOther.CheckToEventValue(CStr(vData(st + 3)))

            ' Nibble 15 applies the event to sensors 0 to m_SensorCmdCount - 1. Any other nibble
            ' applies it to that one sensor.
            If y = 15 Then
                cnt = 0
                sid = m_SensorCmdCount - 1
            Else
                cnt = y
                sid = y
            End If
            For y = cnt To sid
                ' Slots with no gas name have no channel and get no event.
                If GasLists(y).Names = "" Then Continue For
                '剩餘秒數 + 該感測器記錄次數 * 記錄間隔
                Dim lngMSecRem As Long = vData(st) * 256 + vData(st + 1)
                ' A seconds value above 900 is reduced modulo Interval. With Interval 60, 1000
                ' becomes 40.
                If lngMSecRem > 900 Then
                    lngMSecRem = lngMSecRem Mod GasBase.Interval
                End If

                ' Events do not advance TimeCount, so an event sits the remaining seconds after
                ' the sensor's latest concentration sample. With TimeCount 3, Interval 60 and a
                ' remainder of 40, it lands at Dates plus 220 seconds.
                Dim pubRecTime As Date = DateAdd("s", lngMSecRem + (TimeCount(y) * GasBase.Interval), GasBase.Dates)

                Dim E_STR As String = ""

                ' For kind -182, the 16 bytes after the 4-byte record are joined as characters and
                ' stored as the row's CommonData. Other kinds store an empty string.
                If z = -182 Then
                    For cnt2 As Integer = 1 To 16
                        E_STR = E_STR & Chr(vData(st + 3 + cnt2))
                    Next
                Else
                    E_STR = ""
                End If

                AddEvents(y, pubRecTime, z, GasBase.Dates, E_STR)

                ' If the merged rows outrun the GasEvents array, control goes to L1 and the
                ' function returns False. This also skips the extra 16-byte advance below.
                If mEventCount > UBound(GasEvents) Then GoTo L1

            Next
            If z = -182 Then
                st = st + 16
            End If

        End If

        SetData = True
L1:
        ' This shared exit consumes the fixed 4-byte record on both the success path and the error
        ' path.
        st = st + 4
        Exit Function

    End Function

    ''' <summary>
    ''' Skips a 4-byte lead. It then reads 20-byte statistics blocks, where tags &amp;H20 to
    ''' &amp;H25 and &amp;H60 to &amp;H65 map to gases 0 to 5 and &amp;H26 or &amp;H66 ends the
    ''' list. After that come the closing date and the database updates.
    ''' </summary>
    Public Function SetTrailer(ByRef vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean

        Dim y As Integer
        Dim Max As Integer
        Dim Min As Integer

        Dim sbf As String

        st = st + 4

        While 1
            Select Case vData(st)
                Case &H20, &H21, &H22, &H23, &H24, &H25
                    y = vData(st) - &H20
                Case &H26
                    Exit While
                Case &H60, &H61, &H62, &H63, &H64, &H65
                    y = vData(st) - &H60
                Case &H66
                    Exit While
            End Select

            ' Bit 0 of byte st+19 makes the maximum negative, and bit 1 makes the minimum
            ' negative.
            Max = IIf((vData(st + 19) And &H1) <> 0, -1, 1)
            Min = IIf((vData(st + 19) And &H2) <> 0, -1, 1)

            '.Avrは応答結果平均
            With GasLists(y)
                Select Case True
                    Case vData(st + 1) = &HDD And vData(st + 2) = &HDD : .Avr = enumGasEventNODATA
                    Case vData(st + 1) = &HFE And vData(st + 2) = &HFE : .Avr = enumGasEventIMPOSSIBLE
                    Case vData(st + 1) = &HFF And vData(st + 2) = &HFF : .Avr = IGNORE_DATA
                    Case Else
                        Dim wVal As Integer
                        wVal = g_ClsOther.code2ppm((vData(st + 1) * 256) + vData(st + 2))

                        ' When FullScale is 100000 and the decoded code is 34564, the value is
                        ' replaced by FullScale + Digit before scaling. The same rule applies to
                        ' Max and Min.
                        If .FullScale = 100000 And wVal = 34564 Then

                            wVal = .FullScale + .Digit
                        End If

                        ' The average is rounded to a multiple of Digit before point scaling. wVal
                        ' 123, Digit 5 and Points 1 give CInt(24.6) = 25, then 125, then 12.5.
                        ' CInt rounds halves to even, so 24.5 gives 24.
                        .Avr = CInt(wVal / .Digit) * .Digit / 10 ^ .Points
                End Select
            End With

            With GasLists(y)

                Select Case True       'MaxValue

                    Case vData(st + 3) = &HDD And vData(st + 4) = &HDD : .Max = enumGasEventNODATA
                    Case vData(st + 3) = &HFE And vData(st + 4) = &HFE : .Max = enumGasEventIMPOSSIBLE
                    Case vData(st + 3) = &HFF And vData(st + 4) = &HFF : .Max = IGNORE_DATA
                    Case Else
                        Dim wVal As Integer
                        wVal = g_ClsOther.code2ppm(vData(st + 3) * 256 + vData(st + 4))

                        If .FullScale = 100000 And wVal = 34564 Then

                            wVal = .FullScale + .Digit
                        End If

                        .Max = (wVal / 10 ^ .Points) * Max
                End Select     'MaxValue

                If Not (vData(st + 5) = &HDD And vData(st + 6) = &HDD) Then
                    ' Max and Min dates are read from their own offsets. DD DD marks no date,
                    ' which is stored as the start of 1900.
                    .MaxDate = logDate(vData, st + 5)
                Else
                    .MaxDate = New Date(1900, 1, 1)
                End If

                Select Case True         'MinValue
                    Case vData(st + 11) = &HDD And vData(st + 12) = &HDD : .Min = enumGasEventNODATA
                    Case vData(st + 11) = &HFE And vData(st + 12) = &HFE : .Min = enumGasEventIMPOSSIBLE
                    Case vData(st + 11) = &HFF And vData(st + 12) = &HFF : .Min = IGNORE_DATA

                    Case Else
                        Dim wVal As Integer
                        wVal = g_ClsOther.code2ppm(vData(st + 11) * 256 + vData(st + 12))

                        If .FullScale = 100000 And wVal = 34564 Then

                            wVal = .FullScale + .Digit
                        End If

                        .Min = (wVal / 10 ^ .Points) * Min
                End Select         'MinValue

                If Not (vData(st + 13) = &HDD And vData(st + 14) = &HDD) Then
                    .MinDate = logDate(vData, st + 13)
                Else
                    .MinDate = New Date(1900, 1, 1)
                End If

            End With
            st = st + 20

        End While

        ' Sampling is set to 1 only by the &H42 to &H47 header tags, so only those logs are marked
        ' as BarHole.
        If GasBase.Sampling = 1 Then
            GasBase.BarHole = True
        End If

        ' Skips the end tag before the closing date.
        st = st + 1

        If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = New Date(1900, 1, 1)
        End If

        st = st + 6

        ' One UPDATE runs for each enabled sensor with CanInsert set. SENSOR_NO is 1-based, and
        ' SAM_COUNT is that sensor's sample count plus cntEvent.
        If GasBase.Names <> "" Then

            For y = 1 To m_SensorDataCount

                If (GasLists(y - 1).Enabled = True) And (GasLists(y - 1).CanInsert = True) Then

                    sbf = "UPDATE LOG_HEAD SET "
                    sbf = sbf & " SAM_COUNT = " & TimeCount(y - 1) + cntEvent
                    sbf = sbf & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(y - 1).Avr)
                    sbf = sbf & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(y - 1).Min)
                    sbf = sbf & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(y - 1).Max)
                    sbf = sbf & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(y - 1).MinDate)
                    sbf = sbf & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(y - 1).MaxDate)
                    sbf = sbf & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    sbf = sbf & " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    sbf = sbf & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sbf = sbf & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(y)
                    sbf = sbf & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)

                    logOleDB.ExecuteSql(sbf)

                End If

            Next y

        End If

    End Function
    ''' <summary>
    ''' Resets the header state, then zeroes every GasEvents row. AddEvents sets new rows to
    ''' IGNORE_DATA itself, so these zeros never count as empty slots in its search.
    ''' </summary>
    Private Sub ClearIntervalBuffer()

        ClearHeaderBuffer()

        For x As Integer = 0 To GasEvents.Length - 1
            GasEvents(x).SeqNo = 0
            GasEvents(x).BaseDate = New Date(1900, 1, 1)
            GasEvents(x).Dates = New Date(1900, 1, 1)
            GasEvents(x).Gas1Event = 0
            GasEvents(x).Gas2Event = 0
            GasEvents(x).Gas3Event = 0
            GasEvents(x).Gas4Event = 0
        Next
    End Sub



#End Region


#Region "Alarm"
    '*****************************************
    '*  記録のアラームレコード形式
    '*****************************************

    Private Sub ClearEventBuffer()
        Dim x As Integer
        ' A count of 0 marks the alarm record buffer as empty; the loop then clears every entry up
        ' to UBound.
        mDataCount = 0
        For x = 0 To UBound(GasDatas)
            GasDatas(x).SeqNo = 0
            GasDatas(x).Events = 0
            GasDatas(x).GasNo = 0
            GasDatas(x).Dates = New Date(1900, 1, 1)
        Next
    End Sub
#End Region

End Class
