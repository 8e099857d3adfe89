' Compares two hex-encoded copies of a settings block byte by byte and builds one "label, tab, new
' value" line for each setting that differs. Both strings are decoded into parallel byte arrays,
' and then a fixed layout is walked in order: two 34-byte per-gas blocks, then a long run of
' single settings, ending in flag, word and date-style fields. Labels come from g_ClsAppMessage
' message keys. Values are shown as ON/OFF, binary, text, slash-joined bytes, plain words or ppm
' figures, depending on the field. The result goes back through the ByRef chgDat array, with cnt
' holding the number of filled entries.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    'Calibration Station 설정값 변경내역을 보여 주는 프로시져
    Public Sub getChangeData04(ByVal oDat As String, ByVal dat As String, ByRef chgDat() As String, ByRef cnt As Integer)

        ' sOpMode starts empty, so an operating-mode byte outside 0 to 2 at byte 83, whose Select
        ' has no Case Else, is reported with an empty value.
        Dim sOpMode As String = ""
        ' Both arrays are sized from dat, with upper bound Len(dat)/2, while the fill loop is
        ' driven by oDat's length, so the two strings are expected to be the same length. Fields
        ' below are read up to absolute index 142, so 143 bytes (286 hex digits) are needed for
        ' every field to come from real data.
        Dim OriDat(CInt(Len(dat) / 2)) As Byte
        Dim a As Integer 'Sub gas check 설정 바이트수
        Dim b As Integer 'Main/Sub gas loop Counter
        Dim pntr As Integer 'gas offset pointer
        Dim r As Integer 'mod 99 or mode ppm값 변환 Temp Var
        ' sAlarmMode is scratch text reused by each of the five alarm-style word fields per gas;
        ' every branch assigns it before it is used.
        Dim sAlarmMode As String
        Dim NewDat(CInt(Len(dat) / 2)) As Byte


        ' cnt serves first as the write index for the decoded arrays, and is reset further down to
        ' count change lines.
        cnt = 0
        ' b walks 1-based character positions 1, 3, 5 for Mid, while cnt walks array indices 0, 1,
        ' 2.
        For b = 1 To Len(oDat) Step 2
            ' Each pair of hex digits becomes one byte, e.g. "1F" to &H1F to 31. The same position
            ' is read from both strings, so OriDat(i) and NewDat(i) always describe the same
            ' setting.
            OriDat(cnt) = CInt("&H" & Mid(oDat, b, 2))
            NewDat(cnt) = CInt("&H" & Mid(dat, b, 2))
            cnt += 1
        Next b


        ' Resetting cnt and redimming to one element drops whatever the caller passed in. If
        ' nothing differs, chgDat returns with one empty slot and cnt = 0, so callers must go by
        ' cnt, not by the array length.
        cnt = 0
        ReDim chgDat(cnt)

        ' a is the size of each per-gas block; the shared settings that follow the two blocks
        ' start at 2 * 34 = 68.
        a = 34


        ' Pass b = 0 reads bytes 0 to 33 for gas1 and pass b = 1 reads bytes 34 to 67 for gas2,
        ' using identical offsets from pntr.
        For b = 0 To 1
            pntr = 0 + b * a
            ' Every check compares the same index in both arrays, but only the NewDat value is
            ' written out; the old value never appears in the result.
            If OriDat(pntr) <> NewDat(pntr) Then
                ' Each append follows one pattern: ReDim Preserve grows chgDat to cnt + 1
                ' elements, the new last slot is filled, and cnt is incremented, so cnt always
                ' equals the number of filled entries.
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "★ gas" & CStr(b + 1) & " COMB" & vbTab & CStr(NewDat(pntr)) : cnt += 1
            End If
            If OriDat(pntr + 1) <> NewDat(pntr + 1) Then
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & " SUBCOMB" & vbTab & CStr(NewDat(pntr + 1)) : cnt += 1
            End If
            If OriDat(pntr + 2) <> NewDat(pntr + 2) Then
                ' The result of Dec2Bin is left-padded with zeros and cut to its last eight
                ' characters, giving a fixed-width bit pattern for this byte.
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_01") & vbTab & VB.Right("00000000" & Dec2Bin(NewDat(pntr + 2)), 8) : cnt += 1 '★ 포인트 단위
            End If
            ' r is the low four bits of the new byte 2 and serves as the decimal-place count for
            ' this gas's alarm words; e.g. &H23 And &HF = 3, so those values are divided by 1000.
            ' It is taken from NewDat whether or not byte 2 changed, and must stay ahead of the
            ' alarm checks that use it.
            r = NewDat(pntr + 2) And &HFS
            ' Bytes 3 to 12 of the block are compared as one 10-byte text through logStr, so a
            ' change anywhere in that range yields a single line showing the new text.
            If logStr(OriDat, pntr + 3, 10) <> logStr(NewDat, pntr + 3, 10) Then
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_02") & vbTab & logStr(NewDat, pntr + 3, 10) : cnt += 1
            End If

            ' Bytes 13 and 14 form a big-endian 16-bit word (high * 256 + low). The line is
            ' produced if either half changed.
            If (OriDat(pntr + 13) <> NewDat(pntr + 13)) Or (OriDat(pntr + 14) <> NewDat(pntr + 14)) Then
                ' Matching marker pairs DDDD, FEFE and FFFF are shown literally instead of being
                ' converted. Mixed pairs such as &HDD,&HFE are not markers and fall through to the
                ' conversion.
                If NewDat(pntr + 13) = &HDDS And NewDat(pntr + 14) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 13) = &HFES And NewDat(pntr + 14) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 13) = &HFFS And NewDat(pntr + 14) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    ' The word goes through code2ppm and is scaled by 10 ^ r; for example, with r
                    ' = 1 and code2ppm returning 250, frm receives 25 with one decimal place.
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 13) * 256 + NewDat(pntr + 14)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_03") & vbTab & sAlarmMode : cnt += 1
            End If
            ' This and the next three blocks repeat the same marker-or-ppm decoding for the words
            ' at bytes 15 and 16, 17 and 18, 19 and 20, and 21 and 22, each under its own message
            ' key.
            If (OriDat(pntr + 15) <> NewDat(pntr + 15)) Or (OriDat(pntr + 16) <> NewDat(pntr + 16)) Then
                If NewDat(pntr + 15) = &HDDS And NewDat(pntr + 16) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 15) = &HFES And NewDat(pntr + 16) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 15) = &HFFS And NewDat(pntr + 16) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 15) * 256 + NewDat(pntr + 16)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_04") & vbTab & sAlarmMode : cnt += 1
            End If
            If (OriDat(pntr + 17) <> NewDat(pntr + 17)) Or (OriDat(pntr + 18) <> NewDat(pntr + 18)) Then
                If NewDat(pntr + 17) = &HDDS And NewDat(pntr + 18) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 17) = &HFES And NewDat(pntr + 18) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 17) = &HFFS And NewDat(pntr + 18) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 17) * 256 + NewDat(pntr + 18)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_05") & vbTab & sAlarmMode : cnt += 1
            End If
            If (OriDat(pntr + 19) <> NewDat(pntr + 19)) Or (OriDat(pntr + 20) <> NewDat(pntr + 20)) Then
                If NewDat(pntr + 19) = &HDDS And NewDat(pntr + 20) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 19) = &HFES And NewDat(pntr + 20) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 19) = &HFFS And NewDat(pntr + 20) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 19) * 256 + NewDat(pntr + 20)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_06") & vbTab & sAlarmMode : cnt += 1
            End If
            If (OriDat(pntr + 21) <> NewDat(pntr + 21)) Or (OriDat(pntr + 22) <> NewDat(pntr + 22)) Then
                If NewDat(pntr + 21) = &HDDS And NewDat(pntr + 22) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 21) = &HFES And NewDat(pntr + 22) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 21) = &HFFS And NewDat(pntr + 22) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 21) * 256 + NewDat(pntr + 22)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_07") & vbTab & sAlarmMode : cnt += 1
            End If
            ' The last of the five alarm-style words, at bytes 23 and 24; after it the block
            ' switches to single-byte fields.
            If (OriDat(pntr + 23) <> NewDat(pntr + 23)) Or (OriDat(pntr + 24) <> NewDat(pntr + 24)) Then
                If NewDat(pntr + 23) = &HDDS And NewDat(pntr + 24) = &HDDS Then
                    sAlarmMode = "DDDD"
                ElseIf NewDat(pntr + 23) = &HFES And NewDat(pntr + 24) = &HFES Then
                    sAlarmMode = "FEFE"
                ElseIf NewDat(pntr + 23) = &HFFS And NewDat(pntr + 24) = &HFFS Then
                    sAlarmMode = "FFFF"
                Else
                    sAlarmMode = frm(g_ClsOther.code2ppm(NewDat(pntr + 23) * 256 + NewDat(pntr + 24)) / (10 ^ r), r)
                End If
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_08") & vbTab & sAlarmMode : cnt += 1
            End If
            If OriDat(pntr + 25) <> NewDat(pntr + 25) Then
                ' Byte 25 is shown as a letter counted from "A": 0 gives "A" and 2 gives "C".
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_09") & vbTab & Chr(Asc("A") + NewDat(pntr + 25)) : cnt += 1
            End If
            ' Bytes 26 to 28 are treated as one three-part value and joined with "/" as unpadded
            ' decimals, e.g. 24, 5, 9 gives "24/5/9". A change in any part produces one line.
            If (OriDat(pntr + 26) <> NewDat(pntr + 26)) Or (OriDat(pntr + 27) <> NewDat(pntr + 27)) Or (OriDat(pntr + 28) <> NewDat(pntr + 28)) Then
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_10") & vbTab & NewDat(pntr + 26) & "/" & NewDat(pntr + 27) & "/" & NewDat(pntr + 28) : cnt += 1
            End If
            ' Bytes 29 to 31 use the same three-part, slash-joined format.
            If (OriDat(pntr + 29) <> NewDat(pntr + 29)) Or (OriDat(pntr + 30) <> NewDat(pntr + 30)) Or (OriDat(pntr + 31) <> NewDat(pntr + 31)) Then
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_11") & vbTab & NewDat(pntr + 29) & "/" & NewDat(pntr + 30) & "/" & NewDat(pntr + 31) : cnt += 1
            End If
            If OriDat(pntr + 32) <> NewDat(pntr + 32) Then
                ' Only the exact value 1 gives "ON"; every other value, including 2 or 255, is
                ' reported as "OFF". The same rule holds for every ON/OFF field in the method.
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_12") & vbTab & IIf(NewDat(pntr + 32) = 1, "ON", "OFF") : cnt += 1
            End If
            If OriDat(pntr + 33) <> NewDat(pntr + 33) Then
                ' Byte 33 is the last byte of each block; the next pass starts at pntr + 34.
                ReDim Preserve chgDat(cnt) : chgDat(cnt) = "gas" & CStr(b + 1) & g_ClsAppMessage.GetMessage("ChangeData04_13") & vbTab & IIf(NewDat(pntr + 33) = 1, "ON", "OFF") : cnt += 1
            End If
        Next b

        'Main gas 에만 해당되는 설정바이트

        pntr = a * 2

        ' After the loop pntr is 68, the first byte past both gas blocks. Bytes 68 to 77 are
        ' compared as one 10-character text.
        If logStr(OriDat, pntr, 10) <> logStr(NewDat, pntr, 10) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_14") & vbTab & logStr(NewDat, pntr, 10) : cnt += 1
        End If
        If OriDat(pntr + 10) <> NewDat(pntr + 10) Then
            ' Byte 78 picks between two messages: 0 gives key 16 and any nonzero value gives key
            ' 17.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_15") & vbTab & IIf(NewDat(pntr + 10) = 0, g_ClsAppMessage.GetMessage("ChangeData04_16"), g_ClsAppMessage.GetMessage("ChangeData04_17")) : cnt += 1
        End If

        If (OriDat(pntr + 11) <> NewDat(pntr + 11)) Or (OriDat(pntr + 12) <> NewDat(pntr + 12)) Then
            ' Bytes 79 and 80 are shown as a plain unsigned word, e.g. &H01,&H2C gives 300, with
            ' no ppm conversion or scaling.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_18") & vbTab & (NewDat(pntr + 11) * 256 + NewDat(pntr + 12)) : cnt += 1
        End If
        If OriDat(pntr + 13) <> NewDat(pntr + 13) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_19") & vbTab & IIf(NewDat(pntr + 13) = 1, "ON", "OFF") : cnt += 1
        End If

        ' Later offsets are relative to a shifted pntr. After subtracting 4 it is 64, so pntr + 18
        ' addresses byte 82, directly after byte 81. Changing either the shift or an offset moves
        ' every field that follows.
        pntr -= 4
        'Main gas
        If OriDat(pntr + 18) <> NewDat(pntr + 18) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_20") & vbTab & IIf(NewDat(pntr + 18) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 19) <> NewDat(pntr + 19) Then
            ReDim Preserve chgDat(cnt)
            ' Values 0, 1 and 2 map to the three mode names; any other value leaves sOpMode at its
            ' initial empty string.
            Select Case NewDat(pntr + 19)
                Case 0 : sOpMode = "TELRIDEX"
                Case 1 : sOpMode = "IEC"
                Case 2 : sOpMode = "USA"
            End Select
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_21") & vbTab & sOpMode : cnt += 1
        End If
        If OriDat(pntr + 20) <> NewDat(pntr + 20) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_22") & vbTab & IIf(NewDat(pntr + 20) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 21) <> NewDat(pntr + 21) Then
            ' Byte 85, like byte 87 further down, is shown as a raw decimal with no scaling.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_23") & vbTab & NewDat(pntr + 21) : cnt += 1
        End If
        If OriDat(pntr + 22) <> NewDat(pntr + 22) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_24") & vbTab & IIf(NewDat(pntr + 22) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 23) <> NewDat(pntr + 23) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_25") & vbTab & NewDat(pntr + 23) : cnt += 1
        End If
        If OriDat(pntr + 24) <> NewDat(pntr + 24) Then
            ' Byte 88 shows key 27 only for 1, and key 28 for every other value.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_26") & vbTab & IIf(NewDat(pntr + 24) = 1, g_ClsAppMessage.GetMessage("ChangeData04_27"), g_ClsAppMessage.GetMessage("ChangeData04_28")) : cnt += 1
        End If
        If OriDat(pntr + 25) <> NewDat(pntr + 25) Then
            ' Byte 89 shows message key 30 for 1 and the literal "TWA" for any other value.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_29") & vbTab & IIf(NewDat(pntr + 25) = 1, g_ClsAppMessage.GetMessage("ChangeData04_30"), "TWA") : cnt += 1
        End If
        If OriDat(pntr + 26) <> NewDat(pntr + 26) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_31") & vbTab & IIf(NewDat(pntr + 26) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 27) <> NewDat(pntr + 27) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_32") & vbTab & IIf(NewDat(pntr + 27) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 28) <> NewDat(pntr + 28) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_33") & vbTab & IIf(NewDat(pntr + 28) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 29) <> NewDat(pntr + 29) Then
            ' Byte 93 shows "HI" only for 1 and "LOW" for everything else.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_34") & vbTab & IIf(NewDat(pntr + 29) = 1, "HI", "LOW") : cnt += 1
        End If
        If OriDat(pntr + 30) <> NewDat(pntr + 30) Then
            ReDim Preserve chgDat(cnt)
            ' Unlike the earlier mode switch, Case Else resets sOpMode to empty here, so an
            ' out-of-range byte 94 cannot reuse the mode name set at byte 83.
            Select Case NewDat(pntr + 30)
                Case 0 : sOpMode = "OFF"
                Case 1 : sOpMode = "LED"
                Case 2 : sOpMode = "BUZZER"
                Case 3 : sOpMode = "LED+BUZZER"
                Case Else : sOpMode = ""
            End Select
            chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_35") & vbTab & sOpMode : cnt += 1
        End If
        If OriDat(pntr + 31) <> NewDat(pntr + 31) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_36") & vbTab & NewDat(pntr + 31) : cnt += 1
        End If

        ' pntr becomes 59, so pntr + 37 is byte 96, following byte 95 read at offset 31 before
        ' this shift.
        pntr -= 5
        If (OriDat(pntr + 37) <> NewDat(pntr + 37)) Or (OriDat(pntr + 38) <> NewDat(pntr + 38)) Then
            ' Bytes 96 and 97 form a plain big-endian word.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_37") & vbTab & (NewDat(pntr + 37) * 256 + NewDat(pntr + 38)) : cnt += 1
        End If
        If OriDat(pntr + 39) <> NewDat(pntr + 39) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_38") & vbTab & IIf(NewDat(pntr + 39) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 40) <> NewDat(pntr + 40) Then
            ' Three-way choice: 0 and 1 each have their own message, and any value of 2 or more
            ' falls to the third; bytes 104 and 110 follow the same scheme.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_39") & vbTab & IIf(NewDat(pntr + 40) = 0, g_ClsAppMessage.GetMessage("ChangeData04_40"), IIf(NewDat(pntr + 40) = 1, g_ClsAppMessage.GetMessage("ChangeData04_41"), g_ClsAppMessage.GetMessage("ChangeData04_42"))) : cnt += 1
        End If
        If OriDat(pntr + 41) <> NewDat(pntr + 41) Then
            ' Byte 100 is a two-way choice, with 0 against any nonzero value; bytes 105 and 111
            ' work the same way.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_43") & vbTab & IIf(NewDat(pntr + 41) = 0, g_ClsAppMessage.GetMessage("ChangeData04_44"), g_ClsAppMessage.GetMessage("ChangeData04_45")) : cnt += 1
        End If
        If (OriDat(pntr + 42) <> NewDat(pntr + 42)) Or (OriDat(pntr + 43) <> NewDat(pntr + 43)) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_46") & vbTab & (NewDat(pntr + 42) * 256 + NewDat(pntr + 43)) : cnt += 1
        End If
        If OriDat(pntr + 44) <> NewDat(pntr + 44) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_47") & vbTab & IIf(NewDat(pntr + 44) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 45) <> NewDat(pntr + 45) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_48") & vbTab & IIf(NewDat(pntr + 45) = 0, g_ClsAppMessage.GetMessage("ChangeData04_49"), IIf(NewDat(pntr + 45) = 1, g_ClsAppMessage.GetMessage("ChangeData04_50"), g_ClsAppMessage.GetMessage("ChangeData04_51"))) : cnt += 1
        End If
        If OriDat(pntr + 46) <> NewDat(pntr + 46) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_52") & vbTab & IIf(NewDat(pntr + 46) = 0, g_ClsAppMessage.GetMessage("ChangeData04_53"), g_ClsAppMessage.GetMessage("ChangeData04_54")) : cnt += 1
        End If
        If (OriDat(pntr + 47) <> NewDat(pntr + 47)) Or (OriDat(pntr + 48) <> NewDat(pntr + 48)) Or (OriDat(pntr + 49) <> NewDat(pntr + 49)) Then
            ' Bytes 106 to 108 are joined with "/" like the per-gas three-part fields.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_55") & vbTab & NewDat(pntr + 47) & "/" & NewDat(pntr + 48) & "/" & NewDat(pntr + 49) : cnt += 1
        End If
        If OriDat(pntr + 50) <> NewDat(pntr + 50) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_56") & vbTab & IIf(NewDat(pntr + 50) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 51) <> NewDat(pntr + 51) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_57") & vbTab & IIf(NewDat(pntr + 51) = 0, g_ClsAppMessage.GetMessage("ChangeData04_58"), IIf(NewDat(pntr + 51) = 1, g_ClsAppMessage.GetMessage("ChangeData04_59"), g_ClsAppMessage.GetMessage("ChangeData04_60"))) : cnt += 1
        End If
        If OriDat(pntr + 52) <> NewDat(pntr + 52) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_61") & vbTab & IIf(NewDat(pntr + 52) = 0, g_ClsAppMessage.GetMessage("ChangeData04_62"), g_ClsAppMessage.GetMessage("ChangeData04_63")) : cnt += 1
        End If
        If (OriDat(pntr + 53) <> NewDat(pntr + 53)) Or (OriDat(pntr + 54) <> NewDat(pntr + 54)) Then
            ' Bytes 112 and 113 form a plain word.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_64") & vbTab & (NewDat(pntr + 53) * 256 + NewDat(pntr + 54)) : cnt += 1
        End If
        If OriDat(pntr + 55) <> NewDat(pntr + 55) Then
            ' Bytes 114, 115 and 116 are each reported as a raw decimal.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_65") & vbTab & NewDat(pntr + 55) : cnt += 1
        End If
        If OriDat(pntr + 56) <> NewDat(pntr + 56) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_66") & vbTab & NewDat(pntr + 56) : cnt += 1
        End If
        If OriDat(pntr + 57) <> NewDat(pntr + 57) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_67") & vbTab & NewDat(pntr + 57) : cnt += 1
        End If
        If OriDat(pntr + 58) <> NewDat(pntr + 58) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_68") & vbTab & IIf(NewDat(pntr + 58) = 1, "ON", "OFF") : cnt += 1
        End If

        'Sub gas
        pntr -= 1

        ' pntr drops to 58, so pntr + 60 is byte 118, right after byte 117. Bytes 118 to 127 are
        ' ten separate ON/OFF flags.
        If OriDat(pntr + 60) <> NewDat(pntr + 60) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_69") & vbTab & IIf(NewDat(pntr + 60) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 61) <> NewDat(pntr + 61) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_70") & vbTab & IIf(NewDat(pntr + 61) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 62) <> NewDat(pntr + 62) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_71") & vbTab & IIf(NewDat(pntr + 62) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 63) <> NewDat(pntr + 63) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_72") & vbTab & IIf(NewDat(pntr + 63) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 64) <> NewDat(pntr + 64) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_73") & vbTab & IIf(NewDat(pntr + 64) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 65) <> NewDat(pntr + 65) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_74") & vbTab & IIf(NewDat(pntr + 65) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 66) <> NewDat(pntr + 66) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_75") & vbTab & IIf(NewDat(pntr + 66) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 67) <> NewDat(pntr + 67) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_76") & vbTab & IIf(NewDat(pntr + 67) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 68) <> NewDat(pntr + 68) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_77") & vbTab & IIf(NewDat(pntr + 68) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 69) <> NewDat(pntr + 69) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_78") & vbTab & IIf(NewDat(pntr + 69) = 1, "ON", "OFF") : cnt += 1
        End If
        If (OriDat(pntr + 70) <> NewDat(pntr + 70)) Or (OriDat(pntr + 71) <> NewDat(pntr + 71)) Then
            ' Bytes 128 and 129 are combined into a word and shown as four digits, e.g. 42 gives
            ' "0042". A word above 9999 keeps only its last four digits, e.g. 12345 gives "2345".
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_79") & vbTab & VB.Right("0000" & CStr((NewDat(pntr + 70) * 256 + NewDat(pntr + 71))), 4) : cnt += 1
        End If
        If (OriDat(pntr + 72) <> NewDat(pntr + 72)) Or (OriDat(pntr + 73) <> NewDat(pntr + 73)) Then
            ' Bytes 130 and 131 use the same four-digit format.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_80") & vbTab & VB.Right("0000" & CStr((NewDat(pntr + 72) * 256 + NewDat(pntr + 73))), 4) : cnt += 1
        End If
        If OriDat(pntr + 74) <> NewDat(pntr + 74) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_81") & vbTab & IIf(NewDat(pntr + 74) = 1, "ON", "OFF") : cnt += 1
        End If
        If (OriDat(pntr + 75) <> NewDat(pntr + 75)) Or (OriDat(pntr + 76) <> NewDat(pntr + 76)) Then
            ' Bytes 133 and 134 are shown as a plain word without padding.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_82") & vbTab & (NewDat(pntr + 75) * 256 + NewDat(pntr + 76)) : cnt += 1
        End If
        If OriDat(pntr + 77) <> NewDat(pntr + 77) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_83") & vbTab & IIf(NewDat(pntr + 77) = 1, "ON", "OFF") : cnt += 1
        End If
        If OriDat(pntr + 78) <> NewDat(pntr + 78) Then
            ' Byte 136 is a raw decimal.
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_84") & vbTab & NewDat(pntr + 78) : cnt += 1
        End If
        If OriDat(pntr + 79) <> NewDat(pntr + 79) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_85") & vbTab & IIf(NewDat(pntr + 79) = 1, "ON", "OFF") : cnt += 1
        End If

        ' Bytes 138 to 142, the highest index read, are shown together in date-time style "a/b/c
        ' d:e" from unpadded decimals, e.g. 24, 3, 7, 9, 5 gives "24/3/7 9:5". A change in any of
        ' the five bytes produces one line.
        If (OriDat(pntr + 80) <> NewDat(pntr + 80)) Or (OriDat(pntr + 81) <> NewDat(pntr + 81)) Or (OriDat(pntr + 82) <> NewDat(pntr + 82)) Or (OriDat(pntr + 83) <> NewDat(pntr + 83)) Or (OriDat(pntr + 84) <> NewDat(pntr + 84)) Then
            ReDim Preserve chgDat(cnt) : chgDat(cnt) = g_ClsAppMessage.GetMessage("ChangeData04_86") & vbTab & NewDat(pntr + 80) & "/" & NewDat(pntr + 81) & "/" & NewDat(pntr + 82) & " " & NewDat(pntr + 83) & ":" & NewDat(pntr + 84) : cnt += 1
        End If

    End Sub

End Class
