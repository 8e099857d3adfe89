' Decodes one binary log from the device into the shared GasBase and GasLists state, with
' timestamped samples and events passed on to PutData and AddEvents. The caller moves a byte
' cursor through the buffer by passing st ByRef into SetHeader, then SetData once per record, then
' SetTrailer; each call leaves st on the first byte after what it consumed. SetHeader must come
' first, because SetData builds timestamps from GasBase.Dates, GasBase.Interval and the per-slot
' TimeCount counters, and scales values by each slot's Points. SetTrailer reads the min, max and
' average block and writes it to LOG_HEAD. Multi-byte numbers are big-endian, and fixed byte pairs
' stand for missing values.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class EAGLE3
    Inherits BaseDevice
#Region "1.RecodeType"
    ''' <summary>
    ''' Reads a header record whose first byte is at st, filling GasBase and the GasLists slots, and
    ''' sets st past it. typ chooses the record name prefix and folder handling. Inside the function
    ''' its own name is used as a flag that a 0x42-0x47 sensor tag was seen, and the function
    ''' returns True once parsing ends.
    ''' </summary>
    Public Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon, ByVal typ As Integer) As Boolean
        Dim cnt As Integer
        Dim wParam As Integer
        Dim p As Integer
        Dim wDate As String
        Dim bHead As Boolean
        Dim wYear As String
        bHead = False
        SetHeader = False

        ' Two-byte fields are high byte * 256 + low byte, e.g. 0x01,0x2C gives 300. A blank text
        ' field is replaced by dashes of the same width.
        GasBase.LogNo = vData(st + 2) * &H100& + vData(st + 3)
        GasBase.UserID = IIf(Trim$(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        GasBase.StationID = IIf(Trim$(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        GasBase.SerialNo = IIf(Trim$(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        GasBase.Interval = vData(st + 58) * &H100& + vData(st + 59)

        ' Sensor blocks start 60 bytes into the record and are 28 bytes each. The tag's low part
        ' gives the slot. 0x02-0x07 also sets Sampling 0 and turns on upper limits and the
        ' temperature slot. 0x42-0x47 sets Sampling 1 and the later SDM serial read. 0x32-0x37
        ' turns on upper limits only. Any other byte ends the list without being consumed.
        st = st + 60
        Do
            Select Case vData(st)
                Case &H2 To &H7
                    cnt = vData(st) - &H2
                    GasBase.Sampling = 0
                    bHead = True
                Case &H42 To &H47
                    cnt = vData(st) - &H42
                    GasBase.Sampling = 1
                    SetHeader = True
                Case &H22 To &H27
                    cnt = vData(st) - &H22
                Case &H32 To &H37
                    cnt = vData(st) - &H32
                    bHead = True
                Case Else
                    Exit Do
            End Select

            ' Offsets are relative to the tag: name 1-10, full-scale code 11-12, resolution 13-14,
            ' format byte 15, then six two-byte thresholds at 16-27.
            GasLists(cnt).Names = Trim$(logStr(vData, st + 1, 10))

            wParam = vData(st + 15)
            ' Adding the four low bits gives the low nibble, the number of decimal places. The
            ' next line rebuilds the high nibble as a unit code from 0 to 15. Example: format byte
            ' 0x21 gives Points 1 and unit code 2, so "ppm".
            GasLists(cnt).Points = (wParam And &H1) + (wParam And &H2) + (wParam And &H4) + (wParam And &H8)
            wParam = IIf((wParam And &H10) = &H10, 1, 0) + IIf((wParam And &H20) = &H20, 2, 0) + IIf((wParam And &H40) = &H40, 4, 0) + IIf((wParam And &H80) = &H80, 8, 0)
            Select Case wParam
                Case 0
                    GasLists(cnt).Units = "vol%"
                Case 1
                    GasLists(cnt).Units = "%LEL"
                Case 2
                    GasLists(cnt).Units = "ppm"
                Case 3
                    GasLists(cnt).Units = "ppb"
                Case 4
                    GasLists(cnt).Units = "%"
                Case Else
                    GasLists(cnt).Units = " "
            End Select

            ' Codes go through code2ppm and are divided by 10^Points, e.g. a result of 250 with
            ' Points 1 gives 25.0. Digit is scaled without code2ppm.
            p = g_ClsOther.code2ppm(vData(st + 11) * &H100& + vData(st + 12))
            GasLists(cnt).FullScale = (p / 10 ^ GasLists(cnt).Points)
            GasLists(cnt).Digit = (vData(st + 13) * &H100& + vData(st + 14)) / 10 ^ GasLists(cnt).Points

            ' Fixed byte pairs are stored as negative markers in place of readings: DD DD gives
            ' -10253, FE FE gives -10254, FF FF gives -101. Alarm, Stel, Twa and AlarmH below, and
            ' the trailer statistics, use the same scheme.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then    '--CO2感测器不是4~20mA时,回221
                GasLists(cnt).Warning = -10253
            ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                GasLists(cnt).Warning = -10254
            ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                GasLists(cnt).Warning = -101
            Else
                p = g_ClsOther.code2ppm(vData(st + 16) * &H100& + vData(st + 17))
                GasLists(cnt).Warning = (p / 10 ^ GasLists(cnt).Points)
            End If

            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                GasLists(cnt).Alarm = -10253
            ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                GasLists(cnt).Alarm = -10254
            ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                GasLists(cnt).Alarm = -101
            Else
                p = g_ClsOther.code2ppm(vData(st + 18) * &H100& + vData(st + 19))
                GasLists(cnt).Alarm = (p / 10 ^ GasLists(cnt).Points)
            End If

            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                GasLists(cnt).Stel = -10253
            ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                GasLists(cnt).Stel = -10254
            ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                GasLists(cnt).Stel = -101
            Else
                p = g_ClsOther.code2ppm(vData(st + 20) * &H100& + vData(st + 21))
                GasLists(cnt).Stel = (p / 10 ^ GasLists(cnt).Points)
            End If

            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                GasLists(cnt).Twa = -10253
            ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                GasLists(cnt).Twa = -10254
            ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                GasLists(cnt).Twa = -101
            Else
                p = g_ClsOther.code2ppm(vData(st + 22) * &H100& + vData(st + 23))
                GasLists(cnt).Twa = (p / 10 ^ GasLists(cnt).Points)
            End If

            ' Ratio is kept only for %LEL sensors; every other unit gets -10253 whatever the bytes
            ' hold.
            If (vData(st + 24) = &HDD And vData(st + 25) = &HDD) OrElse GasLists(cnt).Units <> "%LEL" Then    '--CO2感测器不是4~20mA时,回221
                GasLists(cnt).Ratio = -10253
            Else
                p = g_ClsOther.code2ppm(vData(st + 24) * &H100& + vData(st + 25))
                GasLists(cnt).Ratio = (p / 10 ^ GasLists(cnt).Points)
            End If

            If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
                GasLists(cnt).AlarmH = -10253
            ElseIf vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
                GasLists(cnt).AlarmH = -10254
            ElseIf vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
                GasLists(cnt).AlarmH = -101
            Else
                p = g_ClsOther.code2ppm(vData(st + 26) * &H100& + vData(st + 27))
                GasLists(cnt).AlarmH = (p / 10 ^ GasLists(cnt).Points)
            End If

            ' Enabled marks the slot as filled. The upper-limit pass below and the LOG_HEAD update
            ' in SetTrailer both check it.
            GasLists(cnt).Enabled = True

            st = st + 28
        Loop

        ' An optional range block is tag 0x08/0x28/0x48 plus six raw two-byte values, 13 bytes in
        ' all. These values are not put through code2ppm and not scaled; DD DD gives -10253.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_lo = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.LEL_lo = -10253
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_hi = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.LEL_hi = -10253
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_lo = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.ppm_lo = -10253
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_hi = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.ppm_hi = -10253
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_lo = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.vol_lo = -10253
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_hi = vData(st) * &H100& + vData(st + 1)
            Else
                GasBase.vol_hi = -10253
            End If
            st = st + 2
        End If

        ' Skips the byte that ended the sensor list, or the byte after the range block, then reads
        ' a six-byte timestamp. Its first two bytes are also kept as text, e.g. bytes 24 and 5
        ' give wYear "24", wDate "05" and FolderID "05/24".
        st = st + 1
        GasBase.Dates = logDate(vData, st)

        wYear = Right("0" & CStr(vData(st)), 2)
        wDate = Right("0" & CStr(vData(st + 1)), 2)
        st = st + 6

        ' LunchBreak later chooses the "ss" or "lk" prefix for typ 3.
        GasBase.LunchBreak = vData(st)
        st = st + 1

        GasBase.A1H = vData(st)
        st = st + 1

        ' Upper limits follow only after a 0x02-0x07 or 0x32-0x37 tag. If the first pair is EE EE
        ' or FF FF, nothing is read or consumed. Otherwise slots 0-3 take one pair each, in order,
        ' and disabled slots take no bytes.
        If bHead = True Then
            If Not (vData(st) = &HEE And vData(st + 1) = &HEE) And Not (vData(st) = &HFF And vData(st + 1) = &HFF) Then
                For cnt = 0 To 3
                    If GasLists(cnt).Enabled Then
                        p = g_ClsOther.code2ppm(vData(st) * &H100& + vData(st + 1))
                        GasLists(cnt).Upper_Limit = (p / 10 ^ GasLists(cnt).Points)
                        st = st + 2
                    End If
                Next
            End If
        End If

        ' The 20-byte SDM serial is present only when a 0x42-0x47 sensor block was seen.
        If SetHeader = True Then
            GasBase.SDMSerialNo = IIf(Trim$(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If

        ' IR blocks are 6 bytes, tagged 0x0A-0x0F, with slot = tag - 0x0A. Full scale is at 1-2,
        ' Chg at 3-4, and the format byte at 5 uses the same nibble layout. Values are scaled by
        ' IR_Hi_Point only, with no code2ppm.
        Do While (vData(st) >= &HA And vData(st) <= &HF)
            cnt = vData(st) - &HA
            GasLists(cnt).IR_Hi_Point = (vData(st + 5) And &H1) + (vData(st + 5) And &H2) + (vData(st + 5) And &H4) + (vData(st + 5) And &H8)
            wParam = IIf((vData(st + 5) And &H10) = &H10, 1, 0) + IIf((vData(st + 5) And &H20) = &H20, 2, 0) + IIf((vData(st + 5) And &H40) = &H40, 4, 0) + IIf((vData(st + 5) And &H80) = &H80, 8, 0)
            Select Case wParam
                Case 0
                    GasLists(cnt).IR_Hi_Unit = "vol%"
                Case 1
                    GasLists(cnt).IR_Hi_Unit = "%LEL"
                Case 2
                    GasLists(cnt).IR_Hi_Unit = "ppm"
                Case 3
                    GasLists(cnt).IR_Hi_Unit = "ppb"
                Case 4
                    GasLists(cnt).IR_Hi_Unit = "%"
                Case Else
                    GasLists(cnt).IR_Hi_Unit = " "
            End Select

            GasLists(cnt).IR_Hi_FullScale = (vData(st + 1) * &H100& + vData(st + 2)) / 10 ^ GasLists(cnt).IR_Hi_Point
            GasLists(cnt).IR_Hi_Chg = (vData(st + 3) * &H100& + vData(st + 4)) / 10 ^ GasLists(cnt).IR_Hi_Point
            st = st + 6
        Loop

        ' The name is a prefix, then the header time as ddHHmmss, then "_" and the cleaned serial.
        ' typ 1 gives "al" and fixes Dcount at 720; typ 0 gives "iv"; typ 3 gives "ss" when
        ' LunchBreak is 0 or 1, else "lk". Any other typ leaves Names unchanged, and SetTrailer
        ' writes to LOG_HEAD only when Names is not empty.
        If typ = 1 Then
            GasBase.Dcount = 720
            GasBase.Names = "al" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim$(GasBase.SerialNo))
        ElseIf typ = 0 Then
            GasBase.Names = "iv" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim$(GasBase.SerialNo))
        ElseIf typ = 3 Then
            If GasBase.LunchBreak < 2 Then
                GasBase.Names = "ss" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim$(GasBase.SerialNo))
            Else
                GasBase.Names = "lk" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim$(GasBase.SerialNo))
            End If
            GasBase.FolderID = wDate & "/" & wYear
        End If

        ' For typ 0 and 1, creates the trend folder if it is missing: the main file name of the
        ' data location + "_Trend\" + serial + "\" + FolderID passed through SwitchRL.
        If typ = 0 Or typ = 1 Then
            GasBase.FolderID = wDate & "/" & wYear
            If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend" & "\" & ValideName(Trim$(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID)) Then
                Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend" & "\" & ValideName(Trim$(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))
            End If
        End If

        ' Slot 4 becomes a fixed temperature channel (one decimal, full scale 70) with every
        ' threshold and statistic set to -10253. SetData sends sensor nibble 5 to this slot.
        If bHead = True Then
            GasLists(4).Names = "Temperature"
            GasLists(4).Points = 1
            GasLists(4).Units = "°C"
            GasLists(4).FullScale = 70
            GasLists(4).Digit = 0.1
            GasLists(4).Warning = -10253
            GasLists(4).Alarm = -10253
            GasLists(4).Stel = -10253
            GasLists(4).Twa = -10253
            GasLists(4).AlarmH = -10253
            GasLists(4).Enabled = True
            GasLists(4).Avr = -10253
            GasLists(4).Max = -10253
            GasLists(4).Min = -10253
        End If
        Return True
    End Function
    ''' <summary>
    ''' Decodes one 4-byte data record at st, or 20 bytes for an event carrying text. Control always
    ''' passes through L1, so st moves on by at least 4 even after an error. Returns True only when
    ''' the record was handled and the event buffer still had room.
    ''' </summary>
    Public Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim i As Integer
        Dim wParam As Integer
        Dim wDate As Date
        Dim cnt As Integer
        Dim cnt1 As Integer
        Dim data As Single
        Dim realData As Integer
        Dim wSingal As Integer
        Dim wEvent As Integer
        Dim wSecond As Long
        Dim wText As String
        SetData = False
        ' The low nibble of byte 2 is the sensor slot, with 5 mapped to slot 4. Bit 7 set means a
        ' sample record; clear means an event record.
        wParam = (vData(st + 2) And 1) + (vData(st + 2) And 2) + (vData(st + 2) And 4) + (vData(st + 2) And 8)
        If wParam = 5 Then
            wParam = 4
        End If

        ' Any runtime error, such as a slot outside the arrays, jumps to L1: st still moves on by
        ' 4 and the result stays False.
        On Error GoTo L1
        If Not (vData(st + 2) < 128) Then
            '-----------------normal data-------------------
            For cnt = 1 To vData(st + 3)
                ' Byte 3 is a repeat count, so the same value is written that many times, each one
                ' Interval later. Example: Interval 60, TimeCount 2, count 3 gives times at Dates
                ' + 180, 240 and 300 s. A count of 0 writes nothing.
                TimeCount(wParam) = TimeCount(wParam) + 1
                wDate = DateAdd("s", TimeCount(wParam) * GasBase.Interval, GasBase.Dates)

                ' A nonzero result from isConcentration is used directly. Otherwise the raw code
                ' goes through code2ppm and is scaled, e.g. 1234 with Points 2 gives 12.34. Type
                ' byte 0x95 makes the value negative.
                wSingal = isConcentration(vData(st), vData(st + 1))
                If wSingal = 0 Then
                    '-----------标准高位在前计算------------
                    realData = g_ClsOther.code2ppm(vData(st) * &H100& + vData(st + 1))
                    data = realData / 10 ^ GasLists(wParam).Points
                    If vData(st + 2) = &H95 Then data = -1 * data
                Else
                    '-----用百分比格式值来代替IR的code值--
                    data = wSingal
                End If

                ' The sensor number is passed 1-based (slot + 1), with TimeCount as the sample
                ' index.
                PutData(TimeCount(wParam), Tfno, wParam + 1, data, wDate)
            Next
        Else
            ' For an event, byte 3 is converted by CheckToEventValue. Nibble 15 applies it to
            ' slots 0 to m_SensorCount-1, any other nibble to that one slot, and slots with an
            ' empty name are skipped.
            wEvent = g_ClsOther.CheckToEventValue(CStr(vData(st + 3)))
            If wParam = 15 Then
                cnt = 0
                cnt1 = m_SensorCount - 1
            Else
                cnt = wParam
                cnt1 = wParam
            End If
            For wParam = cnt To cnt1
                If Not GasLists(wParam).Names = "" Then
                    ' Bytes 0-1 are seconds after the slot's last sample time. Values above 900
                    ' are reduced modulo Interval, e.g. 1000 with Interval 300 gives 100.
                    wSecond = vData(st) * &H100& + vData(st + 1)

                    If (wSecond > 900) Then '周期缩减倍数时，将时间变小
                        wSecond = wSecond Mod GasBase.Interval
                    End If

                    wDate = DateAdd("s", wSecond + TimeCount(wParam) * GasBase.Interval, GasBase.Dates)
                    ' Event -182 carries 16 characters in bytes 4-19, each byte turned into a
                    ' character with Chr.
                    If wEvent = -182 Then
                        wText = ""
                        For i = 1 To 16
                            wText &= Chr(vData(st + 3 + i))
                        Next
                    Else
                        wText = ""
                    End If
                    AddEvents(wParam, wDate, wEvent, GasBase.Dates, wText)

                    ' Once the event count passes the upper bound of GasEvents, the method leaves
                    ' through L1 and returns False.
                    If mEventCount > UBound(GasEvents) Then GoTo L1
                End If
            Next

            ' The text is consumed once even when the event went to several slots; with the 4
            ' added at L1, the record is 20 bytes long.
            If wEvent = -182 Then st += 16
        End If
        SetData = True
L1:
        st = st + 4
    End Function
    ''' <summary>
    ''' Skips 4 bytes, reads 20-byte statistic blocks, then an end byte and a six-byte closing time,
    ''' leaving st past them. It then updates LOG_HEAD for each enabled, insertable slot. It needs
    ''' FullScale, Digit, Points and Names from SetHeader and the TimeCount values from SetData.
    ''' </summary>
    Public Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Dim cnt As Integer
        Dim p1 As Integer
        Dim Cnt2 As Integer
        Dim Cnt3 As Integer
        Dim strssql As String

        st = st + 4
        Do
            ' Tags 0x20-0x25 and 0x60-0x65 give the slot. Block offsets are Avr 1-2, Max 3-4,
            ' MaxDate 5-10, Min 11-12, MinDate 13-18 and sign flags 19.
            Select Case vData(st)
                Case &H20 To &H25
                    cnt = vData(st) - &H20
                Case &H26
                    Exit Do
                Case &H60 To &H65
                    cnt = vData(st) - &H60
                Case &H66
                    Exit Do
                Case Else
                    Exit Do
            End Select
            ' Bit 0 of the flag byte makes Max negative and bit 1 makes Min negative; Avr has no
            ' sign flag.
            Cnt2 = IIf((vData(st + 19) And &H1) <> 0, -1, 1)
            Cnt3 = IIf((vData(st + 19) And &H2) <> 0, -1, 1)

            If vData(st + 1) = &HDD And vData(st + 2) = &HDD Then
                GasLists(cnt).Avr = -10253
            ElseIf vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                GasLists(cnt).Avr = -10254
            ElseIf vData(st + 1) = &HFF And vData(st + 2) = &HFF Then
                GasLists(cnt).Avr = -101
            Else
                p1 = g_ClsOther.code2ppm(vData(st + 1) * &H100& + vData(st + 2))
                ' When full scale is 100000 and code2ppm gives 34564, the value is replaced by
                ' FullScale + Digit.
                If GasLists(cnt).FullScale = 100000 And p1 = 34564 Then p1 = GasLists(cnt).FullScale + GasLists(cnt).Digit
                ' Avr is rounded to a multiple of Digit before scaling: p1 253, Digit 5, Points 1
                ' gives CInt(50.6) = 51, then 255, then 25.5. CInt rounds halves to even, so 50.5
                ' becomes 50.
                GasLists(cnt).Avr = CInt(p1 / GasLists(cnt).Digit) * GasLists(cnt).Digit / 10 ^ GasLists(cnt).Points
            End If

            If vData(st + 3) = &HDD And vData(st + 4) = &HDD Then
                GasLists(cnt).Max = -10253
            ElseIf vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                GasLists(cnt).Max = -10254
            ElseIf vData(st + 3) = &HFF And vData(st + 4) = &HFF Then
                GasLists(cnt).Max = -101
            Else
                p1 = g_ClsOther.code2ppm(vData(st + 3) * &H100& + vData(st + 4))
                If GasLists(cnt).FullScale = 100000 And p1 = 34564 Then p1 = GasLists(cnt).FullScale + GasLists(cnt).Digit
                GasLists(cnt).Max = p1 / 10 ^ GasLists(cnt).Points * Cnt2
            End If
            ' A missing time (DD DD) gets the same placeholder date that the clear routines use.
            If Not (vData(st + 5) = &HDD And vData(st + 6) = &HDD) Then
                GasLists(cnt).MaxDate = logDate(vData, st + 5)
            Else
                GasLists(cnt).MaxDate = #1/1/1900 12:00:00 AM#
            End If

            If vData(st + 11) = &HDD And vData(st + 12) = &HDD Then
                GasLists(cnt).Min = -10253
            ElseIf vData(st + 11) = &HFE And vData(st + 12) = &HFE Then
                GasLists(cnt).Min = -10254
            ElseIf vData(st + 11) = &HFF And vData(st + 12) = &HFF Then
                GasLists(cnt).Min = -101
            Else
                p1 = g_ClsOther.code2ppm(vData(st + 11) * &H100& + vData(st + 12))
                If GasLists(cnt).FullScale = 100000 And p1 = 34564 Then p1 = GasLists(cnt).FullScale + GasLists(cnt).Digit
                GasLists(cnt).Min = p1 / 10 ^ GasLists(cnt).Points * Cnt3
            End If
            If Not (vData(st + 13) = &HDD And vData(st + 14) = &HDD) Then
                GasLists(cnt).MinDate = logDate(vData, st + 13)
            Else
                GasLists(cnt).MinDate = #1/1/1900 12:00:00 AM#
            End If

            st = st + 20
        Loop

        ' Sampling 1, from a 0x42-0x47 header tag, marks the log as BarHole.
        If GasBase.Sampling = 1 Then GasBase.BarHole = True

        ' Skips the byte that ended the statistics list, then reads the closing time.
        st = st + 1
        If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = #1/1/1900 12:00:00 AM#
        End If

        st = st + 6
        ' One UPDATE per slot among the first m_SensorDataCount that is both Enabled and
        ' CanInsert. Rows are matched on ID, serial, 1-based sensor number and SAM_ID = Names.
        ' SAM_COUNT is the slot's TimeCount plus cntEvent.
        If Not (GasBase.Names = "") Then
            For cnt = 1 To m_SensorDataCount
                If GasLists(cnt - 1).Enabled And GasLists(cnt - 1).CanInsert Then
                    strssql = "UPDATE LOG_HEAD SET "
                    strssql = strssql & " SAM_COUNT = " & CStr(TimeCount(cnt - 1) + cntEvent)
                    strssql = strssql & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Avr)
                    strssql = strssql & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Min)
                    strssql = strssql & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Max)
                    strssql = strssql & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).MinDate)
                    strssql = strssql & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).MaxDate)
                    strssql = strssql & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    strssql = strssql & " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    strssql = strssql & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    strssql = strssql & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(cnt)
                    strssql = strssql & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(strssql)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Runs ClearHeaderBuffer, then resets the sequence number, both dates and all four gas event
    ''' codes of every GasEvents entry; mEventCount is not changed here.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        Dim i As Integer

        ClearHeaderBuffer()

        For i = 0 To GasEvents.Length - 1
            GasEvents(i).SeqNo = 0
            GasEvents(i).BaseDate = #1/1/1900 12:00:00 AM#
            GasEvents(i).Dates = #1/1/1900 12:00:00 AM#
            GasEvents(i).Gas1Event = 0
            GasEvents(i).Gas2Event = 0
            GasEvents(i).Gas3Event = 0
            GasEvents(i).Gas4Event = 0
        Next
    End Sub
    ''' <summary>
    ''' Sets mDataCount to zero and resets every GasDatas entry to zero values and the placeholder
    ''' date; GasEvents is not touched.
    ''' </summary>
    Private Sub ClearEventBuffer()
        Dim i As Integer
        mDataCount = 0

        For i = 0 To UBound(GasDatas)
            GasDatas(i).SeqNo = 0
            GasDatas(i).Events = 0
            GasDatas(i).GasNo = 0
            GasDatas(i).Dates = #1/1/1900 12:00:00 AM#
        Next

    End Sub

#End Region
End Class
