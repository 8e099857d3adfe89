' Decodes one binary log header from vData, starting at offset st, into the shared tmpGasBase
' record and the tmpGasLists sensor slots; the temperature channel goes into GasLists instead. The
' header is read in order, with st as a running cursor: a fixed 60-byte identity block, then
' 28-byte sensor blocks, an optional block of range values, the date and two setting bytes, an
' optional SDM serial, and then 6-byte IR blocks. Each repeated block is chosen by its leading tag
' byte, and a loop stops at the first tag it does not recognise. typ decides whether a file name
' and a trend folder are built.
Imports System.IO
Imports System.Math
Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    ''' typ 1 names the log with the "al" prefix and sets Dcount to 30 * 24 = 720; typ 0 uses the
    ''' "iv" prefix; any other typ builds no name and no folder.
    ''' </summary>
    Private Function GetHeader(ByVal vData() As Byte, ByVal st As Integer, ByVal typ As Integer) As Boolean
        ' Set when a tag from 66 to 71 is seen; it means a 20-byte SDM serial follows the A1H
        ' byte.
        Dim msFile As Boolean = False
        Dim ts As Integer
        Dim tmpList As Integer
        Dim tmp As Integer
        Dim Nm1, Nm2 As String
        ' Set by tags 2–7 or 50–55; it turns on the fixed temperature channel at the end.
        Dim strTemperature As Boolean = False

        ' 16-bit values are big-endian: bytes 0x01 and 0x2C give 1 * 256 + 44 = 300.
        tmpGasBase.LogNo = (vData(st + 2) * 256 + vData(st + 3))
        ' A field that is blank after trimming becomes dashes as wide as the field, here 16.
        tmpGasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        tmpGasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        tmpGasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        tmpGasBase.Interval = (vData(st + 58) * 256 + vData(st + 59))  'Log Speed
        ' The identity block is always 60 bytes, so st now points at the first sensor tag.
        st = st + 60
        ' Each pass decodes one 28-byte block: tag, 10-byte name, full scale, digit, point/unit
        ' byte, then six 16-bit limits; the loop exits with st still on the unrecognised tag.
        Do While True
            Select Case vData(st)
                ' The tag minus the base of its range gives slot 0–5, so tag 4 fills slot 2.
                Case 2, 3, 4, 5, 6, 7
                    tmpList = vData(st) - 2
                    tmpGasBase.Sampling = 0
                    strTemperature = True
                Case 66, 67, 68, 69, 70, 71
                    tmpList = vData(st) - 66
                    tmpGasBase.Sampling = 1
                    msFile = True

                ' Tags 34–39 set only the slot, so Sampling and both flags keep whatever earlier
                ' blocks set.
                Case 34, 35, 36, 37, 38, 39
                    tmpList = vData(st) - 34

                Case 50, 51, 52, 53, 54, 55
                    tmpList = vData(st) - 50
                    strTemperature = True
                Case Else
                    Exit Do
            End Select
            tmpGasLists(tmpList).Names = Trim(logStr(vData, st + 1, 10))    ' sensor name
            tmp = vData(st + 15)
            ' The four low bits added together equal tmp And 15, which gives the decimal places.
            tmpGasLists(tmpList).Points = (tmp And 1) + (tmp And 2) + (tmp And 4) + (tmp And 8)    ' Point and Units
            ' The high nibble shifted down is the unit code: byte 0x23 gives 3 decimal places and
            ' code 2, which is "ppm".
            tmp = IIf((tmp And 16) = 16, 1, 0) + IIf((tmp And 32) = 32, 2, 0) + IIf((tmp And 64) = 64, 4, 0) + IIf((tmp And 128) = 128, 8, 0)
            Select Case tmp
                Case 0
                    tmpGasLists(tmpList).Units = "vol%"
                Case 1
                    tmpGasLists(tmpList).Units = "%LEL"
                Case 2
                    tmpGasLists(tmpList).Units = "ppm"
                Case 3
                    tmpGasLists(tmpList).Units = "ppb"
                Case 4
                    tmpGasLists(tmpList).Units = "%"
                Case Else
                    tmpGasLists(tmpList).Units = " "

            End Select

            ' The raw code goes through code2ppm before scaling; with Points 1, a converted 1000
            ' becomes 100.
            ts = g_ClsOther.code2ppm(CLng(vData(st + 11)) * 256 + vData(st + 12)) 'Full Scale
            tmpGasLists(tmpList).FullScale = ts / (10 ^ tmpGasLists(tmpList).Points)

            ' Unlike the limits, Digit is scaled by Points but is not passed through code2ppm or
            ' checked for marker values.
            tmpGasLists(tmpList).Digit = (CLng(vData(st + 13)) * 256 + vData(st + 14)) / (10 ^ tmpGasLists(tmpList).Points)   ' digital point

            ' Marker pairs come before conversion: DDDD stores -10253, FEFE stores -10254 and FFFF
            ' stores -101; Alarm, Stel, Twa and AlarmH use the same markers.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
                tmpGasLists(tmpList).Warning = -10253
            ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                tmpGasLists(tmpList).Warning = -10254
            ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                tmpGasLists(tmpList).Warning = -101
            Else
                ts = g_ClsOther.code2ppm(CLng(vData(st + 16)) * 256 + vData(st + 17))
                tmpGasLists(tmpList).Warning = ts / (10 ^ tmpGasLists(tmpList).Points)    ' Warnning
            End If

            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                tmpGasLists(tmpList).Alarm = -10253
            ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                tmpGasLists(tmpList).Alarm = -10254
            ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                tmpGasLists(tmpList).Alarm = -101
            Else
                ts = g_ClsOther.code2ppm(CLng(vData(st + 18)) * 256 + vData(st + 19))
                tmpGasLists(tmpList).Alarm = ts / (10 ^ tmpGasLists(tmpList).Points)    ' Alarm
            End If

            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                tmpGasLists(tmpList).Stel = -10253
            ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                tmpGasLists(tmpList).Stel = -10254
            ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                tmpGasLists(tmpList).Stel = -101
            Else
                ts = g_ClsOther.code2ppm(CLng(vData(st + 20)) * 256 + vData(st + 21))
                tmpGasLists(tmpList).Stel = ts / (10 ^ tmpGasLists(tmpList).Points)    ' Stel
            End If


            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                tmpGasLists(tmpList).Twa = -10253
            ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                tmpGasLists(tmpList).Twa = -10254
            ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                tmpGasLists(tmpList).Twa = -101
            Else
                ts = g_ClsOther.code2ppm(CLng(vData(st + 22)) * 256 + vData(st + 23))
                tmpGasLists(tmpList).Twa = ts / (10 ^ tmpGasLists(tmpList).Points)    ' Twa
            End If

            ' Ratio is converted only for %LEL sensors; any other unit, or DDDD, stores -10253,
            ' and FEFE or FFFF get no special value.
            If Not (vData(st + 24) = &HDD And vData(st + 25) = &HDD) And tmpGasLists(tmpList).Units = "%LEL" Then
                ts = g_ClsOther.code2ppm(CLng(vData(st + 24)) * 256 + vData(st + 25))
                tmpGasLists(tmpList).Ratio = ts / (10 ^ tmpGasLists(tmpList).Points)    ' Ratio
            Else
                tmpGasLists(tmpList).Ratio = -10253
            End If

            If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
                tmpGasLists(tmpList).AlarmH = -10253
            ElseIf vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
                tmpGasLists(tmpList).AlarmH = -10254
            ElseIf vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
                tmpGasLists(tmpList).AlarmH = -101
            Else
                ts = g_ClsOther.code2ppm(CLng(vData(st + 26)) * 256 + vData(st + 27))
                tmpGasLists(tmpList).AlarmH = ts / (10 ^ tmpGasLists(tmpList).Points)    ' AlarmH
            End If
            ' Only slots named in this header are enabled; other slots keep their earlier
            ' contents.
            tmpGasLists(tmpList).Enabled = True
            st = st + 28
        Loop

        ' Tags 8, 40 and 72 start a 13-byte block of six raw 16-bit values with no code2ppm or
        ' point scaling; DDDD stores -10253.
        If vData(st) = 8 Or vData(st) = 40 Or vData(st) = 72 Then
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_lo = (CLng(vData(st)) * 256 + vData(st + 1))  ' LEL_lo
            Else
                tmpGasBase.LEL_lo = -10253
            End If

            st = st + 2

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_hi = (CLng(vData(st)) * 256 + vData(st + 1))  ' LEL_hi
            Else
                tmpGasBase.LEL_hi = -10253
            End If

            st = st + 2

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_lo = (CLng(vData(st)) * 256 + vData(st + 1))  ' ppm_lo
            Else
                tmpGasBase.ppm_lo = -10253
            End If
            st = st + 2

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_hi = (CLng(vData(st)) * 256 + vData(st + 1))  ' ppm_hi
            Else
                tmpGasBase.ppm_hi = -10253
            End If
            st = st + 2

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_lo = (CLng(vData(st)) * 256 + vData(st + 1))  ' vol_lo
            Else
                tmpGasBase.vol_lo = -10253
            End If
            st = st + 2

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_hi = (CLng(vData(st)) * 256 + vData(st + 1))  ' vol_hi
            Else
                tmpGasBase.vol_hi = -10253
            End If
            st = st + 2
        End If
        ' Steps past one byte: the end tag when there is no range block, or the byte after the
        ' range block when there is one.
        st = st + 1
        tmpGasBase.Dates = logDate(vData, st)
        ' The first two date bytes become zero-padded folder parts, so byte 5 gives "05".
        Nm1 = Right("0" & CStr(CInt(vData(st))), 2)
        Nm2 = Right("0" & CStr(CInt(vData(st + 1))), 2)
        ' The date field is 6 bytes, so st moves to the LunchBreak byte.
        st = st + 6
        tmpGasBase.LunchBreak = vData(st)
        st = st + 1
        tmpGasBase.A1H = vData(st)
        st = st + 1
        If msFile Then
            tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If
        ' IR blocks are 6 bytes: tag 10–15 selects slot 0–5, bytes +1/+2 give the full scale,
        ' +3/+4 give Chg, and +5 packs points and unit as above; neither value goes through
        ' code2ppm.
        Do While True
            Select Case vData(st)
                Case 10, 11, 12, 13, 14, 15
                    tmpList = vData(st) - 10
                    tmp = vData(st + 5)
                    tmpGasLists(tmpList).IR_Hi_Point = (tmp And 1) + (tmp And 2) + (tmp And 4) + (tmp And 8)
                    tmp = IIf((tmp And 16) = 16, 1, 0) + IIf((tmp And 32) = 32, 2, 0) + IIf((tmp And 64) = 64, 4, 0) + IIf((tmp And 128) = 128, 8, 0) ' Sensor Unit
                    Select Case tmp
                        Case 0
                            tmpGasLists(tmpList).IR_Hi_Unit = "vol%"
                        Case 1
                            tmpGasLists(tmpList).IR_Hi_Unit = "%LEL"
                        Case 2
                            tmpGasLists(tmpList).IR_Hi_Unit = "ppm"
                        Case 3
                            tmpGasLists(tmpList).IR_Hi_Unit = "ppb"
                        Case 4
                            tmpGasLists(tmpList).IR_Hi_Unit = "%"
                        Case Else
                            tmpGasLists(tmpList).IR_Hi_Unit = " "
                    End Select
                    tmpGasLists(tmpList).IR_Hi_FullScale = (CLng(vData(st + 1)) * 256 + vData(st + 2)) / (10 ^ tmpGasLists(tmpList).IR_Hi_Point)
                    tmpGasLists(tmpList).IR_Hi_Chg = (CLng(vData(st + 3)) * 256 + vData(st + 4)) / (10 ^ tmpGasLists(tmpList).IR_Hi_Point)
                    st = st + 6
                Case Else
                    Exit Do
            End Select
        Loop
        If typ = 1 Then
            tmpGasBase.Dcount = 30 * 24
            ' "ddHHmmss" gives a date on the 5th at 14:03:07 the name "al05140307_" plus the
            ' cleaned serial.
            tmpGasBase.Names = "al" + Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        ElseIf typ = 0 Then
            tmpGasBase.Names = "iv" + Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        Else
        End If
        If typ = 0 Or typ = 1 Then
            ' FolderID joins the second and first date bytes with "/", and SwitchRL turns it into
            ' the subfolder under the serial's "_Trend" directory, which is created if it is
            ' missing.
            tmpGasBase.FolderID = Nm2 & "/" & Nm1
            If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" + ValideName(Trim(tmpGasBase.SerialNo)) & "\" + g_ClsOther.SwitchRL(tmpGasBase.FolderID)) Then Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" + ValideName(Trim(tmpGasBase.SerialNo)) & "\" + g_ClsOther.SwitchRL(tmpGasBase.FolderID))
        End If

        ' Temperature is written to GasLists(4), not tmpGasLists, with fixed scale values and
        ' -10253 in every limit and statistic.
        If strTemperature Then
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

        ' The result is True whenever parsing reaches this point.
        Return True
    End Function
End Class
