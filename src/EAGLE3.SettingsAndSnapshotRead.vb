' Stores the device's current settings as one row of the EAGLE3 table, and reads snapshot records
' from a binary flash dump file into the log database. Insert_other builds a single INSERT from
' property values and packs several multi-part settings into tab-separated text fields.
' SnapshotFileRead scans two address ranges of the dump in fixed-size records. For each record
' that starts with two 0xEE bytes, it fills the header through SetHeader, decodes five readings
' through SetSnapData, and stores the record as a normal or a leak snapshot. All snapshot inserts
' share one transaction, committed at the end or rolled back on any exception.
Imports System.Data.OleDb

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "Constractor"
#End Region

#Region "Declration"
#End Region

#Region "Properties"

#End Region

#Region "Procedures/Functions"


#Region "Database Insert"

    ''' <summary>
    ''' Columns and values are matched by position only: ID plus 48 columns against newID plus 48
    ''' values. A setting added or removed must be changed at the same position in both lists.
    ''' </summary>
    Private Overloads Sub Insert_other(ByVal newID As Long, ByVal logOleDB As DockingE2.General.OleDbCon)
        Dim execSQL As String
        execSQL = "INSERT INTO EAGLE3 ("
        execSQL = execSQL & "ID ,"
        execSQL = execSQL & "UW ,"
        execSQL = execSQL & "VT ,"
        execSQL = execSQL & "HN ,"
        execSQL = execSQL & "BS ,"
        execSQL = execSQL & "AB ,"
        execSQL = execSQL & "LJ ,"
        execSQL = execSQL & "PJ ,"
        execSQL = execSQL & "PK ,"
        execSQL = execSQL & "AP ,"
        execSQL = execSQL & "AF ,"
        execSQL = execSQL & "XL ,"
        execSQL = execSQL & "I2C ,"
        execSQL = execSQL & "I2R ,"
        execSQL = execSQL & "XB ,"
        execSQL = execSQL & "MY ,"
        execSQL = execSQL & "MZ ,"
        execSQL = execSQL & "BU ,"
        execSQL = execSQL & "U5 ,"
        execSQL = execSQL & "UL ,"
        execSQL = execSQL & "S7 ,"
        execSQL = execSQL & "UO ,"
        execSQL = execSQL & "MO ,"
        execSQL = execSQL & "MP ,"
        execSQL = execSQL & "EJ ,"
        execSQL = execSQL & "OI ,"
        execSQL = execSQL & "WB ,"
        execSQL = execSQL & "SC ,"
        execSQL = execSQL & "SD ,"
        execSQL = execSQL & "SM ,"
        execSQL = execSQL & "SW ,"
        execSQL = execSQL & "BK ,"
        execSQL = execSQL & "BJ ,"
        execSQL = execSQL & "BL ,"
        execSQL = execSQL & "BW ,"
        execSQL = execSQL & "VN ,"
        execSQL = execSQL & "U0 ,"
        execSQL = execSQL & "O4 ,"
        execSQL = execSQL & "OG ,"
        execSQL = execSQL & "O7 ,"
        execSQL = execSQL & "EB ,"
        execSQL = execSQL & "XA ,"
        execSQL = execSQL & "B0 ,"
        execSQL = execSQL & "XT ,"
        execSQL = execSQL & "JZ ,"
        execSQL = execSQL & "V0 ,"
        execSQL = execSQL & "SJ ,"
        execSQL = execSQL & "SG ,"
        execSQL = execSQL & "HB "
        execSQL = execSQL & ") VALUES ("
        ' newID is appended as a bare number, while every later value goes through Val2SqlStr
        ' before being appended.
        execSQL = execSQL & newID & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.DateFormat.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.SUBSUMValue.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.ManufactureNumber.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.SPENo.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.Buzzer) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LELType.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LifeTimeCheck.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LifeTimeFlag.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.AlarmPattern.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.AlarmFunction.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LaunchBreakOnOff.Read) & ","
        ' Seven entries are joined with no separator, so the stored text can only be split back if
        ' each entry's width is known.
        Dim tmpSTR As String = ""
        Dim i As Integer = 0
        For i = 0 To 6
            tmpSTR = tmpSTR & Me.cmdI2C(i)
        Next
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        tmpSTR = ""
        For i = 0 To 6
            tmpSTR = tmpSTR & Me.cmdI2(i)
        Next
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        ' The two beep entries share one column, in index order 0 then 1, split by a tab.
        tmpSTR = CStr(Me.SetConfirmationBeep(0)) & vbTab & CStr(Me.SetConfirmationBeep(1))
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.NCItype) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.NCIstatus) & ","
        ' text(6) gives seven slots, 0 to 6, with the four bump values alternating with tabs. For
        ' example, 30, 50, 10 and 1 give "30<tab>50<tab>10<tab>1".
        Dim text(6) As String
        text(0) = CStr(Me.BumpCond.BumpTime)
        text(1) = vbTab
        text(2) = CStr(Me.BumpCond.threshold)
        text(3) = vbTab
        text(4) = CStr(Me.BumpCond.BumpFailCalTime)
        text(5) = vbTab
        text(6) = CStr(Me.BumpCond.BumpFailCal)
        tmpSTR = String.Concat(text)
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdU5.R) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.contrast) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.IRAir) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LeakDispType) & ","

        ' Each on/off flag is stored with its password in one column, flag first, then a tab; the
        ' maintenance pair on the next lines follows the same layout.
        tmpSTR = Me.UserPasswordOnOff.Read & vbTab & Me.UserPassword.Read
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        tmpSTR = Me.MaintePasswordOnOff.Read & vbTab & Me.MaintePassword.Read
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","

        execSQL = execSQL & logOleDB.Val2SqlStr(Me.Language) & ","
        tmpSTR = CStr(Me.InitialGo(0)) & vbTab & CStr(Me.InitialGo(1))
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.Leak.Mode) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.CalibrationInterval.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.CalibrationReminder.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.CalibrationPeriodCheckMethod.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdSW) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BumpInterval.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BumpReminder.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BumpPeriodCheckMethod.Read) & ","

        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdBW) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BLERomNumber.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BLE) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BLEsuspendON) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdOG.R) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BLEadvertise) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdEB) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.BuzzerSilence) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.Stealth) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.LCDBacklightTime.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.KeySound.Read) & ","

        tmpSTR = ""
        ' The separator is empty on the first pass and a tab afterwards, so seven strings produce
        ' exactly six tabs with none leading or trailing.
        Dim tmpSTRsep As String = ""
        For i = 0 To 6
            tmpSTR = tmpSTR & tmpSTRsep & Me.RadioRuleString(i).Read
            tmpSTRsep = vbTab
        Next
        execSQL = execSQL & logOleDB.Val2SqlStr(tmpSTR) & ","

        execSQL = execSQL & logOleDB.Val2SqlStr(Me.AutoZero.Read) & ","
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.DemandZero) & ","
        ' This is the only value with no trailing comma, so it must stay last in the list.
        execSQL = execSQL & logOleDB.Val2SqlStr(Me.cmdHB)

        execSQL = execSQL & ")"
        ' The statement runs only once fully built, and this method has no handler of its own.
        logOleDB.ExecuteSql(execSQL)

    End Sub
#End Region

    ''' <summary>
    ''' Returns ch itself when it is below m_SensorCmdCount and its name entry is not "---";
    ''' otherwise returns -1. For example, with m_SensorCmdCount 5, ch 5 gives -1.
    ''' </summary>
    Private Function ch2port(ByVal ch As Short) As Short
        Dim port As Short = -1
        If ch > m_SensorCmdCount - 1 Then
            Return port
        End If
        If m_name.Read.Data(ch) <> "---" Then port = ch
        Return port
    End Function

    ''' <summary>
    ''' Returns 0 when both ranges are processed and -9 after any exception. Begin is called before
    ''' the file is opened, so a failure to open also ends in a rollback.
    ''' </summary>
    Private Overloads Function SnapshotFileRead(ByVal id As Int32, ByVal logOleDB As DockingE2.General.OleDbCon, ByVal fpath As String) As Int32
        Dim flfile As Integer
        Try
            Dim snapaddr As Long
            Dim buffer() As Byte
            Dim recodeId As Long
            Dim st As Int32

            logOleDB.Begin()
            ' FreeFile supplies an unused file number, and FileClose in Finally releases it on
            ' both the success and the error path.
            flfile = FreeFile()
            FileOpen(flfile, fpath, OpenMode.Binary, OpenAccess.Read)
            ' Record starts run from SnapSectorSp up to the sector's last byte, in steps of
            ' LG_SNAP_REC_SZ. With a start of 0, a size of 4096 and records of 64, starts are 0,
            ' 64, … 4032: 64 records.
            For snapaddr = Me.SnapSectorSp To SnapSectorSp + SnapSectorSz - 1 Step Me.LG_SNAP_REC_SZ
                buffer = getFlashDump(flfile, snapaddr, Me.LG_SNAP_REC_SZ)
                ' The pause and DoEvents on every record keep the window responsive during a long
                ' scan, and they let queued UI events run while the transaction is open.
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
                ' Only records whose first two bytes are 0xEE are decoded; all others are passed
                ' over.
                If buffer(0) = &HEE And buffer(1) = &HEE Then
                    ' Bytes 2 and 3 form a big-endian number, so 0x01 and 0x2C give 300.
                    recodeId = CLng(buffer(2) * 256 + buffer(3))

                    ' Clearing both buffers first keeps values from the previous record out of
                    ' this one.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    st = 0
                    ' st starts at 0 for each record, and two bytes are skipped after the header
                    ' call before the snapshot data are decoded from st.
                    Me.SetHeader(buffer, st, logOleDB, 3)
                    st += 2
                    SetSnapData(buffer, st, logOleDB)
                    ' A LunchBreak below 2 sends the record to InsertSnapShot, and any higher
                    ' value sends it to InsertLeakSnap.
                    If Me.GasBase.LunchBreak < 2 Then
                        Me.InsertSnapShot(logOleDB)
                    Else
                        Me.InsertLeakSnap(logOleDB)
                    End If

                End If
            Next
            ' The extended range repeats the same decoding step for step, so a change to record
            ' handling belongs in both loops.
            For snapaddr = Me.SnapSectorSpExt To SnapSectorSpExt + SnapSectorSzExt - 1 Step Me.LG_SNAP_REC_SZ
                buffer = getFlashDump(flfile, snapaddr, Me.LG_SNAP_REC_SZ)
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
                If buffer(0) = &HEE And buffer(1) = &HEE Then
                    recodeId = CLng(buffer(2) * 256 + buffer(3))

                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    st = 0
                    Me.SetHeader(buffer, st, logOleDB, 3)
                    st += 2
                    SetSnapData(buffer, st, logOleDB)
                    If Me.GasBase.LunchBreak < 2 Then
                        Me.InsertSnapShot(logOleDB)
                    Else
                        Me.InsertLeakSnap(logOleDB)
                    End If
                End If
            Next
            ' The commit comes after both ranges, so a failure on any record discards every
            ' snapshot read from this file.
            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            ' The message and stack trace are written to the log before the rollback, and the
            ' caller sees only -9.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(flfile)
        End Try
    End Function

    ''' <summary>
    ''' Decodes five 3-byte groups at st into GasDatasSnap(0) to (4) and advances st by 15. ev is
    ''' the byte at st+14, the last byte of the fifth group, and serves as sign bits. When
    ''' LunchBreak is not between 0 and 3, nothing is decoded and st is left unchanged.
    ''' </summary>
    Public Overloads Function SetSnapData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As DockingE2.General.OleDbCon) As Boolean

        Dim ev As Int32 = vData(st + 14)
        Dim r As Single
        Dim e As Integer
        Dim i As Integer
        Dim m As Integer
        If Me.GasBase.LunchBreak = 0 Or Me.GasBase.LunchBreak = 1 Then
            m = 0
            ' i takes st, st+3, st+6, st+9 and st+12, one value per group, with m counting 0 to 4
            ' alongside.
            For i = st To st + 15 - 1 Step 3
                ' A zero from isConcentration means the two bytes are scaled as a reading; any
                ' other result is stored as the value unchanged.
                Dim rr As Int32 = isConcentration(vData(i), vData(i + 1))
                If rr = 0 Then
                    ' The two bytes form a big-endian count divided by 10^Points. For example,
                    ' 0x04 0xD2 is 1234, and with Points 2 the value is 12.34.
                    r = (vData(i) * 256 + vData(i + 1)) / (10 ^ Me.GasLists(m).Points)
                    ' Bit m of ev negates reading m. For example, ev 5 sets bits 0 and 2, so
                    ' readings 0 and 2 become negative.
                    e = ev And (2 ^ (m))
                    r *= IIf(e, -1, 1)
                Else
                    r = rr
                End If
                Me.GasDatasSnap(m).Values = r
                ' The fifth group's third byte is ev itself, so it is not stored as that reading's
                ' Events.
                If i <> st + 12 Then
                    Me.GasDatasSnap(m).Events = vData(i + 2)
                End If
                m += 1
            Next
            st += 15

        ElseIf Me.GasBase.LunchBreak = 2 Or Me.GasBase.LunchBreak = 3 Then
            m = 0
            For i = st To st + 15 - 1 Step 3
                Dim rr As Int32 = isConcentration(vData(i), vData(i + 1))
                If rr = 0 Then
                    r = (vData(i) * 256 + vData(i + 1)) / (10 ^ Me.GasLists(m).Points)
                    e = ev And (2 ^ (m))
                    r *= IIf(e, -1, 1)
                Else
                    r = rr
                End If
                Me.GasDatasSnap(m).Values = r
                If i <> st + 12 Then
                    Me.GasDatasSnap(m).Events = vData(i + 2)
                End If
                m += 1
            Next
            st += 15
        End If
        ' The result is True on every path, including when no branch ran.
        Return True

    End Function
#End Region

End Class
