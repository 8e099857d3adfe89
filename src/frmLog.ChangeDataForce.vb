' Compares two hex-encoded snapshots of a device's settings byte by byte and builds a list of
' readable lines for each setting that differs, showing the new value. The strings are first
' decoded into two byte arrays. The first 136 bytes form four 34-byte per-gas blocks, read at the
' same offsets inside a loop. From byte 136 onward is one shared block of single settings. Each
' line is "label<Tab>value", and lines are appended to the ByRef array in byte order while cnt
' counts them, so callers must read entries 0 to cnt-1.
Option Strict Off
Option Explicit On

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' oDat is the old snapshot and dat the new one, two hex characters per byte. On return chgDat
    ''' holds cnt change lines and cnt is their count. The highest byte read is 136 + 77 = 213, so
    ''' both strings need at least 214 bytes (428 hex characters) for every comparison to see
    ''' decoded data.
    ''' </summary>
    Public Sub getChangeDataForce(ByVal oDat As String, ByVal dat As String, ByRef chgDat() As String, ByRef cnt As Integer)
        Dim j, i As Integer
        ' ss holds the label text chosen by the two Select Case blocks at shared offsets 19 and
        ' 30.
        Dim ss As String = ""

        ' The upper bound is half the length of dat, so 428 characters give indexes 0 to 214. Both
        ' d1 and d2 are sized from dat, not from oDat.
        Dim d1(CInt(Len(dat) / 2)) As Byte
        ' tmp is the decimal-place count for each gas block, and ii is the base offset of the
        ' block being compared.
        Dim tmp, ii As Integer
        Dim tmpStr As String
        Dim d2(CInt(Len(dat) / 2)) As Byte

        ' cnt first serves as the write index for the decoded bytes. It is reset below before it
        ' is reused as the change count.
        cnt = 0
        ' Each pass consumes one two-character hex pair from the same position in both strings. An
        ' empty oDat skips the loop, which leaves d1 and d2 all zero.
        For i = 1 To Len(oDat) Step 2
            ' CInt("&H" & pair) parses the pair as hexadecimal, so "1F" gives 31. With Option
            ' Strict Off, the Integer is narrowed into the Byte element without a cast.
            d1(cnt) = CInt("&H" & Mid(oDat, i, 2))
            d2(cnt) = CInt("&H" & Mid(dat, i, 2))
            cnt = cnt + 1
        Next

        ' Resetting cnt turns it from a byte index into the number of change lines written so far.
        cnt = 0
        ' ReDim replaces whatever array the caller passed with a single empty slot. With no
        ' differences, chgDat still has one element while cnt is 0.
        ReDim chgDat(cnt)

        ' 34 is the stride of one gas block, so the blocks start at 0, 34, 68 and 102.
        j = 34
        For i = 0 To 3
            ' For gas 3 (i = 2), ii = 68, so its offsets 0 to 33 map to bytes 68 to 101.
            ii = (0 + (i * j))

            ' Offset 0 of each block is the only per-gas entry whose line starts with the ★
            ' marker.
            If d1(ii + 0) <> d2(ii + 0) Then '← gas11COMB
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "★ gas" & (i + 1) & " COMB" & vbTab & d2(ii + 0)
                cnt = cnt + 1
            End If

            ' Offset 1 is reported as its plain decimal byte value.
            If d1(ii + 1) <> d2(ii + 1) Then '← gas11SUBCOMB
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & " SUBCOMB" & vbTab & d2(ii + 1)
                cnt = cnt + 1
            End If

            If d1(ii + 2) <> d2(ii + 2) Then '← gas11ATMOSPHERE
                ReDim Preserve chgDat(cnt)
                ' Offset 2 is shown as bits. The Dec2Bin result is left-padded with zeros and cut
                ' to its last 8 characters, so a result of "101" prints as "00000101".
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce01") & vbTab & Microsoft.VisualBasic.Right("00000000" & Dec2Bin(d2(ii + 2)), 8)
                cnt = cnt + 1
            End If

            ' The low nibble of the new offset-2 byte sets the decimal places used by all six
            ' 16-bit values below. For example, 0x23 gives tmp = 3, so each value is divided by
            ' 1000 and passed to frm with 3. tmp is taken from d2 even when byte 2 itself did not
            ' change.
            tmp = d2(ii + 2) And &HF '下位4bit
            ' Offsets 3 to 12 are compared as a whole. logStr renders a 10-byte span of each
            ' array, and a single differing byte is enough to report the new span.
            If logStr(d1, ii + 3, 10) <> logStr(d2, ii + 3, 10) Then '← gas11単位
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce02") & vbTab & logStr(d2, ii + 3, 10)
                cnt = cnt + 1
            End If

            ' Each of the six two-byte settings is big-endian, and a change in either byte
            ' produces one line. The same decoding repeats for offset pairs 13-14, 15-16, 17-18,
            ' 19-20, 21-22 and 23-24, each with its own message key.
            If d1(ii + 13) <> d2(ii + 13) Or d1(ii + 14) <> d2(ii + 14) Then '← gas11ゼロ校正デフォルト値
                ' The three special patterns DDDD, FEFE and FFFF are printed literally instead of
                ' being converted. Both bytes must match the pattern, so 0xDD 0xFE falls through
                ' to the numeric branch.
                If d2(ii + 13) = &HDD And d2(ii + 14) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 13) = &HFE And d2(ii + 14) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 13) = &HFF And d2(ii + 14) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    ' The high byte times 256 plus the low byte gives a code from 0 to 65535. For
                    ' example, 0x01 0x2C gives 300, which goes through code2ppm, is divided by
                    ' 10^tmp, and is formatted with tmp decimal places.
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 13) * 256) + d2(ii + 14)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce03") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offsets 15-16 are decoded exactly as 13-14, with the sentinels checked first and
            ' then scaled by the same tmp.
            If d1(ii + 15) <> d2(ii + 15) Or d1(ii + 16) <> d2(ii + 16) Then '← gas11ゼロ校正工場デフォルト値
                If d2(ii + 15) = &HDD And d2(ii + 16) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 15) = &HFE And d2(ii + 16) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 15) = &HFF And d2(ii + 16) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 15) * 256) + d2(ii + 16)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce04") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offsets 17-18 use the same sentinel and scaling rules.
            If d1(ii + 17) <> d2(ii + 17) Or d1(ii + 18) <> d2(ii + 18) Then '← gas11スパン校正デフォルト値
                If d2(ii + 17) = &HDD And d2(ii + 18) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 17) = &HFE And d2(ii + 18) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 17) = &HFF And d2(ii + 18) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 17) * 256) + d2(ii + 18)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce05") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offsets 19-20 use the same sentinel and scaling rules.
            If d1(ii + 19) <> d2(ii + 19) Or d1(ii + 20) <> d2(ii + 20) Then '← gas11スパン校正工場デフォルト値
                If d2(ii + 19) = &HDD And d2(ii + 20) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 19) = &HFE And d2(ii + 20) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 19) = &HFF And d2(ii + 20) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 19) * 256) + d2(ii + 20)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce06") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offsets 21-22 use the same sentinel and scaling rules.
            If d1(ii + 21) <> d2(ii + 21) Or d1(ii + 22) <> d2(ii + 22) Then '← gas11AL1
                If d2(ii + 21) = &HDD And d2(ii + 22) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 21) = &HFE And d2(ii + 22) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 21) = &HFF And d2(ii + 22) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 21) * 256) + d2(ii + 22)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce07") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offsets 23-24 are the last two-byte pair in the block to get sentinel handling.
            If d1(ii + 23) <> d2(ii + 23) Or d1(ii + 24) <> d2(ii + 24) Then '← gas11AL2
                If d2(ii + 23) = &HDD And d2(ii + 24) = &HDD Then
                    tmpStr = "DDDD"
                ElseIf d2(ii + 23) = &HFE And d2(ii + 24) = &HFE Then
                    tmpStr = "FEFE"
                ElseIf d2(ii + 23) = &HFF And d2(ii + 24) = &HFF Then
                    tmpStr = "FFFF"
                Else
                    tmpStr = frm(g_ClsOther.code2ppm((d2(ii + 23) * 256) + d2(ii + 24)) / (10 ^ tmp), tmp)
                End If
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce08") & vbTab & tmpStr
                cnt = cnt + 1
            End If

            ' Offset 25 is reported as a letter instead of a number.
            If d1(ii + 25) <> d2(ii + 25) Then '← gas11strNG
                ReDim Preserve chgDat(cnt)
                ' Adding 65 maps 0 to "A", 1 to "B" and 2 to "C".
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce09") & vbTab & Chr(65 + d2(ii + 25))
                cnt = cnt + 1
            End If

            ' Offsets 26 to 28 form one three-part value. A change in any of the three bytes
            ' reports all three, joined with "/" in byte order and without zero padding, so 24, 3,
            ' 15 prints as "24/3/15".
            If d1(ii + 26) <> d2(ii + 26) Or d1(ii + 27) <> d2(ii + 27) Or d1(ii + 28) <> d2(ii + 28) Then '← gas11dateNG
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce10") & vbTab & d2(ii + 26) & "/" & d2(ii + 27) & "/" & d2(ii + 28)
                cnt = cnt + 1
            End If

            ' Offsets 29 to 31 are a second three-part value, formatted the same way under its own
            ' message key.
            If d1(ii + 29) <> d2(ii + 29) Or d1(ii + 30) <> d2(ii + 30) Or d1(ii + 31) <> d2(ii + 31) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce10_1") & vbTab & d2(ii + 29) & "/" & d2(ii + 30) & "/" & d2(ii + 31)
                cnt = cnt + 1
            End If

            ' Only the value 1 prints ON, and any other byte, such as 2, prints OFF. The same rule
            ' applies to every ON/OFF line below.
            If d1(ii + 32) <> d2(ii + 32) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce10_2") & vbTab & IIf(d2(ii + 32) = 1, "ON", "OFF")
                cnt = cnt + 1
            End If

            If d1(ii + 33) <> d2(ii + 33) Then
                ReDim Preserve chgDat(cnt)
                chgDat(cnt) = "gas" & (i + 1) & g_ClsAppMessage.GetMessage("ChangeDataForce11") & vbTab & IIf(d2(ii + 33) = 1, "ON", "OFF")
                cnt = cnt + 1
            End If

        Next

        ' The shared block starts right after the four gas blocks, at 4 × 34 = 136. All later
        ' offsets are relative to this base.
        ii = (4 * j)

        ' The first 10 bytes of the shared block are compared through logStr, just as the per-gas
        ' span at offsets 3 to 12 is.
        If logStr(d1, ii, 10) <> logStr(d2, ii, 10) Then '← const_user
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce12") & vbTab & logStr(d2, ii, 10)
            cnt = cnt + 1
        End If

        ' Offset 10 picks between two messages: 0 selects ChangeDataForce14 and any other value
        ' selects ChangeDataForce15.
        If d1(ii + 10) <> d2(ii + 10) Then '← const_origin
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce13") & vbTab & IIf(d2(ii + 10) = 0, g_ClsAppMessage.GetMessage("ChangeDataForce14"), g_ClsAppMessage.GetMessage("ChangeDataForce15"))
            cnt = cnt + 1
        End If

        ' These two byte offsets come from the LVM_HISTORY_ID_COL and LVM_HISTORY_LOGNO_COL
        ' constants rather than literals. The byte at the first is the high byte and the byte at
        ' the second is the low byte.
        If d1(ii + LVM_HISTORY_ID_COL) <> d2(ii + LVM_HISTORY_ID_COL) Or d1(ii + LVM_HISTORY_LOGNO_COL) <> d2(ii + LVM_HISTORY_LOGNO_COL) Then '← const_id_lognum
            ReDim Preserve chgDat(cnt)
            ' The 16-bit value is padded to four digits, so bytes 0x01 0x02 give 258, which prints
            ' as "0258".
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce16") & vbTab & Microsoft.VisualBasic.Right("0000" & CStr((d2(ii + LVM_HISTORY_ID_COL) * 256) + d2(ii + LVM_HISTORY_LOGNO_COL)), 4)
            cnt = cnt + 1
        End If

        If d1(ii + 13) <> d2(ii + 13) Then '← const_msg_id
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce16_1") & vbTab & IIf(d2(ii + 13) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        ' Offset 14 selects the date order: 0 is Day/Month/Year, 1 is Month/Day/Year, and any
        ' other value is Year/Month/Day.
        If d1(ii + 14) <> d2(ii + 14) Then '← const_dateform
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce17") & vbTab & IIf(d2(ii + 14) = 0, "Day/Month/Year", IIf(d2(ii + 14) = 1, "Month/Day/Year", "Year/Month/Day"))
            cnt = cnt + 1
        End If

        If d1(ii + 15) <> d2(ii + 15) Then '← const_AP_mask
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce18") & vbTab & IIf(d2(ii + 15) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 16) <> d2(ii + 16) Then '← const_IR_mask
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce19") & vbTab & IIf(d2(ii + 16) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        ' Offsets 17, 21, 23, 31, 35 and 55 to 57 report the raw decimal byte instead of a mapped
        ' label.
        If d1(ii + 17) <> d2(ii + 17) Then '← const_AGA
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce20") & vbTab & d2(ii + 17)
            cnt = cnt + 1
        End If

        If d1(ii + 18) <> d2(ii + 18) Then '← const_slange
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce21") & vbTab & IIf(d2(ii + 18) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 19) <> d2(ii + 19) Then '← const_slang_bank
            ReDim Preserve chgDat(cnt)
            ' Values 0, 1 and 2 each map to one named option, and the result goes into ss before
            ' the line is built.
            Select Case d2(ii + 19)
                Case 0
                    ss = "TELRIDEX"
                Case 1
                    ss = "IEC"
                Case 2
                    ss = "USA"
            End Select
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce22") & vbTab & ss
            cnt = cnt + 1
        End If

        If d1(ii + 20) <> d2(ii + 20) Then '← const_sound
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce23") & vbTab & IIf(d2(ii + 20) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 21) <> d2(ii + 21) Then '← const_tav
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce24") & vbTab & d2(ii + 21)
            cnt = cnt + 1
        End If

        If d1(ii + 22) <> d2(ii + 22) Then '← const_buzzer
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce25") & vbTab & IIf(d2(ii + 22) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 23) <> d2(ii + 23) Then '← const_qav
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce26") & vbTab & d2(ii + 23)
            cnt = cnt + 1
        End If

        ' Offset 24 picks ChangeDataForce28 for 1 and ChangeDataForce29 for anything else.
        If d1(ii + 24) <> d2(ii + 24) Then '← const_lifetime
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce27") & vbTab & IIf(d2(ii + 24) = 1, g_ClsAppMessage.GetMessage("ChangeDataForce28"), g_ClsAppMessage.GetMessage("ChangeDataForce29"))
            cnt = cnt + 1
        End If

        If d1(ii + 25) <> d2(ii + 25) Then '← const_sTWA
            ReDim Preserve chgDat(cnt)
            ' For offset 25, the value 1 shows the ChangeDataForce31 message and any other value
            ' shows the literal "TWA".
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce30") & vbTab & IIf(d2(ii + 25) = 1, g_ClsAppMessage.GetMessage("ChangeDataForce31"), "TWA")
            cnt = cnt + 1
        End If

        If d1(ii + 26) <> d2(ii + 26) Then '← const_com
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce32") & vbTab & IIf(d2(ii + 26) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 27) <> d2(ii + 27) Then '← const_Bluetooth
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce33") & vbTab & IIf(d2(ii + 27) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 28) <> d2(ii + 28) Then '← const_AC
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce34") & vbTab & IIf(d2(ii + 28) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        ' For offset 29, the value 1 prints HI and any other value prints LOW.
        If d1(ii + 29) <> d2(ii + 29) Then '← const_Lb2
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce35") & vbTab & IIf(d2(ii + 29) = 1, "HI", "LOW")
            cnt = cnt + 1
        End If

        If d1(ii + 30) <> d2(ii + 30) Then '← const_Lc2
            ReDim Preserve chgDat(cnt)
            ' Offset 30 maps 0 to 3 to OFF, LED, BUZZER and LED+BUZZER, reusing ss for the text.
            Select Case d2(ii + 30)
                Case 0
                    ss = "OFF"
                Case 1
                    ss = "LED"
                Case 2
                    ss = "BUZZER"
                Case 3
                    ss = "LED+BUZZER"
            End Select
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce36") & vbTab & ss
            cnt = cnt + 1
        End If

        If d1(ii + 31) <> d2(ii + 31) Then '← const_state
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce37") & vbTab & d2(ii + 31)
            cnt = cnt + 1
        End If

        If d1(ii + 32) <> d2(ii + 32) Then '← const_Ip
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce38") & vbTab & IIf(d2(ii + 32) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 33) <> d2(ii + 33) Then '← const_IrTemp
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce39") & vbTab & IIf(d2(ii + 33) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 34) <> d2(ii + 34) Then '← const_OtherGasSelect
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce40") & vbTab & IIf(d2(ii + 34) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 35) <> d2(ii + 35) Then '← const_CsgNo
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce41") & vbTab & d2(ii + 35)
            cnt = cnt + 1
        End If

        If d1(ii + 36) <> d2(ii + 36) Then '← const_temp_sensor_model
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce42") & vbTab & IIf(d2(ii + 36) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        ' Offsets 37-38 form one big-endian number shown as plain decimal with no scaling or
        ' padding, so 0x03 0xE8 prints 1000. Offsets 42-43, 53-54 and 75-76 are shown the same
        ' way.
        If d1(ii + 37) <> d2(ii + 37) Or d1(ii + 38) <> d2(ii + 38) Then '← const_pump_life
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce43") & vbTab & ((d2(ii + 37) * 256) + d2(ii + 38))
            cnt = cnt + 1
        End If

        If d1(ii + 39) <> d2(ii + 39) Then '← const_pump_stop
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce44") & vbTab & IIf(d2(ii + 39) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 40) <> d2(ii + 40) Then '← const_BatType
            ReDim Preserve chgDat(cnt)
            ' This is a three-way choice: 0 selects message 46, 1 selects message 47, and any
            ' other value selects message 48. Offsets 45 and 51 follow the same pattern with their
            ' own keys.
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce45") & vbTab & IIf((d2(ii + 40) = 0), g_ClsAppMessage.GetMessage("ChangeDataForce46"), IIf(d2(ii + 40) = 1, g_ClsAppMessage.GetMessage("ChangeDataForce47"), g_ClsAppMessage.GetMessage("ChangeDataForce48")))
            cnt = cnt + 1
        End If

        If d1(ii + 41) <> d2(ii + 41) Then '← const_LogintervalUnit
            ReDim Preserve chgDat(cnt)
            ' Offset 41 picks message 50 for 0 and message 51 otherwise. Offsets 46 and 52 follow
            ' the same two-way rule.
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce49") & vbTab & IIf(d2(ii + 41) = 0, g_ClsAppMessage.GetMessage("ChangeDataForce50"), g_ClsAppMessage.GetMessage("ChangeDataForce51"))
            cnt = cnt + 1
        End If

        If d1(ii + 42) <> d2(ii + 42) Or d1(ii + 43) <> d2(ii + 43) Then '← const_custom_charge_time
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce52") & vbTab & ((d2(ii + 42) * 256) + d2(ii + 43))
            cnt = cnt + 1
        End If

        If d1(ii + 44) <> d2(ii + 44) Then '← const_remainingEnable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce53") & vbTab & IIf(d2(ii + 44) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 45) <> d2(ii + 45) Then '← const_OtherGas
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce54") & vbTab & IIf((d2(ii + 45) = 0), g_ClsAppMessage.GetMessage("ChangeDataForce55"), IIf(d2(ii + 45) = 1, g_ClsAppMessage.GetMessage("ChangeDataForce56"), g_ClsAppMessage.GetMessage("ChangeDataForce57")))
            cnt = cnt + 1
        End If

        If d1(ii + 46) <> d2(ii + 46) Then '← const_n_gas
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce58") & vbTab & IIf(d2(ii + 46) = 0, g_ClsAppMessage.GetMessage("ChangeDataForce59"), g_ClsAppMessage.GetMessage("ChangeDataForce60"))
            cnt = cnt + 1
        End If

        ' Offsets 47 to 49 are another three-part value, joined with "/" in byte order like the
        ' per-gas ones.
        If d1(ii + 47) <> d2(ii + 47) Or d1(ii + 48) <> d2(ii + 48) Or d1(ii + 49) <> d2(ii + 49) Then '← const_DateCustomAdjust
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce61") & vbTab & d2(ii + 47) & "/" & d2(ii + 48) & "/" & d2(ii + 49)
            cnt = cnt + 1
        End If

        If d1(ii + 50) <> d2(ii + 50) Then '← const_SwitchON_PanelLock
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce62") & vbTab & IIf(d2(ii + 50) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 51) <> d2(ii + 51) Then '← const_TVOC_ppm
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce63") & vbTab & IIf((d2(ii + 51) = 0), g_ClsAppMessage.GetMessage("ChangeDataForce64"), IIf(d2(ii + 51) = 1, g_ClsAppMessage.GetMessage("ChangeDataForce65"), g_ClsAppMessage.GetMessage("ChangeDataForce66")))
            cnt = cnt + 1
        End If

        If d1(ii + 52) <> d2(ii + 52) Then '← const_IrTemp_Detail
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce67") & vbTab & IIf((d2(ii + 52) = 0), g_ClsAppMessage.GetMessage("ChangeDataForce68"), g_ClsAppMessage.GetMessage("ChangeDataForce69"))
            cnt = cnt + 1
        End If

        If d1(ii + 53) <> d2(ii + 53) Or d1(ii + 54) <> d2(ii + 54) Then '← const_sen_od_check
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce70") & vbTab & ((d2(ii + 53) * 256) + d2(ii + 54))
            cnt = cnt + 1
        End If

        If d1(ii + 55) <> d2(ii + 55) Then '← const_PID_sen_od_level
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce71") & vbTab & d2(ii + 55)
            cnt = cnt + 1
        End If

        If d1(ii + 56) <> d2(ii + 56) Then '← const_PID_sen_od_baseline
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce72") & vbTab & d2(ii + 56)
            cnt = cnt + 1
        End If

        If d1(ii + 57) <> d2(ii + 57) Then '← const_PID_sen_od_bootsrc
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce73") & vbTab & d2(ii + 57)
            cnt = cnt + 1
        End If

        If d1(ii + 58) <> d2(ii + 58) Then '← const_calibration_History
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce74") & vbTab & IIf(d2(ii + 58) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 59) <> d2(ii + 59) Then '← const_CalibrationPasswordMenu
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce75") & vbTab & IIf(d2(ii + 59) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 60) <> d2(ii + 60) Then '← const_CheckSN_File
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce76") & vbTab & IIf(d2(ii + 60) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 61) <> d2(ii + 61) Then '← const_GPS_Flag
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce77") & vbTab & IIf(d2(ii + 61) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 62) <> d2(ii + 62) Then '← const_DataLog_Flag
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce78") & vbTab & IIf(d2(ii + 62) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 63) <> d2(ii + 63) Then '← const_LogininMenu
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce79") & vbTab & IIf(d2(ii + 63) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 64) <> d2(ii + 64) Then '← const_Alarm_Start_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce80") & vbTab & IIf(d2(ii + 64) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 65) <> d2(ii + 65) Then '← const_Alarm_Shutoff_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce81") & vbTab & IIf(d2(ii + 65) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 66) <> d2(ii + 66) Then '← const_Alarm_Cecking_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce82") & vbTab & IIf(d2(ii + 66) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 67) <> d2(ii + 67) Then '← const_Gas_Check_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce83") & vbTab & IIf(d2(ii + 67) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 68) <> d2(ii + 68) Then '← const_Gas_All_Check_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce84") & vbTab & IIf(d2(ii + 68) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 69) <> d2(ii + 69) Then '← const_Gas_LastConc_Enable
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce85") & vbTab & IIf(d2(ii + 69) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        ' Offsets 70-71 and 72-73 are big-endian values padded to four digits, so 0x00 0x1E prints
        ' "0030".
        If d1(ii + 70) <> d2(ii + 70) Or d1(ii + 71) <> d2(ii + 71) Then '← const_Gas_Alarm_Start_Time
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce86") & vbTab & Microsoft.VisualBasic.Right("0000" & CStr((d2(ii + 70) * 256) + d2(ii + 71)), 4)
            cnt = cnt + 1
        End If

        If d1(ii + 72) <> d2(ii + 72) Or d1(ii + 73) <> d2(ii + 73) Then '← const_Gas_Alarm_Auto_Start_Time
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce86_1") & vbTab & Microsoft.VisualBasic.Right("0000" & CStr((d2(ii + 72) * 256) + d2(ii + 73)), 4)
            cnt = cnt + 1
        End If

        If d1(ii + 74) <> d2(ii + 74) Then '← const_Gas_Change_Pass
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce87") & vbTab & IIf(d2(ii + 74) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If

        If d1(ii + 75) <> d2(ii + 75) Or d1(ii + 76) <> d2(ii + 76) Then '← const_Gas_Change_Time
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce88") & vbTab & ((d2(ii + 75) * 256) + d2(ii + 76))
            cnt = cnt + 1
        End If

        ' Offset 77 is the last byte compared, at absolute index 213, which fixes the minimum
        ' input length.
        If d1(ii + 77) <> d2(ii + 77) Then '← const_pause_ms
            ReDim Preserve chgDat(cnt)
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeDataForce89") & vbTab & IIf(d2(ii + 77) = 1, "ON", "OFF")
            cnt = cnt + 1
        End If
    End Sub

End Class
