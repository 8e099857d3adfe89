' Reads snapshot records from a binary flash dump file into the log database, and inserts this
' device's settings as a GXFORCE row. SnapshotFileRead walks two sector ranges record by record.
' For each marked record it clears the shared header and event buffers, then calls SetHeader and
' SetSnapData in that order on a moving byte index. It then inserts a normal or leak snapshot
' depending on GasBase.LunchBreak. SetSnapData fills GasDatasSnap, the per-gas value and event
' state that the insert routines run after it. All rows for one file share one sub-transaction, so
' a failure anywhere rolls back the whole file.
Imports Microsoft.VisualBasic.FileIO
Imports DockingE2.General


Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Filled by SetSnapData at indexes 0 to 4, so it must already hold at least five entries
    ''' before a snapshot is parsed.
    ''' </summary>
    Private GasDatasSnap() As SnapValuesType


#Region "Utility Method"
    ''' <summary>
    ''' Builds one INSERT whose values must line up position by position with the column list, so
    ''' any new column needs its value added at the same place. Multi-part settings are joined with
    ''' tabs into a single text column.
    ''' </summary>
    Private Sub Insert_other(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        Dim sql As String = ""

        sql &= "INSERT INTO GXFORCE ("

        sql &= "ID ,"
        sql &= "LP ,"
        sql &= "LPSTR ,"
        sql &= "US ,"
        sql &= "UZ ,"
        sql &= "W9 ,"
        sql &= "HN ,"
        sql &= "BS ,"
        sql &= "UJ ,"
        sql &= "XT ,"
        sql &= "GT ,"
        sql &= "GY ,"
        sql &= "LJ ,"
        sql &= "LK ,"
        sql &= "PN ,"
        sql &= "AP ,"
        ' G3 Add Start 2016/2/18
        sql &= "AM ,"
        ' G3 Add End 2016/2/18
        sql &= "AF ,"
        sql &= "B0 ,"
        ' G3 Add Start 2016/2/18
        sql &= "AB ,"
        ' G3 Add End 2016/2/18
        sql &= "XB ,"
        sql &= "MY ,"
        sql &= "MZ ,"
        ' G3 Add Start 2016/2/18
        sql &= "SC ,"
        sql &= "SD ,"
        sql &= "SM ,"
        ' G3 Add End 2016/2/18
        sql &= "BK ,"
        sql &= "BJ ,"
        sql &= "BL ,"
        sql &= "MR ,"
        sql &= "BU ,"
        ' G3 Add Start 2016/2/18
        sql &= "U0 ,"
        ' G3 Add End 2016/2/18
        sql &= "U7 ,"
        sql &= "O7 ,"
        sql &= "O4 ,"
        sql &= "XI ,"
        sql &= "XL ,"
        sql &= "JZ ,"
        ' G3 Add Start 2016/2/18
        sql &= "U8 ,"
        ' G3 Add End 2016/2/18
        sql &= "SJ ,"
        sql &= "SG ,"
        sql &= "OI ,"
        sql &= "X8 ,"
        sql &= "XA ,"
        sql &= "WB ,"
        sql &= "MO ,"
        sql &= "MP ,"
        sql &= "PG ,"
        sql &= "XW ,"
        sql &= "EN ,"
        ' The last column and the last value carry no trailing comma; appending after them means
        ' adding one to the current last entry.
        sql &= "UO "
        sql &= ") VALUES ("
        ' newID is concatenated raw, while every other value goes through Val2SqlStr.
        sql &= newID & ","
        sql &= logOleDB.Val2SqlStr(Me.HcTableNo) & ","
        sql &= logOleDB.Val2SqlStr(Me.HcTableStr) & ","
        sql &= logOleDB.Val2SqlStr(Me.ZeroSuppress.Data(Me.SensorCmdCount)) & ","
        sql &= logOleDB.Val2SqlStr(Me.ZeroFollower.Read.Sensor(Me.SensorCmdCount)) & ","
        ' Only elements 4 and 5 of PartsDate are stored here, tab-separated.
        sql &= logOleDB.Val2SqlStr(Me.PartsDate(4) & vbTab & Me.PartsDate(5)) & ","
        sql &= logOleDB.Val2SqlStr(Me.ManufactureNumber.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.SPENo.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.Destination.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.LCDBacklightTime.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.HCLongLife.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.HCLongLifeDisp.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.LELType.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.HCmode.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.SpanDisp.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.AlarmPattern.Read) & ","
        ' G3 Add Start 2016/2/18
        sql &= logOleDB.Val2SqlStr(Me.TWA_A1H.Read) & ","   ' ここでは数値(0,1,2,3,4,5,6)で良い
        sql &= logOleDB.Val2SqlStr(Me.AlarmFunction.Read) & ","
        ' G3 Add End 2016/2/18
        sql &= logOleDB.Val2SqlStr(Me.Stealth(0) & vbTab & Me.Stealth(1)) & ","
        sql &= logOleDB.Val2SqlStr(Me.Buzzer) & ","

        sql &= logOleDB.Val2SqlStr(Me.SetConfirmationBeep(0) & vbTab & Me.SetConfirmationBeep(1)) & ","
        sql &= logOleDB.Val2SqlStr(Me.NCItype) & ","
        sql &= logOleDB.Val2SqlStr(Me.NCIstatus) & ","

        sql &= logOleDB.Val2SqlStr(Me.CalibrationInterval.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.CalibrationReminder.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.CalibrationPeriodCheckMethod.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.BumpInterval.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.BumpReminder.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.BumpPeriodCheckMethod.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.Notice(0) & vbTab & _
                                   Me.Notice(1) & vbTab & _
                                   Me.Notice(2)) & ","

        sql &= logOleDB.Val2SqlStr(Me.BumpCond.BumpTime & vbTab & Me.BumpCond.threshold & vbTab & _
                                   Me.BumpCond.BumpFailCalTime & vbTab & Me.BumpCond.BumpFailCal) & "," ' VB02-16

        ' G3 Add Start 2016/2/18
        sql &= logOleDB.Val2SqlStr(Me.BLE) & ","
        sql &= logOleDB.Val2SqlStr(Me.AnyTimeIrDA) & ","
        sql &= logOleDB.Val2SqlStr(Me.BLEadvertise) & ","
        sql &= logOleDB.Val2SqlStr(Me.BLEsuspendON) & ","
        ' G3 Add End 2016/2/18

        sql &= logOleDB.Val2SqlStr(Me.IDVisibleOnOff.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.LaunchBreakOnOff.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.KeySound.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.DispSetting.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.AutoZero.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.DemandZero) & ","
        sql &= logOleDB.Val2SqlStr(CInt(Me.InitialGo(0)) & vbTab & CInt(Me.InitialGo(1))) & ","
        sql &= logOleDB.Val2SqlStr(Me.PumpOffDisplay.Read) & ","

        sql &= logOleDB.Val2SqlStr(Me.BuzzerSilence) & ","

        ' G3 Add Start 2016/2/18
        sql &= logOleDB.Val2SqlStr(Me.Leak.LeakOnOff & vbTab & Me.Leak.LeakFS & vbTab & Me.Leak.LeakBuzzer) & ","
        ' G3 Add End 2016/2/18

        ' G3 Add Start 2016/2/18
        sql &= logOleDB.Val2SqlStr(Me.UserPasswordOnOff.Read & vbTab & Me.UserPassword.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.MaintePasswordOnOff.Read & vbTab & Me.MaintePassword.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.PasswordProtectOnOff.Read) & ","
        ' G3 Add End 2016/2/18

        'G4新規
        sql &= logOleDB.Val2SqlStr(Me.DataLogOverwriteOnOff.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.EN.Read) & ","
        sql &= logOleDB.Val2SqlStr(Me.LeakDispType)

        sql &= ")"

        logOleDB.ExecuteSql(sql)
    End Sub


    ' -1は使えないポート

    Private Function ch2port(ByVal ch As Int16) As Int16
        ' -1 marks a channel with no usable port.
        Dim port As Int16 = -1
        ' Channels past the sensor count are rejected first. For example, with m_SensorCmdCount =
        ' 4, channel 4 returns -1 without reading the name table.
        If ch > (Me.m_SensorCmdCount - 1) Then
            Return port
        End If
        ' A channel named "---" is unused. Any other name maps the port to the same number as the
        ' channel, so ch = 2 named "CO" returns 2.
        If Me.m_name.Read.Data(ch) <> "---" Then
            port = ch
        End If
        Return port
    End Function


    ''' <summary>
    ''' Returns 0 after committing every parsed record, or -9 after logging and rolling back on any
    ''' exception.
    ''' </summary>
    Private Function SnapshotFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim fNum As Integer

        Try
            ' The transaction is opened before the file, so the Catch can roll back whatever was
            ' inserted before the error.
            logOleDB.Begin()

            fNum = FreeFile()
            ' Opens the file read-only in binary mode; getFlashDump reads fixed-size records from
            ' it by address.
            FileOpen(fNum, fpath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)

            ' The main snapshot area, scanned in record-sized steps from its start address to the
            ' end of the sector.
            For addr As Long = SnapSectorSp To SnapSectorSp + SnapSectorSz - 1 Step LG_SNAP_REC_SZ
                Dim fromData As Byte() = getFlashDump(fNum, addr, LG_SNAP_REC_SZ)
                ' The pause and DoEvents after each record keep the UI responsive during a long
                ' scan, at the cost of about 10 ms per record.
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()

                ' G1A No.2-a/b時刻情報の追加
                If fromData(0) = &HEE And fromData(1) = &HEE Then
                    Dim tag As Long = CLng(fromData(2)) * 256 + fromData(3)
                    ' Only records that begin with two 0xEE bytes are parsed; other slots are
                    ' skipped. The buffers are cleared first so nothing carries over from the
                    ' previous record.
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    Dim idx As Integer = 0
                    SetHeader(fromData, idx, logOleDB, 3)

                    ' Skips two bytes between the header and the gas block before SetSnapData
                    ' reads from idx.
                    idx += 2

                    SetSnapData(fromData, idx, logOleDB)

                    ' LunchBreak 0 or 1 stores an ordinary snapshot, and 2 or more stores a leak
                    ' snapshot.
                    If (GasBase.LunchBreak < 2) Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If
                End If
            Next

            ' The extension area is parsed in exactly the same way as the main area.
            For addr As Long = SnapSectorSpExt To SnapSectorSpExt + SnapSectorSzExt - 1 Step LG_SNAP_REC_SZ
                Dim fromData As Byte() = getFlashDump(fNum, addr, LG_SNAP_REC_SZ)
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()

                If fromData(0) = &HEE And fromData(1) = &HEE Then
                    Dim tag As Long = CLng(fromData(2)) * 256 + fromData(3)
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    Dim idx As Integer = 0
                    SetHeader(fromData, idx, logOleDB, 3)

                    idx += 2

                    SetSnapData(fromData, idx, logOleDB)

                    If (GasBase.LunchBreak < 2) Then
                        InsertSnapShot(logOleDB)
                    Else
                        InsertLeakSnap(logOleDB)
                    End If
                End If
            Next

            ' Reached only if both ranges were read without error.
            logOleDB.CommitSubTrans()

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9

        Finally
            ' Runs on both success and failure, so the file handle is always released.
            FileClose(fNum)
        End Try
    End Function

    ''' <summary>
    ''' Decodes the 15-byte gas block at st into GasDatasSnap and advances st past it. It always
    ''' returns True. If LunchBreak is outside 0 to 3, nothing is read and st is left unchanged.
    ''' </summary>
    Public Function SetSnapData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim values As Single
        Dim tmp As Integer
        Dim index As Integer
        Dim i As Integer
        Dim offset As Integer
        Dim Msb_Lsb As Integer
        ' The last byte of the block, st+14, holds one sign bit per gas.
        offset = vData(st + (4 + 7 + 4) - 1)
        ' Both branches are identical, so the four LunchBreak values 0 to 3 decode the same way.
        If (Me.GasBase.LunchBreak = 0 Or Me.GasBase.LunchBreak = 1) Then
            index = 0
            ' Five 3-byte groups at st, st+3, ... st+12 give gas indexes 0 to 4. Each group is a
            ' big-endian value followed by an event byte.
            For i = st To (st + 15 - 1) Step 3
                ' A nonzero result from isConcentration is stored directly as the value in place
                ' of a scaled reading.
                Msb_Lsb = isConcentration(vData(i), vData(i + 1))
                If (Msb_Lsb = 0) Then
                    ' Scales the 16-bit raw value by the gas's decimal points. For example, bytes
                    ' 0x01 0x2C give 300, and with Points = 1 the value is 30.0.
                    values = (vData(i) * 256 + vData(i + 1)) / (10 ^ Me.GasLists(index).Points)
                    ' Bit index of the sign byte negates the value. With offset = 1, gas 0's 30.0
                    ' becomes -30.0.
                    tmp = offset And (2 ^ index)
                    values = values * IIf(tmp <> 0, -1, 1)
                Else
                    values = Msb_Lsb
                End If
                GasDatasSnap(index).Values = values

                ' The fifth group's third byte is the sign byte, so gas 4's Events is not
                ' overwritten and keeps its previous value.
                If i <> (st + 12) Then
                    GasDatasSnap(index).Events = vData(i + 2)
                End If
                index += 1
            Next
            ' st is ByRef, so the caller continues reading 15 bytes further on.
            st += (4 + 7 + 4)
        ElseIf (Me.GasBase.LunchBreak = 2 Or Me.GasBase.LunchBreak = 3) Then
            index = 0
            For i = st To (st + 15 - 1) Step 3
                Msb_Lsb = isConcentration(vData(i), vData(i + 1))
                If (Msb_Lsb = 0) Then
                    values = (vData(i) * 256 + vData(i + 1)) / (10 ^ Me.GasLists(index).Points)
                    tmp = offset And (2 ^ index)
                    values = values * IIf(tmp <> 0, -1, 1)
                Else
                    values = Msb_Lsb
                End If
                GasDatasSnap(index).Values = values

                If i <> (st + 12) Then
                    GasDatasSnap(index).Events = vData(i + 2)
                End If
                index += 1
            Next
            st += (4 + 7 + 4)
        End If
        Return True

    End Function

#End Region


End Class
