' Turns the device's current settings into one database row, and reads a binary snapshot dump back
' into database rows. Insert_other appends column names and values in matching order, packs
' multi-part settings into tab-separated text, and runs a single INSERT. SnapshotFileRead scans
' two flash regions of the dump in fixed-size records inside one transaction. For each record that
' starts with two 0xEE bytes, it clears the buffers, calls SetHeader and then SetSnapData on a
' shared byte index, and inserts a snapshot or leak-snapshot row chosen by GasBase.LunchBreak.
' SetSnapData decodes five 3-byte gas entries into GasDatasSnap and moves the caller's index past
' them.
Imports System.Windows.Forms.ListViewItem
Imports System.Management
Partial Public Class GX6100 : Inherits BaseDevice

#Region "    "
#End Region

#Region "保留資料表"
    ''' <summary>
    ''' The nth value appended after VALUES fills the nth column listed before it, so adding or
    ''' moving a setting means changing both lists at the same position.
    ''' </summary>
    Private Sub Insert_other(ByVal newID As Long, ByVal logOleDB As General.OleDbCon)
        Dim strSqlQuery As String
        Dim strtmp As String
        Dim i As Integer
        Dim ss() As String
        strSqlQuery = "INSERT INTO GX6100 ("
        strSqlQuery += "ID ,"
        strSqlQuery += "UW ,"
        strSqlQuery += "VT ,"
        strSqlQuery += "HN ,"
        strSqlQuery += "BS ,"
        strSqlQuery += "UJ ,"
        strSqlQuery += "EN ,"
        strSqlQuery += "AB ,"
        strSqlQuery += "LP ,"
        strSqlQuery += "LJ ,"
        strSqlQuery += "PJ ,"
        strSqlQuery += "PK ,"
        strSqlQuery += "AP ,"
        strSqlQuery += "AF ,"
        strSqlQuery += "A3 ,"
        strSqlQuery += "XL ,"
        strSqlQuery += "I2C ,"
        strSqlQuery += "I2R ,"
        strSqlQuery += "XB ,"
        strSqlQuery += "MY ,"
        strSqlQuery += "MZ ,"
        strSqlQuery += "BU ,"
        strSqlQuery += "U5 ,"
        strSqlQuery += "KL ,"
        strSqlQuery += "UL ,"
        strSqlQuery += "S7 ,"
        strSqlQuery += "P7 ,"
        strSqlQuery += "UO ,"
        strSqlQuery += "MO ,"
        strSqlQuery += "MP ,"
        strSqlQuery += "PG ,"
        strSqlQuery += "EJ ,"
        strSqlQuery += "EK ,"
        strSqlQuery += "U8 ,"
        strSqlQuery += "OI ,"
        strSqlQuery += "WB ,"
        strSqlQuery += "SC ,"
        strSqlQuery += "SD ,"
        strSqlQuery += "SM ,"
        strSqlQuery += "SW ,"
        strSqlQuery += "BK ,"
        strSqlQuery += "BJ ,"
        strSqlQuery += "BL ,"
        strSqlQuery += "BW ,"
        strSqlQuery += "MR ,"
        strSqlQuery += "VN ,"
        strSqlQuery += "U0 ,"
        strSqlQuery += "O4 ,"
        strSqlQuery += "OG ,"
        strSqlQuery += "O7 ,"
        strSqlQuery += "AN ,"
        strSqlQuery += "EB ,"
        strSqlQuery += "XA ,"
        strSqlQuery += "OH ,"
        strSqlQuery += "B0 ,"
        strSqlQuery += "XT ,"
        strSqlQuery += "JZ ,"
        strSqlQuery += "U7 ,"
        strSqlQuery += "V0 ,"
        strSqlQuery += "V1 ,"
        strSqlQuery += "SJ ,"
        strSqlQuery += "SG ,"
        strSqlQuery += "FF ,"
        strSqlQuery += "HB "
        strSqlQuery += ") VALUES ("
        ' The ID is written as a bare number through CStr, while every other value goes through
        ' Val2SqlStr.
        strSqlQuery += CStr(newID) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.DateFormat.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.SUBSUMValue.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.ManufactureNumber.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.SPENo.Read) & ","
        '---- Basic setting ----
        strSqlQuery += logOleDB.Val2SqlStr(Me.Destination.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.EN.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.Buzzer) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.HcTableNo) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LELType.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LifeTimeCheck.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LifeTimeFlag.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.AlarmPattern.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.AlarmFunction.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdA3.R) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LaunchBreakOnOff.Read) & ","
        '----------------------
        'cmdI2C
        strtmp = ""
        ' The seven cmdI2C entries are joined with no separator, so the length of each entry
        ' decides how the stored text can be split back.
        For i = 0 To 6
            strtmp &= Me.cmdI2C(i)
        Next
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        'cmdI2
        strtmp = ""
        For i = 0 To 6
            strtmp &= Me.cmdI2(i)
        Next
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        '----- SetConfirmationBeep.
        strtmp = CStr(Me.SetConfirmationBeep(0)) & vbTab & CStr(Me.SetConfirmationBeep(1))
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.NCItype) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.NCIstatus) & ","
        '---- BumpCond ----
        ReDim ss(6)
        ss(0) = CStr(Me.BumpCond.BumpTime)
        ss(1) = vbTab
        ss(2) = CStr(Me.BumpCond.threshold)
        ss(3) = vbTab
        ss(4) = CStr(Me.BumpCond.BumpFailCalTime)
        ss(5) = vbTab
        ss(6) = CStr(Me.BumpCond.BumpFailCal)
        strtmp = String.Concat(ss)
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdU5.R) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LCDUpsideDown) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.contrast) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.IRAir) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdP7) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LeakDispType) & ","
        ' The on/off flag comes first and the password text follows the tab; the maintenance
        ' password on the next line uses the same layout.
        strtmp = CStr(Me.UserPasswordOnOff.Read) & vbTab & Me.UserPassword.Read
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strtmp = CStr(Me.MaintePasswordOnOff.Read) & vbTab & Me.MaintePassword.Read
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.PasswordProtectOnOff.Read) & ","

        '-----------------------
        strSqlQuery += logOleDB.Val2SqlStr(Me.Language) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.EnableChinese) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.DispSetting) & ","

        ' The two InitialGo entries are stored tab-separated, the same way as the beep setting.
        strtmp = CStr(Me.InitialGo(0)) & vbTab & CStr(Me.InitialGo(1))
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        '---- WB ----
        ReDim ss(4)
        ss(0) = CStr(Me.Leak.LeakOnOff)
        ss(1) = vbTab
        ss(2) = CStr(Me.Leak.LeakFS)
        ss(3) = vbTab
        ss(4) = CStr(Me.Leak.LeakBuzzer)
        strtmp = String.Concat(ss)
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.CalibrationInterval.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.CalibrationReminder.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.CalibrationPeriodCheckMethod.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdSW) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BumpInterval.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BumpReminder.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BumpPeriodCheckMethod.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdBW) & ","
        '---- MR ----
        ReDim ss(5)
        ss(0) = CStr(Me.cmdMR.R.Days)
        ss(1) = vbTab
        ss(2) = CStr(Me.cmdMR.R.Disp)
        ss(3) = vbTab
        ss(4) = CStr(Me.cmdMR.R.PastDueAct)
        ss(5) = vbTab
        strtmp = String.Concat(ss)
        For i = 0 To 6
            strtmp &= CStr(Me.cmdMR.R.OnOff.Ch(i))
        Next
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BLERomNumber.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BLE) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BLEsuspendON) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdOG.R) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.AnyTimeIrDA) & ","
        '----- AN -----
        ReDim ss(8)
        ss(0) = CStr(Me.cmdAN.PanicOnOff)
        ss(1) = vbTab
        ss(2) = CStr(Me.cmdAN.ManDownOnOff)
        ss(3) = vbTab
        ss(4) = CStr(Me.cmdAN.ManDownPre1Time)
        ss(5) = vbTab
        ss(6) = CStr(Me.cmdAN.ManDownPre2Time)
        ss(7) = vbTab
        ss(8) = CStr(Me.cmdAN.ManDownTime)
        strtmp = String.Concat(ss)
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdEB) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.BuzzerSilence) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdOH) & ","
        strtmp = CStr(Me.Stealth(0)) & vbTab & CStr(Me.Stealth(1))
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.LCDBacklightTime.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.KeySound.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.AnyTimeIrDA) & ","
        strtmp = ""
        Dim strTab As String = ""
        ' strTab is empty on the first pass and a tab afterwards, so the seven rule strings are
        ' tab-separated with no leading tab.
        For i = 0 To 6
            strtmp &= strTab & Me.RadioRuleString(i).Read
            strTab = vbTab
        Next
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","

        '------------
        strtmp = ""
        strTab = ""
        ' The three cmdV1 entries use the same pattern: tab-separated with no leading tab.
        For i = 0 To 2
            strtmp &= strTab & Me.cmdV1(i)
            strTab = vbTab
        Next
        strSqlQuery += logOleDB.Val2SqlStr(strtmp) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.AutoZero.Read) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.DemandZero) & ","
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdFF) & ","
        ' The last value has no trailing comma because the closing parenthesis follows.
        strSqlQuery += logOleDB.Val2SqlStr(Me.cmdHB)
        '-----------------------------------
        strSqlQuery += ")"

        ' The statement runs as soon as it is built, and this method opens no transaction of its
        ' own.
        logOleDB.ExecuteSql(strSqlQuery)

        '----------------------------------------------------------------------------------------

    End Sub

#End Region

#Region "使用檔案 snapshot data 讀取 "

    ''' <summary>
    ''' Returns ch when it is below m_SensorCmdCount and that channel's name is not "---", and
    ''' otherwise returns -1. For example, with a count of 5, ch 5 gives -1. Assigning -1 to the
    ''' function name first is what makes the "---" case return -1.
    ''' </summary>
    Private Function ch2port(ByVal ch As Short) As Short
        ch2port = -1
        If ch > (m_SensorCmdCount - 1) Then Return -1
        If m_name.Read.Data(ch) <> "---" Then ch2port = ch
    End Function

    ''' <summary>
    ''' Returns 0 after both regions are processed and committed, or -9 after any exception, logging
    ''' and rollback. The file is closed in both cases.
    ''' </summary>
    Private Function SnapshotFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
        Dim fn As Integer
        Dim snap_paddress As Long
        Dim temp_value() As Byte
        Dim mySn As Long

        Try
            ' The transaction starts before any record is read, so rows from both regions are
            ' committed or discarded together.
            logOleDB.Begin()

            fn = FreeFile()
            FileOpen(fn, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Walks the main region in strides of one record; each start address stays below
            ' SnapSectorSp + SnapSectorSz. For example, a region four records long is read as four
            ' records.
            For snap_paddress = SnapSectorSp To SnapSectorSp + SnapSectorSz - 1 Step LG_SNAP_REC_SZ
                temp_value = getFlashDump(fn, snap_paddress, LG_SNAP_REC_SZ)
                ' The short sleep and DoEvents keep the window responsive during a long scan.
                Threading.Thread.Sleep(10)
                Application.DoEvents()

                ' Only records starting with 0xEE 0xEE are decoded; all others are skipped. Bytes
                ' 2 and 3 form a big-endian number, so 0x01 then 0x02 give 258.
                If temp_value(0) = &HEE And temp_value(1) = &HEE Then
                    mySn = CLng(temp_value(2)) * 256 + CLng(temp_value(3))
                    ' The buffers are cleared first so that fields from the previous record cannot
                    ' carry into this one.
                    ClearHeaderBuffer()
                    ClearEventBuffer()

                    '----- header 
                    Dim i As Integer
                    i = 0
                    ' SetHeader and SetSnapData share the index i. Two bytes are skipped after the
                    ' header, and the gas block is read from that point.
                    SetHeader(temp_value, i, logOleDB, 3)   '--old device 後移2 bytes
                    '-----------------------
                    i += 2
                    '----- decode snap data.
                    SetSnapData(temp_value, i, logOleDB)

                    ' LunchBreak values 0 and 1 send the record to InsertSnapShot; 2 and above
                    ' send it to InsertLeakSnap.
                    If Me.GasBase.LunchBreak < 2 Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If


                End If


            Next
            '----------------------------------------------------------------
            For snap_paddress = Me.SnapSectorSpExt To Me.SnapSectorSpExt + Me.SnapSectorSzExt - 1 Step Me.LG_SNAP_REC_SZ
                ' The extension region is decoded exactly like the main region, using its own
                ' start address and size.
                temp_value = getFlashDump(fn, snap_paddress, LG_SNAP_REC_SZ)
                Threading.Thread.Sleep(10)
                Application.DoEvents()

                If temp_value(0) = &HEE And temp_value(1) = &HEE Then
                    mySn = CLng(temp_value(2)) * 256 + CLng(temp_value(3))
                    Me.ClearHeaderBuffer()
                    ClearEventBuffer()

                    '----- header 
                    Dim i As Integer
                    i = 0
                    SetHeader(temp_value, i, logOleDB, 3)   '--old device 後移2 bytes
                    '-----------------------
                    i += 2
                    '----- decode snap data.
                    SetSnapData(temp_value, i, logOleDB)

                    If Me.GasBase.LunchBreak < 2 Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If

                End If

            Next

            ' The commit happens only after both regions are scanned, so a failure in the second
            ' region also discards rows from the first.
            logOleDB.CommitSubTrans()
            SnapshotFileRead = 0

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            '--- 如果有錯誤，應該要 離開 方法
            logOleDB.RollbackSubTrans()
            Return -9

        Finally
            ' The file number from FreeFile is released on both the success path and the error
            ' path.
            FileClose(fn)
        End Try

    End Function
#End Region
#Region "讀取 snap data 內容 "


    ''' <summary>
    ''' Decodes five 3-byte entries starting at st into GasDatasSnap(0) to (4) and adds 15 to st
    ''' through ByRef. If LunchBreak is outside 0 to 3, nothing is decoded and st is unchanged. The
    ''' function returns True on every path.
    ''' </summary>
    Public Function SetSnapData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Dim mMath As Single
        Dim mMath1 As Integer
        ' The byte at st+14, the third byte of the fifth entry, holds sign bits: bit p marks gas p
        ' as negative. For example, 0x05 makes gases 0 and 2 negative.
        Dim gasEvents As Integer = vData(st + 14)
        If Me.GasBase.LunchBreak = 0 Or Me.GasBase.LunchBreak = 1 Then

            Dim p As Integer = 0
            For j = st To st + 15 - 1 Step 3

                ' A nonzero result from isConcentration is stored as the value in place of the
                ' decoded reading; zero means the two raw bytes are decoded.
                mMath1 = isConcentration(vData(j), vData(j + 1))
                If mMath1 = 0 Then
                    ' The two bytes form a big-endian count scaled by 10^Points. For example, 0x01
                    ' then 0xF4 give 500, which becomes 50.0 when Points is 1.
                    mMath = (CLng(vData(j)) * 256 + CLng(vData(j + 1))) / Math.Pow(10, GasLists(p).Points)

                    Dim is_neg As Integer
                    ' The mask is 2^p, so for p = 2 it is 4; any nonzero result flips the sign.
                    is_neg = gasEvents And Math.Pow(2, p)
                    mMath = mMath * IIf(is_neg, -1, 1)

                Else
                    mMath = mMath1
                End If
                GasDatasSnap(p).Values = mMath

                ' The fifth entry's third byte is the sign byte, so that gas keeps its previous
                ' Events value.
                If j <> (st + 12) Then GasDatasSnap(p).Events = vData(j + 2)
                p += 1
            Next
            ' After this, the caller's index points just past the 15-byte gas block.
            st += 15
        ElseIf Me.GasBase.LunchBreak = 2 Or Me.GasBase.LunchBreak = 3 Then
            Dim p As Integer = 0
            For j = st To st + 15 - 1 Step 3

                mMath1 = isConcentration(vData(j), vData(j + 1))
                If mMath1 = 0 Then
                    ' The decoding here is the same as in the LunchBreak 0/1 branch: a big-endian
                    ' value, scaled by Points, with its sign taken from the same sign byte.
                    mMath = (CLng(vData(j)) * 256 + CLng(vData(j + 1))) / Math.Pow(10, GasLists(p).Points)
                    Dim is_neg As Integer
                    is_neg = gasEvents And Math.Pow(2, p)
                    mMath = mMath * IIf(is_neg, -1, 1)

                Else
                    mMath = mMath1
                End If
                GasDatasSnap(p).Values = mMath

                If j <> (st + 12) Then GasDatasSnap(p).Events = vData(j + 2)
                p += 1
            Next
            st += 15
        End If
        Return True

    End Function


#End Region
End Class
