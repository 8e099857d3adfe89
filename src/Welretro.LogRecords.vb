' Decodes a gas detector's binary log held in a byte array into the class's shared GasBase,
' GasLists, TimeCount and event and data buffers. SetHeader, SetData and SetTrailer each take the
' read position st ByRef and advance it past what they consume, so one buffer is parsed by calling
' them in that order: header, then one SetData call per 4-byte record, then the trailer. SetHeader
' fills per-sensor scaling (Points, Digit) that SetData and SetTrailer rely on, and SetTrailer
' writes the collected statistics to the LOG_HEAD table. The two Clear routines reset the event
' and sample buffers between logs.
Option Strict Off
Option Explicit On

Imports System.IO
Imports DockingE2.General
Partial Public Class Welretro
    Inherits BaseDevice

    'Gas IntervalLogfile

    'Gas Header
    Public Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal typ As Integer) As Boolean
        ' Scratch value reused for the flags byte, the unit code and each decoded raw reading.
        Dim t As Integer
        Dim yy As String
        Dim mm As String
        ' Set when any gas entry code falls in 66–71; it decides whether a 20-byte SDM serial
        ' number follows the upper limits.
        Dim IsSDM As Boolean
        Dim no As Integer
        ' Set when any gas entry code falls in 2–7; it enables the upper-limit block and the
        ' synthetic Temperature channel in slot 2.
        Dim gas2In As Boolean

        gas2In = False
        ' Big-endian 16-bit word; the Long literal 256& widens the Byte before multiplying, so
        ' bytes 0x01,0x2C give 300 instead of overflowing.
        GasBase.LogNo = vData(st + 2) * 256& + vData(st + 3)
        ' Blank text fields are replaced by dashes of the field's width, so the serial number used
        ' in file names and SQL keys is not empty.
        GasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        GasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        GasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        ' Interval is used as seconds by the DateAdd("s", ...) calls in SetData.
        GasBase.Interval = vData(st + 58) * 256& + vData(st + 59)
        ' Skips the fixed 60-byte preamble, leaving st on the first gas entry's code byte.
        st = st + 60
' Each gas entry starts with a code byte whose range selects the slot (code minus range base) and
' the sampling mode; any other code ends the list without being consumed here.
Search_GasListData:
        Select Case vData(st)
            Case 2, 3, 4, 5, 6, 7
                ' For example, code 3 gives slot 1 with Sampling 0.
                no = vData(st) - 2
                GasBase.Sampling = 0
                gas2In = True
            Case 66, 67, 68, 69, 70, 71 'add SDM_PC3 66
                no = vData(st) - 66
                GasBase.Sampling = 1
                IsSDM = True
            Case 34, 35, 36, 37, 38, 39
                no = vData(st) - 34
            Case Else
                GoTo Search_GasListDataSet
        End Select

        ' Sensor name is the 10 bytes after the code byte.
        GasLists(no).Names = Trim(logStr(vData, st + 1, 10))

        'Point
        t = vData(st + 15)
        ' Low nibble of the flags byte at st+15 is the number of decimal places; for 0x23 this
        ' gives Points 3, and the high nibble gives unit code 2, "ppm".
        GasLists(no).Points = (t And 1) + (t And 2) + (t And 4) + (t And 8)

        'Unit
        t = IIf((t And 16) = 16, 1, 0) + IIf((t And 32) = 32, 2, 0) + IIf((t And 64) = 64, 4, 0) + IIf((t And 128) = 128, 8, 0)
        ' The high nibble is rebuilt bit by bit into 0–15; only 0–4 have unit text, anything else
        ' becomes a single space.
        Select Case t
            Case 0
                GasLists(no).Units = "vol%"
            Case 1
                GasLists(no).Units = "%LEL"
            Case 2
                GasLists(no).Units = "ppm"
            Case 3
                GasLists(no).Units = "ppb"
            Case 4
                GasLists(no).Units = "%"
            Case Else
                GasLists(no).Units = " "
        End Select

        'Fullscale
        t = g_ClsOther.code2ppm(vData(st + 11) * 256& + vData(st + 12))
        ' Raw full scale goes through code2ppm and is then divided by 10^Points; a decoded 5000
        ' with Points 1 gives 500.
        GasLists(no).FullScale = t / 10 ^ GasLists(no).Points

        'Digit
        GasLists(no).Digit = (vData(st + 13) * 256& + vData(st + 14)) / 10 ^ GasLists(no).Points

        'Warning
        If (vData(st + 16) = &HDD) And (vData(st + 17) = &HDD) Then
            ' The byte pairs DD DD, FE FE and FF FF are not readings; they are stored as the codes
            ' -121, -118 and -101. Alarm, STEL, TWA and AlarmH repeat this pattern at offsets 18,
            ' 20, 22 and 26.
            GasLists(no).Warning = -121
        ElseIf (vData(st + 16) = &HFE) And (vData(st + 17) = &HFE) Then
            GasLists(no).Warning = -118
        ElseIf (vData(st + 16) = &HFF) And (vData(st + 17) = &HFF) Then
            GasLists(no).Warning = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 16) * 256& + vData(st + 17))
            GasLists(no).Warning = t / 10 ^ GasLists(no).Points
        End If

        'Alarm
        If (vData(st + 18) = &HDD) And (vData(st + 19) = &HDD) Then
            GasLists(no).Alarm = -121
        ElseIf (vData(st + 18) = &HFE) And (vData(st + 19) = &HFE) Then
            GasLists(no).Alarm = -118
        ElseIf (vData(st + 18) = &HFF) And (vData(st + 19) = &HFF) Then
            GasLists(no).Alarm = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 18) * 256& + vData(st + 19))
            GasLists(no).Alarm = t / 10 ^ GasLists(no).Points
        End If

        'STEL
        If (vData(st + 20) = &HDD) And (vData(st + 21) = &HDD) Then
            GasLists(no).Stel = -121
        ElseIf (vData(st + 20) = &HFE) And (vData(st + 21) = &HFE) Then
            GasLists(no).Stel = -118
        ElseIf (vData(st + 20) = &HFF) And (vData(st + 21) = &HFF) Then
            GasLists(no).Stel = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 20) * 256& + vData(st + 21))
            GasLists(no).Stel = t / 10 ^ GasLists(no).Points
        End If

        'TWA
        If (vData(st + 22) = &HDD) And (vData(st + 23) = &HDD) Then
            GasLists(no).Twa = -121
        ElseIf (vData(st + 22) = &HFE) And (vData(st + 23) = &HFE) Then
            GasLists(no).Twa = -118
        ElseIf (vData(st + 22) = &HFF) And (vData(st + 23) = &HFF) Then
            GasLists(no).Twa = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 22) * 256& + vData(st + 23))
            GasLists(no).Twa = t / 10 ^ GasLists(no).Points
        End If

        'Alarm %LEL
        If ((vData(st + 24) = &HDD) And (vData(st + 25) = &HDD)) Or (GasLists(no).Units <> "%LEL") Then
            ' Ratio is decoded only for %LEL sensors; every other unit gets -121, and FE/FF pairs
            ' are not treated specially here.
            GasLists(no).Ratio = -121
        Else
            t = g_ClsOther.code2ppm(vData(st + 24) * 256& + vData(st + 25))
            GasLists(no).Ratio = t / 10 ^ GasLists(no).Points
        End If

        'AlarmH
        If ((vData(st + 26) = &HDD) And (vData(st + 27) = &HDD)) Then
            GasLists(no).AlarmH = -121
        ElseIf (vData(st + 26) = &HFE) And (vData(st + 27) = &HFE) Then
            GasLists(no).AlarmH = -118
        ElseIf (vData(st + 26) = &HFF) And (vData(st + 27) = &HFF) Then
            GasLists(no).AlarmH = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 26) * 256& + vData(st + 27))
            GasLists(no).AlarmH = t / 10 ^ GasLists(no).Points
        End If

        ' Marks the slot as filled; the upper-limit loop and the LOG_HEAD update in SetTrailer
        ' only act on enabled slots.
        GasLists(no).Enabled = True

        ' Each gas entry is 28 bytes; the loop then examines the next code byte.
        st = st + 28
        GoTo Search_GasListData

' An optional range block starts with 0x08, 0x28 or 0x48 and holds six big-endian words (LEL, ppm
' and vol low/high). Each word is kept raw, without code2ppm or scaling, and DD DD becomes -121.
' The block consumes 13 bytes.
Search_GasListDataSet:
        If (vData(st) = &H8) Or (vData(st) = &H28) Or (vData(st) = &H48) Then
            st = st + 1
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.LEL_lo = -121
            Else
                GasBase.LEL_lo = vData(st) * 256& + vData(st + 1)
            End If

            st = st + 2
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.LEL_hi = -121
            Else
                GasBase.LEL_hi = vData(st) * 256& + vData(st + 1)
            End If

            st = st + 2
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.ppm_lo = -121
            Else
                GasBase.ppm_lo = vData(st) * 256& + vData(st + 1)
            End If

            st = st + 2
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.ppm_hi = -121
            Else
                GasBase.ppm_hi = vData(st) * 256& + vData(st + 1)
            End If

            st = st + 2
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.vol_lo = -121
            Else
                GasBase.vol_lo = vData(st) * 256& + vData(st + 1)
            End If

            st = st + 2
            If (((vData(st) = &HDD) And (vData(st + 1) = &HDD))) Then
                GasBase.vol_hi = -121
            Else
                GasBase.vol_hi = vData(st) * 256& + vData(st + 1)
            End If
            st = st + 2
        End If
        ' One more byte is skipped whether or not the range block was present: the list terminator
        ' or the byte after the block.
        st = st + 1

        ' yy and mm are the first two bytes of the same date field as zero-padded two-digit text,
        ' so 7 becomes "07". They later form FolderID as mm/yy.
        GasBase.Dates = logDate(vData, st)

        yy = Microsoft.VisualBasic.Right("0" & vData(st), 2)
        mm = Microsoft.VisualBasic.Right("0" & vData(st + 1), 2)

        ' The start date field is 6 bytes long.
        st = st + 6
        ' For typ 3, LunchBreak chooses the "ss" or "lk" name prefix.
        GasBase.LunchBreak = vData(st)

        st = st + 1
        GasBase.A1H = vData(st)

        st = st + 1
        ' An EE EE or FF FF pair at the start means no limits and consumes nothing. Otherwise each
        ' enabled slot among 0 and 1 consumes one word, and a disabled slot consumes none.
        If gas2In Then
            If Not (vData(st) = &HEE And vData(st + 1) = &HEE) And Not (vData(st) = &HFF And vData(st + 1) = &HFF) Then
                For no = 0 To 1
                    If GasLists(no).Enabled Then
                        t = g_ClsOther.code2ppm(vData(st) * 256& + vData(st + 1))
                        GasLists(no).Upper_Limit = t / 10 ^ GasLists(no).Points
                        st = st + 2
                    End If
                Next no
            End If
        End If
        ' The SDM serial is 20 bytes and directly follows the limits.
        If IsSDM Then
            GasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If
' Each IR entry has code 10–15 and is 6 bytes: full-scale word, change word, then a flags byte
' split into Points and unit like the gas list. Its values are scaled but not passed through
' code2ppm.
Search_IR:
        Select Case vData(st)
            Case 10, 11, 12, 13, 14, 15

                no = vData(st) - 10
                With GasLists(no)
                    t = vData(st + 5)
                    .IR_Hi_Point = (t And 1) + (t And 2) + (t And 4) + (t And 8)

                    t = IIf((t And 16) = 16, 1, 0) + IIf((t And 32) = 32, 2, 0) + IIf((t And 64) = 64, 4, 0) + IIf((t And 128) = 128, 8, 0)
                    Select Case t
                        Case 0
                            .IR_Hi_Unit = "vol%"
                        Case 1
                            .IR_Hi_Unit = "%LEL"
                        Case 2
                            .IR_Hi_Unit = "ppm"
                        Case 3
                            .IR_Hi_Unit = "ppb"
                        Case 4
                            .IR_Hi_Unit = "%"
                        Case Else
                            .IR_Hi_Unit = " "
                    End Select

                    .IR_Hi_FullScale = (vData(st + 1) * 256& + vData(st + 2)) / 10 ^ .IR_Hi_Point
                    .IR_Hi_Chg = (vData(st + 3) * 256& + vData(st + 4)) / 10 ^ .IR_Hi_Point

                    st = st + 6


                End With
            Case Else
                ' The terminating byte is not consumed; st is left on it.
                GoTo LogInterval_SetHeader_Next

        End Select
        GoTo Search_IR
LogInterval_SetHeader_Next:

        ' typ picks the name prefix: 1 gives "al" (and Dcount 720), 0 gives "iv", and 3 gives "ss"
        ' or "lk". The prefix is followed by day, hour, minute and second of the start date and
        ' the cleaned serial; a start on the 5th at 14:03:09 gives "iv05140309_" plus the serial.
        ' Other typ values leave Names and FolderID unchanged.
        If typ = 1 Then
            GasBase.Dcount = 720
            GasBase.Names = "al" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 0 Then
            GasBase.Names = "iv" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 3 Then
            If GasBase.LunchBreak < 2 Then
                GasBase.Names = "ss" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            Else
                GasBase.Names = "lk" & Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            End If
            GasBase.FolderID = mm & "/" & yy
        End If

        ' For typ 0 and 1, the trend folder under the main data file name, the serial and the
        ' switched FolderID is created if missing; typ 3 sets FolderID but creates no folder.
        If (typ = 0) Or (typ = 1) Then
            GasBase.FolderID = mm & "/" & yy
            If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID)) Then
                Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))
            End If
        End If

        ' With gas2In, slot 2 becomes a fixed Temperature channel with one decimal, full scale 70
        ' and step 0.1. It has no thresholds, and its statistics are preset to -121 until
        ' SetTrailer overwrites them.
        If gas2In Then
            GasLists(2).Names = "Temperature"
            GasLists(2).Points = 1
            GasLists(2).Units = "°C"
            GasLists(2).FullScale = 70
            GasLists(2).Digit = 0.1
            GasLists(2).Warning = -121
            GasLists(2).Alarm = -121
            GasLists(2).Stel = -121
            GasLists(2).Twa = -121
            GasLists(2).AlarmH = -121
            GasLists(2).Enabled = True
            GasLists(2).Avr = -121
            GasLists(2).Max = -121
            GasLists(2).Min = -121
        End If

        ' No path in this function returns False.
        Return True

    End Function

    Public Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim v As Single
        Dim t As Integer
        Dim GasNo As Integer
        Dim No As Integer
        Dim Offset As Long
        Dim [cDate] As DateTime
        Dim gLog As Boolean
        Dim Names As String
        Dim Loop1 As Integer
        Dim GasListNo As Integer
        Dim Concentration As Integer
        Dim EventValue As Integer
        Dim i As Integer

        ' The low nibble of the record's third byte is the sensor slot; 15 means an event that
        ' applies to all sensors.
        GasNo = (vData(st + 2) And 1) + (vData(st + 2) And 2) + (vData(st + 2) And 4) + (vData(st + 2) And 8)
        gLog = False
        ' Any runtime error jumps to the shared exit, which still advances st by 4 and returns
        ' False.
        On Error GoTo FillIntervalError
        ' High bit set marks a sample record whose byte st+3 is a repeat count. Each repeat bumps
        ' TimeCount for the slot and is stamped Dates + TimeCount*Interval seconds; with Interval
        ' 60, counts 5 and 6 give start+300 s and start+360 s.
        If vData(st + 2) >= &H80 Then
            'Process for 0x91-0x95 Data
            For No = 1 To vData(st + 3)
                TimeCount(GasNo) = TimeCount(GasNo) + 1
                [cDate] = DateAdd("s", TimeCount(GasNo) * GasBase.Interval, GasBase.Dates)
                ' A non-zero result from isConcentration is stored as the value itself; zero means
                ' the bytes are decoded and scaled.
                Concentration = isConcentration(vData(st), vData(st + 1))
                If Concentration = 0 Then
                    t = g_ClsOther.code2ppm(vData(st) * 256& + vData(st + 1))
                    v = t / 10 ^ GasLists(GasNo).Points

                    ' Type byte 0x92 marks a negative reading.
                    If vData(st + 2) = &H92 Then v = -1 * v

                Else
                    v = Concentration
                End If

                ' The PutData column is one-based, so slot 0 goes to column 1.
                PutData(TimeCount(GasNo), Tfno, GasNo + 1, v, [cDate])
            Next No
        Else
            ' Event record: byte st+3 is mapped to an event value through its decimal text.
            EventValue = g_ClsOther.CheckToEventValue(CStr(vData(st + 3)))

            ' Slot 15 spreads the event over slots 0 to m_SensorCmdCount-1; any other slot gets it
            ' alone.
            If GasNo = 15 Then
                Loop1 = 0
                GasListNo = m_SensorCmdCount - 1
            Else
                Loop1 = GasNo
                GasListNo = GasNo
            End If

            For No = Loop1 To GasListNo
                If GasLists(No).Names <> "" Then

                    ' The first two bytes are an offset in seconds after the last sample. Values
                    ' above 900 are reduced modulo Interval, so 1000 with Interval 300 becomes
                    ' 100.
                    Offset = vData(st) * 256& + vData(st + 1)
                    If Offset > 900 Then
                        Offset = Offset Mod GasBase.Interval
                    End If

                    [cDate] = DateAdd("s", Offset + TimeCount(No) * GasBase.Interval, GasBase.Dates)

                    ' Event -182 carries a 16-character name in the bytes st+4 to st+19 after the
                    ' record.
                    If EventValue = -182 Then
                        Names = ""
                        For i = 1 To 16
                            Names = Names & Chr(vData(st + 3 + i))
                        Next

                    Else
                        Names = ""
                    End If

                    AddEvents(No, [cDate], EventValue, GasBase.Dates, Names)
                    ' Parsing stops once mEventCount passes the last GasEvents index, and the
                    ' record then reports False.
                    If mEventCount > UBound(GasEvents) Then GoTo FillIntervalError
                End If
            Next

            ' The 16 name bytes are consumed once per record, not once per sensor.
            If EventValue = -182 Then
                st = st + 16
            End If
        End If
        gLog = True
FillIntervalError:
        ' Every record, successful or not, advances st by its 4 fixed bytes.
        st = st + 4
        Return gLog

    End Function

    Public Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim GasNo As Integer
        Dim GasListNo As Integer
        Dim t As Integer
        Dim sql As String

        'trailer log 
        st = st + 4
' After a 4-byte preamble, entries with code 0x20–0x25 or 0x60–0x65 select a slot, and 0x26 or
' 0x66 ends the list. Any other code keeps the previous GasNo and is parsed as an entry.
Search_GasListData:
        Select Case vData(st)
            Case &H20, &H21, &H22, &H23, &H24, &H25
                GasNo = vData(st) - &H20
            Case &H26
                GoTo LogInterval_SetTrailer_Next
            Case &H60, &H61, &H62, &H63, &H64, &H65
                GasNo = vData(st) - &H60
            Case &H66
                GoTo LogInterval_SetTrailer_Next
        End Select

        ' Flags byte at st+19: bit 0 negates Max and bit 1 negates Min.
        Dim Max_sign As Integer
        Dim Min_sign As Integer
        Max_sign = IIf((vData(st + 19) And 1) <> 0, -1, 1)
        Min_sign = IIf((vData(st + 19) And 2) <> 0, -1, 1)

        'average
        If (((vData(st + 1) = &HDD) And (vData(st + 2) = &HDD))) Then
            GasLists(GasNo).Avr = -121
        ElseIf (((vData(st + 1) = &HFE) And (vData(st + 2) = &HFE))) Then
            GasLists(GasNo).Avr = -118
        ElseIf (((vData(st + 1) = &HFF) And (vData(st + 2) = &HFF))) Then
            GasLists(GasNo).Avr = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 1) * 256& + vData(st + 2))

            ' With full scale 100000, the decoded value &H86C4 is replaced by FullScale + Digit.
            If (GasLists(GasNo).FullScale = 100000) And (t = &H86C4) Then
                t = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            End If

            ' The average is rounded to a multiple of Digit before scaling. With t 1234 and Digit
            ' 5, CInt(246.8) is 247, giving 1235, and Points 1 gives 123.5. CInt rounds exact
            ' halves to even.
            GasLists(GasNo).Avr = CInt(t / GasLists(GasNo).Digit) * GasLists(GasNo).Digit / 10 ^ GasLists(GasNo).Points
        End If
        'Max
        If (((vData(st + 3) = &HDD) And (vData(st + 4) = &HDD))) Then
            GasLists(GasNo).Max = -121
        ElseIf (((vData(st + 3) = &HFE) And (vData(st + 4) = &HFE))) Then
            GasLists(GasNo).Max = -118
        ElseIf (((vData(st + 3) = &HFF) And (vData(st + 4) = &HFF))) Then
            GasLists(GasNo).Max = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 3) * 256& + vData(st + 4))

            If (GasLists(GasNo).FullScale = 100000) And (t = &H86C4) Then
                t = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            End If
            ' Unlike the average, Max is only scaled and signed, not rounded to Digit.
            GasLists(GasNo).Max = t / 10 ^ GasLists(GasNo).Points * Max_sign
        End If

        'Max Date
        If Not ((vData(st + 5) = &HDD) And (vData(st + 6) = &HDD)) Then
            ' The 6-byte maximum date starts at st+5; DD DD stores 1/1/1900 instead.
            GasLists(GasNo).MaxDate = logDate(vData, st + 5)
        Else
            GasLists(GasNo).MaxDate = #1/1/1900#
        End If

        'Min
        If (((vData(st + 11) = &HDD) And (vData(st + 12) = &HDD))) Then
            GasLists(GasNo).Min = -121
        ElseIf (((vData(st + 11) = &HFE) And (vData(st + 12) = &HFE))) Then
            GasLists(GasNo).Min = -118
        ElseIf (((vData(st + 11) = &HFF) And (vData(st + 12) = &HFF))) Then
            GasLists(GasNo).Min = -101
        Else
            t = g_ClsOther.code2ppm(vData(st + 11) * 256& + vData(st + 12))

            If (GasLists(GasNo).FullScale = 100000) And (t = &H86C4) Then
                t = GasLists(GasNo).FullScale + GasLists(GasNo).Digit
            End If
            GasLists(GasNo).Min = t / 10 ^ GasLists(GasNo).Points * Min_sign
        End If

        'Min Date
        If Not ((vData(st + 13) = &HDD) And (vData(st + 13) = &HDD)) Then
            GasLists(GasNo).MinDate = logDate(vData, st + 13)
        Else
            GasLists(GasNo).MinDate = #1/1/1900#
        End If

        ' Each trailer entry is 20 bytes.
        st = st + 20
        GoTo Search_GasListData

LogInterval_SetTrailer_Next:

        ' Sampling 1, set by gas codes 66–71 in SetHeader, marks the log as BarHole.
        If GasBase.Sampling = 1 Then GasBase.BarHole = True
        ' Consumes the terminator, then reads the 6-byte closing date.
        st = st + 1

        'closed
        If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = #1/1/1900#
        End If
        st = st + 6

        'update logging header
        If GasBase.Names <> "" Then
            ' For each enabled, insertable slot, updates the LOG_HEAD row keyed by ID, serial,
            ' one-based sensor number and log name. SAM_COUNT is TimeCount plus cntEvent. No
            ' update runs when SetHeader left Names empty.
            For GasListNo = 1 To m_SensorDataCount
                If GasLists(GasListNo - 1).Enabled And GasLists(GasListNo - 1).CanInsert Then
                    sql = "UPDATE LOG_HEAD SET "
                    sql = sql & " SAM_COUNT = " & TimeCount(GasListNo - 1) + cntEvent
                    sql = sql & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(GasListNo - 1).Avr)
                    sql = sql & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(GasListNo - 1).Min)
                    sql = sql & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(GasListNo - 1).Max)
                    sql = sql & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(GasListNo - 1).mindate)
                    sql = sql & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(GasListNo - 1).maxdate)
                    sql = sql & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    sql = sql & " WHERE ID = " & logOleDB.Val2SqlStr(Me.ID)
                    sql = sql & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql = sql & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(GasListNo)
                    sql = sql & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(sql)
                End If
            Next GasListNo
        End If

    End Function

    ''' <summary>
    ''' Clears the header through ClearHeaderBuffer, then resets every GasEvents entry to zero and
    ''' 1/1/1900; mEventCount is not reset here.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        Dim index As Integer

        ClearHeaderBuffer()
        For index = 0 To GasEvents.Length - 1
            GasEvents(index).SeqNo = 0
            GasEvents(index).BaseDate = #1/1/1900#
            GasEvents(index).Dates = #1/1/1900#
            GasEvents(index).Gas1Event = 0
            GasEvents(index).Gas2Event = 0
        Next

    End Sub

    ''' <summary>
    ''' Resets mDataCount and every GasDatas entry, so the next samples start from index zero.
    ''' </summary>
    Private Sub ClearEventBuffer()
        Dim index As Integer

        mDataCount = 0
        For index = 0 To UBound(GasDatas)
            GasDatas(index).SeqNo = 0
            GasDatas(index).Events = 0
            GasDatas(index).GasNo = 0
            GasDatas(index).Dates = #1/1/1900#
        Next

    End Sub


End Class
