' Decodes one downloaded gas-sensor log record from a byte buffer into the shared GasBase header
' and GasLists per-sensor tables. SetHeader, SetData and SetTrailer all advance the same ByRef
' cursor st through vData. Callers are expected to run them in record order: SetHeader first, then
' SetData once per 4-byte body record, then SetTrailer. SetData times each sample from the
' Interval and Dates that SetHeader stores, and it counts samples per sensor in TimeCount.
' SetTrailer then writes those counts and the min, max and average values to LOG_HEAD. The two
' Clear routines reset the event and data arrays between records.
Option Strict Off
Option Explicit On

Imports DockingE2.General

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Parses the record header from st: fixed identity fields, a variable run of 28-byte sensor
    ''' blocks, an optional range block, the start time, optional upper limits and serial, and
    ''' optional 6-byte secondary-range blocks. It names the record from typ and creates its trend
    ''' folder, leaving st just after the last block it consumed.
    ''' </summary>
    Public Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal typ As Integer) As Boolean
        Dim slot As Integer
        Dim pEnb As Boolean
        Dim ggg As Integer
        Dim limit As Single
        Dim flgHead As Boolean = False

        ' Two-byte fields are big-endian, and multiplying by &H100L widens them to Long before
        ' adding; for example, bytes 01 2C give 300.
        GasBase.LogNo = vData(st + 2) * &H100L + vData(st + 3)
        ' A field that trims to empty is replaced by dashes of the same width. A non-blank field
        ' is stored untrimmed.
        GasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        GasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        GasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        ' Interval is the sample spacing in seconds that SetData multiplies by TimeCount. The
        ' fixed header is 60 bytes long.
        GasBase.Interval = vData(st + 58) * &H100L + vData(st + 59) '秒
        st += 60

        ' Each block starts with a tag byte that picks the slot (0-5) and the header family. The
        ' first unrecognised tag ends the loop without being consumed.
        Do While True
            Select Case vData(st)
                ' A tag from 2 to 7 sets flgHead, which later enables the upper-limit read and the
                ' slot 2 temperature setup.
                Case 2, 3, 4, 5, 6, 7
                    slot = vData(st) - 2
                    GasBase.Sampling = 0
                    flgHead = True
                ' A tag from 66 to 71 sets pEnb, so a 20-byte SDM serial is read after the upper
                ' limits.
                Case 66, 67, 68, 69, 70, 71
                    slot = vData(st) - 66
                    GasBase.Sampling = 1
                    pEnb = True
                Case 34, 35, 36, 37, 38, 39
                    slot = vData(st) - 34
                Case Else
                    Exit Do
            End Select
            GasLists(slot).Names = Trim(logStr(vData, st + 1, 10))
            ' In the format byte, the low nibble is Points (decimal places) and the high nibble is
            ' the unit code. The bit sums equal ggg And &HF and ggg shifted right by 4. For
            ' example, &H21 gives Points 1 and code 2, "ppm".
            ggg = vData(st + LOGA_POINTER_SIZE)
            GasLists(slot).Points = (ggg And 1) + (ggg And 2) + (ggg And 4) + (ggg And 8)
            ggg = CInt(IIf((ggg And &H10S) = &H10S, 1I, 0I) + IIf((ggg And &H20S) = &H20S, 2I, 0I) + _
                 IIf((ggg And &H40S) = &H40S, 4I, 0I) + IIf((ggg And &H80S) = &H80S, 8I, 0I))
            Select Case ggg
                Case 0 : GasLists(slot).Units = "vol%"
                Case 1 : GasLists(slot).Units = "%LEL"
                Case 2 : GasLists(slot).Units = "ppm"
                Case 3 : GasLists(slot).Units = "ppb"
                Case 4 : GasLists(slot).Units = "%"
                Case Else : GasLists(slot).Units = " "
            End Select
            ' FullScale goes through code2ppm, but Digit is the raw word scaled only by Points. If
            ' code2ppm returns 2000 and Points is 1, FullScale is 200.
            ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 11) * &H100L + vData(st + 12)))
            GasLists(slot).FullScale = CSng(ggg / (10 ^ GasLists(slot).Points))
            GasLists(slot).Digit = CSng(CInt(vData(st + 13) * &H100L + vData(st + 14)) / (10 ^ GasLists(slot).Points))
            ' Each 2-byte threshold has three sentinel pairs, DD DD, FE FE and FF FF, which are
            ' stored as the markers -121, -118 and -101. Any other value is decoded like
            ' FullScale. The same pattern follows for Alarm, Stel, Twa and AlarmH.
            If vData(st + 16) = &HDDS And vData(st + 17) = &HDDS Then
                GasLists(slot).Warning = -121S
            ElseIf vData(st + 16) = &HFES And vData(st + 17) = &HFES Then
                GasLists(slot).Warning = -118S
            ElseIf vData(st + 16) = &HFFS And vData(st + 17) = &HFFS Then
                GasLists(slot).Warning = -101S
            Else
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 16) * &H100L + vData(st + 17)))
                GasLists(slot).Warning = CSng(ggg / (10 ^ GasLists(slot).Points))
            End If
            If vData(st + 18) = &HDDS And vData(st + 19) = &HDDS Then
                GasLists(slot).Alarm = -121S
            ElseIf vData(st + 18) = &HFES And vData(st + 19) = &HFES Then
                GasLists(slot).Alarm = -118S
            ElseIf vData(st + 18) = &HFFS And vData(st + 19) = &HFFS Then
                GasLists(slot).Alarm = -101S
            Else
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 18) * &H100L + vData(st + 19)))
                GasLists(slot).Alarm = CSng(ggg / (10 ^ GasLists(slot).Points))
            End If
            If vData(st + 20) = &HDDS And vData(st + 21) = &HDDS Then
                GasLists(slot).Stel = -121S
            ElseIf vData(st + 20) = &HFES And vData(st + 21) = &HFES Then
                GasLists(slot).Stel = -118S
            ElseIf vData(st + 20) = &HFFS And vData(st + 21) = &HFFS Then
                GasLists(slot).Stel = -101S
            Else
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 20) * &H100L + vData(st + 21)))
                GasLists(slot).Stel = CSng(ggg / (10 ^ GasLists(slot).Points))
            End If
            If vData(st + 22) = &HDDS And vData(st + 23) = &HDDS Then
                GasLists(slot).Twa = -121S
            ElseIf vData(st + 22) = &HFES And vData(st + 23) = &HFES Then
                GasLists(slot).Twa = -118S
            ElseIf vData(st + 22) = &HFFS And vData(st + 23) = &HFFS Then
                GasLists(slot).Twa = -101S
            Else
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 22) * &H100L + vData(st + 23)))
                GasLists(slot).Twa = CSng(ggg / (10 ^ GasLists(slot).Points))
            End If
            ' Ratio is decoded only for %LEL sensors. For every other unit it becomes -121
            ' whatever the bytes hold.
            If vData(st + 24) = &HDDS And vData(st + 25) = &HDDS Then
                GasLists(slot).Ratio = -121S
            ElseIf GasLists(slot).Units = "%LEL" Then
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 24) * &H100L + vData(st + 25)))
                GasLists(slot).Ratio = CSng(ggg / (10 ^ GasLists(slot).Points))
            Else
                GasLists(slot).Ratio = -121S
            End If
            If vData(st + 26) = &HDDS And vData(st + 27) = &HDDS Then
                GasLists(slot).AlarmH = -121S
            ElseIf vData(st + 26) = &HFES And vData(st + 27) = &HFES Then
                GasLists(slot).AlarmH = -118S
            ElseIf vData(st + 26) = &HFFS And vData(st + 27) = &HFFS Then
                GasLists(slot).AlarmH = -101S
            Else
                ggg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 26) * &H100L + vData(st + 27)))
                GasLists(slot).AlarmH = CSng(ggg / (10 ^ GasLists(slot).Points))
            End If
            ' Enabled is checked by the upper-limit read below and by SetTrailer's UPDATE. Each
            ' sensor block takes 28 bytes; byte st+15 is not read.
            GasLists(slot).Enabled = True
            st += 28
        Loop

        ' After tag 8, &H28 or &H48, six big-endian words are stored raw without code2ppm. Each
        ' becomes -121 only when both of its bytes are DD.
        If vData(st) = &H8S Or vData(st) = &H28S Or vData(st) = &H48S Then
            st += 1
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.LEL_lo = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.LEL_lo = -121S
            End If
            st += 2
            '204.12.08.n
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.LEL_hi = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.LEL_hi = -121S
            End If
            st += 2
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.ppm_lo = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.ppm_lo = -121S
            End If
            st += 2
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.ppm_hi = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.ppm_hi = -121S
            End If
            st += 2
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.vol_lo = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.vol_lo = -121S
            End If
            st += 2
            If vData(st) <> &HDDS Or vData(st + 1) <> &HDDS Then
                GasBase.vol_hi = CInt(vData(st) * &H100L + vData(st + 1))
            Else
                GasBase.vol_hi = -121S
            End If
            st += 2
        End If
        ' Skips one byte on both paths: the end tag itself, or the byte following the range block.
        st += 1

        ' The start time takes 6 bytes. Its first two bytes also give mm and hh, padded to two
        ' digits (7 becomes "07"), which form FolderID "hh/mm".
        GasBase.Dates = logDate(vData, st)

        Dim mm As String = Right("0" & vData(st), 2)
        Dim hh As String = Right("0" & vData(st + 1), 2)

        st += 6
        ' LunchBreak later picks the "ss" or "lk" name prefix when typ is 3.
        GasBase.LunchBreak = vData(st)
        st += 1
        GasBase.A1H = vData(st)
        st += 1
        ' Upper limits are read only for slots 0 and 1. An EE EE or FF FF pair at the cursor means
        ' none, and then st does not move. Otherwise each enabled slot takes the next two bytes in
        ' slot order, so if slot 0 is disabled, slot 1 reads the first pair.
        If flgHead = True Then
            If Not ((vData(st) = &HEES And vData(st + 1) = &HEES) Or (vData(st) = &HFFS And vData(st + 1) = &HFFS)) Then
                For slot = 0 To 1
                    If GasLists(slot).Enabled = True Then
                        limit = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st) * &H100L + vData(st + 1)))
                        GasLists(slot).Upper_Limit = CSng(limit / 10 ^ GasLists(slot).Points)
                        st += 2
                    End If
                Next slot
            End If
        End If
        If pEnb = True Then
            ' The SDM serial is present only when a 66-71 tag was seen, and it uses the same
            ' blank-to-dashes rule as the header strings.
            GasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st += 20
        End If

        ' Secondary-range blocks are 6 bytes each, with tags 10 to 15 for slots 0 to 5. Full scale
        ' and change words come first and the format byte last, and both words are scaled by
        ' IR_Hi_Point without code2ppm. The closing tag stays at st.
        Do While True
            Select Case vData(st)
                Case 10, 11, 12, 13, 14, 15
                    slot = vData(st) - 10
                    With GasLists(slot)
                        ggg = vData(st + 5)
                        .IR_Hi_Point = (ggg And 1) + (ggg And 2) + (ggg And 4) + (ggg And 8)
                        ggg = CInt(IIf((ggg And &H10S) = &H10S, 1I, 0I) + IIf((ggg And &H20S) = &H20S, 2I, 0I) + _
                             IIf((ggg And &H40S) = &H40S, 4I, 0I) + IIf((ggg And &H80S) = &H80S, 8I, 0I))
                        Select Case ggg
                            Case 0 : .IR_Hi_Unit = "vol%"
                            Case 1 : .IR_Hi_Unit = "%LEL"
                            Case 2 : .IR_Hi_Unit = "ppm"
                            Case 3 : .IR_Hi_Unit = "ppb"
                            Case 4 : .IR_Hi_Unit = "%"
                            Case Else : .IR_Hi_Unit = " "
                        End Select
                        .IR_Hi_FullScale = CSng((vData(st + 1) * &H100L + vData(st + 2)) / (10 ^ .IR_Hi_Point))
                        .IR_Hi_Chg = CSng((vData(st + 3) * &H100L + vData(st + 4)) / (10 ^ .IR_Hi_Point))
                    End With
                    st += 6
                Case Else
                    Exit Do
            End Select
        Loop


        ' The name is a prefix, then the start time as ddHHmmss, then "_" and the sanitised
        ' serial. typ 1 also fixes Dcount at 720 (30 * 24). Any typ other than 0, 1 or 3 leaves
        ' Names and FolderID as they were.
        If typ = 1 Then
            GasBase.Dcount = 30 * 24

            GasBase.Names = "al" & Format(GasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 0 Then
            GasBase.Names = "iv" & Format(GasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = 3 Then
            If GasBase.LunchBreak < 2 Then
                GasBase.Names = "ss" & Format(GasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(GasBase.SerialNo))
            Else
                GasBase.Names = "lk" & Format(GasBase.Dates, "ddHHmmss") & "_" & modTrendFile.ValideName(Trim(GasBase.SerialNo))
            End If
            GasBase.FolderID = hh & "/" & mm

        End If
        ' Builds DataLocation's main name & "_Trend\" & serial & "\" & SwitchRL(FolderID). The
        ' folder is created when missing so that later trend writes find it, and CreateDirectory
        ' also creates any missing parent folders.
        If typ = 0 Or typ = 1 Then
            GasBase.FolderID = hh & "/" & mm

            Dim ffold(4) As String
            ffold(0) = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation)
            ffold(1) = "_Trend\"
            ffold(2) = modTrendFile.ValideName(Trim(GasBase.SerialNo))
            ffold(3) = "\"
            ffold(4) = mdlCalibrationStation.g_ClsOther.SwitchRL(GasBase.FolderID)
            If Not System.IO.Directory.Exists(String.Concat(ffold)) Then
                Dim folder(4) As String
                folder(0) = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation)
                folder(1) = "_Trend\"
                folder(2) = modTrendFile.ValideName(Trim(GasBase.SerialNo))
                folder(3) = "\"
                folder(4) = mdlCalibrationStation.g_ClsOther.SwitchRL(GasBase.FolderID)
                System.IO.Directory.CreateDirectory(String.Concat(folder))
            End If
        End If
        ' This runs after the sensor loop, so slot 2 is overwritten as a fixed temperature channel
        ' whenever a 2-7 tag was seen. Its statistics start at the -121 marker until SetTrailer
        ' fills them.
        If flgHead = True Then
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

        ' Always True; a short or malformed buffer surfaces as an exception from indexing instead.
        Return True
    End Function

    ''' <summary>
    ''' Handles one 4-byte body record at st. The low nibble of byte st+2 selects the slot, and its
    ''' high bit separates measurements (set) from events (clear). On any runtime error it still
    ''' advances st by 4 and returns False.
    ''' </summary>
    Public Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim l As Integer
        Dim i As Integer
        Dim concentration As Single
        Dim ii As Integer

        Dim gg As Integer

        Dim num As Integer

        Dim slot As Integer = ((vData(st + 2) And 1) + (vData(st + 2) And 2) + _
                         (vData(st + 2) And 4) + (vData(st + 2) And 8))

        Dim ggg As Long

        Dim [cdate] As Date

        Dim flg As Boolean = False

        On Error GoTo usbRetErr
        ' Byte st+3 is a repeat count, and each repeat is one further sample of the same value.
        ' With Interval 10 and TimeCount 5, a count of 3 writes samples 6, 7 and 8 at Dates plus
        ' 60, 70 and 80 seconds.
        If Not (vData(st + 2) < &H80S) Then
            For l = 1 To vData(st + 3)
                TimeCount(slot) += 1
                [cdate] = DateAdd("s", TimeCount(slot) * GasBase.Interval, GasBase.Dates)
                ' A non-zero result from isConcentration is a special code, stored as the value
                ' instead of being decoded.
                gg = isConcentration(vData(st), vData(st + 1))
                If gg = 0 Then
                    i = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st) * &H100L + vData(st + 1)))
                    concentration = CSng(i / (10 ^ GasLists(slot).Points))
                    ' &H92 is the measurement bit plus slot 2, the slot SetHeader may set up as
                    ' temperature. That flag makes the decoded value negative.
                    If vData(st + 2) = &H92S Then concentration = -1 * concentration
                Else
                    concentration = gg
                End If
                ' Sensor numbers passed to PutData are 1-based.
                modTrendFile.PutData(TimeCount(slot), Tfno, slot + 1, concentration, [cdate])
            Next
        Else
            ' Event path: byte st+3 holds the event code, and bytes st and st+1 hold a seconds
            ' offset.
            ii = mdlCalibrationStation.g_ClsOther.CheckToEventValue(vData(st + 3))

            ' A slot value equal to LOGA_POINTER_SIZE applies the event to every sensor from 0 to
            ' m_SensorCmdCount - 1.
            If slot = LOGA_POINTER_SIZE Then
                num = 0
                gg = m_SensorCmdCount - 1
            Else
                num = slot
                gg = slot
            End If
            For l = num To gg
                If GasLists(l).Names <> "" Then
                    ' The event time is the offset added to the time of that sensor's last sample.
                    ' Offsets over 900 are reduced modulo Interval; for example, 905 with Interval
                    ' 60 becomes 5.
                    ggg = (vData(st) * &H100L + vData(st + 1))
                    If ggg > 900 Then
                        ggg = ggg Mod GasBase.Interval
                    End If
                    [cdate] = DateAdd("s", ggg + TimeCount(l) * GasBase.Interval, GasBase.Dates)
                    Dim ss As String
                    ' The event code &HFF4AS carries 16 extra characters at st+4 to st+19. The st
                    ' += 16 below, together with the shared += 4, steps over all 20 bytes.
                    If ii = &HFF4AS Then
                        ss = ""
                        For i = 1 To 16
                            ss = ss & Chr(vData(st + 3 + i))
                        Next
                    Else
                        ss = ""
                    End If

                    Call AddEvents(l, [cdate], ii, GasBase.Dates, ss)
                    ' When more events arrive than GasEvents can hold, the code jumps to
                    ' usbRetErr, so the result is False.
                    If mEventCount > UBound(GasEvents) Then GoTo usbRetErr
                End If
            Next
            If ii = &HFF4AS Then
                st += 16
            End If
        End If
        flg = True
' Reached both on normal completion and through On Error. flg stays False on the error paths.
usbRetErr:
        st += 4

        Return flg
    End Function

    ''' <summary>
    ''' Parses the record trailer: 20-byte per-sensor statistics blocks, then the closing timestamp.
    ''' It then updates each enabled sensor's LOG_HEAD row with the sample count and the min, max
    ''' and average values.
    ''' </summary>
    Public Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim sql As String
        Dim z As Integer
        Dim i As Integer
        Dim gg As Integer
        Dim ggg As Integer
        Dim ff As Integer

        ' Skips the 4 bytes that come before the first statistics block.
        st += 4
        Do While True
            ' Tags 32-37 and 96-101 both map to slots 0 to 5, and tag 38 or 102 ends the blocks.
            Select Case vData(st)
                Case 32, 33, 34, 35, 36, 37
                    z = vData(st) - 32
                Case 96, 97, 98, 99, 100, 101
                    z = vData(st) - 96
                Case 38, 102
                    Exit Do
            End Select
            ' Byte st+19 holds sign flags: bit 0 negates Max and bit 1 negates Min. Avr is never
            ' negated.
            ggg = IIf((vData(st + 19) And 1I) <> 0I, -1I, 1I)
            ff = IIf((vData(st + 19) And 2I) <> 0I, -1I, 1I)
            If vData(st + 1) = &HDDS And vData(st + 2) = &HDDS Then
                GasLists(z).Avr = -121S
            ElseIf vData(st + 1) = &HFES And vData(st + 2) = &HFES Then
                GasLists(z).Avr = -118S
            ElseIf vData(st + 1) = &HFFS And vData(st + 2) = &HFFS Then
                GasLists(z).Avr = -101S
            Else
                gg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 1) * &H100L + vData(st + 2)))
                ' When FullScale is 100000 and the decoded value is 34564, the value is replaced
                ' by FullScale + Digit before scaling. The same rule is applied to Max and Min.
                If GasLists(z).FullScale = 100000 And gg = 34564 Then
                    gg = CInt(GasLists(z).FullScale + GasLists(z).Digit)
                End If
                ' Avr is rounded to a multiple of Digit, with CInt rounding halves to even. For
                ' example, 1234 with Digit 5 gives CInt(246.8) = 247, then 1235, which is 123.5
                ' when Points is 1.
                GasLists(z).Avr = CSng(CInt(gg / GasLists(z).Digit) * GasLists(z).Digit / (10 ^ GasLists(z).Points)) ' 205.03.31
            End If
            If vData(st + 3) = &HDDS And vData(st + 4) = &HDDS Then
                GasLists(z).Max = -121S
            ElseIf vData(st + 3) = &HFES And vData(st + 4) = &HFES Then
                GasLists(z).Max = -118S
            ElseIf vData(st + 3) = &HFFS And vData(st + 4) = &HFFS Then
                GasLists(z).Max = -101S
            Else
                gg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 3) * &H100L + vData(st + 4)))
                If GasLists(z).FullScale = 100000 And gg = 34564 Then
                    gg = CInt(GasLists(z).FullScale + GasLists(z).Digit)
                End If
                GasLists(z).Max = CSng(gg / (10 ^ GasLists(z).Points) * ggg) ' 205.03.31
            End If
            ' The 6-byte time of the maximum starts at st+5. DD DD stores #12/30/1899#, the zero
            ' date that these routines also use for "no date".
            If Not (vData(st + 5) = &HDDS And vData(st + 6) = &HDDS) Then
                GasLists(z).MaxDate = logDate(vData, st + 5)
            Else
                GasLists(z).MaxDate = #12/30/1899#
            End If
            ' The minimum sits at st+11 and st+12, and its time starts at st+13.
            If vData(st + 11) = &HDDS And vData(st + 12) = &HDDS Then
                GasLists(z).Min = -121S
            ElseIf vData(st + 11) = &HFES And vData(st + 12) = &HFES Then
                GasLists(z).Min = -118S
            ElseIf vData(st + 11) = &HFFS And vData(st + 12) = &HFFS Then
                GasLists(z).Min = -101S
            Else
                gg = mdlCalibrationStation.g_ClsOther.code2ppm(CInt(vData(st + 11) * &H100L + vData(st + 12)))
                If GasLists(z).FullScale = 100000 And gg = 34564 Then
                    gg = CInt(GasLists(z).FullScale + GasLists(z).Digit)
                End If
                GasLists(z).Min = CSng(gg / (10 ^ GasLists(z).Points) * ff)
            End If
            If Not (vData(st + 13) = &HDDS And vData(st + 14) = &HDDS) Then
                GasLists(z).MinDate = logDate(vData, st + 13)
            Else
                GasLists(z).MinDate = #12/30/1899#
            End If
            st += 20
        Loop

        ' A header with Sampling 1, from a 66-71 tag, marks the record with BarHole = 1.
        If GasBase.Sampling = 1 Then
            ' 09.06.04.n
            GasBase.BarHole = 1I
            ' 09.06.04.e
        End If

        ' Skips the closing tag, then reads the 6-byte time of the last sample.
        st += 1
        If Not (vData(st) = &HDDS And vData(st + 1) = &HDDS) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = #12/30/1899#
        End If
        st += 6

        ' Rows are updated only when SetHeader produced a record name. Each enabled sensor that
        ' allows inserts gets its own UPDATE, keyed on ID, the serial, the 1-based sensor number
        ' and SAM_ID.
        If GasBase.Names <> "" Then
            For i = 1 To m_SensorDataCount
                If GasLists(i - 1).Enabled = True And GasLists(i - 1).CanInsert = True Then
                    sql = "UPDATE LOG_HEAD SET "
                    ' + binds tighter than &, so the two counts are added before concatenation:
                    ' TimeCount 100 and cntEvent 3 give "103".
                    sql = sql & " SAM_COUNT = " & TimeCount(i - 1) + cntEvent
                    sql = sql & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(i - 1).Avr)
                    sql = sql & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(i - 1).Min)
                    sql = sql & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(i - 1).Max)
                    sql = sql & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(i - 1).MinDate)
                    sql = sql & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(i - 1).MaxDate)
                    sql = sql & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    sql = sql & " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    sql = sql & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql = sql & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(i)
                    sql = sql & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(sql)
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Clears the header buffer, then resets the sequence number, both dates and both event codes
    ''' of every GasEvents entry.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        Dim z As Integer

        Call ClearHeaderBuffer()

        For z = 0 To GasEvents.Length - 1
            GasEvents(z).SeqNo = 0
            GasEvents(z).BaseDate = #12/30/1899#
            GasEvents(z).Dates = #12/30/1899#
            GasEvents(z).Gas1Event = 0
            GasEvents(z).Gas2Event = 0
        Next z
    End Sub

    ''' <summary>
    ''' Resets mDataCount to zero and clears every GasDatas entry to zero values and the zero date.
    ''' </summary>
    Private Sub ClearEventBuffer()
        Dim z As Integer

        mDataCount = 0
        For z = 0 To UBound(GasDatas)
            GasDatas(z).SeqNo = 0
            GasDatas(z).Events = 0
            GasDatas(z).GasNo = 0
            GasDatas(z).Dates = #12/30/1899#
        Next
    End Sub

End Class
