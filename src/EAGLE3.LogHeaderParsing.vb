' Parses a binary log header from a byte buffer into tmpGasBase and the per-channel tmpGasLists
' entries. It walks a fixed 60-byte identity block, a run of 28-byte tagged channel records, an
' optional range block, a date and flag section, and a run of 6-byte IR records. Each
' variable-length run ends at the first byte whose tag falls outside the expected ranges, so the
' offset st advances record by record and every later field depends on where the previous run
' stopped. For typ 0 or 1 it also builds a file name and makes sure a trend folder exists. When a
' channel tag marks temperature, it fills fixed settings for slot 4 of GasLists.
Partial Public Class EAGLE3
    Inherits BaseDevice

    ''' <summary>
    ''' Reads from offset st, the start of the header; vData must hold the whole header past st,
    ''' since every read indexes it directly. The result is always True, and the parsed values are
    ''' left in tmpGasBase, tmpGasLists and GasLists.
    ''' </summary>
    Private Function GetHeader(ByVal vData() As Byte, ByVal st As Integer, ByVal typ As Integer) As Boolean
        Dim CHlook As Integer
        ' Set when any channel record has an on-alarm tag; it later decides whether a 20-byte SDM
        ' serial number follows the flag bytes.
        Dim CHAlarm As Boolean = False
        Dim I As Integer, DD As Integer
        Dim tmpstr, tmpstr1 As String
        ' Set by tags 2-7 and &H32-&H37; at the end it triggers the fixed temperature settings.
        Dim havingTemp As Boolean = False
        '          From Day Log Header
        '   Gas ID      Start Addr      length info             Reference
        '   Gas 1       260H            28(SO2A)                 3.3 Sensor Cartridge ID Code Table A
        '   Gas 2       27CH            28(NO2A)                 3.3 Sensor Cartridge ID Code Table A
        '   Gas 3       298H            28(CO250)
        '   Gas 4       2B4H            28(CO100)
        '   Gas 5       284H            28(Temp.)
        '   Interval Only Header
        '   Gas 1       AC              34(SO2A)
        '   Gas 2       CE              34(NO2A)
        '   Gas 3       C0              34(CO250)
        '   Gas 4       F0              34(CO100)
        ' 5 gas only as of Jan 31 2011 but 2 more channel may be added later
        '           28 CH,letter[10],name
        With tmpGasBase
            ' Two-byte fields are big-endian: high byte times 256 plus low byte, so bytes 01 2C
            ' give 300. Text fields that trim to empty are replaced by dashes of the same width,
            ' 16 or 20.
            .LogNo = vData(st + 2) * 256 + vData(st + 3)
            .UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
            .StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
            .SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
            .Interval = vData(st + 58) * 256 + vData(st + 59)
        End With
        '
        st = st + 60
        
        ' Each pass reads one 28-byte channel record. Its tag byte picks the record kind, and the
        ' tag minus the range start gives the channel index 0-5. The first byte outside the four
        ' tag ranges ends the run and stays at st for the next section.
        Do
            Select Case vData(st)
                'Interval gas only header
                Case 2 To 7
                    ' For example, tag 4 gives channel 2, and tag &H44 also gives channel 2.
                    CHlook = vData(st) - 2
                    tmpGasBase.Sampling = 0  'onDemand
                    havingTemp = True
                Case &H42 To &H47
                    CHlook = vData(st) - &H42
                    tmpGasBase.Sampling = 1  'onAlarm
                    CHAlarm = True
                ' Tags &H22-&H27 set only the channel, leaving Sampling and both flags as they
                ' were.
                Case &H22 To &H27
                    CHlook = vData(st) - &H22  '34-2
                Case &H32 To &H37
                    CHlook = vData(st) - &H32  '50-2
                    havingTemp = True ' IR chanel for having temperature
                Case Else
                    Exit Do
            End Select
            ' Layout after the tag: name in bytes 1-10, full-scale code in 11-12, resolution in
            ' 13-14, format byte at 15, then six two-byte limits at 16-27.
            tmpGasLists(CHlook).Names = Trim(logStr(vData, st + 1, 10))
            DD = vData(st + 15)
            ' The low nibble of the format byte is the decimal point count and the high nibble is
            ' the unit code. Summing the masked bits equals DD And 15, and the second sum equals
            ' DD shifted right by four. For example, &H23 gives Points 3 and unit code 2, which is
            ' ppm.
            tmpGasLists(CHlook).Points = (DD And 1) + (DD And 2) + (DD And 4) + (DD And 8)
            DD = IIf((DD And &H10) = &H10, 1, 0) + IIf((DD And &H20) = &H20, 2, 0) + IIf((DD And &H40) = &H40, 4, 0) + IIf((DD And &H80) = &H80, 8, 0)
            Select Case DD
                Case 0
                    tmpGasLists(CHlook).Units = "vol%"
                Case 1
                    tmpGasLists(CHlook).Units = "%LEL"
                Case 2
                    tmpGasLists(CHlook).Units = "ppm"
                Case 3
                    tmpGasLists(CHlook).Units = "ppb"
                Case 4
                    tmpGasLists(CHlook).Units = "%"
                Case Else
                    tmpGasLists(CHlook).Units = " "
            End Select

            ' Full scale goes through code2ppm before scaling, while the resolution at 13-14 is
            ' scaled raw; with Points 3, a raw resolution of 5 becomes 0.005.
            I = g_ClsOther.code2ppm(vData(st + 11) * 256 + vData(st + 12))
            tmpGasLists(CHlook).FullScale = I / 10 ^ tmpGasLists(CHlook).Points
            tmpGasLists(CHlook).Digit = (vData(st + 13) * 256 + vData(st + 14)) / 10 ^ tmpGasLists(CHlook).Points

            ' Each limit pair is checked for three markers before decoding: DD DD becomes -10253,
            ' FE FE becomes -10254 and FF FF becomes -101. Other pairs go through code2ppm and the
            ' decimal scaling.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
                tmpGasLists(CHlook).Warning = -10253
            ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                tmpGasLists(CHlook).Warning = -10254
            ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                tmpGasLists(CHlook).Warning = -101
            Else
                I = g_ClsOther.code2ppm(vData(st + 16) * 256 + vData(st + 17))
                tmpGasLists(CHlook).Warning = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                tmpGasLists(CHlook).Alarm = -10253
            ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                tmpGasLists(CHlook).Alarm = -10254
            ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                tmpGasLists(CHlook).Alarm = -101
            Else
                I = g_ClsOther.code2ppm(vData(st + 18) * 256 + vData(st + 19))
                tmpGasLists(CHlook).Alarm = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                tmpGasLists(CHlook).Stel = -10253
            ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                tmpGasLists(CHlook).Stel = -10254
            ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                tmpGasLists(CHlook).Stel = -101
            Else
                I = g_ClsOther.code2ppm(vData(st + 20) * 256 + vData(st + 21))
                tmpGasLists(CHlook).Stel = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                tmpGasLists(CHlook).Twa = -10253
            ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                tmpGasLists(CHlook).Twa = -10254
            ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                tmpGasLists(CHlook).Twa = -101
            Else
                I = g_ClsOther.code2ppm(vData(st + 22) * 256 + vData(st + 23))
                tmpGasLists(CHlook).Twa = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            ' Ratio is kept only for %LEL channels; for any other unit, or for DD DD, it is
            ' -10253, and only the DD DD marker is tested here.
            If vData(st + 24) = &HDD And vData(st + 25) = &HDD OrElse tmpGasLists(CHlook).Units <> "%LEL" Then
                tmpGasLists(CHlook).Ratio = -10253
            Else
                I = g_ClsOther.code2ppm(vData(st + 24) * 256 + vData(st + 25))
                tmpGasLists(CHlook).Ratio = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
                tmpGasLists(CHlook).AlarmH = -10253
            ElseIf vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
                tmpGasLists(CHlook).AlarmH = -10254
            ElseIf vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
                tmpGasLists(CHlook).AlarmH = -101
            Else
                I = g_ClsOther.code2ppm(vData(st + 26) * 256 + vData(st + 27))
                tmpGasLists(CHlook).AlarmH = I / 10 ^ tmpGasLists(CHlook).Points
            End If

            ' Enabled is set only for channels present in the header; this method does not touch
            ' the entries for absent channels.
            tmpGasLists(CHlook).Enabled = True
            st = st + 28
        Loop
        '6 gas support lel and ppm only, vol no support
        '
        If vData(st) = 8 Or vData(st) = 40 Or vData(st) = 72 Then  '-6V,4&V,ZERO
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_lo = -10253
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_hi = -10253
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_lo = -10253
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_hi = -10253
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_lo = -10253
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_hi = -10253
            End If
            st = st + 2
        End If
        ' One byte is skipped whether or not the block was read; without the block, this is the
        ' tag that ended the channel run.
        st = st + 1

        ' The date field is six bytes. Its first two bytes also become two-digit folder parts,
        ' swapped so FolderID reads second/first: bytes 3 and 12 give "12/03".
        tmpGasBase.Dates = logDate(vData, st)
        tmpstr = Right("0" & vData(st), 2)
        tmpstr1 = Right("0" & vData(st + 1), 2)
        st = st + 6
        tmpGasBase.LunchBreak = vData(st)
        st = st + 1
        tmpGasBase.A1H = vData(st)
        st = st + 1
        ' The SDM serial is present only when an on-alarm channel was found, so skipping it only
        ' in that case keeps the IR section aligned.
        If CHAlarm Then
            tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If

        ' IR records are six bytes, with tags &HA-&HF for channels 0-5. They hold full scale at
        ' 1-2, a change value at 3-4 and a format byte at 5 in the same nibble layout as the
        ' channel records. Unlike the channel full scale, both values are scaled raw with no
        ' code2ppm step.
        Do
            Select Case vData(st)
                Case &HA To &HF
                    CHlook = vData(st) - &HA
                    With tmpGasLists(CHlook)
                        DD = vData(st + 5)
                        .IR_Hi_Point = (DD And 1) + (DD And 2) + (DD And 4) + (DD And 8)
                        DD = IIf((DD And &H10) = &H10, 1, 0) + IIf((DD And &H20) = &H20, 2, 0) + IIf((DD And &H40) = &H40, 4, 0) + IIf((DD And &H80) = &H80, 8, 0)
                        Select Case DD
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
                        .IR_Hi_FullScale = (vData(st + 1) * 256 + vData(st + 2)) / 10 ^ .IR_Hi_Point
                        .IR_Hi_Chg = (vData(st + 3) * 256 + vData(st + 4)) / 10 ^ .IR_Hi_Point
                    End With
                    st = st + 6
                Case Else
                    Exit Do
            End Select
        Loop
        ' typ 1 also sets Dcount to 720, while other typ values get no name and no folder. The
        ' name is a prefix, the day and time of the header date, then the cleaned serial number.
        If typ = 1 Then
            tmpGasBase.Dcount = 720
            tmpGasBase.Names = "al" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        ElseIf typ = 0 Then
            tmpGasBase.Names = "iv" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        End If
        If typ = 1 Or typ = 0 Then
            tmpGasBase.FolderID = tmpstr1 & "/" & tmpstr
            ' The folder path is the main name of the data location plus _Trend, then the serial,
            ' then FolderID passed through SwitchRL. CreateDirectory also builds any missing
            ' parent folders.
            If Not IO.Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID)) Then
                IO.Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID))
            End If
        End If
        ' Temperature settings go to slot 4 of GasLists rather than tmpGasLists, with a fixed
        ' range and resolution. Every limit and statistic is set to the -10253 marker.
        If havingTemp Then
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

End Class
