' Writes an instrument's current settings as one row of the GX6100 table, and loads snapshot
' records from a binary flash dump file into the log database. Insert_other reads the class's
' setting objects and command results. It packs multi-part settings into tab-separated strings and
' sends one INSERT through the OleDbCon it is given. SnapshotFileRead scans two fixed regions of
' the dump, one record at a time, inside a single transaction. For each record marked with two
' leading 238 bytes, it fills the header and the shared GasDatasSnap array through SetHeader and
' SetSnapData, then uses GasBase.LunchBreak to choose the snapshot insert or the leak-snapshot
' insert. ch2port maps a database channel to a sensor port.
Imports DockingE2.General

Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' Builds one INSERT for table GX6100 under the given newID and runs it through logOleDB. The
    ''' column list and the VALUES list are matched only by position, so any column added or removed
    ''' must be changed at the same place in both lists.
    ''' </summary>
    Private Sub Insert_other(ByVal newID As Long, ByVal logOleDB As OleDbCon)

        Dim strSql As String = "INSERT INTO GX6100 ("

        strSql = strSql & "ID ,"
        strSql = strSql & "UW ,"
        strSql = strSql & "VT ,"
        strSql = strSql & "HN ,"
        strSql = strSql & "BS ,"
        strSql = strSql & "UJ ,"
        strSql = strSql & "EN ,"
        strSql = strSql & "AB ,"
        strSql = strSql & "LP ,"
        strSql = strSql & "LJ ,"
        strSql = strSql & "PJ ,"
        strSql = strSql & "PK ,"
        strSql = strSql & "AP ,"
        strSql = strSql & "AF ,"
        strSql = strSql & "A3 ,"
        strSql = strSql & "XL ,"
        strSql = strSql & "I2C ,"
        strSql = strSql & "I2R ,"
        strSql = strSql & "XB ,"
        strSql = strSql & "MY ,"
        strSql = strSql & "MZ ,"
        strSql = strSql & "BU ,"
        strSql = strSql & "U5 ,"
        strSql = strSql & "KL ,"
        strSql = strSql & "UL ,"
        strSql = strSql & "S7 ,"
        strSql = strSql & "P7 ,"
        strSql = strSql & "UO ,"
        strSql = strSql & "MO ,"
        strSql = strSql & "MP ,"
        strSql = strSql & "PG ,"
        strSql = strSql & "EJ ,"
        strSql = strSql & "EK ,"
        strSql = strSql & "U8 ,"
        strSql = strSql & "OI ,"
        strSql = strSql & "WB ,"
        strSql = strSql & "SC ,"
        strSql = strSql & "SD ,"
        strSql = strSql & "SM ,"
        strSql = strSql & "SW ,"
        strSql = strSql & "BK ,"
        strSql = strSql & "BJ ,"
        strSql = strSql & "BL ,"
        strSql = strSql & "BW ,"
        strSql = strSql & "MR ,"
        strSql = strSql & "VN ,"
        strSql = strSql & "U0 ,"
        strSql = strSql & "O4 ,"
        strSql = strSql & "OG ,"
        strSql = strSql & "O7 ,"
        strSql = strSql & "AN ,"
        strSql = strSql & "EB ,"
        strSql = strSql & "XA ,"
        strSql = strSql & "OH ,"
        strSql = strSql & "B0 ,"
        strSql = strSql & "XT ,"
        strSql = strSql & "JZ ,"
        strSql = strSql & "U7 ,"
        strSql = strSql & "V0 ,"
        strSql = strSql & "V1 ,"
        strSql = strSql & "SJ ,"
        strSql = strSql & "SG ,"
        strSql = strSql & "FF ,"
        strSql = strSql & "HB "


        ' The trailing comment on each value line below names the column it fills, in the same
        ' order as the column list above.
        strSql = strSql & ") VALUES ("

        ' newID is concatenated as a bare number, not passed through Val2SqlStr like every other
        ' value.
        strSql = strSql & newID & ","                              ' ID

        ' Each setting is formatted by logOleDB.Val2SqlStr and followed by a comma. Only the final
        ' HB value omits it.
        strSql = strSql & logOleDB.Val2SqlStr(DateFormat.Read) & ","                          ' UW
        strSql = strSql & logOleDB.Val2SqlStr(SUBSUMValue.Read) & ","                         ' VT
        strSql = strSql & logOleDB.Val2SqlStr(ManufactureNumber.Read) & ","                          ' HN
        strSql = strSql & logOleDB.Val2SqlStr(SPENo.Read) & ","                              ' BS
        strSql = strSql & logOleDB.Val2SqlStr(Destination.Read) & ","                          ' UJ
        strSql = strSql & logOleDB.Val2SqlStr(EN.Read) & ","                                  ' EN
        strSql = strSql & logOleDB.Val2SqlStr(Buzzer) & ","                               ' AB
        strSql = strSql & logOleDB.Val2SqlStr(HcTableNo) & ","                    ' LP
        strSql = strSql & logOleDB.Val2SqlStr(LELType.Read) & ","                  ' LJ
        strSql = strSql & logOleDB.Val2SqlStr(LifeTimeCheck.Read) & ","      ' PJ
        strSql = strSql & logOleDB.Val2SqlStr(LifeTimeFlag.Read) & "," 'PK
        strSql = strSql & logOleDB.Val2SqlStr(AlarmPattern.Read) & ","                    ' AP
        strSql = strSql & logOleDB.Val2SqlStr(AlarmFunction.Read) & ","                   ' AF
        strSql = strSql & logOleDB.Val2SqlStr(cmdA3.R) & ","                               ' A3
        strSql = strSql & logOleDB.Val2SqlStr(LaunchBreakOnOff.Read) & ","               ' XL

        ' The eight cmdI2C entries are joined with no separator between them, unlike the
        ' tab-separated multi-part columns further down. The same goes for the eight cmdI2 entries
        ' written to I2R.
        Dim aTmp As String = ""
        For i As Integer = 0 To 7
            aTmp = aTmp & cmdI2C(i)
        Next i
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                      ' I2C

        aTmp = ""
        For i As Integer = 0 To 7
            aTmp = aTmp & cmdI2(i)
        Next i
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                      ' I2R

        ' Two-part settings such as XB, MO, MP, OI and B0 are stored as first part, tab, second
        ' part.
        aTmp = SetConfirmationBeep(0) & vbTab & SetConfirmationBeep(1)
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                      ' XB

        strSql = strSql & logOleDB.Val2SqlStr(NCItype) & ","                              ' MY
        strSql = strSql & logOleDB.Val2SqlStr(NCIstatus) & ","                         ' MZ

        ' The array has seven slots, 0 to 6. Fields go in the even slots and tabs in the odd ones,
        ' so Join with an empty separator gives BumpTime, tab, threshold, tab, BumpFailCalTime,
        ' tab, BumpFailCal.
        Dim sSql(6) As String

        sSql(0) = BumpCond.BumpTime
        sSql(1) = vbTab
        sSql(2) = BumpCond.threshold
        sSql(3) = vbTab
        sSql(4) = BumpCond.BumpFailCalTime
        sSql(5) = vbTab
        sSql(6) = BumpCond.BumpFailCal
        aTmp = Join(sSql, "")

        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                              ' BU

        strSql = strSql & logOleDB.Val2SqlStr(cmdU5.R) & ","                                           ' U5
        strSql = strSql & logOleDB.Val2SqlStr(LCDUpsideDown) & ","                              ' KL
        strSql = strSql & logOleDB.Val2SqlStr(contrast) & ","                                        ' UL
        strSql = strSql & logOleDB.Val2SqlStr(IRAir) & ","                                        ' S7
        strSql = strSql & logOleDB.Val2SqlStr(cmdP7) & ","                                        ' P7
        strSql = strSql & logOleDB.Val2SqlStr(LeakDispType) & ","                     ' UO

        aTmp = UserPasswordOnOff.Read & vbTab & UserPassword.Read
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                              '  MO

        aTmp = MaintePasswordOnOff.Read & vbTab & MaintePassword.Read
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                              ' MP

        strSql = strSql & logOleDB.Val2SqlStr(PasswordProtectOnOff.Read) & ","          ' PG
        strSql = strSql & logOleDB.Val2SqlStr(Language) & ","                           ' EJ
        strSql = strSql & logOleDB.Val2SqlStr(EnableChinese) & ","                              ' EK
        strSql = strSql & logOleDB.Val2SqlStr(DispSetting) & ","                                ' U8

        aTmp = InitialGo(0) & vbTab & InitialGo(1)
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                              ' OI

        ' ReDim without Preserve throws away the bump fields and resizes the array to five slots.
        ' Every slot is reassigned before the Join, so nothing carries over from BU.
        ReDim sSql(4)
        sSql(0) = Leak.LeakOnOff
        sSql(1) = vbTab
        sSql(2) = Leak.LeakFS
        sSql(3) = vbTab
        sSql(4) = Leak.LeakBuzzer
        aTmp = Join(sSql, "")

        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                              ' WB

        strSql = strSql & logOleDB.Val2SqlStr(CalibrationInterval.Read) & ","        ' SC
        strSql = strSql & logOleDB.Val2SqlStr(CalibrationReminder.Read) & ","        ' SD
        strSql = strSql & logOleDB.Val2SqlStr(CalibrationPeriodCheckMethod.Read) & "," ' SM
        strSql = strSql & logOleDB.Val2SqlStr(cmdSW) & ","                                       ' SW


        strSql = strSql & logOleDB.Val2SqlStr(BumpInterval.Read) & ","                         ' BK
        strSql = strSql & logOleDB.Val2SqlStr(BumpReminder.Read) & ","                           ' BJ
        strSql = strSql & logOleDB.Val2SqlStr(BumpPeriodCheckMethod.Read) & "," ' BL
        strSql = strSql & logOleDB.Val2SqlStr(cmdBW) & ","                                    ' BW

        ' The last of the six slots is a tab. Days, Disp and PastDueAct are therefore each
        ' followed by a tab, and the seven channel on/off values appended below follow with no
        ' separators among themselves.
        ReDim sSql(5)
        sSql(0) = cmdMR.R.Days
        sSql(1) = vbTab
        sSql(2) = cmdMR.R.Disp
        sSql(3) = vbTab
        sSql(4) = cmdMR.R.PastDueAct
        sSql(5) = vbTab
        aTmp = Join(sSql, "")

        For i As Integer = 0 To 6
            aTmp = aTmp & cmdMR.R.OnOff.Ch(i)
        Next i
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                      ' MR

        strSql = strSql & logOleDB.Val2SqlStr(BLERomNumber.Read) & ","                     ' VN
        strSql = strSql & logOleDB.Val2SqlStr(BLE) & ","                              ' U0
        strSql = strSql & logOleDB.Val2SqlStr(BLEsuspendON) & ","                              ' O4
        strSql = strSql & logOleDB.Val2SqlStr(cmdOG.R) & ","                                           ' OG
        strSql = strSql & logOleDB.Val2SqlStr(AnyTimeIrDA) & ","                                     ' O7


        ' Nine slots hold five cmdAN fields separated by four tabs.
        ReDim sSql(8)
        sSql(0) = cmdAN.PanicOnOff
        sSql(1) = vbTab
        sSql(2) = cmdAN.ManDownOnOff
        sSql(3) = vbTab
        sSql(4) = cmdAN.ManDownPre1Time
        sSql(5) = vbTab
        sSql(6) = cmdAN.ManDownPre2Time
        sSql(7) = vbTab
        sSql(8) = cmdAN.ManDownTime
        aTmp = Join(sSql, "")
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                                            ' AN

        strSql = strSql & logOleDB.Val2SqlStr(cmdEB) & ","                                                          ' EB
        strSql = strSql & logOleDB.Val2SqlStr(BuzzerSilence) & ","                                          ' XA
        strSql = strSql & logOleDB.Val2SqlStr(cmdOH) & ","                                        ' OH

        aTmp = Stealth(0) & vbTab & Stealth(1)
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                                              ' B0
        strSql = strSql & logOleDB.Val2SqlStr(LCDBacklightTime.Read) & ","             ' XT
        strSql = strSql & logOleDB.Val2SqlStr(KeySound.Read) & ","                                     ' JZ
        strSql = strSql & logOleDB.Val2SqlStr(AnyTimeIrDA) & ","                ' U7

        ' aTmp1 is empty on the first pass and a tab afterwards, so tabs fall only between
        ' entries. The seven rule strings give six tabs, with none leading or trailing.
        Dim aTmp1 As String = ""
        aTmp = ""
        For i As Integer = 0 To 6
            aTmp = aTmp & aTmp1 & RadioRuleString(i).Read
            aTmp1 = vbTab
        Next i
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                          ' V0

        aTmp1 = ""
        aTmp = ""
        ' Same separator scheme for the three cmdV1 entries, giving two tabs.
        For i As Integer = 0 To 2
            aTmp = aTmp & aTmp1 & cmdV1(i)
            aTmp1 = vbTab
        Next i
        strSql = strSql & logOleDB.Val2SqlStr(aTmp) & ","                                          ' V1


        strSql = strSql & logOleDB.Val2SqlStr(AutoZero.Read) & ","                                          ' SJ
        strSql = strSql & logOleDB.Val2SqlStr(DemandZero) & ","                                          ' SG

        strSql = strSql & logOleDB.Val2SqlStr(cmdFF) & ","                                          ' FF
        strSql = strSql & logOleDB.Val2SqlStr(cmdHB)                                 ' HB

        strSql = strSql & ")"
        ' The statement runs right away through ExecuteSql. This method opens no transaction of
        ' its own.
        logOleDB.ExecuteSql(strSql)

    End Sub
    '********************************************************************************
    'Description: Convert the Sensor selection from Channel used in DB to Port In use
    'Parameters
    ' ch: Channel used in DB
    'Return: Port in use
    '********************************************************************************
    Private Function ch2port(ByVal ch As Short) As Short
        ' Stays -1 unless the channel is in range and has a named sensor.
        Dim port As Short = -1

        ' Valid channels run from 0 to m_SensorCmdCount - 1. With a count of 5, channels 0 to 4 go
        ' on to the name check and channel 5 returns -1.
        If ch > m_SensorCmdCount - 1 Then
            Return -1
        Else
            ' A sensor name of "---" marks an unused channel, which keeps the -1. Otherwise the
            ' port number is the channel number itself.
            If m_name.Read.Data(ch) <> "---" Then
                port = ch
            End If
        End If

        Return port
    End Function

    '********************************************************************************
    'Description: 安全な範囲(バッファ)内でデータの読み込みを行います。
    'Parameters
    ' id : ID of variable to store
    ' logOleDB: Database access object
    ' fpath : Path of the flash dump file
    '********************************************************************************
    Private Function SnapshotFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim frn As Integer
        Dim ptr As Long
        Dim mBuff() As Byte
        Dim mGTIME As Long
        Dim pos As Integer

        ' frn is set before the Try so that the Finally block has a value to close even when
        ' FreeFile is never reached.
        frn = 0
        Try
            ' All inserts from both dump regions share this one transaction. It is committed once
            ' at the end, or rolled back as a whole on any exception.
            logOleDB.Begin()

            frn = FreeFile()

            '記録機能ファイルを開く
            FileOpen(frn, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Walks the main snapshot region in steps of one record. If SnapSectorSz were four
            ' times LG_SNAP_REC_SZ, records would be read at offsets SnapSectorSp, +1, +2 and +3
            ' record lengths.
            For ptr = SnapSectorSp To SnapSectorSp + SnapSectorSz - 1 Step LG_SNAP_REC_SZ

                mBuff = getFlashDump(frn, ptr, LG_SNAP_REC_SZ)
                ' The short sleep and DoEvents let the UI keep processing messages between
                ' records. Other event handlers can therefore run while the transaction is still
                ' open.
                Threading.Thread.Sleep(10)
                Application.DoEvents()
                ' Only blocks whose first two bytes are both 238 are parsed and stored. Any other
                ' block is skipped.
                If mBuff(0) = 238 And mBuff(1) = 238 Then
                    ' Bytes 2 and 3 form a big-endian 16-bit number. For example, 1 and 44 give
                    ' 1*256 + 44 = 300.
                    mGTIME = CLng(mBuff(2)) * 256 + CLng(mBuff(3))
                    ' Clearing the header and event buffers keeps a record from inheriting fields
                    ' left over from the previous record.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    pos = 0
                    SetHeader(mBuff, pos, logOleDB, 3)
                    ' Skips two bytes between the header and the gas data before SetSnapData
                    ' decodes the gas values.
                    pos = pos + 2
                    SetSnapData(mBuff, pos, logOleDB)
                    ' LunchBreak values below 2 go to the snapshot insert, and 2 and above go to
                    ' the leak-snapshot insert. The value used is whatever GasBase.LunchBreak
                    ' holds after the record has been parsed.
                    If GasBase.LunchBreak < 2 Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If

                End If

            Next

            ' The extended region is handled exactly like the main one, so any change to record
            ' parsing has to be made in both loops.
            For ptr = SnapSectorSpExt To SnapSectorSpExt + SnapSectorSzExt - 1 Step LG_SNAP_REC_SZ

                mBuff = getFlashDump(frn, ptr, LG_SNAP_REC_SZ)
                Threading.Thread.Sleep(10)
                Application.DoEvents()
                If mBuff(0) = 238 And mBuff(1) = 238 Then
                    mGTIME = CLng(mBuff(2)) * 256 + CLng(mBuff(3))
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    pos = 0
                    SetHeader(mBuff, pos, logOleDB, 3)
                    pos = pos + 2
                    SetSnapData(mBuff, pos, logOleDB)
                    If GasBase.LunchBreak < 2 Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If

                End If

            Next

            ' Reached only when both regions were scanned without an exception. A return of 0
            ' means success.
            logOleDB.CommitSubTrans()

            Return 0

        Catch ex As Exception
            ' Any failure, including file open or read errors, is logged with its stack trace. All
            ' rows written so far from either region are then undone, and -9 is returned.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            ' Runs on success and on failure, so the dump file handle is released either way.
            FileClose(frn)
        End Try

    End Function

    ''' <summary>
    ''' Decodes one 15-byte gas block that starts at st into GasDatasSnap(0) to GasDatasSnap(4),
    ''' then moves st past the block. Since st is ByRef, the caller's position advances. The return
    ''' value is True in every case.
    ''' </summary>
    Public Function SetSnapData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean

        Dim value As Single
        Dim v As Integer
        Dim j, i As Integer
        Dim i0 As Integer
        Dim irst As Integer
        Dim ev As Integer

        ' The last byte of the block is a sign mask. Bit j set means channel j's value is
        ' negative.
        ev = vData(st + 14)

        If (GasBase.LunchBreak = 0) Or (GasBase.LunchBreak = 1) Then
            j = 0
            ' Five 3-byte groups at offsets 0, 3, 6, 9 and 12. Each group holds a big-endian value
            ' in its first two bytes and an event byte in its third.
            For i0 = st To st + 15 - 1 Step 3
                ' A nonzero result from isConcentration is stored as the value itself, in place of
                ' a decoded reading.
                irst = isConcentration(vData(i0), vData(i0 + 1))
                If irst = 0 Then
                    ' For example, bytes 1 and 244 give 500. With GasLists(j).Points = 1 that is
                    ' 50.0, and it becomes -50.0 if bit j of ev is set.
                    value = CSng((CLng(vData(i0)) * 256 + CLng(vData(i0 + 1))) / 10 ^ GasLists(j).Points)
                    v = ev And CLng(2 ^ j)
                    value = value * IIf(v <> 0, -1, 1)
                Else
                    value = irst
                End If

                GasDatasSnap(j).Values = value

                ' The fifth group's third byte is st + 14, the sign mask, so it is not stored as
                ' an event. GasDatasSnap(4).Events keeps whatever it held before.
                If i0 <> st + 12 Then
                    GasDatasSnap(j).Events = vData(i0 + 2)
                End If
                j = j + 1
            Next

            ' st changes only after the loop, so the st + 12 comparison inside the loop sees the
            ' block's start position.
            st += 15

        Else
            ' Decodes exactly as the branch above. For LunchBreak values other than 0 to 3,
            ' GasDatasSnap is not touched and st does not advance.
            If (GasBase.LunchBreak = 2) Or (GasBase.LunchBreak = 3) Then
                j = 0
                For i0 = st To st + 15 - 1 Step 3
                    irst = isConcentration(vData(i0), vData(i0 + 1))
                    If irst = 0 Then
                        value = CSng((CLng(vData(i0)) * 256 + CLng(vData(i0 + 1))) / 10 ^ GasLists(j).Points)
                        v = ev And CLng(2 ^ j)
                        value = value * IIf(v <> 0, -1, 1)
                    Else
                        value = irst
                    End If

                    GasDatasSnap(j).Values = value

                    If i0 <> st + 12 Then
                        GasDatasSnap(j).Events = vData(i0 + 2)
                    End If

                    j = j + 1
                Next
                st += 15

            End If
        End If

        Return True
    End Function

End Class
