' Compares two hex-encoded settings images byte by byte and builds a list of readable lines, one
' for each setting whose bytes differ. getChangeDataGW3 first decodes both strings into parallel
' byte arrays. It then walks a fixed layout: two 34-byte per-gas blocks, followed by shared
' settings at absolute offsets 68 up to 142. Each line is a label from g_ClsAppMessage, a tab, and
' the new value taken from the second image; the first image only decides whether a line is
' written. Results come back through a ByRef array and a ByRef count, which the caller must read
' together.
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decodes oDat (before) and dat (after) as strings of two-digit hex bytes, then appends a
    ''' "label, tab, new value" line to chgDat for each setting whose bytes differ. On return cnt is
    ''' the number of filled entries, at indices 0 to cnt - 1. When nothing differs, cnt is 0 but
    ''' chgDat still has one element holding Nothing, so callers should loop on cnt, not on the
    ''' array length.
    ''' </summary>
    Public Sub getChangeDataGW3(ByVal oDat As String, ByVal dat As String, ByRef chgDat() As String, ByRef cnt As Int32) '201210
        Dim i As Int32
        Dim j As Int32
        Dim k As Int32
        Dim sTColor As String = ""
        Dim fIdx As Int32
        Dim sdX As Int32
        ' The upper bound Len(dat) / 2 leaves one spare slot past the decoded bytes. Offsets up to
        ' 142 are read below, so dat needs at least 284 hex characters for every index to exist.
        ' Slots the decode loop never fills stay 0 in both arrays, so they never count as changed.
        Dim orgByte(Len(dat) / 2) As Byte
        Dim packedByte As String
        ' Runs parallel to orgByte: the same index in both arrays is the same setting, before and
        ' after.
        Dim chgDat_byte(Len(dat) / 2) As Byte
        '項目数を求める
        cnt = 0
        ' cnt serves here as the byte index during decoding and is reset to 0 before the output is
        ' built. The loop length follows oDat, and both strings are read at the same position j,
        ' so dat is expected to be at least as long as oDat.
        For j = 1 To Len(oDat) Step 2
            ' Each two-character pair is parsed as hexadecimal, so "3F" gives 63. CInt throws if a
            ' pair is not valid hex.
            orgByte(cnt) = CInt("&H" & Mid(oDat, j, 2))
            chgDat_byte(cnt) = CInt("&H" & Mid(dat, j, 2))

            cnt = cnt + 1
        Next j

        '配列の再定義
        cnt = 0
        ' Starts the output with a single empty slot. Each change below first grows the array with
        ' ReDim Preserve to cnt + 1 entries and then writes index cnt, so cnt is always the next
        ' free index.
        ReDim chgDat(cnt)
        ' i is the length of one gas block. gas1 occupies offsets 0–33 and gas2 offsets 34–67, so
        ' 2 * i = 68 is where the shared settings begin after the loop.
        i = 34
        '==== gas Format
        For k = 0 To 1
            ' Base offset of the current gas block: 0 for gas1 (k = 0) and 34 for gas2 (k = 1).
            ' Every field in the loop is addressed relative to it, and k + 1 is the gas number
            ' written into the label.
            fIdx = 0 + k * i
            ' Offset 0 of the block. Its line is the only one that starts with a star. Like
            ' SUBCOMB at offset 1, it uses fixed text rather than a message lookup.
            If orgByte(fIdx) <> chgDat_byte(fIdx) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "★ gas" & k + 1 & " COMB" & vbTab & chgDat_byte(fIdx)
                cnt = cnt + 1
            End If
            If orgByte(fIdx + 1) <> chgDat_byte(fIdx + 1) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & " SUBCOMB" & vbTab & chgDat_byte(fIdx + 1)
                cnt = cnt + 1
            End If

            ' Offset 2 is shown as eight binary digits. Dec2Bin's result is left-padded with zeros
            ' and only the rightmost eight characters are kept, so a byte of 5 appears as
            ' "00000101".
            If orgByte(fIdx + 2) <> chgDat_byte(fIdx + 2) Then
                ReDim Preserve chgDat(cnt)
                ' All block labels after the first two come from the message table and are
                ' prefixed with "gas1" or "gas2".
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_01") & vbTab & Strings.Right("00000000" & Dec2Bin(chgDat_byte(fIdx + 2)), 8)
                '                g_ClsAppMessage.GetMessage("ChangeDataGW3_01") 濃度計 入力線
                cnt = cnt + 1
            End If
            ' The low nibble of offset 2 sets the number of decimal places for the six alarm
            ' values that follow. It is read from the new image whether or not offset 2 changed,
            ' because those values need it either way. For example, byte 0x23 gives sdX = 3.
            sdX = chgDat_byte(fIdx + 2) And &HF
            ' Offsets 3–12 are compared as one ten-byte field through logStr. Any difference
            ' inside that range produces a single line carrying the whole new text.
            If logStr(orgByte, fIdx + 3, 10) <> logStr(chgDat_byte, fIdx + 3, 10) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_02") & vbTab & logStr(chgDat_byte, fIdx + 3, 10)
                '                g_ClsAppMessage.GetMessage("ChangeDataGW3_02") 濃度
                cnt = cnt + 1
            End If
            ' Offsets 13–14 hold a 16-bit value, high byte first; a change in either byte reports
            ' the pair. The three patterns DDDD, FEFE and FFFF are shown as literal text. Any
            ' other pair is combined as hi * 256 + lo (0x01, 0x2C gives 300), passed through
            ' code2ppm, divided by 10 ^ sdX and formatted by frm with sdX decimals.
            If orgByte(fIdx + 13) <> chgDat_byte(fIdx + 13) Or orgByte(fIdx + 14) <> chgDat_byte(fIdx + 14) Then
                If chgDat_byte(fIdx + 13) = &HDD And chgDat_byte(fIdx + 14) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 13) = &HFE And chgDat_byte(fIdx + 14) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 13) = &HFF And chgDat_byte(fIdx + 14) = &HFF Then
                    packedByte = "FFFF"
                Else
                    ' Example: with sdX = 1, if code2ppm returns 300, frm receives 300 / 10 = 30
                    ' and one decimal place.
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 13) * 256L + chgDat_byte(fIdx + 14)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_03") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_03") アラームLOWincrement
                cnt = cnt + 1
            End If
            ' Offsets 15–16 follow the same sentinel, scaling and decimal-place rules as 13–14,
            ' under message key 04.
            If orgByte(fIdx + 15) <> chgDat_byte(fIdx + 15) Or orgByte(fIdx + 16) <> chgDat_byte(fIdx + 16) Then
                If chgDat_byte(fIdx + 15) = &HDD And chgDat_byte(fIdx + 16) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 15) = &HFE And chgDat_byte(fIdx + 16) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 15) = &HFF And chgDat_byte(fIdx + 16) = &HFF Then
                    packedByte = "FFFF"
                Else
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 15) * 256L + chgDat_byte(fIdx + 16)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_04") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_04") アラームLOW ON
                cnt = cnt + 1
            End If
            ' Offsets 17–18 follow the same two-byte decoding as the pair above.
            If orgByte(fIdx + 17) <> chgDat_byte(fIdx + 17) Or orgByte(fIdx + 18) <> chgDat_byte(fIdx + 18) Then
                If chgDat_byte(fIdx + 17) = &HDD And chgDat_byte(fIdx + 18) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 17) = &HFE And chgDat_byte(fIdx + 18) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 17) = &HFF And chgDat_byte(fIdx + 18) = &HFF Then
                    packedByte = "FFFF"
                Else
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 17) * 256L + chgDat_byte(fIdx + 18)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_05") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_05") アラームHIincrement
                cnt = cnt + 1
            End If
            ' Offsets 19–20 use the same decoding, with the sdX taken from offset 2 of this block.
            If orgByte(fIdx + 19) <> chgDat_byte(fIdx + 19) Or orgByte(fIdx + 20) <> chgDat_byte(fIdx + 20) Then
                If chgDat_byte(fIdx + 19) = &HDD And chgDat_byte(fIdx + 20) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 19) = &HFE And chgDat_byte(fIdx + 20) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 19) = &HFF And chgDat_byte(fIdx + 20) = &HFF Then
                    packedByte = "FFFF"
                Else
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 19) * 256L + chgDat_byte(fIdx + 20)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_06") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_06") アラームHI ON 
                cnt = cnt + 1
            End If
            ' Offsets 21–22 use the same decoding.
            If orgByte(fIdx + 21) <> chgDat_byte(fIdx + 21) Or orgByte(fIdx + 22) <> chgDat_byte(fIdx + 22) Then
                If chgDat_byte(fIdx + 21) = &HDD And chgDat_byte(fIdx + 22) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 21) = &HFE And chgDat_byte(fIdx + 22) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 21) = &HFF And chgDat_byte(fIdx + 22) = &HFF Then
                    packedByte = "FFFF"
                Else
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 21) * 256L + chgDat_byte(fIdx + 22)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_07") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_07") アラームSTEL ON
                cnt = cnt + 1
            End If
            ' Offsets 23–24 are the last of the six two-byte alarm values decoded this way.
            If orgByte(fIdx + 23) <> chgDat_byte(fIdx + 23) Or orgByte(fIdx + 24) <> chgDat_byte(fIdx + 24) Then
                If chgDat_byte(fIdx + 23) = &HDD And chgDat_byte(fIdx + 24) = &HDD Then
                    packedByte = "DDDD"
                ElseIf chgDat_byte(fIdx + 23) = &HFE And chgDat_byte(fIdx + 24) = &HFE Then
                    packedByte = "FEFE"
                ElseIf chgDat_byte(fIdx + 23) = &HFF And chgDat_byte(fIdx + 24) = &HFF Then
                    packedByte = "FFFF"
                Else
                    packedByte = frm(mdlCalibrationStation.g_ClsOther.code2ppm(chgDat_byte(fIdx + 23) * 256L + chgDat_byte(fIdx + 24)) / 10 ^ sdX, sdX)
                End If

                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_08") & vbTab & packedByte
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_08") アラームTWA ON
                cnt = cnt + 1
            End If
            ' Offset 25 is shown as a letter by adding the byte to character code 65, so 0 gives
            ' "A", 1 gives "B" and 2 gives "C".
            If orgByte(fIdx + 25) <> chgDat_byte(fIdx + 25) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_09") & vbTab & Chr(65 + chgDat_byte(fIdx + 25))
                '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_09") アラームレベル
                cnt = cnt + 1
            End If

            ' Offsets 26–28 are treated as one three-part value. If any of the three bytes
            ' differs, all three are reported, joined with "/" and without zero padding, so 1, 2,
            ' 3 becomes "1/2/3".
            If orgByte(fIdx + 26) <> chgDat_byte(fIdx + 26) Or orgByte(fIdx + 27) <> chgDat_byte(fIdx + 27) Or orgByte(fIdx + 28) <> chgDat_byte(fIdx + 28) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_10") & vbTab _
                            & chgDat_byte(fIdx + 26) & "/" _
                            & chgDat_byte(fIdx + 27) & "/" _
                            & chgDat_byte(fIdx + 28)
                cnt = cnt + 1
            End If
            ' Offsets 29–31 use the same three-part, slash-joined form.
            If orgByte(fIdx + 29) <> chgDat_byte(fIdx + 29) Or orgByte(fIdx + 30) <> chgDat_byte(fIdx + 30) Or orgByte(fIdx + 31) <> chgDat_byte(fIdx + 31) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_11") & vbTab _
                            & chgDat_byte(fIdx + 29) & "/" _
                            & chgDat_byte(fIdx + 30) & "/" _
                            & chgDat_byte(fIdx + 31)
                '                g_ClsAppMessage.GetMessage("ChangeDataGW3_11") 最終校正日付
                cnt = cnt + 1
            End If
            ' Offsets 32 and 33 are flags. Only a value of exactly 1 shows ON; any other value,
            ' not just 0, shows OFF. The same 1-versus-rest rule applies to every ON/OFF field
            ' later in the method.
            If orgByte(fIdx + 32) <> chgDat_byte(fIdx + 32) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_12") & vbTab & IIf(chgDat_byte(fIdx + 32) = 1, "ON", "OFF")
                '                g_ClsAppMessage.GetMessage("ChangeDataGW3_12")  COMB1 編集
                cnt = cnt + 1
            End If
            If orgByte(fIdx + 33) <> chgDat_byte(fIdx + 33) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & k + 1 & mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_13") & vbTab & IIf(chgDat_byte(fIdx + 33) = 1, "ON", "OFF")
                '                g_ClsAppMessage.GetMessage("ChangeDataGW3_13") SUBCOMB1 編集
                cnt = cnt + 1
            End If
        Next k
        '==========================
        fIdx = 2 * i
        ' At this point fIdx is 68, the first byte after both gas blocks. Offsets 68–77 are again
        ' compared as one ten-byte logStr field.
        If logStr(orgByte, fIdx, 10) <> logStr(chgDat_byte, fIdx, 10) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_14") & vbTab & logStr(chgDat_byte, fIdx, 10)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_14") COMB用濃度計 入力線
            cnt = cnt + 1
        End If

        ' Offset 78: 0 selects message 16 and any other value selects message 17. IIf evaluates
        ' both branches, so both messages are fetched every time this line runs.
        If orgByte(fIdx + 10) <> chgDat_byte(fIdx + 10) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_15") & vbTab & IIf(chgDat_byte(fIdx + 10) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_16"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_17"))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_15") mV LOG    g_ClsAppMessage.GetMessage("ChangeDataGW3_16") OFF    g_ClsAppMessage.GetMessage("ChangeDataGW3_17") ON
            cnt = cnt + 1
        End If

        ' The high and low bytes of this count sit at fIdx plus LVM_HISTORY_ID_COL and fIdx plus
        ' LVM_HISTORY_LOGNO_COL, so their positions depend on those constants. The value is hi *
        ' 256 + lo shown as four digits: 0x00, 0x2A gives "0042", and a value above 9999 keeps
        ' only its last four digits, so 10000 gives "0000".
        If orgByte(fIdx + LVM_HISTORY_ID_COL) <> chgDat_byte(fIdx + LVM_HISTORY_ID_COL) Or orgByte(fIdx + LVM_HISTORY_LOGNO_COL) <> chgDat_byte(fIdx + LVM_HISTORY_LOGNO_COL) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_18") & vbTab & Strings.Right("0000" & (chgDat_byte(fIdx + LVM_HISTORY_ID_COL) * 256L + chgDat_byte(fIdx + LVM_HISTORY_LOGNO_COL)), 4)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_18") レコード数
            cnt = cnt + 1
        End If

        ' Moving fIdx to 65 makes the next check read absolute offset 81 (65 + 16). Each later
        ' move, to 64, 59 and 58, works the same way, so the remaining settings cover offsets 81,
        ' 82–95, 96–117 and 118–142 with no gaps.
        fIdx = fIdx - 3
        If orgByte(fIdx + 16) <> chgDat_byte(fIdx + 16) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 81; ON only when the byte is 1.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_19") & vbTab & IIf(chgDat_byte(fIdx + 16) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_19") COMB2 編集
            cnt = cnt + 1
        End If

        ' With fIdx at 64, the checks from here through the alarm volume read absolute offsets
        ' 82–95.
        fIdx = fIdx - 1
        If orgByte(fIdx + 18) <> chgDat_byte(fIdx + 18) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 82, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_20") & vbTab & IIf(chgDat_byte(fIdx + 18) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_20") ROCWaring 使用
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 19) <> chgDat_byte(fIdx + 19) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 83 selects the colour-scheme name. Only 0, 1 and 2 are mapped. Any other
            ' value leaves sTColor at its initial empty string, because this is the first place it
            ' is assigned.
            Select Case chgDat_byte(fIdx + 19)
                Case 0
                    sTColor = "TELRIDEX"
                Case 1
                    sTColor = "IEC"
                Case 2
                    sTColor = "USA"
            End Select
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_21") & vbTab & sTColor
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_21") 使用ガスカラー方式
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 20) <> chgDat_byte(fIdx + 20) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 84, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_22") & vbTab & IIf(chgDat_byte(fIdx + 20) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_22") 色差 編集
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 21) <> chgDat_byte(fIdx + 21) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 85 is shown as its plain decimal byte value.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_23") & vbTab & chgDat_byte(fIdx + 21)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_23") 時計設定
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 22) <> chgDat_byte(fIdx + 22) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 86, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_24") & vbTab & IIf(chgDat_byte(fIdx + 22) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_24") 濃度LOG 使用
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 23) <> chgDat_byte(fIdx + 23) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 87 is shown as a plain decimal byte value.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_25") & vbTab & chgDat_byte(fIdx + 23)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_25") 濃度LOG間隔
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 24) <> chgDat_byte(fIdx + 24) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 88: 1 selects message 27 and any other value selects message 28. Both
            ' messages are fetched because IIf evaluates both branches.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_26") & vbTab & IIf(chgDat_byte(fIdx + 24) = 1, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_27"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_28")) '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_26")  濃度LOGタイプ
            ' g_ClsAppMessage.GetMessage("ChangeDataGW3_27") PLUS   g_ClsAppMessage.GetMessage("ChangeDataGW3_28") MINUS
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 25) <> chgDat_byte(fIdx + 25) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 89: 1 selects message 30 and any other value shows the fixed text TWA.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_29") & vbTab & IIf(chgDat_byte(fIdx + 25) = 1, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_30"), "TWA")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_29")  濃度表示
            ' g_ClsAppMessage.GetMessage("ChangeDataGW3_30")  GAS  TWA
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 26) <> chgDat_byte(fIdx + 26) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 90, 91 and 92 are three separate ON/OFF flags, each reported on its own
            ' line.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_31") & vbTab & IIf(chgDat_byte(fIdx + 26) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_31")  gas1　表示
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 27) <> chgDat_byte(fIdx + 27) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_32") & vbTab & IIf(chgDat_byte(fIdx + 27) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_32")  gas2　表示
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 28) <> chgDat_byte(fIdx + 28) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_33") & vbTab & IIf(chgDat_byte(fIdx + 28) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_33")  COMB 表示
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 29) <> chgDat_byte(fIdx + 29) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 93: 1 shows HI and any other value shows LOW.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_34") & vbTab & IIf(chgDat_byte(fIdx + 29) = 1, "HI", "LOW")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_34")  ALM表示レ ベ ル
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 30) <> chgDat_byte(fIdx + 30) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 94 maps 0–3 to OFF, LED, BUZZER and LED+BUZZER. sTColor is shared with the
            ' colour-scheme check above. A value outside 0–3 therefore leaves either the empty
            ' string or the scheme name written earlier in the same call.
            Select Case chgDat_byte(fIdx + 30)
                Case 0
                    sTColor = "OFF"
                Case 1
                    sTColor = "LED"
                Case 2
                    sTColor = "BUZZER"
                Case 3
                    sTColor = "LED+BUZZER"
            End Select
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_35") & vbTab & sTColor
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_35")  ALM発報方式
            cnt = cnt + 1
        End If
        ' Offset 95 is shown as a plain decimal byte value.
        If orgByte(fIdx + 31) <> chgDat_byte(fIdx + 31) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_36") & vbTab & chgDat_byte(fIdx + 31)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_36")  アラーム音量
            cnt = cnt + 1
        End If

        ' fIdx moves to 59 so that fIdx + 37 lands on 96, right after offset 95. The checks
        ' through fIdx + 58 cover absolute offsets 96–117.
        fIdx = fIdx - 5
        If orgByte(fIdx + 37) <> chgDat_byte(fIdx + 37) Or orgByte(fIdx + 38) <> chgDat_byte(fIdx + 38) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 96–97 form a 16-bit value, high byte first, shown without padding, so 0x01,
            ' 0x00 gives 256.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_37") & vbTab & chgDat_byte(fIdx + 37) * 256L + chgDat_byte(fIdx + 38)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_37")  ROC WARING間隔 gas
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 39) <> chgDat_byte(fIdx + 39) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 98, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_38") & vbTab & IIf(chgDat_byte(fIdx + 39) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_38") TWA 表示
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 40) <> chgDat_byte(fIdx + 40) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 99 selects one of three messages: 0 gives 40, 1 gives 41, and any other value
            ' gives 42. The nested IIf evaluates every argument, so all three messages are fetched
            ' whatever the byte holds.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_39") & vbTab & IIf(chgDat_byte(fIdx + 40) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_40"), IIf(chgDat_byte(fIdx + 40) = 1, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_41"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_42")))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_39") 濃度LOG測定モード  g_ClsAppMessage.GetMessage("ChangeDataGW3_40") Peak    g_ClsAppMessage.GetMessage("ChangeDataGW3_41") Avg  g_ClsAppMessage.GetMessage("ChangeDataGW3_42") Point
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 41) <> chgDat_byte(fIdx + 41) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 100: 0 selects message 44 and any other value selects message 45.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_43") & vbTab & IIf(chgDat_byte(fIdx + 41) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_44"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_45"))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_43") GAS/COMB 選択  g_ClsAppMessage.GetMessage("ChangeDataGW3_44") none    g_ClsAppMessage.GetMessage("ChangeDataGW3_45") all
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 42) <> chgDat_byte(fIdx + 42) Or orgByte(fIdx + 43) <> chgDat_byte(fIdx + 43) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 101–102 form an unpadded 16-bit value, high byte first.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_46") & vbTab & chgDat_byte(fIdx + 42) * 256L + chgDat_byte(fIdx + 43)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_46") 積算時間  gas
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 44) <> chgDat_byte(fIdx + 44) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 103, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_47") & vbTab & IIf(chgDat_byte(fIdx + 44) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_47")  PreAlarm 使用
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 45) <> chgDat_byte(fIdx + 45) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 104: 0, 1 and any other value select messages 48_1, 48_2 and 48_3. All three
            ' are fetched because of the nested IIf.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_48") & vbTab & IIf(chgDat_byte(fIdx + 45) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_48_1"), IIf(chgDat_byte(fIdx + 45) = 1, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_48_2"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_48_3")))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_48")  PreAlarmサウンドタイプ  g_ClsAppMessage.GetMessage("ChangeDataGW3_48_1") OFF  g_ClsAppMessage.GetMessage("ChangeDataGW3_48_2") Cont   g_ClsAppMessage.GetMessage("ChangeDataGW3_48_3") Intermittently
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 46) <> chgDat_byte(fIdx + 46) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 105: 0 selects message 49_1 and any other value selects message 49_2.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_49") & vbTab & IIf(chgDat_byte(fIdx + 46) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_49_1"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_49_2"))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_49")  ピークリセット    g_ClsAppMessage.GetMessage("ChangeDataGW3_49_1") MANUAL  g_ClsAppMessage.GetMessage("ChangeDataGW3_49_2") AUTO
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 47) <> chgDat_byte(fIdx + 47) Or orgByte(fIdx + 48) <> chgDat_byte(fIdx + 48) Or orgByte(fIdx + 49) <> chgDat_byte(fIdx + 49) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 106–108 are reported together as a slash-joined, unpadded three-part value.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_50") & vbTab _
                        & chgDat_byte(fIdx + 47) & "/" _
                        & chgDat_byte(fIdx + 48) & "/" _
                        & chgDat_byte(fIdx + 49)
            '                g_ClsAppMessage.GetMessage("ChangeDataGW3_50")  校正依頼
            cnt = cnt + 1
        End If


        If orgByte(fIdx + 50) <> chgDat_byte(fIdx + 50) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 109, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_51") & vbTab & IIf(chgDat_byte(fIdx + 50) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_51")  自動ゼロ
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 51) <> chgDat_byte(fIdx + 51) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 110: 0, 1 and any other value select messages 51_1, 51_2 and 51_3, while the
            ' label itself comes from key 52.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_52") & vbTab & IIf(chgDat_byte(fIdx + 51) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_51_1"), IIf(chgDat_byte(fIdx + 51) = 1, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_51_2"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_51_3")))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_52")  DCセンサタイプ  g_ClsAppMessage.GetMessage("ChangeDataGW3_51_1") NORMAL  g_ClsAppMessage.GetMessage("ChangeDataGW3_51_2") Type1   g_ClsAppMessage.GetMessage("ChangeDataGW3_51_3") Type2
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 52) <> chgDat_byte(fIdx + 52) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 111: 0 selects message 54 and any other value selects message 55.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_53") & vbTab & IIf(chgDat_byte(fIdx + 52) = 0, mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_54"), mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_55"))
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_53")  サンプリング  g_ClsAppMessage.GetMessage("ChangeDataGW3_54") Continu   g_ClsAppMessage.GetMessage("ChangeDataGW3_55") Batch
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 53) <> chgDat_byte(fIdx + 53) Or orgByte(fIdx + 54) <> chgDat_byte(fIdx + 54) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 112–113 form an unpadded 16-bit value, high byte first.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_56") & vbTab & chgDat_byte(fIdx + 53) * 256L + chgDat_byte(fIdx + 54)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_56")  濃度表示間隔・ ・BATCHサンプリング] 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 55) <> chgDat_byte(fIdx + 55) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 114, 115 and 116, in this check and the next two, are each shown as a plain
            ' decimal byte.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_57") & vbTab & chgDat_byte(fIdx + 55)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_57")  測定時間
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 56) <> chgDat_byte(fIdx + 56) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_58") & vbTab & chgDat_byte(fIdx + 56)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_58")  ポンプON間隔
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 57) <> chgDat_byte(fIdx + 57) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_59") & vbTab & chgDat_byte(fIdx + 57)
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_59")  最小表示濃度
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 58) <> chgDat_byte(fIdx + 58) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 117, an ON/OFF flag and the last byte reached with fIdx at 59.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_60") & vbTab & IIf(chgDat_byte(fIdx + 58) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_60")  GF/GFC 設定 gas1 
            cnt = cnt + 1
        End If

        ' fIdx moves to 58 so that fIdx + 60 is 118, right after 117. The remaining checks run up
        ' to absolute offset 142, the highest index read in the method.
        fIdx = fIdx - 1
        If orgByte(fIdx + 60) <> chgDat_byte(fIdx + 60) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 118–127 are ten one-byte flags, one per check through fIdx + 69. Each is
            ' reported on its own line using the rule that only 1 means ON.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_61") & vbTab & IIf(chgDat_byte(fIdx + 60) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_61")  SC/SCP 設定 gas1 
            cnt = cnt + 1
        End If


        If orgByte(fIdx + 61) <> chgDat_byte(fIdx + 61) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_62") & vbTab & IIf(chgDat_byte(fIdx + 61) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_62")  HEX 設定 gas2 
            cnt = cnt + 1
        End If


        If orgByte(fIdx + 62) <> chgDat_byte(fIdx + 62) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_63") & vbTab & IIf(chgDat_byte(fIdx + 62) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_63")  SC/SCP 設定 gas2 
            cnt = cnt + 1
        End If


        If orgByte(fIdx + 63) <> chgDat_byte(fIdx + 63) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_64") & vbTab & IIf(chgDat_byte(fIdx + 63) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_64")  FID 設定 gas2 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 64) <> chgDat_byte(fIdx + 64) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_65") & vbTab & IIf(chgDat_byte(fIdx + 64) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_65")  SC/SCP 設定 gas3 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 65) <> chgDat_byte(fIdx + 65) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_66") & vbTab & IIf(chgDat_byte(fIdx + 65) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_66")  HEX 設定 gas3 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 66) <> chgDat_byte(fIdx + 66) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_67") & vbTab & IIf(chgDat_byte(fIdx + 66) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_67")  SC/SCP 設定 gas4 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 67) <> chgDat_byte(fIdx + 67) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_68") & vbTab & IIf(chgDat_byte(fIdx + 67) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_68")  HEX 設定 gas4 
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 68) <> chgDat_byte(fIdx + 68) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_69") & vbTab & IIf(chgDat_byte(fIdx + 68) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_69")  LEED 設定 gas5
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 69) <> chgDat_byte(fIdx + 69) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_70") & vbTab & IIf(chgDat_byte(fIdx + 69) = 1, "ON", "OFF")
            '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_70")  LEED 設定 gas6
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 70) <> chgDat_byte(fIdx + 70) Or orgByte(fIdx + 71) <> chgDat_byte(fIdx + 71) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 128–129 are combined high byte first and shown as four digits, using the
            ' same pad-and-trim rule as the record count.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_71") & vbTab & Strings.Right("0000" & (chgDat_byte(fIdx + 70) * 256L + chgDat_byte(fIdx + 71)), 4)
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_71") ポンプ流量
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 72) <> chgDat_byte(fIdx + 72) Or orgByte(fIdx + 73) <> chgDat_byte(fIdx + 73) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 130–131 use the same four-digit form.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_72") & vbTab & Strings.Right("0000" & (chgDat_byte(fIdx + 72) * 256L + chgDat_byte(fIdx + 73)), 4)
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_72") ピーク開始時間
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 74) <> chgDat_byte(fIdx + 74) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 132, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_73") & vbTab & IIf(chgDat_byte(fIdx + 74) = 1, "ON", "OFF")
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_73") ARV 表示
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 75) <> chgDat_byte(fIdx + 75) Or orgByte(fIdx + 76) <> chgDat_byte(fIdx + 76) Then
            ReDim Preserve chgDat(cnt)
            ' Offsets 133–134 form an unpadded 16-bit value, high byte first.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_74") & vbTab & chgDat_byte(fIdx + 75) * 256L + chgDat_byte(fIdx + 76)
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_74") PEAK間隔・ ・BATCHｻﾝﾌﾟﾘﾝｸﾞ
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 77) <> chgDat_byte(fIdx + 77) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 135, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_75") & vbTab & IIf(chgDat_byte(fIdx + 77) = 1, "ON", "OFF")
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_75") HOLD GAS
            cnt = cnt + 1
        End If
        If orgByte(fIdx + 78) <> chgDat_byte(fIdx + 78) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 136 is shown as a plain decimal byte value.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_76") & vbTab & chgDat_byte(fIdx + 78) '                 g_ClsAppMessage.GetMessage("ChangeDataGW3_76")  HOLD AREA
            cnt = cnt + 1
        End If

        If orgByte(fIdx + 79) <> chgDat_byte(fIdx + 79) Then
            ReDim Preserve chgDat(cnt)
            ' Offset 137, an ON/OFF flag.
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_77") & vbTab & IIf(chgDat_byte(fIdx + 79) = 1, "ON", "OFF")
            '                  g_ClsAppMessage.GetMessage("ChangeDataGW3_77") VENT間のALM マスク
            cnt = cnt + 1
        End If
        ' Offsets 138–142 are reported together when any of them differs, written as "a/b/c d:e"
        ' without zero padding. For example, bytes 1, 2, 3, 4, 5 give "1/2/3 4:5".
        If orgByte(fIdx + 80) <> chgDat_byte(fIdx + 80) Or orgByte(fIdx + 81) <> chgDat_byte(fIdx + 81) Or orgByte(fIdx + 82) <> chgDat_byte(fIdx + 82) _
            Or orgByte(fIdx + 83) <> chgDat_byte(fIdx + 83) Or orgByte(fIdx + 84) <> chgDat_byte(fIdx + 84) Then
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = mdlCalibrationStation.g_ClsAppMessage.GetMessage("ChangeDataGW3_78") & vbTab _
                        & chgDat_byte(fIdx + 80) & "/" _
                        & chgDat_byte(fIdx + 81) & "/" _
                        & chgDat_byte(fIdx + 82) & " " _
                        & chgDat_byte(fIdx + 83) & ":" _
                        & chgDat_byte(fIdx + 84)
            '                g_ClsAppMessage.GetMessage("ChangeDataGW3_78")  校正依頼 EXCEED DATE & TIME
            cnt = cnt + 1
        End If

    End Sub

End Class
