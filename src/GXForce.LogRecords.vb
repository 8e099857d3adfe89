Option Strict Off
Option Explicit On
Imports System.IO
Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Rows of merged events, filled by AddEvents from index 0 up to mEventCount - 1; SetData stops
    ''' adding once the last slot is used, since the array is never grown.
    ''' </summary>
    Private GasEvents() As GasIntervalEventType
    ''' <summary>
    ''' Number of samples placed so far for each channel, indexed like GasLists. Sample times and
    ''' event times are both computed from it.
    ''' </summary>
    Private TimeCount() As Long
    ''' <summary>
    ''' Added to each channel's sample count when SetTrailer writes SAM_COUNT; both header clears
    ''' reset it to 0.
    ''' </summary>
    Private cntEvent As Integer
    ''' <summary>
    ''' Number of used rows in GasEvents. SetData compares it with UBound(GasEvents) after every
    ''' AddEvents call.
    ''' </summary>
    Private mEventCount As Long
    ''' <summary>
    ''' Per-event records, reset by ClearEventBuffer together with mDataCount.
    ''' </summary>
    Private GasDatas() As GasAlarmValuesType

    ''' <summary>
    ''' Parses the header block starting at st and leaves st on the first byte after it, so the
    ''' caller can pass st straight on to SetData. Each value is read big-endian from two bytes as
    ''' high * 256 + low. There is no False path: a buffer that ends early raises an index exception
    ''' to the caller.
    ''' </summary>
    Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal typ As Integer) As Boolean

        Dim IsIntervalFound, IsTempAvailable As Boolean, vNo As Integer, vType As Boolean, j As Integer, tmp As Integer, yy, mm As String
        Dim fullscale As Single

        '----- Starting Header
        GasBase.LogNo = CInt(vData(st + 2) * 256 + vData(st + 3))
        ' A blank 16-character field is replaced by dashes of the same width, so the ID column
        ' never comes out empty. StationID and SerialNo below follow the same rule at their own
        ' offsets and widths.
        GasBase.UserID = CStr(IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16)))
        GasBase.StationID = CStr(IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16)))
        GasBase.SerialNo = CStr(IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20)))
        ' The sample interval in seconds; SetData multiplies it by the per-channel sample counts
        ' to get timestamps.
        GasBase.Interval = CInt(vData(st + 58) * 256 + vData(st + 59))
        ' The fixed header part is 60 bytes long; the gas records start here.
        st = st + 60
        '----- Gas Conc Data
        Do
            ' The leading byte of each 28-byte gas record gives its kind, and the channel is that
            ' byte minus the base of its range (0 to 5). The last byte of each range plus 2 or 3
            ' ends the loop, as does any other byte, and st is left on it.
            Select Case vData(st)
                Case CByte(&H2), CByte(&H3), CByte(&H4), CByte(&H5), CByte(&H6), CByte(&H7)
                    vNo = CInt(vData(st) - &H2S)
                    ' The sampling flags set here decide later steps. IsTempAvailable enables the
                    ' upper-limit block and the temperature channel, and IsIntervalFound enables
                    ' the 20-character SDM serial.
                    GasBase.Sampling = SamplingType.SamplingFast
                    IsTempAvailable = True
                Case CByte(&H8)
                    Exit Do
                Case CByte(&H9)
                    Exit Do
                Case CByte(&H42), CByte(&H43), CByte(&H44), CByte(&H45), CByte(&H46), CByte(&H47)
                    vNo = CInt(vData(st) - &H42S)
                    GasBase.Sampling = SamplingType.SamplingNormal
                    IsIntervalFound = True
                Case CByte(&H48)
                    Exit Do
                Case CByte(&H49)
                    Exit Do
                Case CByte(&H22), CByte(&H23), CByte(&H24), CByte(&H25), CByte(&H26), CByte(&H27)
                    vNo = CInt(vData(st) - &H22S)
                Case CByte(&H28)
                    Exit Do
                Case CByte(&H29)
                    Exit Do
                Case CByte(&H32), CByte(&H33), CByte(&H34), CByte(&H35), CByte(&H36), CByte(&H37)
                    vNo = CInt(vData(st) - &H32S)
                    IsTempAvailable = True
                Case Else
                    Exit Do
            End Select
            ' Record layout relative to st: name at +1 to +10, full scale at +11, digit at +13,
            ' format byte at +15, then two-byte warning, alarm, STEL, TWA, ratio and high alarm
            ' values from +16 to +27.
            GasLists(vNo).Names = Trim(logStr(vData, st + 1, 10))
            tmp = vData(st + 15)
            ' Adding bits 0-1 and bits 2-3 gives the low nibble, which is the decimal point count.
            ' For example, a format byte of &H21 gives 1 point.
            GasLists(vNo).Points = (tmp And &H3) + (tmp And &HC)
            ' The high nibble, shifted down, is the unit code. For &H21 only bit &H20 is set, so
            ' tmp becomes 2 and the unit is "ppm".
            tmp = CInt((IIf((tmp And &H10) = &H10, 1, 0) + IIf((tmp And &H20) = &H20, 2, 0) + IIf((tmp And &H40) = &H40, 4, 0) + IIf((tmp And &H80) = &H80, 8, 0)))
            Select Case tmp
                Case CByte(&H0)
                    GasLists(vNo).Units = "vol%"
                Case CByte(&H1)
                    GasLists(vNo).Units = "%LEL"
                Case CByte(&H2)
                    GasLists(vNo).Units = "ppm"
                Case CByte(&H3)
                    GasLists(vNo).Units = "ppb"
                Case CByte(&H4)
                    GasLists(vNo).Units = "%"
                Case Else
                    GasLists(vNo).Units = " "
            End Select
            j = g_ClsOther.code2ppm(CInt(vData(st + 11)) * 256 + CInt(vData(st + 12)))
            ' Scaled by the point count, so a converted value of 500 with 1 point gives 50.
            GasLists(vNo).FullScale = CSng(j / (10 ^ GasLists(vNo).Points))
            ' The digit step skips code2ppm and is only scaled. For example, bytes &H00,&H05 with
            ' 1 point give 0.5.
            GasLists(vNo).Digit = CSng(((CInt(vData(st + 13)) * 256 + CInt(vData(st + 14))) / (10 ^ GasLists(vNo).Points)))
            ' Each limit field uses three sentinel byte pairs: DD DD becomes -121, FE FE becomes
            ' -118 and FF FF becomes -101. Any other pair is converted and scaled like the full
            ' scale.
            vType = CBool(vData(st + 16) = &HDD And vData(st + 17) = &HDD)
            If vType = True Then
                GasLists(vNo).Warning = -121
            Else
                vType = CBool(vData(st + 16) = &HFE And vData(st + 17) = &HFE)
                If vType = True Then
                    GasLists(vNo).Warning = -118
                Else
                    vType = CBool(vData(st + 16) = &HFF And vData(st + 17) = &HFF)
                    If vType = True Then
                        GasLists(vNo).Warning = -101
                    Else
                        j = g_ClsOther.code2ppm(CInt(vData(st + 16)) * 256 + CInt(vData(st + 17)))
                        GasLists(vNo).Warning = CSng(j / (10 ^ GasLists(vNo).Points))
                    End If
                End If
            End If
            vType = CBool(vData(st + 18) = &HDD And vData(st + 19) = &HDD)
            If vType = True Then
                GasLists(vNo).Alarm = -121
            Else
                vType = CBool(vData(st + 18) = &HFE And vData(st + 19) = &HFE)
                If vType = True Then
                    GasLists(vNo).Alarm = -118
                Else
                    vType = CBool(vData(st + 18) = &HFF And vData(st + 19) = &HFF)
                    If vType = True Then
                        GasLists(vNo).Alarm = -101
                    Else
                        j = g_ClsOther.code2ppm(CInt(vData(st + 18)) * 256 + CInt(vData(st + 19)))
                        GasLists(vNo).Alarm = CSng(j / (10 ^ GasLists(vNo).Points))
                    End If
                End If
            End If
            vType = CBool(vData(st + 20) = &HDD And vData(st + 21) = &HDD)
            If vType = True Then
                GasLists(vNo).Stel = -121
            Else
                vType = CBool(vData(st + 20) = &HFE And vData(st + 21) = &HFE)
                If vType = True Then
                    GasLists(vNo).Stel = -118
                Else
                    vType = CBool(vData(st + 20) = &HFF And vData(st + 21) = &HFF)
                    If vType = True Then
                        GasLists(vNo).Stel = -101
                    Else
                        j = g_ClsOther.code2ppm(CInt(vData(st + 20)) * 256 + CInt(vData(st + 21)))
                        GasLists(vNo).Stel = CSng(j / (10 ^ GasLists(vNo).Points))
                    End If
                End If
            End If
            vType = CBool(vData(st + 22) = &HDD And vData(st + 23) = &HDD)
            If vType = True Then
                GasLists(vNo).Twa = -121
            Else
                vType = CBool(vData(st + 22) = &HFE And vData(st + 23) = &HFE)
                If vType = True Then
                    GasLists(vNo).Twa = -118
                Else
                    vType = CBool(vData(st + 22) = &HFF And vData(st + 23) = &HFF)
                    If vType = True Then
                        GasLists(vNo).Twa = -101
                    Else
                        j = g_ClsOther.code2ppm(CInt(vData(st + 22)) * 256 + CInt(vData(st + 23)))
                        GasLists(vNo).Twa = CSng(j / (10 ^ GasLists(vNo).Points))
                    End If
                End If
            End If
            vType = CBool(vData(st + 24) = &HDD And vData(st + 25) = &HDD)
            If vType = True Then
                vType = False
            Else
                ' The ratio is read only for %LEL channels without the DD DD sentinel. Every other
                ' channel gets -121, and no FE or FF sentinel is checked here.
                vType = If(GasLists(vNo).Units = "%LEL", True, False)
            End If
            If vType = True Then
                j = g_ClsOther.code2ppm(CInt(vData(st + 24)) * 256 + CInt(vData(st + 25)))
                GasLists(vNo).Ratio = CSng(j / (10 ^ GasLists(vNo).Points))
            Else
                GasLists(vNo).Ratio = -121
            End If
            vType = CBool(vData(st + 26) = &HDD And vData(st + 27) = &HDD)
            If vType = True Then
                GasLists(vNo).AlarmH = -121
            Else
                vType = CBool(vData(st + 26) = &HFE And vData(st + 27) = &HFE)
                If vType = True Then
                    GasLists(vNo).AlarmH = -118
                Else
                    vType = CBool(vData(st + 26) = &HFF And vData(st + 27) = &HFF)
                    If vType = True Then
                        GasLists(vNo).AlarmH = -101
                    Else
                        j = g_ClsOther.code2ppm(CInt(vData(st + 26)) * 256 + CInt(vData(st + 27)))
                        GasLists(vNo).AlarmH = CSng(j / (10 ^ GasLists(vNo).Points))
                    End If
                End If
            End If
            ' Only channels reached by a record are enabled here. setHeaderBuffer or
            ' ClearHeaderBuffer must have reset the others beforehand, or values from an earlier
            ' log would remain.
            GasLists(vNo).Enabled = True
            st = st + 28
        Loop
        '----- Check Temp & TOX Data
        vType = CBool(vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48)
        ' Only the terminators &H08, &H28 and &H48 are followed by six two-byte range values; DD
        ' DD in any of them becomes -121.
        If vType = True Then
            st = st + 1
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.LEL_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.LEL_lo = -121
            End If
            st = st + 2
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.LEL_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.LEL_hi = -121
            End If
            st = st + 2
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.ppm_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.ppm_lo = -121
            End If
            st = st + 2
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.ppm_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.ppm_hi = -121
            End If
            st = st + 2
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.vol_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.vol_lo = -121
            End If
            st = st + 2
            vType = CBool((vData(st) = &HDD And vData(st + 1) = &HDD))
            If vType = False Then
                GasBase.vol_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                GasBase.vol_hi = -121
            End If
            st = st + 2
        End If

        ' Skips one byte so that st lands on the 6-byte date that logDate reads.
        st = st + 1
        GasBase.Dates = logDate(vData, st)
        ' The first two date bytes are padded to two digits, so 5 becomes "05"; they are used
        ' later to build FolderID.
        yy = Microsoft.VisualBasic.Right("0" + CStr(vData(st)), 2)
        mm = Microsoft.VisualBasic.Right("0" + CStr(vData(st + 1)), 2)
        st = st + 6
        GasBase.LunchBreak = vData(st)
        st = st + 1
        GasBase.A1H = vData(st)
        st = st + 1

        '----- Get Detectors
        vType = IsTempAvailable
        ' When temperature is present, each enabled channel among the first four carries a
        ' two-byte upper limit, in channel order. Disabled channels take no bytes, so the block is
        ' 2 bytes times the number of enabled channels.
        If vType = True Then
            vType = CBool(vData(st) = &HEE And vData(st + 1) = &HEE)
            If vType = False Then
                vType = CBool(vData(st) = &HFF And vData(st + 1) = &HFF)
            End If
            ' An EE EE or FF FF pair means the block is absent, and st stays on those bytes.
            If vType = False Then
                vNo = 0
                For j = 0 To 3
                    vType = GasLists(vNo).Enabled
                    If vType = True Then
                        fullscale = CSng(g_ClsOther.code2ppm(CInt(vData(st)) * 256 + CInt(vData(st + 1))))
                        GasLists(vNo).Upper_Limit = CSng(fullscale / (10 ^ GasLists(vNo).Points))
                        st = st + 2
                    End If
                    vNo = vNo + 1
                Next
            End If
        End If
        vType = IsIntervalFound
        If vType = True Then
            GasBase.SDMSerialNo = CStr(IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20)))
            st = st + 20
        End If
        ' Optional 6-byte IR high-range records, leading bytes &H0A to &H0F for channels 0 to 5.
        ' The format byte at +5 is decoded like the gas records. The two values at +1 and +3 are
        ' only scaled, without code2ppm.
        Do
            Select Case vData(st)
                Case CByte(&HA), CByte(&HB), CByte(&HC), CByte(&HD), CByte(&HE), CByte(&HF)
                    vNo = CInt(vData(st) - &HAS)
                    With GasLists(vNo)
                        tmp = vData(st + 5)
                        .IR_Hi_Point = (tmp And &H3) + (tmp And &HC)
                        tmp = CInt((IIf((tmp And &H10) = &H10, 1, 0) + IIf((tmp And &H20) = &H20, 2, 0) + IIf((tmp And &H40) = &H40, 4, 0) + IIf((tmp And &H80) = &H80, 8, 0)))
                        Select Case tmp
                            Case CByte(&H0)
                                .IR_Hi_Unit = "vol%"
                            Case CByte(&H1)
                                .IR_Hi_Unit = "%LEL"
                            Case CByte(&H2)
                                .IR_Hi_Unit = "ppm"
                            Case CByte(&H3)
                                .IR_Hi_Unit = "ppb"
                            Case CByte(&H4)
                                .IR_Hi_Unit = "%"
                            Case Else
                                .IR_Hi_Unit = " "
                        End Select
                        .IR_Hi_FullScale = CSng((CInt(vData(st + 1)) * 256 + CInt(vData(st + 2))) / (10 ^ .IR_Hi_Point))
                        .IR_Hi_Chg = CSng((CInt(vData(st + 3)) * 256 + CInt(vData(st + 4))) / (10 ^ .IR_Hi_Point))
                    End With
                    st = st + 6
                Case Else
                    Exit Do
            End Select
        Loop

        ' The log name is a type prefix, the header date as day, hour, minute and second, an
        ' underscore and the serial. For calibration logs the prefix depends on LunchBreak: values
        ' below 2 give "ss", and higher values give "lk".
        If typ = LogFileType.Alarm Then
            GasBase.Dcount = 720
            GasBase.Names = "al" + Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = LogFileType.Interval Then
            GasBase.Names = "iv" + Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
        ElseIf typ = LogFileType.CalCompleted Then
            If GasBase.LunchBreak < 2 Then
                GasBase.Names = "ss" + Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            Else
                GasBase.Names = "lk" + Format(GasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(GasBase.SerialNo))
            End If
            GasBase.FolderID = mm & "/" & yy
        End If
        ' Only interval and alarm logs create the trend folder, under the data location's main
        ' file name, then the serial, then FolderID passed through SwitchRL. Calibration logs set
        ' FolderID but create no folder.
        If typ = LogFileType.Interval Or typ = LogFileType.Alarm Then
            GasBase.FolderID = mm & "/" & yy
            If Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID)) = False Then
                Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID))
            End If
        End If
        ' Slot 4 holds the temperature channel, with fixed settings and -121 in every limit and
        ' statistic. SetData maps channel byte 5 to this slot.
        If IsTempAvailable = True Then
            GasLists(4).Names = "Temperature"
            GasLists(4).Points = 1
            GasLists(4).Units = "°C"
            GasLists(4).FullScale = 70
            GasLists(4).Digit = 0.1
            GasLists(4).Warning = -121
            GasLists(4).Alarm = -121
            GasLists(4).Stel = -121
            GasLists(4).Twa = -121
            GasLists(4).AlarmH = -121
            GasLists(4).Enabled = True
            GasLists(4).Avr = -121
            GasLists(4).Max = -121
            GasLists(4).Min = -121
        End If

        SetHeader = True
    End Function

    ''' <summary>
    ''' Handles one data or event record at st. It returns False when an error jumps to errHandle,
    ''' but st still advances by 4, plus 16 more for a memo event on the normal path.
    ''' </summary>
    Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim j, k, ch, cntr, vNo, strTyp As Integer
        Dim tmp, vCode As Integer, SDates As Date, iVal As Long, vFulScale As Single
        Dim dataBuffer As String
        SetData = False
        ' The low nibble of the third byte selects the channel. For example, &H83 gives 3, and 5
        ' is moved to slot 4, the temperature slot.
        vNo = (vData(st + 2) And &H1S) + (vData(st + 2) And &H2S) + (vData(st + 2) And &H4S) + (vData(st + 2) And &H8S)
        If vNo = 5 Then
            vNo = 4
        End If
        On Error GoTo errHandle
        ' With the high bit set, the record is a run of samples: the fourth byte is a repeat
        ' count, and the same two-byte value is stored once per count.
        If vData(st + 2) >= 128 Then
            For ch = 1 To vData(st + 3)
                TimeCount(vNo) = TimeCount(vNo) + 1
                ' Each sample is placed TimeCount * Interval seconds after the header date. For
                ' example, with a 60-second interval the third sample is 180 seconds after it.
                SDates = DateAdd("s", TimeCount(vNo) * GasBase.Interval, GasBase.Dates)
                ' isConcentration returns 0 for a plain reading, which is then converted and
                ' scaled. Any other return is stored as the value itself.
                tmp = isConcentration(vData(st), vData(st + 1))
                If tmp = 0 Then
                    vCode = g_ClsOther.code2ppm(CInt(vData(st)) * 256 + CInt(vData(st + 1)))
                    vFulScale = CSng(vCode / (10 ^ GasLists(vNo).Points))
                    ' 149 is &H95: high bit set and channel 5, mapped to slot 4. For that byte
                    ' alone the scaled value is negated.
                    If vData(st + 2) = 149 Then
                        vFulScale = -1 * vFulScale
                    End If
                Else
                    vFulScale = tmp
                End If
                ' The sensor number is passed 1-based.
                PutData(TimeCount(vNo), Tfno, vNo + 1, vFulScale, SDates)
            Next
        Else
            ' Without the high bit, the record is an event. Its fourth byte, as a decimal string,
            ' is turned into an event value.
            strTyp = g_ClsOther.CheckToEventValue(CStr(CInt(vData(st + 3))))
            ' Channel 15 applies the event to every channel from 0 to m_SensorCmdCount - 1. Other
            ' values apply it to that channel only.
            If vNo = 15 Then
                cntr = 0
                j = m_SensorCmdCount - 1
            Else
                cntr = vNo
                j = vNo
            End If
            For k = cntr To j
                ' Channels without a name from the header are skipped, so they get no event rows.
                If GasLists(k).Names <> "" Then
                    iVal = CLng(vData(st)) * 256 + CLng(vData(st + 1))
                    ' Offsets above 900 seconds are reduced modulo the interval. For example, 1000
                    ' with a 60-second interval becomes 40.
                    If iVal > 900 Then iVal = iVal Mod GasBase.Interval
                    ' The event time is the offset plus the channel's samples so far times the
                    ' interval, counted from the header date.
                    SDates = DateAdd("s", iVal + (TimeCount(k) * GasBase.Interval), GasBase.Dates)
                    If strTyp = -182 Then 'MEMO Event
                        dataBuffer = ""
                        ' A memo carries 16 characters after the 4-byte record head. The outer
                        ' loop's limit was evaluated on entry, so reusing j here does not change
                        ' how many channels are visited.
                        For j = 1 To 16
                            dataBuffer = dataBuffer & Chr(vData(st + 3 + j))
                        Next
                    Else
                        'Other Events
                        dataBuffer = ""
                    End If
                    ' Events for different channels at the same time are merged into one GasEvents
                    ' row.
                    AddEvents(k, SDates, strTyp, GasBase.Dates, dataBuffer)
                    ' Once the last slot of GasEvents is taken, the record ends with a False
                    ' result. For example, with UBound 99 this happens after the 100th row.
                    If mEventCount > UBound(GasEvents) Then GoTo errHandle
                End If
            Next
            If strTyp = -182 Then
                st = st + 16
            End If
        End If
        SetData = True
errHandle:
        ' Reached on both success and error, so the 4-byte record head is always consumed.
        st = st + 4
    End Function

    ''' <summary>
    ''' Reads the per-channel statistics that follow the 4-byte trailer head, then the closing date.
    ''' It then updates the LOG_HEAD row for each enabled channel.
    ''' </summary>
    Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim j, val, vNo, ValMx, ValMn As Integer
        Dim SQLStr As String
        ' Skips the 4-byte trailer head.
        st = st + 4
        Do
            '-----Alarm Detector Point
            Select Case vData(st)
                ' 20-byte statistic records for channels 0 to 5. &H26, &H66 or any other byte ends
                ' the loop, and st is left on it.
                Case &H20, &H21, &H22, &H23, &H24, &H25
                    vNo = CInt(vData(st) - &H20S)
                Case &H26
                    Exit Do
                Case &H60, &H61, &H62, &H63, &H64, &H65
                    vNo = CInt(vData(st) - &H60S)
                Case &H66
                    Exit Do
                Case Else
                    Exit Do
            End Select
            ' In the flag byte at +19, bit &H01 negates the maximum and bit &H02 negates the
            ' minimum.
            ValMx = CInt(IIf((vData(st + 19) And &H1S) <> 0, -1, 1))
            ValMn = CInt(IIf((vData(st + 19) And &H2S) <> 0, -1, 1))
            '-----Average Headpoint
            If vData(st + 1) = &HDD And vData(st + 2) = &HDD Then
                GasLists(vNo).Avr = -121
            ElseIf vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                GasLists(vNo).Avr = -118
            ElseIf vData(st + 1) = &HFF And vData(st + 2) = &HFF Then
                GasLists(vNo).Avr = -101
            Else
                val = g_ClsOther.code2ppm(CInt(vData(st + 1)) * 256 + CInt(vData(st + 2)))
                ' For a full scale of 100000, the converted value 34564 is replaced by full scale
                ' plus digit. The same substitution is made for the maximum and minimum below.
                If GasLists(vNo).FullScale = 100000 And val = 34564 Then val = CInt(GasLists(vNo).FullScale + GasLists(vNo).Digit)
                ' The average is rounded to a whole number of Digit steps before scaling. For
                ' example, val 123 with Digit 2 and 1 point gives CInt(61.5) = 62, then 124, then
                ' 12.4; CInt rounds halves to even.
                GasLists(vNo).Avr = CSng(CInt(val / GasLists(vNo).Digit) * GasLists(vNo).Digit / (10 ^ GasLists(vNo).Points))
            End If
            '-----Maximum Headpoint
            If vData(st + 3) = &HDD And vData(st + 4) = &HDD Then
                GasLists(vNo).Max = -121
            ElseIf vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                GasLists(vNo).Max = -118
            ElseIf vData(st + 3) = &HFF And vData(st + 4) = &HFF Then
                GasLists(vNo).Max = -101
            Else
                val = g_ClsOther.code2ppm(CInt(vData(st + 3)) * 256 + CInt(vData(st + 4)))
                If GasLists(vNo).FullScale = 100000 And val = 34564 Then val = CInt(GasLists(vNo).FullScale + GasLists(vNo).Digit)
                ' Unlike the average, the maximum is not rounded to Digit steps. It takes the sign
                ' from the flag byte.
                GasLists(vNo).Max = CSng(val / (10 ^ GasLists(vNo).Points) * ValMx)
            End If
            If Not (vData(st + 5) = &HDD And vData(st + 6) = &HDD) Then
                ' Six date bytes at +5; a DD DD start means no date and stores the fixed default
                ' date instead.
                GasLists(vNo).MaxDate = logDate(vData, st + 5)
            Else
                GasLists(vNo).MaxDate = #1/1/1900#
            End If
            '-----Minimum Headpoint
            If vData(st + 11) = &HDD And vData(st + 12) = &HDD Then
                GasLists(vNo).Min = -121
            ElseIf vData(st + 11) = &HFE And vData(st + 12) = &HFE Then
                GasLists(vNo).Min = -118
            ElseIf vData(st + 11) = &HFF And vData(st + 12) = &HFF Then
                GasLists(vNo).Min = -101
            Else
                val = g_ClsOther.code2ppm(CInt(vData(st + 11)) * 256 + CInt(vData(st + 12)))
                If GasLists(vNo).FullScale = 100000 And val = 34564 Then val = CInt(GasLists(vNo).FullScale + GasLists(vNo).Digit)
                GasLists(vNo).Min = CSng(val / (10 ^ GasLists(vNo).Points) * ValMn)
            End If
            If Not (vData(st + 13) = &HDD And vData(st + 14) = &HDD) Then
                GasLists(vNo).MinDate = logDate(vData, st + 13)
            Else
                GasLists(vNo).MinDate = #1/1/1900#
            End If
            st = st + 20
        Loop
        ' Normal sampling, set by the &H42 to &H47 header records, turns BarHole on.
        If GasBase.Sampling = SamplingType.SamplingNormal Then GasBase.BarHole = True
        ' Skips the terminator byte of the statistics loop to reach the 6-byte closing date.
        st = st + 1
        If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = #1/1/1900#
        End If
        st = st + 6
        '----- Update Database
        If GasBase.Names <> "" Then
            ' SENSOR_NO is 1-based, while GasLists and TimeCount are indexed from 0.
            For vNo = 1 To m_SensorDataCount
                If GasLists(vNo - 1).Enabled = True And GasLists(vNo - 1).CanInsert = True Then
                    SQLStr = "UPDATE LOG_HEAD SET "
                    ' The stored count is the channel's sample count plus cntEvent.
                    SQLStr = SQLStr & " SAM_COUNT = " & CStr(TimeCount(vNo - 1) + cntEvent)
                    SQLStr = SQLStr & ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(vNo - 1).Avr)
                    SQLStr = SQLStr & ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(vNo - 1).Min)
                    SQLStr = SQLStr & ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(vNo - 1).Max)
                    SQLStr = SQLStr & ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(vNo - 1).MinDate)
                    SQLStr = SQLStr & ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(vNo - 1).MaxDate)
                    SQLStr = SQLStr & ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    SQLStr = SQLStr & " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    SQLStr = SQLStr & " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    SQLStr = SQLStr & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(vNo)
                    SQLStr = SQLStr & " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    ' Each value goes through Val2SqlStr before it is joined into the statement.
                    logOleDB.ExecuteSql(SQLStr)
                End If
            Next
        End If
        SetTrailer = True
    End Function

    ''' <summary>
    ''' Resets the header, channels and event counters, then sets every GasEvents row to NoAction
    ''' with the fixed default date. After this, AddEvents starts again from row 0.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        Dim j As Integer
        ClearHeaderBuffer()
        For j = 0 To GasEvents.Length - 1
            GasEvents(j).SeqNo = 0
            GasEvents(j).BaseDate = #1/1/1900#
            GasEvents(j).Dates = #1/1/1900#
            GasEvents(j).Gas1Event = TypeEvents.NoAction
            GasEvents(j).Gas2Event = TypeEvents.NoAction
            GasEvents(j).Gas3Event = TypeEvents.NoAction
            GasEvents(j).Gas4Event = TypeEvents.NoAction
        Next
    End Sub

    ''' <summary>
    ''' Resets mDataCount and every GasDatas entry, leaving the list empty.
    ''' </summary>
    Private Sub ClearEventBuffer()
        Dim j As Integer
        mDataCount = 0
        For j = 0 To UBound(GasDatas)
            GasDatas(j).SeqNo = 0
            GasDatas(j).Events = TypeEvents.NoAction
            GasDatas(j).GasNo = 0
            GasDatas(j).Dates = #1/1/1900#
        Next
    End Sub
End Class
