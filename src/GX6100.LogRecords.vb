' Parses a binary log buffer from a GX6100 in stages, with a shared ByRef cursor st that each
' function moves past the bytes it reads. SetHeader runs first: it fills GasBase and the
' per-sensor GasLists entries, names the record from its type, and may create a trend folder.
' SetData then reads one data record per call, either as a run of timed readings sent to PutData
' or as an event sent to AddEvents. It depends on Interval, Dates and Points from the header.
' SetTrailer reads per-sensor average, max and min blocks and writes them to LOG_HEAD. The two
' Clear subs reset the event and data arrays.
Imports System.Data.OleDb

Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' Every multi-byte number is big-endian, high byte first. For example, bytes 01 2C at st+2
    ''' give LogNo 300. On return, st points past the whole header, ready for SetData.
    ''' </summary>
    Public Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon, ByVal typ As Integer) As Boolean
        Dim IsEventLog As Boolean = False

        Dim GasNo As Integer
        Dim Point As Integer
        Dim Full As Integer
        Dim YYYY As String
        Dim MM As String
        Dim IsAlarm As Boolean = False

        GasBase.LogNo = vData(st + 2) * 256 + vData(st + 3)
        ' A blank 16-byte field is replaced by a run of dashes, so later names and SQL keys are
        ' never empty.
        GasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        GasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        GasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        GasBase.Interval = vData(st + 58) * 256 + vData(st + 59)
        ' The fixed 60-byte preamble is consumed. From here the header is a series of 28-byte
        ' sensor blocks, each starting with a tag byte.
        st = st + 60

        Dim Avr As Single '平均值
        Do While (st < vData.Length)
            ' The tag's range chooses the sensor index and the log kind. For example, 0x24 gives
            ' GasNo 2 as a gas log. Tags 0x02-0x07 set interval sampling and IsAlarm, and
            ' 0x42-0x47 set event sampling. Any stop, end or unlisted tag leaves the loop with st
            ' still on that tag byte.
            Select Case vData(st)
                Case &H2 To &H7 'Flag or cal
                    GasNo = vData(st) - &H2
                    GasBase.Sampling = 0 '定時記錄
                    IsAlarm = True
                Case &H8 'Hi Point Stop
                    Exit Do
                Case &H9 'END
                    Exit Do
                Case &H42 To &H47
                    GasNo = vData(st) - &H42
                    GasBase.Sampling = 1 '事件記錄
                    IsEventLog = True
                Case &H48 'Hi Point Stop
                    Exit Do
                Case &H49 'END
                    Exit Do
                Case &H22 To &H27 'Gas Log
                    GasNo = vData(st) - &H22
                Case &H28 'Hi Point Stop 
                    Exit Do
                Case &H29 'END
                    Exit Do
                Case &H32 To &H37
                    GasNo = vData(st) - &H32
                    IsAlarm = True
                Case &HA, &HC To &H21, &H2A, &H2C To &H31, &H38, &H3A To &H41 'Unused
                    Exit Do
                Case Else
                    Exit Do
            End Select

            With GasLists(GasNo)
                .Names = Trim(logStr(vData, st + 1, 10))
                Point = vData(st + 15)
                ' Adding the four masked bits equals Point And &HF, the low nibble, which is the
                ' decimal-place count. For example, byte 0x23 gives Points 3.
                .Points = (Point And &H1) + (Point And &H2) + (Point And &H4) + (Point And &H8)
                ' This rebuilds the high nibble as 0-15 to choose the unit. For example, byte 0x23
                ' gives 2, so the unit is "ppm".
                Point = IIf((Point And &H10) = &H10, 1, 0) + IIf((Point And &H20) = &H20, 2, 0) + IIf((Point And &H40) = &H40, 4, 0) + IIf((Point And &H80) = &H80, 8, 0)
                Select Case Point
                    Case 0 : .Units = "vol%"
                    Case 1 : .Units = "%LEL"
                    Case 2 : .Units = "ppm"
                    Case 3 : .Units = "ppb"
                    Case 4 : .Units = "%"
                    Case Else : .Units = " "
                End Select

                ' Raw words pass through code2ppm and are then scaled by 10^Points. For example, a
                ' converted value of 5000 with Points 2 gives FullScale 50.
                Full = g_ClsOther.code2ppm(vData(st + 11) * 256 + vData(st + 12))
                .FullScale = Full / (10 ^ .Points)
                .Digit = (vData(st + 13) * 256 + vData(st + 14)) / (10 ^ .Points)

                ' Each threshold word has three reserved byte pairs (DD DD, FE FE and FF FF),
                ' which store fixed values instead of being converted. Any other pair is converted
                ' and scaled like FullScale.
                If (vData(st + 16) = &HDD And vData(st + 17) = &HDD) Then
                    .Warning = -10253
                ElseIf (vData(st + 16) = &HFE And vData(st + 17) = &HFE) Then
                    .Warning = -10254
                ElseIf (vData(st + 16) = &HFF And vData(st + 17) = &HFF) Then
                    .Warning = &HFFFFFF9B
                Else
                    Full = g_ClsOther.code2ppm(vData(st + 16) * 256 + vData(st + 17))
                    .Warning = Full / (10 ^ .Points)
                End If
                If (vData(st + 18) = &HDD And vData(st + 19) = &HDD) Then
                    .Alarm = -10253
                ElseIf (vData(st + 18) = &HFE And vData(st + 19) = &HFE) Then
                    .Alarm = -10254
                ElseIf (vData(st + 18) = &HFF And vData(st + 19) = &HFF) Then
                    .Alarm = &HFFFFFF9B
                Else
                    Full = g_ClsOther.code2ppm(vData(st + 18) * 256 + vData(st + 19))
                    .Alarm = Full / (10 ^ .Points)
                End If
                If (vData(st + 20) = &HDD And vData(st + 21) = &HDD) Then
                    .Stel = -10253
                ElseIf (vData(st + 20) = &HFE And vData(st + 21) = &HFE) Then
                    .Stel = -10254
                ElseIf (vData(st + 20) = &HFF And vData(st + 21) = &HFF) Then
                    .Stel = &HFFFFFF9B
                Else
                    Full = g_ClsOther.code2ppm(vData(st + 20) * 256 + vData(st + 21))
                    .Stel = Full / (10 ^ .Points)
                End If
                If (vData(st + 22) = &HDD And vData(st + 23) = &HDD) Then
                    .Twa = -10253
                ElseIf (vData(st + 22) = &HFE And vData(st + 23) = &HFE) Then
                    .Twa = -10254
                ElseIf (vData(st + 22) = &HFF And vData(st + 23) = &HFF) Then
                    .Twa = &HFFFFFF9B
                Else
                    Full = g_ClsOther.code2ppm(vData(st + 22) * 256 + vData(st + 23))
                    .Twa = Full / (10 ^ .Points)
                End If
                ' Ratio is read only when the pair is not DD DD and the unit is "%LEL". Every
                ' other case stores -10253.
                If Not ((vData(st + 24) = &HDD And vData(st + 25) = &HDD) OrElse .Units <> "%LEL") Then
                    Full = g_ClsOther.code2ppm(vData(st + 24) * 256 + vData(st + 25))
                    .Ratio = Full / (10 ^ .Points)
                Else
                    .Ratio = -10253
                End If
                If (vData(st + 26) = &HDD And vData(st + 27) = &HDD) Then
                    .AlarmH = -10253
                ElseIf (vData(st + 26) = &HFE And vData(st + 27) = &HFE) Then
                    .AlarmH = -10254
                ElseIf (vData(st + 26) = &HFF And vData(st + 27) = &HFF) Then
                    .AlarmH = &HFFFFFF9B
                Else
                    Full = g_ClsOther.code2ppm(vData(st + 26) * 256 + vData(st + 27))
                    .AlarmH = Full / (10 ^ .Points)
                End If
                .Enabled = True
            End With
            ' Advances to the next 28-byte block. This stride must match the block layout the
            ' offsets above assume.
            st = st + 28
        Loop

        ' A stop tag of 0x08, 0x28 or 0x48 is followed by six big-endian range words: LEL, ppm and
        ' vol, each as a low and high value. A DD DD pair stores -10253 instead.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
            st = st + 1
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.LEL_lo = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.LEL_lo = -10253
            End If
            st = st + 2
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.LEL_hi = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.LEL_hi = -10253
            End If
            st = st + 2
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.ppm_lo = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.ppm_lo = -10253
            End If
            st = st + 2
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.ppm_hi = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.ppm_hi = -10253

            End If
            st = st + 2
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.vol_lo = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.vol_lo = -10253

            End If
            st = st + 2
            If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.vol_hi = vData(st) * 256 + vData(st + 1)
            Else
                GasBase.vol_hi = -10253

            End If
            st = st + 2
        End If
        ' Skips one byte: the end tag when no range block was present, or the byte after the range
        ' block.
        st = st + 1

        ' The record date takes 6 bytes starting at st. Its first two bytes also build FolderID,
        ' each padded to two digits. For example, bytes 24 and 3 give "03/24".
        GasBase.Dates = logDate(vData, st)

        YYYY = Microsoft.VisualBasic.Right("0" & vData(st), 2)
        MM = Microsoft.VisualBasic.Right("0" & vData(st + 1), 2)
        st = st + 6

        GasBase.LunchBreak = vData(st)
        st = st + 1

        GasBase.A1H = vData(st)
        st = st + 1

        'Hi Point
        If IsAlarm Then
            ' An EE EE or FF FF pair skips the whole upper-limit block. Otherwise, each enabled
            ' sensor among indexes 0-3 reads one 2-byte word, in index order.
            If (Not (((vData(st) = &HEE) And (vData(st + 1) = &HEE)) Or
                                ((vData(st) = &HFF) And (vData(st + 1) = &HFF)))) Then
                For GasNo = 0 To 3
                    If GasLists(GasNo).Enabled Then
                        Avr = g_ClsOther.code2ppm(vData(st) * 256 + vData(st + 1))
                        GasLists(GasNo).Upper_Limit = Avr / (10 ^ GasLists(GasNo).Points)
                        st = st + 2
                    End If
                Next
            End If
        End If

        'SDM serial name
        If IsEventLog Then
            ' Only event logs carry this 20-byte field, so st moves past it only in that case.
            GasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If
        '收拾前面
L0000:  Select Case vData(st)
            Case &HA To &HF '間隔分析儀
                GasNo = vData(st) - &HA
                With GasLists(GasNo)
                    Point = vData(st + 5)
                    .IR_Hi_Point = (Point And &H1) + (Point And &H2) + (Point And &H4) + (Point And &H8)
                    Point = IIf((Point And &H10) = &H10, 1, 0) + IIf((Point And &H20) = &H20, 2, 0) + IIf((Point And &H40) = &H40, 4, 0) + IIf((Point And &H80) = &H80, 8, 0)
                    Select Case Point
                        Case 0 : .IR_Hi_Unit = "vol%"
                        Case 1 : .IR_Hi_Unit = "%LEL"
                        Case 2 : .IR_Hi_Unit = "ppm"
                        Case 3 : .IR_Hi_Unit = "ppb"
                        Case 4 : .IR_Hi_Unit = "%"
                        Case Else : .IR_Hi_Unit = " "
                    End Select
                    .IR_Hi_FullScale = (vData(st + 1) * 256 + vData(st + 2)) / (10 ^ .IR_Hi_Point)
                    .IR_Hi_Chg = (vData(st + 3) * 256 + vData(st + 4)) / (10 ^ .IR_Hi_Point)
                End With
                st = st + 6
                GoTo L0000
            Case Else
        End Select

        ' The record name is a prefix from typ, the date as ddHHmmss, an underscore, and the
        ' cleaned serial. For example, typ 1 on the 15th at 08:30:00 gives "al15083000_" followed
        ' by the serial. For typ 3, LunchBreak 0 or 1 gives "ss" and larger values give "lk". Any
        ' other typ leaves Names unchanged.
        If typ = 1 Then 'alr
            GasBase.Dcount = 720
            GasBase.Names = "al" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 0 Then 'iv
            GasBase.Names = "iv" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 3 Then
            If GasBase.LunchBreak < 2 Then 'ss
                GasBase.Names = "ss" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            Else 'lk
                GasBase.Names = "lk" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            End If
            GasBase.FolderID = MM & "/" & YYYY
        Else
        End If

        If (typ = 0) Or (typ = 1) Then
            GasBase.FolderID = MM & "/" & YYYY
            ' For interval and alarm records, a per-serial, per-FolderID folder is created under
            ' the data location's main name plus "_Trend" if it does not exist.
            If Not System.IO.Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID)) Then System.IO.Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))
        End If

        ' Alarm logs use slot 4 as a temperature channel. This overwrites anything the header loop
        ' stored for sensor 4.
        If IsAlarm Then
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
    ''' Reads one 4-byte record at st. Bytes 0-1 are the value or time offset, byte 2 is the flags
    ''' and sensor, and byte 3 is a count or event code. Returns True when the record is handled,
    ''' and False when the jump to L1 is taken.
    ''' </summary>
    Public Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim sVal As Single
        Dim i As Integer
        Dim EvtNo As Integer
        Dim IsVal As Integer
        Dim Point As Integer
        Dim mCount As Integer
        Dim IsAlarm As Boolean
        Dim Dates As DateTime
        Dim X As Integer
        Dim ToEV As Integer

        ' The low nibble of the flag byte is the sensor index. Sensor 5 is folded into slot 4.
        EvtNo = (vData(st + 2) And &H1) + (vData(st + 2) And &H2) + (vData(st + 2) And &H4) + (vData(st + 2) And &H8)
        If EvtNo = 5 Then
            EvtNo = 4
        End If
        IsAlarm = False

        ' Any runtime error, such as an index past the buffer, jumps to L1. That still advances st
        ' by 4 and returns False.
        On Error GoTo L1

        With GasBase
            ' A flag byte of 0x80 or above is a run of readings. Byte 3 is the repeat count, and
            ' the same value is logged once per step.
            If Not (vData(st + 2) < &H80) Then
                For mCount = 1 To vData(st + 3)
                    TimeCount(EvtNo) = TimeCount(EvtNo) + 1
                    ' Each step advances that sensor's TimeCount, and the timestamp is the header
                    ' date plus TimeCount times Interval seconds. For example, Interval 10 and
                    ' TimeCount 3 give 30 seconds later.
                    Dates = DateAndTime.DateAdd("s", TimeCount(EvtNo) * .Interval, .Dates)
                    IsVal = isConcentration(vData(st), vData(st + 1))
                    ' isConcentration returns 0 for a normal reading, which is then converted and
                    ' scaled. Any other result is stored as the value itself.
                    If (IsVal = 0) Then
                        X = g_ClsOther.code2ppm(vData(st) * 256 + vData(st + 1))
                        sVal = X / (10 ^ GasLists(EvtNo).Points)
                        ' Flag byte 149 (0x95) is sensor 5 folded into 4, and its value is stored
                        ' negated.
                        If (vData(st + 2) = 149) Then sVal = -1 * sVal
                    Else
                        sVal = IsVal
                    End If
                    PutData(TimeCount(EvtNo), Tfno, EvtNo + 1, [sVal], Dates)
                Next mCount
            Else
                ' Otherwise the record is an event. Sensor nibble 0xF applies the event to every
                ' sensor from 0 to m_SensorCmdCount-1, and any other nibble applies it to that one
                ' sensor.
                ToEV = g_ClsOther.CheckToEventValue(vData(st + 3))
                Dim I1 As Integer
                If EvtNo = &HF Then
                    I1 = 0
                    mCount = m_SensorCmdCount - 1
                Else
                    I1 = EvtNo
                    mCount = EvtNo
                End If
                With GasBase
                    For EvtNo = I1 To mCount
                        ' Sensors with no name are skipped, so events only attach to channels
                        ' defined in the header.
                        If GasLists(EvtNo).Names = "" Then GoTo L0
                        Dim tInt As Long = (vData(st) * 256 + vData(st + 1))
                        ' Offsets above 900 are reduced modulo Interval. For example, 905 with
                        ' Interval 60 becomes 5 seconds past the sensor's current sample time.
                        If tInt > 900 Then tInt = tInt Mod .Interval
                        Dates = DateAndTime.DateAdd("s", tInt + TimeCount(EvtNo) * .Interval, .Dates)
                        Dim AddVal As String
                        ' Event code -182 carries 16 text bytes after the record. They are read
                        ' from st+4 to st+19 and added once per sensor, and st skips them once
                        ' after the loop.
                        If ToEV = -182 Then
                            AddVal = ""
                            For IsVal = 1 To 16
                                AddVal = AddVal & Chr(vData(st + 3 + IsVal))
                            Next IsVal
                        Else
                            AddVal = ""
                        End If
                        AddEvents(EvtNo, Dates, ToEV, .Dates, AddVal)
                        ' When the event count passes the GasEvents upper bound, processing stops
                        ' and the function returns False.
                        If (mEventCount > UBound(GasEvents)) Then GoTo L1
L0:                 Next EvtNo
                    If ToEV = -182 Then st = st + 16
                End With
            End If
        End With
        IsAlarm = True '僅有cal event 不理會
L1:     st = st + 4
        Return IsAlarm

    End Function
    ''' <summary>
    ''' Reads the summary section, then writes each sensor's statistics to LOG_HEAD. It must run
    ''' after SetHeader, because it uses Names, SerialNo, FullScale, Digit and Points.
    ''' </summary>
    Public Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Dim GasNo As Integer
        Dim Full As Integer
        Dim sqlTXT As String
        Dim I As Integer
        Dim Inv As Integer

        st = st + 4
' Each 20-byte block is tagged 0x20-0x25 or 0x60-0x65 for sensors 0-5, and 0x26 or 0x66 ends the
' list. Its layout is: average at 1-2, max at 3-4, max date at 5-10, min at 11-12, min date at
' 13-18, and sign flags at 19.
L0:     Select Case vData(st)
            Case &H20 To &H25
                GasNo = vData(st) - &H20
            Case &H26
                GoTo L1
            Case &H60 To &H65
                GasNo = vData(st) - &H60
            Case &H66
                GoTo L1
        End Select
        ' Bit 0 of byte 19 negates Max and bit 1 negates Min. Avr is never sign-flipped.
        Inv = IIf((vData(st + 19) And &H1) <> 0, -1, 1)
        Dim tInv As Integer
        tInv = IIf((vData(st + 19) And &H2) <> 0, -1, 1)
        If (vData(st + 1) = &HDD And vData(st + 2) = &HDD) Then
            GasLists(GasNo).Avr = -10253
        ElseIf (vData(st + 1) = &HFE And vData(st + 2) = &HFE) Then
            GasLists(GasNo).Avr = -10254
        ElseIf (vData(st + 1) = &HFF And vData(st + 2) = &HFF) Then
            GasLists(GasNo).Avr = &HFFFFFF9B
        Else
            Full = g_ClsOther.code2ppm(vData(st + 1) * 256 + vData(st + 2))
            ' When FullScale is 100000 and the converted code is 34564, the value becomes
            ' FullScale plus one Digit.
            If (GasLists(GasNo).FullScale = 100000 And Full = 34564) Then Full = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            ' Avr is snapped to a multiple of Digit before scaling. For example, Full 1237 with
            ' Digit 5 gives CInt(247.4) = 247, which is 1235, and with Points 1 that is 123.5.
            GasLists(GasNo).Avr = (CInt(Full / GasLists(GasNo).Digit) * GasLists(GasNo).Digit) / (10 ^ GasLists(GasNo).Points)
        End If

        If (vData(st + 3) = &HDD And vData(st + 4) = &HDD) Then
            GasLists(GasNo).Max = -10253
        ElseIf (vData(st + 3) = &HFE And vData(st + 4) = &HFE) Then
            GasLists(GasNo).Max = -10254
        ElseIf (vData(st + 3) = &HFF And vData(st + 4) = &HFF) Then
            GasLists(GasNo).Max = &HFFFFFF9B
        Else
            Full = g_ClsOther.code2ppm(vData(st + 3) * 256 + vData(st + 4))
            If (GasLists(GasNo).FullScale = 100000 And Full = 34564) Then Full = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            GasLists(GasNo).Max = (Full / (10 ^ GasLists(GasNo).Points)) * Inv
        End If
        ' A DD DD date pair stores 1/1/1900 instead of a parsed date. The same applies to MinDate
        ' and Last.
        If (Not ((vData(st + 5) = &HDD) And (vData(st + 6) = &HDD))) Then GasLists(GasNo).MaxDate = logDate(vData, st + 5) Else GasLists(GasNo).MaxDate = #1/1/1900#


        If (vData(st + 11) = &HDD And vData(st + 12) = &HDD) Then
            GasLists(GasNo).Min = -10253
        ElseIf (vData(st + 11) = &HFE And vData(st + 12) = &HFE) Then
            GasLists(GasNo).Min = -10254
        ElseIf (vData(st + 11) = &HFF And vData(st + 12) = &HFF) Then
            GasLists(GasNo).Min = &HFFFFFF9B
        Else
            Full = g_ClsOther.code2ppm(vData(st + 11) * 256 + vData(st + 12))
            If (GasLists(GasNo).FullScale = 100000 And Full = 34564) Then Full = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            GasLists(GasNo).Min = (Full / (10 ^ GasLists(GasNo).Points)) * tInv
        End If

        If (Not ((vData(st + 13) = &HDD) And (vData(st + 14) = &HDD))) Then GasLists(GasNo).MinDate = logDate(vData, st + 13) Else GasLists(GasNo).MinDate = #1/1/1900#
        st = st + 20
L2:     GoTo L0

' Event-sampled logs set BarHole. st then skips the end tag and reads the 6-byte close date.
L1:     If GasBase.Sampling = 1 Then GasBase.BarHole = True
        st = st + 1
        If (Not ((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then GasBase.Last = logDate(vData, st) Else GasBase.Last = #1/1/1900#
        st = st + 6

        If GasBase.Names <> "" Then
            ' GasLists is 0-based, but SENSOR_NO in the table is 1-based, hence I - 1. Only
            ' sensors that are both Enabled and CanInsert are updated.
            For I = 1 To m_SensorDataCount
                If GasLists(I - 1).Enabled And GasLists(I - 1).CanInsert Then
                    sqlTXT = "UPDATE LOG_HEAD SET "
                    ' The sample count adds cntEvent to that sensor's TimeCount, so event records
                    ' are counted as well.
                    sqlTXT = sqlTXT & " SAM_COUNT = " & TimeCount(I - 1) + cntEvent
                    sqlTXT = sqlTXT & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(I - 1).Avr)
                    sqlTXT = sqlTXT & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(I - 1).Min)
                    sqlTXT = sqlTXT & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(I - 1).Max)
                    sqlTXT = sqlTXT & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(I - 1).MinDate)
                    sqlTXT = sqlTXT & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(I - 1).MaxDate)
                    sqlTXT = sqlTXT & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    ' The row is matched on device ID, serial, sensor number and record name.
                    ' These must equal the values stored when the header row was written.
                    sqlTXT = sqlTXT & " WHERE ID = " & logOleDB.Val2SqlStr(Me.ID)
                    sqlTXT = sqlTXT & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sqlTXT = sqlTXT & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(I)
                    sqlTXT = sqlTXT & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(sqlTXT)
                End If
            Next I
        End If
    End Function

    ''' <summary>
    ''' Clears the header buffer, then resets every GasEvents entry to sequence 0, date 1/1/1900 and
    ''' zero gas events.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        Dim X As Integer

        ClearHeaderBuffer()

        For X = 0 To GasEvents.Length - 1
            GasEvents(X).SeqNo = 0
            GasEvents(X).BaseDate = #1/1/1900#
            GasEvents(X).Dates = #1/1/1900#
            GasEvents(X).Gas1Event = 0
            GasEvents(X).Gas2Event = 0
            GasEvents(X).Gas3Event = 0
            GasEvents(X).Gas4Event = 0
        Next X

    End Sub

    ''' <summary>
    ''' Resets mDataCount and clears every GasDatas entry, so later data fills the array from the
    ''' start.
    ''' </summary>
    Private Sub ClearEventBuffer()
        Dim X As Integer
        mDataCount = 0
        For X = 0 To UBound(GasDatas)
            GasDatas(X).SeqNo = 0
            GasDatas(X).Events = 0
            GasDatas(X).GasNo = 0
            GasDatas(X).Dates = #1/1/1900#
        Next X

    End Sub

End Class
