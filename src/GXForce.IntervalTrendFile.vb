' Reads interval-trend records from a binary dump file and decodes their header blocks into shared
' buffers. IntervalTrendFileRead scans the dump for 0xEE 0xEE record markers. It hands header,
' trailer and data records to SetHeader, SetTrailer and SetData, giving SetData an open trend
' file, and calls InsertInterval for each finished record inside one database sub-transaction.
' GetHeader decodes a header's fixed fields, per-channel blocks, range words, date and IR blocks
' into tmpGasBase and tmpGasLists, then names the record and creates its trend folder. Per-record
' state lives in class fields, so a header has to be handled before its trailer and data.
Imports System.IO
Imports DockingE2.General

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Record-level values decoded by GetHeader: log number, IDs, serial numbers, interval, range
    ''' words, date, generated file name and folder.
    ''' </summary>
    Dim tmpGasBase As GasIntervalBaseInfoType

    ''' <summary>
    ''' GetHeader writes only slot 4 of this list, as a temperature channel, and only when a header
    ''' carries a 0x02–0x07 or 0x32–0x37 channel block.
    ''' </summary>
    Friend GasLists() As GasIntervalListDataType
    ''' <summary>
    ''' Per-channel scratch list filled by GetHeader. It is indexed 0 to 5 by the block tag minus
    ''' its base, so it must hold at least six entries before a header is parsed.
    ''' </summary>
    Dim tmpGasLists() As GasIntervalListDataType

    ''' <summary>
    ''' Returns 0 when the scan finishes and the sub-transaction is committed, and -9 after logging
    ''' any exception and rolling back. When getAdderss reports ps = -1 or a = 0, it rolls back and
    ''' leaves without reading the file.
    ''' </summary>
    Private Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim ps As Long
        Dim pe As Long
        Dim a As Integer
        Dim Vdata() As Byte
        Dim vHeader As Boolean
        Dim lpVdata As Integer
        Dim st1 As Long
        Dim ed1 As Long
        Dim vFirst As Boolean
        Dim oneSector As Integer
        Dim mChanged As Boolean
        Dim ff As Integer
        Dim FN As String
        Dim sg As Integer
        Dim cmd As Byte
        Try

            ' Every insert made during the scan belongs to this transaction, so one failure
            ' discards all records from the file.
            logOleDB.Begin()

            getAdderss(fpath, ps, pe, a)   ' current pointer, total read
            If ps = -1 Or a = 0 Then
                mChanged = False
                logOleDB.RollbackSubTrans()
                Exit Function
            End If

            ' ff is closed in Finally, so the handle is released on every exit from the Try.
            ff = FreeFile()
            FileOpen(ff, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
            oneSector = IntervalSectorSz
            st1 = ps
            ed1 = pe + IntervalSectorSz - 1

            lpVdata = 0
            vHeader = False
            ' Vdata holds one sector read from st1, and lpVdata is the scan position inside it.
            ' NextOne is given these values and returns False to end the scan.
            Vdata = getFlashDump(ff, st1, oneSector)
            ' vFirst False means a parsed header is still waiting to be inserted. vHeader True
            ' means the last record handled was a header, so a following trailer or data record
            ' belongs to it.
            vFirst = True
            Do While (True)
                ' A record starts with two 0xEE bytes, and its type byte sits at lpVdata + 4.
                If Vdata(lpVdata) = &HEE And Vdata(lpVdata + 1) = &HEE Then

                    cmd = Vdata(lpVdata + 4)
                    Select Case cmd
                        ' 0x00 and 0x40 open a new record. The pending record is inserted before
                        ' the buffers are cleared, so its values are stored before SetHeader
                        ' (given type 0) overwrites them.
                        Case &H0, &H40
                            If Not vFirst Then
                                InsertInterval(logOleDB)
                                vFirst = True
                            End If
                            ClearIntervalBuffer()
                            SetHeader(Vdata, lpVdata, logOleDB, 0)
                            vFirst = False
                            vHeader = True

                        ' A trailer is accepted only straight after a header; an orphan trailer is
                        ' skipped through NextOne. vHeader is cleared either way, so a second
                        ' trailer in a row is also skipped.
                        Case &H20, &H21, &H22, &H23, &H24, &H25
                            If vHeader Then
                                SetTrailer(Vdata, lpVdata, logOleDB)
                            Else

                                If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                                    Exit Do
                                End If
                            End If
                            vHeader = False

                        ' Handled exactly like the 0x20–0x25 range.
                        Case &H60, &H61, &H62, &H63, &H64, &H65
                            If vHeader Then
                                SetTrailer(Vdata, lpVdata, logOleDB)
                            Else

                                If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                                    Exit Do
                                End If
                            End If
                            vHeader = False

                        Case Else
                            ' Any other type after a header starts the data section. The path
                            ' follows the layout data location + "_Trend\serial\folder\name" +
                            ' suffix, which is the folder layout that GetHeader creates.
                            If vHeader Then

                                FN = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & GasBase.Names & m_TrendSuffix
                                sg = FreeFile()
                                FileOpen(sg, FN, OpenMode.Binary, OpenAccess.Write, OpenShare.Default)
                                ' Steps past the two 0xEE marker bytes before SetData is called.
                                lpVdata = lpVdata + 2

                                Do While (True)

                                    ' Data runs until the next 0xEE 0xEE marker, which the outer
                                    ' loop then handles as a new record; vHeader stays True here.
                                    If Vdata(lpVdata) = &HEE And Vdata(lpVdata + 1) = &HEE Then Exit Do
                                    SetData(Vdata, lpVdata, logOleDB, sg)
                                    ' SetData advances lpVdata. Running past the buffer or
                                    ' reaching a 0xFF byte hands over to NextOne, and a False
                                    ' result ends this inner loop.
                                    If lpVdata > UBound(Vdata) Then
                                        If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                                            Exit Do
                                        End If
                                    Else
                                        If Vdata(lpVdata) = 255 Then
                                            If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                                                Exit Do
                                            End If
                                        End If
                                    End If
                                Loop
                                FileClose(sg)
                                ' Reset to 0 so that Finally does not close this handle a second
                                ' time.
                                sg = 0

                            Else
                                ' A data record with no header before it is skipped.
                                If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                                    Exit Do
                                End If

                            End If

                    End Select


                Else
                    ' No marker at the current position, so NextOne moves the scan on.
                    If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then

                        Exit Do
                    End If

                End If

                ' These are the same end-of-buffer and 0xFF checks as in the data loop, applied
                ' after every record.
                If lpVdata > UBound(Vdata) Then
                    If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                        Exit Do
                    End If
                Else
                    If Vdata(lpVdata) = 255 Then
                        If Not NextOne(a, ff, pe, st1, lpVdata, oneSector, Vdata) Then
                            Exit Do
                        End If
                    End If
                End If

            Loop

            ' The last header has no later header to trigger its insert, so it is inserted here
            ' before the commit.
            If Not vFirst Then
                InsertInterval(logOleDB)
                vFirst = True
            End If

            logOleDB.CommitSubTrans()
            IntervalTrendFileRead = 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            IntervalTrendFileRead = -9

        Finally
            FileClose(ff)
            If sg <> 0 Then FileClose(sg)

        End Try
    End Function
    ''' <summary>
    ''' Decodes one header record into tmpGasBase and tmpGasLists. st is the marker position: LogNo
    ''' sits at st+2 and the text fields start at st+5. All 16-bit fields are big-endian. typ 0
    ''' names the record "iv…", typ 1 names it "al…" and sets Dcount 720, and any other typ leaves
    ''' Names and FolderID unchanged. While parsing, the return variable flags a 0x42–0x47 block,
    ''' but every completed call returns True.
    ''' </summary>
    Private Function GetHeader(ByVal vData() As Byte, ByVal st As Integer, ByVal typ As Integer) As Boolean
        Dim id As Integer
        Dim tmp As Integer
        Dim yy As String
        Dim shw As Boolean = False
        Dim j As Integer
        Dim L1 As Byte
        Dim L2 As Byte
        Dim np As Integer
        Dim mm As String
        Dim num As Integer

        GetHeader = False

        ' Big-endian word: for example, bytes 0x01 0x02 give 258, and the interval bytes 0x00 0x3C
        ' give 60.
        tmpGasBase.LogNo = (vData(st + 2) * 256 + vData(st + 3))
        ' Blank text fields are replaced by dashes of the field's width (16, 16 and 20).
        tmpGasBase.UserID = IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16))
        tmpGasBase.StationID = IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16))
        tmpGasBase.SerialNo = IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20))
        tmpGasBase.Interval = vData(st + 58) * 256 + vData(st + 59)
        ' The fixed part is 60 bytes long, and the channel blocks follow it.
        st = st + 60

        ' Each 28-byte channel block starts with a tag whose low nibble minus 2 gives channel id
        ' 0–5. The high nibble 0x0, 0x4, 0x2 or 0x3 decides Sampling, the SDM flag and the
        ' temperature flag. Any other tag ends the list.
        Do While (True)

            Select Case vData(st)
                Case &H2 To &H7
                    id = vData(st) - 2
                    tmpGasBase.Sampling = 0
                    shw = True
                Case &H42 To &H47
                    id = vData(st) - 66
                    tmpGasBase.Sampling = 1
                    ' Sets the return variable as a flag, because the SDM serial is read later
                    ' only when such a block appeared.
                    GetHeader = True
                Case &H22 To &H27
                    id = vData(st) - 34
                Case &H32 To &H37
                    id = vData(st) - 50
                    shw = True
                Case Else
                    Exit Do

            End Select

            tmpGasLists(id).Names = Trim(logStr(vData, st + 1, 10)) 'Gas Name
            j = vData(st + 15)
            ' The low nibble gives the number of decimals and the high nibble the unit code.
            ' Example: 0x12 gives 2 decimals and %LEL.
            tmpGasLists(id).Points = ((j) And &H1) + ((j) And &H2) + ((j) And &H4) + ((j) And &H8) 'decimal
            j = IIf((j And &H10) = &H10, 1, 0) + IIf((j And &H20) = &H20, 2, 0) + IIf((j And &H40) = &H40, 4, 0) + IIf((j And &H80) = &H80, 8, 0)

            Select Case j
                Case 0 : tmpGasLists(id).Units = "vol%"
                Case 1 : tmpGasLists(id).Units = "%LEL"
                Case 2 : tmpGasLists(id).Units = "ppm"
                Case 3 : tmpGasLists(id).Units = "ppb"
                Case 4 : tmpGasLists(id).Units = "%"
                Case Else : tmpGasLists(id).Units = " "
            End Select

            ' FullScale and the limits pass through code2ppm before scaling, while Digit is scaled
            ' raw. For example, Points 1 turns a raw Digit word of 250 into 25.
            num = g_ClsOther.code2ppm((vData(st + 11) * 256 + vData(st + 12)))
            tmpGasLists(id).FullScale = num / (10 ^ tmpGasLists(id).Points)
            tmpGasLists(id).Digit = (vData(st + 13) * 256 + vData(st + 14)) / (10 ^ tmpGasLists(id).Points)
            ' Each limit word has three fixed patterns: 0xDDDD stores -121, 0xFEFE stores -118 and
            ' 0xFFFF stores -101. Any other word is converted and scaled.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
                tmpGasLists(id).Warning = -121
            Else
                If vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                    tmpGasLists(id).Warning = -118
                Else

                    If vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                        tmpGasLists(id).Warning = -101
                    Else
                        num = g_ClsOther.code2ppm((vData(st + 16) * 256 + vData(st + 17)))
                        tmpGasLists(id).Warning = num / (10 ^ tmpGasLists(id).Points)
                    End If
                End If

            End If

            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                tmpGasLists(id).Alarm = -121
            Else
                If vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                    tmpGasLists(id).Alarm = -118
                Else
                    If vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                        tmpGasLists(id).Alarm = -101
                    Else
                        num = g_ClsOther.code2ppm((vData(st + 18) * 256 + vData(st + 19)))
                        tmpGasLists(id).Alarm = num / (10 ^ tmpGasLists(id).Points)
                    End If
                End If

            End If

            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                tmpGasLists(id).Stel = -121
            Else
                If vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                    tmpGasLists(id).Stel = -118
                Else
                    If vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                        tmpGasLists(id).Stel = -101
                    Else
                        num = g_ClsOther.code2ppm((vData(st + 20) * 256 + vData(st + 21)))
                        tmpGasLists(id).Stel = num / (10 ^ tmpGasLists(id).Points)
                    End If
                End If

            End If 'stel
            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                tmpGasLists(id).Twa = -121
            Else
                If vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                    tmpGasLists(id).Twa = -118
                Else
                    If vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                        tmpGasLists(id).Twa = -101

                    Else
                        num = g_ClsOther.code2ppm((vData(st + 22) * 256 + vData(st + 23)))
                        tmpGasLists(id).Twa = num / (10 ^ tmpGasLists(id).Points)
                    End If
                End If

            End If 'twa

            ' Ratio is kept only for %LEL channels whose word is not 0xDDDD; otherwise it is -121.
            ' It has no 0xFEFE or 0xFFFF cases.
            If Not (vData(st + 24) = &HDD And vData(st + 25) = &HDD OrElse tmpGasLists(id).Units <> "%LEL") Then

                num = g_ClsOther.code2ppm((vData(st + 24) * 256 + vData(st + 25)))
                tmpGasLists(id).Ratio = num / (10 ^ tmpGasLists(id).Points)
            Else
                tmpGasLists(id).Ratio = -121
            End If
            If vData(st + 26) = &HDD And vData(st + 27) = &HDD Then
                tmpGasLists(id).AlarmH = -121
            Else
                If vData(st + 26) = &HFE And vData(st + 27) = &HFE Then
                    tmpGasLists(id).AlarmH = -118
                Else
                    If vData(st + 26) = &HFF And vData(st + 27) = &HFF Then
                        tmpGasLists(id).AlarmH = -101

                    Else
                        num = g_ClsOther.code2ppm((vData(st + 26) * 256 + vData(st + 27)))
                        tmpGasLists(id).AlarmH = num / (10 ^ tmpGasLists(id).Points)
                    End If
                End If

            End If 'Alarm H
            tmpGasLists(id).Enabled = True

            ' The next tag is 28 bytes on, so with two channel blocks the range tag is read at the
            ' record start + 60 + 56.
            st = st + 28
        Loop
        ' Optional range block: a tag plus six big-endian words, 13 bytes in all, where 0xDDDD
        ' words become -121.
        If vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48 Then
            st = st + 1

            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.LEL_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.LEL_hi = -121
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_lo = -121
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.ppm_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.ppm_hi = -121
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_lo = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_lo = -121
            End If

            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                tmpGasBase.vol_hi = vData(st) * 256 + vData(st + 1)
            Else
                tmpGasBase.vol_hi = -121
            End If
            st = st + 2
        End If
        ' Skip one byte to reach the 6-byte date. Its first two bytes also name the folder as
        ' mm/yy.
        st = st + 1
        tmpGasBase.Dates = logDate(vData, st)

        ' Right keeps two digits, so byte 5 gives "05" and byte 12 gives "12".
        yy = Right("0" & vData(st), 2)
        mm = Right("0" & vData(st + 1), 2)

        st = st + 6

        ' LunchBreak and A1H are single raw bytes stored after the date.
        tmpGasBase.LunchBreak = vData(st)
        st = st + 1
        tmpGasBase.A1H = vData(st)
        st = st + 1

        ' The 20-byte SDM serial is read only when a 0x42–0x47 channel block was found, and st
        ' moves past it only in that case.
        If GetHeader Then
            tmpGasBase.SDMSerialNo = IIf(Trim(logStr(vData, st, 20)) = "", "--------------------", logStr(vData, st, 20))
            st = st + 20

        End If


        ' Optional 6-byte IR blocks tagged 0x0A–0x0F map to channels 0–5 (tag minus 10). They use
        ' the same nibble coding at offset 5 but scale raw words without code2ppm.
        Do While (True)

            Select Case vData(st)
                Case &HA To &HF
                    id = vData(st) - 10

                    With tmpGasLists(id)
                        j = vData(st + 5)
                        .IR_Hi_Point = ((j) And &H1) + ((j) And &H2) + ((j) And &H4) + ((j) And &H8) 'decimal
                        j = IIf((j And &H10) = &H10, 1, 0) + IIf((j And &H20) = &H20, 2, 0) + IIf((j And &H40) = &H40, 4, 0) + IIf((j And &H80) = &H80, 8, 0)

                        Select Case j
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
                Case Else
                    Exit Do
            End Select

        Loop

        ' The name is a prefix, then the date as day, hour, minute and second, then the cleaned
        ' serial. For example, day 5 at 14:30:00 gives "iv05143000_" followed by the serial.
        If typ = 1 Then
            tmpGasBase.Dcount = 720
            tmpGasBase.Names = "al" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
        Else
            If typ = 0 Then
                tmpGasBase.Names = "iv" & Format(tmpGasBase.Dates, "ddHHmmss") & "_" & ValideName(Trim(tmpGasBase.SerialNo))
            Else

            End If
        End If
        ' FolderID is mm/yy. SwitchRL maps it to the directory that is used, and the directory is
        ' created here if absent so that a trend file can later be opened inside it.
        If typ = 0 Or typ = 1 Then
            tmpGasBase.FolderID = mm & "/" & yy
            If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID)) Then
                Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(tmpGasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(tmpGasBase.FolderID))
            End If

        End If

        ' These temperature settings go into GasLists, not tmpGasLists, and replace whatever slot
        ' 4 held.
        If shw = True Then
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
        ' Overrides the SDM flag, so every call that completes returns True.
        GetHeader = True
    End Function



End Class
