' Decodes a binary log header from a device byte buffer into the tmpGasBase record and the
' per-channel tmpGasLists entries. It then builds the log's name and, for some log types, an
' on-disk trend folder. GetHeader walks vData with one moving offset, st, through sections in a
' fixed order: identity fields, a run of 28-byte channel records, an optional block of six range
' words, a date, two single-byte settings, an optional 20-byte SDMSerialNo, and a run of 6-byte
' IR_Hi records. Each run ends at the first tag byte it does not recognise. The tag families seen
' in the first run decide whether SDMSerialNo is read and whether a fixed temperature channel is
' set up in GasLists.
Imports System.IO
Imports System.Management
Imports DockingE2.GW3

Partial Public Class GW3
    Inherits BaseDevice

    ''' <summary>
    ''' Expects vData to hold a complete header beginning at st. Multi-byte numbers are big-endian,
    ''' and the bytes at st+4 and st+37 are never read.
    ''' </summary>
    Private Function GetHeader(ByVal vData As Byte(), ByVal st As Integer, ByVal typ As Integer) As Boolean

        Dim i As Integer
        Dim b_sdm As Boolean = False

        Dim vTemp As Integer
        Dim d1 As String
        Dim d2 As String
        Dim b_temp As Boolean = False
        ' Big-endian word: bytes &H01 and &H2C give 1*256 + 44 = 300.
        tmpGasBase.LogNo = vData(st + 2) * 256 + vData(st + 3)

        ' A text field that trims to empty becomes dashes of the field's width, 16 here; otherwise
        ' the untrimmed string is stored.
        tmpGasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        tmpGasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        ' The serial is 20 bytes wide and is reused below, trimmed and passed through ValideName,
        ' in the log name and the folder path.
        tmpGasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        tmpGasBase.Interval = vData(st + 58) * 256 + vData(st + 59)
        ' The first channel record starts 60 bytes after the header start.
        st = st + 60

        While True

            ' The record's first byte is a tag; subtracting its family base gives the channel
            ' index 0 to 5, e.g. &H44 gives i = 2. The loop has no length check, so the data must
            ' contain a byte outside all three families to stop it.
            Select Case vData(st)
                ' Sampling keeps the value set by the last record of the 2 or &H42 families.
                Case 2, 3, 4, 5, 6, 7
                    i = vData(st) - 2
                    tmpGasBase.Sampling = 0
                    b_temp = True

                ' Seeing any record of this family makes the SDMSerialNo field be read later.
                Case &H42, &H43, &H44, &H45, &H46, &H47
                    i = vData(st) - &H42
                    tmpGasBase.Sampling = 1

                    b_sdm = True


                ' This family sets the channel but leaves Sampling and both flags unchanged.
                Case &H22, &H23, &H24, &H25, &H26, &H27
                    i = vData(st) - &H22

                Case Else
                    GoTo DONE
            End Select

            ' A repeated index overwrites the earlier entry for that channel.
            With tmpGasLists(i)
                .Names = Trim(logStr(vData, st + 1, 10))
                ' Adding the four low bits equals b And 15, so the low nibble of this byte is the
                ' number of decimal places.
                Dim CAS_FullScale_1_bit0 As Int32 = (vData(st + LOGA_POINTER_SIZE) And 1) + (vData(st + LOGA_POINTER_SIZE) And 2) + (vData(st + LOGA_POINTER_SIZE) And 4) + (vData(st + LOGA_POINTER_SIZE) And 8)
                .Points = CAS_FullScale_1_bit0

                'for unit
                Dim CAS_FullScale_1_bit3456 As Int32 = CInt(IIf((vData(st + LOGA_POINTER_SIZE) And 16) = 16, 1, 0) + IIf((vData(st + LOGA_POINTER_SIZE) And 32) = 32, 2, 0) + IIf((vData(st + LOGA_POINTER_SIZE) And 64) = 64, 4, 0) + IIf((vData(st + LOGA_POINTER_SIZE) And 128) = 128, 8, 0))
                ' The high nibble picks the unit: a byte of &H21 gives Points 1 and unit code 2,
                ' ppm. Codes 5 to 15 store a single space.
                Select Case CAS_FullScale_1_bit3456
                    Case 0
                        .Units = "vol%"
                    Case 1
                        .Units = "%LEL"
                    Case 2
                        .Units = "ppm"
                    Case 3
                        .Units = "ppb"
                    Case 4
                        .Units = "%"
                    Case Else
                        .Units = " "
                End Select

                ' The full-scale word passes through code2ppm before scaling, while the Digit word
                ' at st+13 is scaled directly. With Points 1, a Digit word of 5 gives 0.5.
                vTemp = g_ClsOther.code2ppm(CInt(vData(st + 11) * 256 + vData(st + 12)))
                .FullScale = vTemp / (10 ^ (.Points))
                .Digit = CInt(vData(st + 13) * 256 + vData(st + 14)) / (10 ^ (.Points))

                ' The threshold words at st+16, 18, 20, 22 and 26 share one encoding. Three
                ' sentinel pairs map to -121, -118 and -101, and any other word goes through
                ' code2ppm and is divided by 10^Points.
                If vData(st + 16) = &HDD And vData(st + 16 + 1) = &HDD Then
                    .Warning = -121                                                 'if = 0xDDDD warning is off
                ElseIf vData(st + 16) = &HFE And vData(st + 16 + 1) = &HFE Then
                    .Warning = -118                                                 'if = 0xFEFE warning is on, got peark
                ElseIf vData(st + 16) = &HFF And vData(st + 16 + 1) = &HFF Then
                    .Warning = -101                                                 'if = 0xFFFF warning is on, got peark
                Else
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 16) * 256 + vData(st + 16 + 1)))
                    .Warning = vTemp / (10 ^ (.Points))
                End If

                If vData(st + 18) = &HDD And vData(st + 18 + 1) = &HDD Then
                    .Alarm = -121                                                   'if = 0xDDDD alarm is off
                ElseIf vData(st + 18) = &HFE And vData(st + 18 + 1) = &HFE Then
                    .Alarm = -118                                                   'if = 0xFEFE alarm is on, got peark
                ElseIf vData(st + 18) = &HFF And vData(st + 18 + 1) = &HFF Then
                    .Alarm = -101                                                   'if = 0xFFFF alarm is on, got peark
                Else
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 18) * 256 + vData(st + 18 + 1)))
                    .Alarm = vTemp / (10 ^ (.Points))
                End If

                If vData(st + 20) = &HDD And vData(st + 20 + 1) = &HDD Then
                    .Stel = -121                                                    'if = 0xDDDD stel is off
                ElseIf vData(st + 20) = &HFE And vData(st + 20 + 1) = &HFE Then
                    .Stel = -118                                                    'if = 0xFEFE stel is on, got peark
                ElseIf vData(st + 20) = &HFF And vData(st + 20 + 1) = &HFF Then
                    .Stel = -101                                                    'if = 0xFFFF stel is on, got peark
                Else
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 20) * 256 + vData(st + 20 + 1)))
                    .Stel = vTemp / (10 ^ (.Points))
                End If

                If vData(st + 22) = &HDD And vData(st + 22 + 1) = &HDD Then
                    .Twa = -121                                                     'if = 0xDDDD twa is off
                ElseIf vData(st + 22) = &HFE And vData(st + 22 + 1) = &HFE Then
                    .Twa = -118                                                     'if = 0xFEFE twa is on, got peark
                ElseIf vData(st + 22) = &HFF And vData(st + 22 + 1) = &HFF Then
                    .Twa = -101                                                     'if = 0xFFFF twa is on, got peark
                Else
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 22) * 256 + vData(st + 22 + 1)))
                    .Twa = vTemp / (10 ^ (.Points))
                End If

                ' Ratio is decoded only for %LEL channels. Other units, or the DDDD pair, store
                ' -121, and FEFE and FFFF are not sentinels for this field.
                If Not (vData(st + 24) = &HDD And vData(st + 24 + 1) = &HDD) AndAlso .Units = "%LEL" Then  'if = 0xDDDD rate is off
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 24) * 256 + vData(st + 24 + 1)))
                    .Ratio = vTemp / (10 ^ (.Points))
                Else
                    .Ratio = -121
                End If

                If vData(st + 26) = &HDD And vData(st + 26 + 1) = &HDD Then
                    .AlarmH = -121                                                  'if = 0xDDDD alarm is off
                ElseIf vData(st + 26) = &HFE And vData(st + 26 + 1) = &HFE Then
                    .AlarmH = -118                                                  'if = 0xFEFE alarm is on, got peark
                ElseIf vData(st + 26) = &HFF And vData(st + 26 + 1) = &HFF Then
                    .AlarmH = -101                                                  'if = 0xFFFF alarm is on, got peark
                Else
                    vTemp = g_ClsOther.code2ppm(CInt(vData(st + 26) * 256 + vData(st + 26 + 1)))
                    .AlarmH = vTemp / (10 ^ (.Points))
                End If

                ' Channels that have no record keep their previous Enabled value.
                .Enabled = True

            End With
            ' Records are a fixed 28 bytes long, whatever LOGA_POINTER_SIZE is.
            st = st + 28


        End While

DONE:
        ' Here st still points at the byte that ended the run. Tags 8, &H28 and &H48 start a
        ' 13-byte block of six words. These are stored raw, without code2ppm or decimal scaling,
        ' and DDDD becomes -121.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.LEL_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.LEL_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.ppm_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.ppm_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_lo = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.vol_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_hi = CInt(vData(st) * 256 + vData(st + 1))
            Else
                tmpGasBase.vol_hi = -121
            End If
            st = st + 2
        End If


        ' Skips one byte. Without the range block, this is the terminating tag; with it, this is
        ' the byte after the six words.
        st = st + 1
        tmpGasBase.Dates = logDate(vData, st)
        ' The first two date bytes become two-digit text, e.g. 7 gives "07". A value of 100 or
        ' more keeps only its last two digits.
        d1 = Right("0" & vData(st), 2)
        d2 = Right("0" & vData(st + 1), 2)

        ' The date occupies six bytes.
        st = st + 6

        tmpGasBase.LunchBreak = vData(st)
        st = st + 1
        tmpGasBase.A1H = vData(st)
        st = st + 1

        ' Read only when at least one record of the &H42 family appeared in the first run.
        If b_sdm Then
            ' A 20-byte field. st is advanced past it here.
            tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20
        End If

        While True

            ' Second run: 6-byte records tagged &HA to &HF fill the IR_Hi fields of channels 0 to
            ' 5. Byte st+5 uses the same nibble split as the first run, and no code2ppm conversion
            ' is applied.
            Select Case vData(st)
                Case &HA, &HB, &HC, &HD, &HE, &HF
                    i = vData(st) - &HA

                    With tmpGasLists(i)
                        Dim CAS_FullScale_1_bit0 As Int32 = (vData(st + 5) And 1) + (vData(st + 5) And 2) + (vData(st + 5) And 4) + (vData(st + 5) And 8)
                        .IR_Hi_Point = CAS_FullScale_1_bit0

                        'for unit
                        Dim CAS_FullScale_1_bit3456 As Int32 = CInt(IIf((vData(st + 5) And 16) = 16, 1, 0) + IIf((vData(st + 5) And 32) = 32, 2, 0) + IIf((vData(st + 5) And 64) = 64, 4, 0) + IIf((vData(st + 5) And 128) = 128, 8, 0))
                        Select Case CAS_FullScale_1_bit3456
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

                        ' Example: bytes 03 E8 with IR_Hi_Point 1 give 1000 / 10 = 100.
                        .IR_Hi_FullScale = (vData(st + 1) * 256 + vData(st + 2)) / (10 ^ (.IR_Hi_Point))
                        .IR_Hi_Chg = (vData(st + 3) * 256 + vData(st + 4)) / (10 ^ (.IR_Hi_Point))
                        st = st + 6
                    End With
                Case Else
                    ' The unmatched byte is not consumed, and st is not read after this point.
                    GoTo FINISHW

            End Select

        End While

FINISHW:

        ' typ 1 gives the prefix "al" and Dcount 720, and typ 0 gives "iv". Any other typ leaves
        ' Names and Dcount unchanged and skips the folder step. The format "ddHHmmss" yields e.g.
        ' "al05143020_" plus the serial for day 5 at 14:30:20.
        If typ = 1 Then
            tmpGasBase.Dcount = 720
            tmpGasBase.Names = "al" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))

        ElseIf typ = 0 Then
            tmpGasBase.Names = "iv" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        Else
        End If

        If typ = 0 Or typ = 1 Then
            ' FolderID puts the second date byte first: bytes 3 and 24 give "24/03". SwitchRL is
            ' applied to it before it becomes part of the path.
            tmpGasBase.FolderID = d2 & "/" & d1
            ' The path is the main file name of DataLocation plus "_Trend", then the cleaned
            ' serial, then the converted FolderID. Directory.CreateDirectory also creates any
            ' missing parent folders.
            If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID)) Then
                Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID))
            End If
        End If

        ' Runs when any record of the 2 to 7 family was seen. It writes to fixed index 2 of
        ' GasLists, not the tmpGasLists filled above, and sets every threshold and statistic to
        ' -121.
        If b_temp Then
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
        ' No path returns False. Input that breaks the expected layout surfaces as an exception
        ' instead, for example from reading past the end of vData.
        Return True
    End Function

End Class
